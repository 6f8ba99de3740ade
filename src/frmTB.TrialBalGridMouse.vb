' Handles mouse clicks and cursor moves on the trial balance grid, where rows 0 to 7 are header
' rows and the data rows start at row 8. Mouse down picks one of three actions: a copy drag when
' the pointer is a crosshair, a context menu on right click, or a tree toggle or row pick-up on
' left click. Mouse up finishes whichever action mouse down started, using the shared fields
' CopyStarted, copyDragRow, CopyDragCol, ShiftRow, ShiftIndex and the visibility of picdrag.
' RowColChange keeps the cursor off columns 5 and 7. When it moves the cursor itself, it sets
' HaltRowColChange so that the event this raises is skipped.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	Private Sub MSFgTrialBal_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MSFgTrialBal.MouseDownEvent
		On Error GoTo ErrHandler
		
        With Me
            ' Any click hides the ledger list and the narration frame.
            MsfgLedgers.Visible = False
            FraNarration.Visible = False
        End With
		
		' x_cord is stored in twips: the click offset inside the grid plus the grid's own left
		' edge.
		x_cord = VB6.PixelsToTwipsX(eventArgs.x) + VB6.PixelsToTwipsX(Me.MSFgTrialBal.Left)
		
		' Commits any pending input editor text before this click changes the current cell.
		If LostFocusFlag = True Then
			txtinput_Leave(txtinput, New System.EventArgs())
		End If
		
		Dim i, j As Integer
		' A crosshair pointer means a copy drag starts here. The source cell is recorded for mouse
		' up, and the selection colour is switched until mouse up sets it back to 16769505.
		If MSFgTrialBal.MousePointer = VBRUN.MousePointerConstants.vbCrosshair Then
            copyDragRow = MSFgTrialBal.Row
            CopyDragCol = MSFgTrialBal.Col
            CopyStarted = True
            If Not (System.Drawing.ColorTranslator.ToOle(MSFgTrialBal.BackColorSel) = -2147483643) Then MSFgTrialBal.BackColorSel = System.Drawing.ColorTranslator.FromOle(-2147483643)
            cbPic.Visible = False
		ElseIf eventArgs.button = VB6.MouseButtonConstants.RightButton Then
			
			' A right click on a header row does nothing.
			If MSFgTrialBal.MouseRow < 8 Then
				Exit Sub
			End If
			
			' Saves the selection range, because moving Row to the clicked row below replaces it
			' and the "L" column branch restores it.
			i = MSFgTrialBal.Row
			j = MSFgTrialBal.RowSel
			
			MSFgTrialBal.Col = MSFgTrialBal.MouseCol
			
			' Moves the current cell to the clicked cell, so every menu rule below reads the row
			' that was clicked.
			MSFgTrialBal.Row = MSFgTrialBal.MouseRow
			CType(MSFgTrialBal, System.Windows.Forms.Control).Focus()
            If CheckMouseRightCondition(MSFgTrialBal) = True Then

                ' These items start hidden and are shown again only when a condition below allows
                ' it.
                mnuTbEditArray(menu_index(mnuTbEditArray, "FIND")).Visible = False
                mnuTbEditArray(menu_index(mnuTbEditArray, "INSERT&PASTELEDGER")).Visible = False
                mnuTbEditArray(menu_index(mnuTbEditArray, "INSERT&PASTEGROUP")).Visible = False
                mnuTbEditArray(menu_index(mnuTbEditArray, "FINALACCOUNTSLINK")).Visible = False
                mnuTbEditArray(menu_index(mnuTbEditArray, "PARENTLINK")).Visible = False

                ' Paste items appear only after a row has been picked up in column 0, which sets
                ' ShiftRow and ShiftIndex. A source row of kind "N" enables the ledger paste item,
                ' and kind "Y" enables the group paste item.
                If ShiftRowValid() = True Then
                    If UCase(Trim(MSFgTrialBal.get_TextMatrix(ShiftRow, 18))) = "N" And ShiftIndex <> "" Then
                        mnuTbEditArray(menu_index(mnuTbEditArray, "INSERT&PASTELEDGER")).Visible = True
                    ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(ShiftRow, 18))) = "Y" And ShiftIndex <> "" Then
                        mnuTbEditArray(menu_index(mnuTbEditArray, "INSERT&PASTEGROUP")).Visible = True
                    End If
                End If
                Me._mnuTbEditArray_1.Visible = False

                ' Column 18 holds the row kind. "Y" and "H" rows get the group items and "N" rows
                ' get the ledger items. An "H" row also hides both group insert items.
                If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTLDGR")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETELEDGER")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETEGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMEGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMELEDGER")).Visible = False
                    mnuInsertLedger(menu_index(mnuInsertLedger, "INSRTLEDGERABOVE")).Visible = False
                    mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Visible = True
                    mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Visible = True
                ElseIf MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTLDGR")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETELEDGER")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTGROUP")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETEGROUP")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMEGROUP")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMELEDGER")).Visible = True
                    mnuInsertLedger(menu_index(mnuInsertLedger, "INSRTLEDGERABOVE")).Visible = True
                    ' For a ledger row, the group insert items depend on the kind of its parent
                    ' row, found with GetParentRow using column 8. They are hidden when the parent
                    ' is an "H" row.
                    If MSFgTrialBal.get_TextMatrix(GetParentRow(MSFgTrialBal, MSFgTrialBal.Row, 8), 18) <> "H" Then
                        mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Visible = True
                        mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Visible = True
                    Else
                        mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Visible = False
                        mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Visible = False
                    End If
                ElseIf MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "H" Then
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTLDGR")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETELEDGER")).Visible = False
                    mnuTbEditArray(menu_index(mnuTbEditArray, "CUTGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "DELETEGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMEGROUP")).Visible = True
                    mnuTbEditArray(menu_index(mnuTbEditArray, "RENAMELEDGER")).Visible = False
                    mnuInsertLedger(menu_index(mnuInsertLedger, "INSRTLEDGERABOVE")).Visible = False
                    mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Visible = False
                    mnuInsertGroup(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Visible = False
                End If
                mnuTbEditArray(menu_index(mnuTbEditArray, "ADJENTRY")).Visible = True
                mnuTbEditArray(menu_index(mnuTbEditArray, "CUSTOMISE")).Visible = True

                mnuTbEditArray(menu_index(mnuTbEditArray, "SIGNDET")).Visible = True
                Me._mnuTbEditArray_24.Visible = True
                mnuTbEditArray(menu_index(mnuTbEditArray, "IMPRTFRMEXCEL")).Visible = True
                mnuTbEditArray(menu_index(mnuTbEditArray, "ITRLINKS")).Visible = False
                Me._mnuTbEditArray_21.Visible = False
                mnuTbEditArray(menu_index(mnuTbEditArray, "CREATEDEFAULTACCOUNTS")).Visible = False
                ' Cleared before the popup opens. If it reads 1 after the popup returns, the sign
                ' details window is opened.
                ShowSubWindow = 0

                ' When header row 4 marks the clicked column "L", the menu opens only if the row's
                ' index in column 11 passes IsNormalIndex. In that case the selection saved
                ' earlier is restored first.
                If MSFgTrialBal.get_TextMatrix(4, MSFgTrialBal.Col) = "L" Then
                    If IsNormalIndex(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11)) = True Then

                        If Not (i = j) Then
                            MSFgTrialBal.Row = i
                            MSFgTrialBal.RowSel = j
                        End If

                        mnuedit_Click_event()
                        ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnuedit, False)
                    End If
                Else
                    mnuedit_Click_event()
                    ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnuedit, False)
                End If
                If ShowSubWindow = 1 Then
                    ShowSubWindow = 0
                    mnuSignDet_Click_event()
                End If
            End If
		ElseIf eventArgs.button = VB6.MouseButtonConstants.LeftButton AndAlso MSFgTrialBal.Row >= 8 Then
			
			If eventArgs.button = VB6.MouseButtonConstants.LeftButton Then
				' A tree click in column 6 is handled only while the blank-group menu caption
				' equals InsertBlnkGrp_Cap. The result of TreeMousedownEvent is not used.
				If MSFgTrialBal.Col = 6 And mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap Then
                    If TreeMousedownEvent(MSFgTrialBal, eventArgs.x, eventArgs.y, 0) Then

                    End If
                    SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
                    ' Rows whose column 21 argument BLNKGRPLDGR is "YES" get their appearance
                    ' refreshed, and the cursor is put back on column 6.
                    If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21)) = "YES" Then
                        trailbal_appearence(MSFgTrialBal.Row, False)
                        MSFgTrialBal.Col = 6
                    End If
                ElseIf MSFgTrialBal.Col = 0 Then
                    ' A click in column 0 picks up a row for dragging. picdrag is placed just
                    ' right of picL with picT's width. ShiftRow and ShiftIndex keep the source row
                    ' for the drop on mouse up and for the paste menu items.
                    IsMouseDown = True
                    picdrag.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picL.Left) + VB6.PixelsToTwipsX(picL.Width))
                    ShiftRow = MSFgTrialBal.Row
                    ShiftIndex = MSFgTrialBal.get_TextMatrix(ShiftRow, 11)
                    picdrag.Width = picT.Width
                End If

			End If
		End If
		
		Exit Sub
ErrHandler: 

        ' Errors are logged with the handler name, and the event then ends without rethrowing.
        Call msglog(Err.Description & Space(10) & "MSFgTrialBal_MouseDown_frmTB", False, True)
	End Sub
	
	Private Sub MSFgTrialBal_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles MSFgTrialBal.MouseUpEvent
		On Error GoTo ErrHandler
		
		' Clears the drag flags and re-enables RowColChange, which returns early while
		' ExitRowColChange is True.
		IsMouseDown = False
		
		IsDragDrop = False
		
		ExitRowColChange = False
		
		Dim DestRow As Integer
		
		' A visible picdrag means a row drag is in progress. The row is dropped on the row under
		' the pointer, but only after AskMessageBeforeEdit confirms the edit against column 6.
		If picdrag.Visible = True Then
			MSFgTrialBal.Row = MSFgTrialBal.MouseRow
			
			If AskMessageBeforeEdit(MSFgTrialBal.Row, 6, "") = True Then
				PasteRowTB(False, False, False, 0, False, Nothing)
			End If
			
			picdrag.Visible = False
			
			MSFgTrialBal.SetMouseIcon("")
			SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
		End If
		
		If CopyStarted = True Then
			DestRow = MSFgTrialBal.RowSel
			' Dropping a copy drag on its own source row copies nothing.
			If Not (copyDragRow = DestRow) Then
				If UnlockWithMsg(Me, 1, False, False) Then
					Dim l_redraw As Boolean
                    ' Redraw is turned off during CopyTxt and then set back to its earlier value,
                    ' not forced to True.
                    l_redraw = MSFgTrialBal.Redraw
					MSFgTrialBal.Redraw = False
					CopyTxt(DestRow)
					MSFgTrialBal.Redraw = l_redraw
				End If
			End If
			CopyStarted = False
            ' Restores the normal selection colour and hides the copy indicators. The selection
            ' then goes back to the source cell.
            If Not (System.Drawing.ColorTranslator.ToOle(MSFgTrialBal.BackColorSel) = 16769505) Then MSFgTrialBal.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
            picST.Visible = False

            picSL.Visible = False
            picSB.Visible = False
            picSR.Visible = False
            MSFgTrialBal.ColSel = CopyDragCol
			MSFgTrialBal.RowSel = copyDragRow
			MSFgTrialBal.SetMouseIcon("")
            pictooltip.Visible = False
            lbltooltip.Visible = False
            lblgtooltip.Visible = False
		End If
		
		' Recorded so that RowColChange can tell a move into column 7 from the left, where
		' oldColNum is 6 or less.
		oldColNum = MSFgTrialBal.Col
		
		' A click landing in column 6 collapses the selection to that single cell.
		If MSFgTrialBal.Col = 6 Then
            MSFgTrialBal.RowSel = MSFgTrialBal.Row
            MSFgTrialBal.ColSel = MSFgTrialBal.Col
            CType(MSFgTrialBal, System.Windows.Forms.Control).Focus()
        End If
		
		Exit Sub
ErrHandler: 

        Call msglog(Err.Description & Space(10) & "MSFgTrialBal_MouseUp_frmTB", False, True)
	End Sub
	
	Private Sub MSFgTrialBal_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTrialBal.RowColChange
		On Error GoTo ErrHandler
		
        With Me
            ' Tooltips are hidden on every change, even when the rest of the handler is skipped.
            If lbltooltip.Visible = True Then
                pictooltip.Visible = False
                lbltooltip.Visible = False
            End If
            lblgtooltip.Visible = False
        End With

		If ExitRowColChange = True Then Exit Sub
		
		Dim l_text As String
		Dim l_len As Integer
		Dim l_blanks As Integer
		Dim l_inc, l_position As Double
        Dim l_SL_no_new As Integer
        l_SL_no_new = Val(MSFgTrialBal.get_TextMatrix(1, 10))

		l_position = MSFgTrialBal.CellTop
		
		' A value of 1 means this change came from this handler's own Row or Col assignment. The
		' flag is cleared and nothing else runs, which stops the redirect from recursing.
		If HaltRowColChange = 1 Then
			HaltRowColChange = 0
			Exit Sub
		End If
		
		cbPic.Visible = False
		PlaceComboPictureInGrid(MSFgTrialBal, MSFgTrialBal.Col, MSFgTrialBal.Row)
		l_text = Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11))

        ' Tree depth is the number of dots in the row index once RemoveEmptyIndexVal has processed
        ' it. Each level indents column 3 by three spaces: for example "1.2.3" has 2 dots, giving
        ' 6 blanks, so the marker text compared is six spaces, optionally followed by "- " or "+
        ' ".
        l_text = RemoveEmptyIndexVal(l_text, l_SL_no_new)
        l_len = Len(l_text) - Len(Replace(l_text, ".", ""))
		l_blanks = l_len * 3
        ' A zero-width column 4 means columns 5 and 7 serve as tree cells. Otherwise column 5
        ' jumps to column 8 and column 7 jumps to column 4.
        If MSFgTrialBal.get_ColWidth(4) = 0 Then

            If MSFgTrialBal.Col = 7 And oldColNum <= 6 Then
                ' Moving right into column 7 on a row whose column 3 is a bare indent, an indent
                ' with "- ", or blank skips ahead to column 8.
                If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 3) = Space(l_blanks) & "- " Or MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 3) = Space(l_blanks) Or Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 3)) = "" Then
                    oldColNum = 8
                    HaltRowColChange = 1
                    MSFgTrialBal.Col = 8
                    Exit Sub
                End If
            ElseIf MSFgTrialBal.Col = 5 Then
                ' Column 5 on a row with "+ " or a bare indent moves the cursor to the parent row
                ' in column 6. GetParentRow returns -1 when there is no parent, and the row is
                ' then kept.
                If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 3) = Space(l_blanks) & "+ " Or MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 3) = Space(l_blanks) Then
                    HaltRowColChange = 1
                    l_inc = GetParentRow(MSFgTrialBal, MSFgTrialBal.Row, 8)
                    If l_inc <> -1 Then MSFgTrialBal.Row = l_inc
                    MSFgTrialBal.Col = 6
                End If
            End If

            ' And binds tighter than Or, so this reads (Col 7 entered from column 6 or lower) or
            ' Col 5. The tree event runs only while the blank-group caption matches.
            If MSFgTrialBal.Col = 7 And oldColNum <= 6 Or MSFgTrialBal.Col = 5 Then
                If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap Then
                    Call TreeRowColChangeEvent(MSFgTrialBal, 0, "")
                End If
            End If
            ' After the tree handling, the cursor never rests on column 5 or 7. It is always moved
            ' to column 6.
            If MSFgTrialBal.Col = 5 Or MSFgTrialBal.Col = 7 Then
                HaltRowColChange = 1
                MSFgTrialBal.Col = 6
                oldColNum = 6
            End If
        Else
            If MSFgTrialBal.Col = 5 Then
                HaltRowColChange = 1
                MSFgTrialBal.Col = 8
            ElseIf MSFgTrialBal.Col = 7 Then
                HaltRowColChange = 1
                MSFgTrialBal.Col = 4
            End If

        End If
		' Repositions the border pictures around the new current cell.
		SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
		Exit Sub
ErrHandler: 
		
        Call msglog(Err.Description & Space(10) & "MSFgTrialBal_RowColChange", False, True)
    End Sub

End Class
