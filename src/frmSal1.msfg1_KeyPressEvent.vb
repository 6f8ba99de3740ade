Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility

Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form
	
	'*****************************************************************************************
	'* Module Name               : frmSal1.frm
	'* Compiler                  : Microsoft Visual Component Manager version 1.1
	'* Module Type               : VB Form
	'* Purpose                   : This form has to be used by the user to input the data
    '*                             W.R.T the salaryitems .
	'*******************************************************************************************
	
#Region "Windows フォーム デザイナ生成のコード "
#End Region 
	
	Private Sub msfg1_KeyPressEvent(ByVal Eventsender As System.Object, ByVal Eventargs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg1.KeyPressEvent
		On Error GoTo msfg1_KeyPress_Error
		
		Dim j As Integer
		Dim k As Integer
		Dim chrContent As String
		Dim ind As Integer
		
		Call FormKeyPressEvent(eventArgs.keyAscii)
		' A True result means copy or paste consumed the key, so no other handling runs.
		If KeyPress_Copypaste(eventArgs.keyAscii, Me, msfg1, txtinput, False, msfg1.Row, msfg1.Col) = True Then
			Exit Sub
		End If
		
		' Only the digit range and above, plus "-" and space, get past this point.
		If eventArgs.keyAscii < Asc("0") And eventArgs.keyAscii <> Asc("-") And eventArgs.keyAscii <> Asc(" ") Then
			Exit Sub
		End If
		
		k = msfg1.Row
		j = msfg1.Col
		
		If eventArgs.keyAscii = System.Windows.Forms.Keys.Escape Then
			lstsalaryitems.Visible = False
			txtinput.Visible = False
			If lbltooltip.Visible = True Then
				pictooltip.Visible = False
				lbltooltip.Visible = False
			End If
			If lblgtooltip.Visible = True Then
				lblgtooltip.Visible = False
			End If
		ElseIf eventArgs.keyAscii = Asc(" ") Then 
			' Space toggles only where column 10 of the row lists a "C" control for this column,
			' and only after the unlock check passes.
			If ThisColHasControl(msfg1.TextMatrix(k, 10), "C", j, "", False) Then
				If UnlockWithMsg(Me, 1, False, False) = True Then
					SwtchChkBox(msfg1, k, j, -1, True)
				End If
			End If
			' Leaving here keeps the space from reaching the inline editor.
			Exit Sub
		ElseIf eventArgs.keyAscii <> System.Windows.Forms.Keys.Return And eventArgs.keyAscii <> System.Windows.Forms.Keys.Escape Then 
			'Check whether any collection of the salaryitems in the row
			'itemdesc contains the code information. If the collection contains
			'the code , then go in to the if loop
			If InStr(1, Trim(msfg1.TextMatrix(k, 11)), CStr(j)) > 0 Then
				'Retrieve the apt positon of msg number in the row itemdesc with
				'respect to the current colmn.
				ind = checkwhetherinputposition((msfg1), k, j)
				' The editor opens only when the input position found for this row is the current
				' column.
				If ind = j Then
					If UnlockWithMsg(Me, 1, False, False) = False Then
						' Setting keyAscii to 0 discards the key when unlocking is refused.
						eventArgs.keyAscii = 0
						Exit Sub
					End If
					
					Call placetxtinput(msfg1, txtinput, k, j)
					'Retrieve the corresponding variables for the current key press from the array ItemControls()
					'Retrieve the values such as controls allowed, mincharlength, minvallength,maxlength, minvalue,maxvalue,
					'incrvalue value for the textbox for the current column value.
					chrContent = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
					
					'Check the array value for the status of the cell and modify the array accordingly
                    CheckAndChangeLockedCellToEdit(msfg1, chrContent, rowsel,colsel)
					'If the cell contains protected value from DB value then make the text
					'box to be read only so that keyin will not be allowed any more
					If Mid(Trim(chrContent), 1, 1) = "N" Or Mid(Trim(chrContent), 1, 1) = "M" Or Mid(Trim(chrContent), 1, 1) = "D" Then
					ElseIf Mid(Trim(chrContent), 1, 1) = "K" Or Mid(Trim(chrContent), 1, 1) = "J" Or Mid(Trim(chrContent), 1, 1) = "B" Then 
					Else
						If IORetainOutput = 0 Then
							If colsel > 1 Then
								Call rettainlettervisibilityinsaltxtbox()
							End If
						End If
					End If
					' An eight-character numeric text is left as it is; other text wider than the
					' cell less 240 gets adjusted when column 17 is empty or "-".
					If IsNumeric(msfg1.Text) And Len(Trim(msfg1.Text)) = 8 Then
					ElseIf txtsettings(Trim(msfg1.Text), pictooltip, False, True) > msfg1.CellWidth - 240 And (msfg1.TextMatrix(rowsel, 17) = "" Or msfg1.TextMatrix(rowsel, 17) = "-") Then 
						Call modifyentryincaseofprop(msfg1, txtinput)
					End If
					' The first key is passed to the text box so it is not lost.
					Call txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(VB.Chr(eventArgs.keyAscii)))
					' For "A: 100" only "100" is kept; the colon and the character after it are
					' dropped.
					If InStr(1, txtContent, ":") > 0 Then
						txtinput.Text = Mid(txtContent, InStr(1, txtContent, ":") + 2)
					Else
						txtinput.Text = txtContent
					End If
					' The caret goes to the end so further typing appends.
					txtinput.SelectionStart = Len(txtinput.Text)
					traverseflag = False
					changeflag = True
				End If
				
			End If
		End If
		
		Exit Sub
' Errors are logged with this procedure's name and not raised again.
msfg1_KeyPress_Error: 
		Call msglog(Err.Description & Space(10) & "msfg1_KeyPress", False, True)
	End Sub
	
End Class
