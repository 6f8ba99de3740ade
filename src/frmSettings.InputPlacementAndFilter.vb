' Edits cells of an options grid in place and filters which grid rows are visible.
' placeControlInOptGrid lays a text box or a filled list box over the current cell and records
' that cell in OptOldRow/OptOldCol, and txtOptInputLostFocusEvent later writes the edited value
' back to that recorded cell, so placement must run first. For rows marked "S" in column 12, the
' real value is kept in a linked grid row reached through getOrSet_EncryptRowVal, while the
' visible cell shows only asterisks. filterRows and setrowheight_ForHideRowformula show or hide
' rows by setting their heights to 340 or 0.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form
	
	'used to disable reporting locks error if it has already been reported in txtOptInputLostFocusEvent

	Private Sub txtOptInputLostFocusEvent()
		On Error GoTo ErrHandler
		Dim OptTypeCol, OptNameCol, OptdispsetCol, OptUserPrevCol As Integer
		Dim lockstatus As Boolean
		
		Dim OptType, OptName, dispset, UserPrev, tmpstr As String
		OptTypeCol = 8
		OptNameCol = 3
		OptdispsetCol = 4
		OptUserPrevCol = 22
		Dim OptSecbyPass As Integer
		OptSecbyPass = 12
		
		' The file-lock check runs only when the name column is edited, and at most once while
		' ForLockCheck is 1; if the file is locked, the edit is discarded and nothing is written
		' back.
		If OptOldCol = OptNameCol Then
			If ForLockCheck <> 1 Then
				lockstatus = ModFilter.CheckFileLock(8, False, False, "")
				If lockstatus = True Then
					txtoptInput.Visible = False
					txtoptInput.Text = ""
					Exit Sub
				Else
                    ForLockCheck = 1
				End If
			End If
		End If
		
		
		OptName = VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptNameCol))
		dispset = VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptdispsetCol))
		UserPrev = VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptUserPrevCol))
		
		' Cells of "S" rows hold only asterisks, so the three values used in the comparisons below
		' are re-read from the linked row.
		If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptSecbyPass))) = "S" Then
			OptName = getOrSet_EncryptRowVal(OptOldRow, OptNameCol, True, MsfgOptionsGrid)
			dispset = getOrSet_EncryptRowVal(OptOldRow, OptdispsetCol, True, MsfgOptionsGrid)
			UserPrev = getOrSet_EncryptRowVal(OptOldRow, OptUserPrevCol, True, MsfgOptionsGrid)
		End If
		
        ' When a row with an empty type column has its display setting made equal to the option
        ' name (case-insensitive, non-empty), the setting is cleared rather than stored: message
        ' 941 if it was already empty, 942 after clearing. The handler exits before the normal
        ' write-back.
        If OptOldCol = OptdispsetCol And UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptTypeCol))) = "" Then
            If UCase(VB.Trim(OptName)) = UCase(VB.Trim(txtoptInput.Text)) Then
                If VB.Trim(txtoptInput.Text) <> "" Then
                    txtoptInput.Visible = False
                    If MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptOldCol) = "" Then
                        MsgWelrezo("941", "", "", "")
                    Else
                        MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptOldCol, "")
                        If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptSecbyPass))) = "S" Then getOrSet_EncryptRowVal(OptOldRow, OptOldCol, 0, MsfgOptionsGrid)
                        MsgWelrezo("942", "", "", "")
                    End If
                    MsfgOptionsGrid.Focus()
                    Exit Sub
                End If
            End If
        ElseIf OptOldCol = OptUserPrevCol And UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptTypeCol))) = opt_PrgAndUserLevel Then
            If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptNameCol))) = UCase(VB.Trim(lstOpts.Text)) Then
                lstOpts.Visible = False
                If MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptOldCol) = "" Then
                    MsgWelrezo("1468", "", "", "")
                Else
                    MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptOldCol, "")
                    MsgWelrezo("1469", "", "", "")
                End If
                MsfgOptionsGrid.Focus()
                Exit Sub
            End If
        ElseIf OptOldCol = OptNameCol And UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptTypeCol))) = opt_PrgAndUserLevel Then
            If UCase(UserPrev) = UCase(VB.Trim(txtoptInput.Text)) Then
                MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptUserPrevCol, "")
                If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptSecbyPass))) = "S" Then getOrSet_EncryptRowVal(OptOldRow, OptUserPrevCol, 0, MsfgOptionsGrid)
            End If
        ElseIf OptOldCol = OptNameCol And UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptTypeCol))) = "" Then 
            If UCase(VB.Trim(dispset)) = UCase(VB.Trim(txtoptInput.Text)) Then
                MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptdispsetCol, "")
                If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptSecbyPass))) = "S" Then getOrSet_EncryptRowVal(OptOldRow, OptdispsetCol, 0, MsfgOptionsGrid)
            End If
		ElseIf UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, 15))) = "ROWHEIGHT_SETTINGS" Then 
			If Not IsNumeric(txtoptInput.Text) Or Val(txtoptInput.Text) < 300 Or Len(txtoptInput.Text) > 3 Then
				MsgWelrezo("2063", "", "", "")
				txtoptInput.Text = 340
			End If
		End If
		
		' The text is copied into tmpstr and passed to ValidateSettings before it is stored.
		tmpstr = txtoptInput.Text
		ValidateSettings(False, tmpstr)
		' For "S" rows, the real text goes to the linked row and the visible cell gets one
		' asterisk per character, so "abc" shows as "***".
		If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(OptOldRow, OptSecbyPass))) = "S" Then
			getOrSet_EncryptRowVal(OptOldRow, OptOldCol, 0, MsfgOptionsGrid, tmpstr)
			MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptOldCol, New String("*"c, Len(tmpstr)))
		Else
            MsfgOptionsGrid.set_TextMatrix(OptOldRow, OptOldCol, tmpstr)
		End If
		
		lstOpts.Visible = False
		txtoptInput.Visible = False
		MsfgOptionsGrid.Focus()
		
		' Re-applies row hiding in refresh mode after each write, since the stored value can
		' change formula results; skipped while the group type is unknown (-1).
		If grpTypeDisplayed <> -1 Then 
            setrowheight_ForHideRowformula(grpTypeDisplayed, True)
        End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtOptInputLostFocusEvent", False, True)
	End Sub

    ''' <summary>
    ''' Column 15 of the displayed row, minus its last four characters, is the key that getrownum
    ''' looks up to find the linked row; the same column of that row is then read or written. A
    ''' 10-character reference, for example, gives a 6-character key.
    ''' </summary>
    Private Function getOrSet_EncryptRowVal(ByVal encryptDisprow As Integer, ByVal Optcol As Integer, ByVal Is_getVal As Boolean, ByVal msfGrid As AxwingridCAERPV1.Axwingrid, Optional ByVal ValStr As String = "") As Object
        Dim val1, InputRefnum As String
        Dim Refcol As Integer
        Refcol = 15
        On Error GoTo err_Handler
        val1 = msfGrid.get_TextMatrix(encryptDisprow, Refcol)
        ' A reference shorter than four characters makes Mid raise an error, which is logged, and
        ' the function returns Nothing.
        val1 = Mid(val1, 1, Len(val1) - 4)
        Dim rownum As Integer
        Dim tempTot As Integer = 1
        rownum = getrownum(val1, Refcol, msfGrid, tempTot)
        If Is_getVal Then
            Return msfGrid.get_TextMatrix(rownum, Optcol)
        Else
            msfGrid.set_TextMatrix(rownum, Optcol, ValStr)
        End If
        ' On the set path, nothing is returned; callers ignore the result.
        Exit Function
err_Handler:
        msglog(Err.Description & Space(10) & "getOrSet_EncryptRowVal", False, True)
    End Function
	
	Private Sub placeControlInOptGrid(ByRef msfGrid As AxwingridCAERPV1.Axwingrid, ByRef controlType As String)
		'purpose: to replace the text box in the current cell of the options msf grid (msfgOptionsGrid)
		'Inputs:-
		'controlType:    (text box or list box)
		On Error GoTo ErrHandler
		' Rows hidden with height 0 get no editor.
		If msfGrid.get_RowHeight(msfGrid.Row) = 0 Then Exit Sub
		
		Dim msf_PrevColNum, msf_TypeColNum As Integer
		Dim msf_RefColNum As Integer
		Dim colText() As String
		Dim minbound, maxbound, ucounter, minCounter, maxCounter As Integer
		Dim tmpValidateData As Boolean
		Dim tmplst As WinListBox
		
		
		controlType = UCase(VB.Trim(controlType))
		msf_TypeColNum = 13
		msf_PrevColNum = 12
		msf_RefColNum = 15
		' Type "P" uses the list box, filled from column 13 split on "|" with blanks dropped:
		' "Yes| No |" gives "Yes" and "No". An empty column 13 sets the upper bound to -1, so the
		' loop does not run.
		If InStr(1, "," & controlType & ",", ",P,") > 0 Then
			lstOpts.Items.Clear()
			lstOpts.ResetText()
			colText = Split(msfGrid.get_TextMatrix(msfGrid.Row, msf_TypeColNum), "|")
			If msfGrid.get_TextMatrix(msfGrid.Row, msf_TypeColNum) = "" Then
				minbound = -1
			Else
				minbound = UBound(colText)
			End If
			maxCounter = minbound
			For ucounter = LBound(colText) To maxCounter
				If VB.Trim(colText(ucounter)) <> "" Then lstOpts.Items.Add(VB.Trim(colText(ucounter)))
			Next ucounter
			tmpValidateData = False
			' Rows whose column 12 validation data is "D" also get their list refreshed through
			' UpdateSettingsList, using the column 15 reference.
			If get_InputValidationdata(Trim(msfGrid.get_TextMatrix(msfGrid.Row, msf_PrevColNum)), tmpValidateData) = "D" Then
				Call UpdateSettingsList(grpTypeDisplayed, lstOpts, Trim(msfGrid.get_TextMatrix(msfGrid.Row, msf_RefColNum)))
			End If
			OptOldRow = msfGrid.Row
			OptOldCol = msfGrid.Col
			Call placeListBox(lstOpts, msfGrid)
		ElseIf controlType = "" Then 
			' Grid cell metrics are in twips and form positions are in pixels, so each value is
			' converted; the top and left add the grid's own position to the cell offset.
			txtoptInput.Width = VB6.TwipsToPixelsX(msfGrid.CellWidth)
			txtoptInput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfGrid.Top) + msfGrid.CellTop)
			txtoptInput.Height = VB6.TwipsToPixelsY(msfGrid.CellHeight)
            txtoptInput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfGrid.Left) + msfGrid.CellLeft)
			txtoptInput.BackColor = msfGrid.CtlBackColor
			txtoptInput.ForeColor = msfGrid.ForeColor
			txtoptInput.Font = msfGrid.Font
			txtoptInput.TextAlign = msfGrid.CellAlignment 
            ' Overrides the grid alignment just assigned, so the text box is always left-aligned.
            txtoptInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
			
			tmpValidateData = False
			' For "S" rows, input is masked and the real value is loaded from the linked row;
			' passing 1 selects the get path.
			If UCase(get_InputValidationdata(Trim(msfGrid.get_TextMatrix(msfGrid.Row, msf_PrevColNum)), tmpValidateData)) = "S" Then
				txtoptInput.PasswordChar = "*"c
				txtoptInput.Text = getOrSet_EncryptRowVal(msfGrid.Row, msfGrid.Col, 1, msfGrid)
			Else
				txtoptInput.PasswordChar = Chr(0)
				txtoptInput.Text = msfGrid.get_TextMatrix(msfGrid.Row, msfGrid.Col)
			End If
			
			' Records the edited cell for txtOptInputLostFocusEvent, which reads OptOldRow and
			' OptOldCol rather than the grid's current cell.
			OptOldRow = msfGrid.Row
			OptOldCol = msfGrid.Col
			txtoptInput.BringToFront()
			txtoptInput.Visible = True
			txtoptInput.Focus()
			txtoptInput.SelectionLength = 0
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "placeControlInOptGrid", False, True)
	End Sub
	
	''' <summary>
	''' Starting at row 3, each row's column 19 formula is evaluated; "HIDE" gives height 0, and
	''' otherwise the row gets 340 unless column 9 excludes it. Group 0 hides "TB" and "GST", group
	''' 1 hides everything but "TB", and group 2 hides "TB" and "IT". For any other group value,
	''' every row not marked "HIDE" is shown without a combo.
	''' </summary>
	Private Sub setrowheight_ForHideRowformula(ByVal grpType As Integer, Optional ByVal Refresh_hideRow As Boolean = False) 'this function is used to hide rows as per the input type selected or changed by the user
		'inputs:-
		'grpType=0 means Income tax and showing all.....grpType=-1 indicated unknown grptype
		'grpType=1 means Wealth tax.......based on this it will hide the remaining group controls of other taxes
		'grptype =2 means Interest calculator
		On Error GoTo ErrHandler
		
		Dim tmpIsCombo As Boolean
		Dim msfg_lastColNum, msfg_TypeColNum As Integer
		Dim CurrentDetGroup, msf_rownum As Integer
		Dim displayFormula As String
		Dim grpTypeTB, grpTypeTB1, grpTypeTB2, rowType As Integer
		Dim RowNumStatus As Integer
		msfg_lastColNum = 9
		
		With MsfgOptionsGrid
			grpTypeTB = 3 'In this column type specified will Appear:
			grpTypeTB1 = 4
			grpTypeTB2 = 1
			rowType = 2 'Values : Options or settings or section
		End With
		
		
		
		'code for hiding rows
        msfg_TypeColNum = 19
		With MsfgOptionsGrid
			For msf_rownum = 3 To .Rows - 1
				RowNumStatus = -1
				
				tmpIsCombo = False
				
				displayFormula = get_result_from_formula(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_TypeColNum))
				If UCase(Trim(displayFormula)) = "HIDE" Then
					RowNumStatus = 0
				Else
					RowNumStatus = CShort("340")
					
					If grpType = 0 Then 'Special Case for Income tax
						If UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_lastColNum))) = "TB" Or UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_lastColNum))) = "GST" Then
							RowNumStatus = 0
						Else
							tmpIsCombo = True
						End If
					ElseIf grpType = 1 Then 
						If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_lastColNum))) <> "TB" Then
							RowNumStatus = 0
						Else
							tmpIsCombo = True
						End If
					ElseIf grpType = 2 Then 
						If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_lastColNum))) = "TB" Or UCase(Trim(MsfgOptionsGrid.get_TextMatrix(msf_rownum, msfg_lastColNum))) = "IT" Then
							RowNumStatus = 0
						Else
							tmpIsCombo = True
						End If
					End If
				End If
				If RowNumStatus <> -1 Then
					' In refresh mode, rows already at their target state are skipped; a row
					' already at height 0 that should be hidden is left alone.
					If Refresh_hideRow Then
						If RowNumStatus = 0 Then
							If .get_RowHeight(msf_rownum) = 0 Then RowNumStatus = -1
						Else
							If .get_RowHeight(msf_rownum) <> 0 Then RowNumStatus = -1
						End If
					End If
					If RowNumStatus <> -1 Then
						' Before hiding, the pictures in columns 3, 4, 2 and 22 are cleared by
						' moving the grid's current cell, so the grid's Row and Col are left
						' pointing at the last hidden row.
						If RowNumStatus = 0 Then 
							.Col = grpTypeTB
							.Row = msf_rownum
							.CellPicture = ""
							.Col = grpTypeTB1
							.CellPicture = ""
							.Col = rowType
							.CellPicture = ""
                            .Col = 22
                            .CellPicture = ""
							.set_RowHeight(msf_rownum, RowNumStatus)
						Else
							.set_RowHeight(msf_rownum, RowNumStatus)
							' Only rows kept visible by the group rule get a combo from
							' PlaceCombo.
							If tmpIsCombo Then
								Call PlaceCombo(msf_rownum)
							End If
						End If
					End If
				End If
			Next 
		End With
		
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "setrowheight_ForHideRowformula", False, True)
	End Sub
	
	Private Sub lstOpts_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstOpts.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo ErrHandler
		
		' Escape closes the list, and Enter commits it by calling the mouse-up handler as if the
		' left button had been released.
		If KeyAscii = System.Windows.Forms.Keys.Escape Then
			lstOpts.Visible = False
		End If
		
		If KeyAscii = System.Windows.Forms.Keys.Enter Then
			lstOpts_MouseUp(lstOpts, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
		End If
		GoTo EventExitSub
ErrHandler: 
        msglog(Err.Description & Space(10) & "lstOpts_KeyPress", False, True)
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtoptInput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtoptInput.Enter
		On Error GoTo ErrHandler
		' Puts the caret after the existing text so typing appends to it.
		txtoptInput.SelectionStart = Len(txtoptInput.Text)
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "txtoptInput_GotFocus", False, True)
	End Sub

	Private Sub MsfgOptionsGrid_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgOptionsGrid.Scroll
		On Error GoTo ErrHandler
		' Both overlays are positioned from cell coordinates taken at placement time, so they are
		' hidden once scrolling moves the cells.
		txtoptInput.Visible = False
		lstOpts.Visible = False
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "MsfgOptionsGrid_Scroll", False, True)
	End Sub
    ''' <summary>
    ''' A known group type applies the row filter without refresh and then centres the two button
    ''' panels: panel 0 ends 500 twips left of centre and panel 1 starts 300 twips right of it. On a
    ''' 9000-twip form with a 1500-twip panel 0, the lefts are 2500 and 4800. Group -1 uses
    ''' FilterChangedDefault instead.
    ''' </summary>
    Public Sub filterRows(ByVal grpType As Integer, ByVal windowname As String, ByRef askuser As Byte)
        On Error GoTo err_name
        If grpType <> -1 Then
            Call setrowheight_ForHideRowformula(grpType, False)
            PicUserBtns(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - (VB6.PixelsToTwipsX(PicUserBtns(0).Width) + 500))
            PicUserBtns(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 + 300)
        Else
            Call FilterChangedDefault(windowname, askuser)
        End If
        ' Stores the group and window name; txtOptInputLostFocusEvent reads grpTypeDisplayed to
        ' decide whether to re-run the row filter.
        grpTypeDisplayed = grpType
        CurWindowName = windowname
        Exit Sub
err_name:
        msglog(Err.Description & Space(10) & "filterRows", False, True)

    End Sub
End Class
