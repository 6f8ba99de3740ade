Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form

	Private Sub txtbox_width_set(ByRef dtype As String, ByRef KeyAscii As Integer)
		On Error GoTo Err_
		' Matches pictooltip's font to txtinput so the measurements below use the editor's font.
		pictooltip.Font = VB6.FontChangeName(pictooltip.Font, txtinput.Font.Name)
		pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, txtinput.Font.SizeInPoints)
		pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, txtinput.Font.Bold)
		pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, txtinput.Font.Italic)
		Dim T_M_N_K_Int As Integer
		' Type codes starting with M, N, K or B skip all sizing and key checks.
		If Mid(Trim(dtype), 1, 1) = "M" Or Mid(Trim(dtype), 1, 1) = "N" Or Mid(Trim(dtype), 1, 1) = "K" Or Mid(Trim(dtype), 1, 1) = "B" Then
			T_M_N_K_Int = 0
		Else
			T_M_N_K_Int = 1
		End If
		If T_M_N_K_Int Then
			' Acts only once the measured text nears the box width (200 twips of slack) and
			' nothing is selected.
			If modFunction3.txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > VB6.PixelsToTwipsX(txtinput.Width) - 200 And txtinput.SelectionLength = 0 Then
				If (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "" Or Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "-") And Mid(Trim(dtype), 1, 1) <> "D" Then
					If KeyAscii = System.Windows.Forms.Keys.Back Then
						If modFunction3.txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > msfg1.CellWidth Then
							txtinput.Width = VB6.TwipsToPixelsX(modFunction3.txtsettings(LTrim(txtinput.Text), pictooltip, False, True))
						End If
					Else
						If modFunction3.txtsettings(LTrim(txtinput.Text), pictooltip, False, True) >= VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600 Then
							' And binds before Or, so keys are dropped for types other than A and
							' P, and for any type past 254 characters.
							If Mid(dtype, 1, 1) <> "A" And Mid(dtype, 1, 1) <> "P" Or Len(txtinput.Text) > 254 Then
								KeyAscii = 0
							End If
						Else
							' Grows the box by the measured width of the typed character.
							txtinput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtinput.Width) + modFunction3.txtsettings(Chr(KeyAscii), pictooltip, False, True))
						End If
					End If
				Else
					If Not (KeyAscii = System.Windows.Forms.Keys.Back) Then
						If Mid(Trim(dtype), 1, 1) <> "D" Then
							KeyAscii = 0
						Else
							' D types still accept keys, but only up to 11 characters.
							txtinput.MaxLength = 11
						End If
					End If
				End If
			End If
		End If
		GoTo EventExitSub
Err_: 
		modFunction.msglog((Err.Description & Space(10) & "txtbox_width_set"), False, True)
EventExitSub: 
	End Sub
    Public Sub frmSal1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_
        form_load_manual()
        Call frmSal1_Resize(eventSender, eventArgs)
        ' Skipped when loading or resizing fails, so the flag stays unset.
        frmSal1_loadcompleted = 1
        Exit Sub
Err_:
        ' Cleared before logging so the failed load leaves this flag at 0.
        filemodule.no_rwcl_chg = 0
        modTB.SpecialErrorMsgLog(Err.Description, "frmSal1_Load", "err_view:" & filemodule.xml_err_view & " SW_Auto:" & filemodule.SW_AutoCreate_Processing & " caption:" & Me.Text, Nothing, True, True, False, False, -1)
    End Sub
End Class
