' Handles the keyboard, mouse and cell-change events of the msfg1 grid and the right-click cut,
' copy and delete items. The key handler first runs the form-wide key routine and then, unless the
' key code comes back as 0, sends Enter, function keys, Delete, the context-menu key and Ctrl
' shortcuts to input-box placement, list popups or the row clipboard routines. Cell changes set
' the selection text colour and, on request, shrink rows or columns so the current cell stays in
' view. That resizing compares each position with the previous one, which lfcoltoprow carries
' between calls, and it is gated by scrolltype.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    Public WithEvents mnurccut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurccopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurcpaste As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Position snapshot written at the end of every row/column change as "LeftCol!TopRow^Row~Col".
    ''' For example, LeftCol 1, TopRow 3, Row 5, Col 2 gives "1!3^5~2". The next change reads the
    ''' row between "^" and "~" and the column after "~".
    ''' </summary>
    Dim lfcoltoprow As String
    ''' <summary>
    ''' Checked for "R", "W" or "B" before any resizing. On grids with more than 75 rows, "R" is
    ''' cleared and "B" becomes "W", so only column shrinking can still happen.
    ''' </summary>
    Dim scrolltype As String
    ''' <summary>
    ''' Reset on every grid key-down and set only after Delete has emptied an input cell through
    ''' simulated keystrokes.
    ''' </summary>
    Dim delete_button_pressed As Boolean


    Private Sub msfg1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg1.KeyDownEvent
        Dim pos As Integer
        Dim lastpos As String

        Dim row As Integer
        Dim col As Integer

        On Error GoTo sonu
        delete_button_pressed = False


        If lblgtooltip.Visible Then lblgtooltip.Visible = False


        ' The form-level routine runs first; a key code of 0 afterwards means the key needs no
        ' grid handling.
        Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)

        If eventArgs.keyCode = 0 Then Exit Sub

        row = msfg1.Row
        col = msfg1.Col

        ' Shift value 1 is Shift alone: Shift+Enter moves to the previous input cell and a plain
        ' Enter moves to the next one.
        If eventArgs.shift = 1 And eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            previousinputbox(msfg1, txtinput, row, col)
            Exit Sub
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            nextinputbox(msfg1, txtinput, row, col, False, False, False)
            Exit Sub
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F3 And eventArgs.shift = 0 Then

            ' F3 opens the sub-list and may append a row, unless the validity result starts with
            ' "L" or "W" and this column has a "P" control.
            lastpos = checkfordatavalidity(Trim(msfg1.get_TextMatrix(msfg1.Row, 11)), Trim(msfg1.get_TextMatrix(msfg1.Row, 15)), msfg1.Col)
            If Not ((Mid(Trim(lastpos), 1, 1) = "L" Or Mid(Trim(lastpos), 1, 1) = "W") And ThisColHasControl(msfg1.get_TextMatrix(msfg1.Row, 10), "P", msfg1.Col, "", False)) Then
                Call Add_items_to_List(Me.msfg1, rssublist, msfg1.Row, msfg1.Col, Nothing)
                Call checkforaddrow(msfg1, 0)
            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
            ' Column 11 lists the editable columns. This is a substring test, so column 1 also
            ' matches text such as "10,12".
            If InStr(1, Trim(msfg1.get_TextMatrix(row, 11)), CStr(col)) > 0 Then
                pos = checkwhetherinputposition(msfg1, row, col)

                If pos = col Then
                    Call placetxtinput(msfg1, txtinput, row, col)
                    ' F2 places the input box and then replays F4 through the input box's own key
                    ' handler.
                    txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4))
                    Exit Sub
                End If

            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F4 Then

            If InStr(1, Trim(msfg1.get_TextMatrix(row, 11)), CStr(col)) > 0 Then
                pos = checkwhetherinputexists(msfg1, row, col)

                If pos = col Then
                    Call placetxtinput(msfg1, txtinput, row, col)
                    txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(eventArgs.keyCode Or System.Windows.Forms.Keys.None))
                    Exit Sub
                End If

            End If

        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then

            If InStr(1, Trim(msfg1.get_TextMatrix(row, 11)), CStr(col)) > 0 Then
                pos = checkwhetherinputexists(msfg1, row, col)
                Dim proceed As Boolean
                proceed = True
                ' Clearing a non-empty cell first needs UnlockWithMsg to succeed; an empty cell
                ' skips the prompt.
                If pos = col And msfg1.Text <> "" Then
                    proceed = UnlockWithMsg(Me, 2, False, False)
                End If
                If pos = col And proceed Then
                    'Permit input in this field
                    Call placetxtinput(msfg1, txtinput, row, col)
                    txtinput.Focus()
                    txtinput.SelectionLength = 0
                    If msfg1.Text <> "" Then
                        traverseflag = False
                        changeflag = True
                        ' Shift+Home selects from the caret back to the start, and Backspace then
                        ' removes that text. The two flags mark the cell as edited rather than
                        ' just traversed.
                        SendKeysNew("+{HOME}", False)

                        SendKeysNew("{BS}", False)
                        delete_button_pressed = True
                        Exit Sub
                    End If
                End If
            End If

        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Apps Then
            ' The context-menu key acts as a right-click 10 units inside the cell's top-left
            ' corner. If the mouse handler sets cancel to 0, makeinvisible is skipped.
            Dim cancel As Integer = -1
            msfg1_MouseDownEvent(msfg1, New AxwingridCAERPV1.__wingrid_MouseDownEvent(CShort(VB6.MouseButtonConstants.RightButton), cancel, (msfg1.CellLeft + 10), (msfg1.CellTop + 10)))
            If cancel = 0 Then Exit Sub

        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.C Then
            ' Ctrl+C works only in column 0 of a row whose column 9 is "0". It copies when the
            ' next row has the same column 14 key or the next row's column 9 is also "0", because
            ' Not (x <> "0") is the same as x = "0".
            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    If msfg1.get_TextMatrix(msfg1.Row, 14) = msfg1.get_TextMatrix(msfg1.Row + 1, 14) Or Not (msfg1.get_TextMatrix(msfg1.Row + 1, 9) <> "0") Then
                        Call mnurccopy_Click(mnurccopy, New System.EventArgs())

                    End If
                End If
            End If
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.V Then

            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then

                    ' Paste needs buffered text and a row whose column 14 key matches the key
                    ' saved in pastecheck.
                    If Trim(pastecheck) = Trim(msfg1.get_TextMatrix(msfg1.Row, 14)) And pastestr <> "" Then
                        Call mnurcpaste_Click(mnurcpaste, New System.EventArgs())
                    End If
                End If
            End If
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.X Then
            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    ' Cut is stricter than copy: the next row must share the column 14 key and
                    ' also have "0" in column 9.
                    If msfg1.get_TextMatrix(msfg1.Row, 14) = msfg1.get_TextMatrix(msfg1.Row + 1, 14) And msfg1.get_TextMatrix(msfg1.Row + 1, 9) = "0" Then
                        Call mnurccut_Click(mnurccut, New System.EventArgs())
                    End If
                End If
            End If
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.F Then
            Call FrmFind.fndshow(FrmFind, msfg1, 1, "")
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.K And eventArgs.shift = 2 Then
            Call OpenLinkOrPath(msfg1, 0, Me)

        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F12 And eventArgs.shift = 0 Then

            ' F12 does nothing while an import, export or multi-cell process counter is positive;
            ' otherwise it stops at the compulsory-cell check when that check returns True.
            If importall > 0 OrElse ExportDataToTDS > 0 OrElse Mult_cell_Auto_proc > 0 Then
                Exit Sub
            End If


            If compulsory_NBL_cells_notfilled(msfg1, txtinput, lstsalaryitems, rssublist, True) Then Exit Sub
        End If
        ' Reached by keys that fall through without an early exit.
        makeinvisible()
        Exit Sub
' Errors are only logged with the handler's name, and the event ends quietly.
sonu:
        Call msglog(Err.Description & Space(10) & "MSFG1_KeyDown", False, True)
    End Sub

    Private Sub msfg1_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg1.MouseMoveEvent
        Dim cancel, linkpress As Boolean
        On Error GoTo sonu
        Dim x, y As Single

        ' Column 27 markers are tried in order: "$%NI$%", then "$%WI$%", then the arrow cursor for
        ' column-0 group rows, then "$%HLP$%". Once a step sets cancel, the later steps are
        ' skipped. Coordinates are the screen mouse position minus the form's Left and Top.
        If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%NI$%", CompareMethod.Text) > 0 Then
            set_handcursor_forcell(msfg1, cancel, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top, "NI", linkpress)
        End If
        If cancel = False Then
            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%WI$%", CompareMethod.Text) > 0 Then
                set_handcursor_forcell(msfg1, cancel, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top, "WI", linkpress)
            End If
        End If


        If cancel = False Then
            If msfg1.MouseCol = 0 Then
                If msfg1.get_TextMatrix(msfg1.MouseRow, 9) = "0" Then
                    msfg1.SetMouseIcon((curdir1 & "\Icons\Arrow.cur"))
                    cancel = True
                End If
            End If
        End If

        If cancel = False Then
            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%HLP$%", CompareMethod.Text) > 0 Then
                set_handcursor_forcell_for_help(msfg1, cancel, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top, "HLP", linkpress)
            End If
        End If
        ' No tooltip is shown when a link routine has reported a press.
        If linkpress = False Then
            If CanshowTooltip(CInt(Val(eventSender.MousePosition.X)), CInt(Val(eventSender.MousePosition.y)), Me.msfg1, Me) Then
                Call showtooltip_new(Me.lblgtooltip, Me.msfg1, "", Me.msfg1.MouseRow, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
            Else
                Me.lblgtooltip.Visible = False
            End If
        End If


        ' When no step claimed the cursor, the custom icon is cleared.
        If cancel = False Then msfg1.SetMouseIcon("")


        Exit Sub
sonu:
        Call msglog(Err.Description & Space(10) & "MSFG1_MouseMove", False, True)
    End Sub


    Private Sub msfg1_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfg1.MouseUpEvent
        On Error GoTo sonu
        ' Appends a ">dj" trace marker to proc_stack before the shared mouse-up routine runs.
        proc_stack = proc_stack & ">dj"
        grid_mouseup_event(msfg1, eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, 2)
        Exit Sub
sonu:
        Call msglog(Err.Description & Space(10) & "MSFG1_MouseUp", False, True)

    End Sub

    Private Sub msfg1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.RowColChange

        Dim i As Integer
        Dim ilTotalHeight As Integer
        Dim srn_from_u, srn_to_u, cell_text As String
        Dim u_row As Integer
        Dim u_col As Integer
        Dim l_row As Byte

        On Error GoTo sonu
        ' Setting no_rwcl_chg to 1 suppresses all of this handling, including the update of
        ' lfcoltoprow.
        If no_rwcl_chg = 1 Then Exit Sub
        If Not (msfg1.Row = 0 And msfg1.Col = 0) Then

            cell_text = msfg1.get_TextMatrix(msfg1.Row, 23)

            ' Rows whose column 23 is "-", "LIST" or blank, and columns 0 and 1, get selection
            ' text with the OLE colour value 225.
            If Trim(cell_text) = "-" Or Trim(cell_text) = "" Or Trim(cell_text) = "LIST" Or (msfg1.Col = 0 Or msfg1.Col = 1) Then
                If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then
                    msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
                End If
            Else
                srn_from_u = Trim(msfg1.get_TextMatrix(msfg1.Row, 12))
                ' Column 12 is a comma list, and its last entry is compared with the current
                ' column; "3,5,7" yields 7. On a match, the text colour equals the background,
                ' which hides the selected text.
                If msfg1.Col = Val(Trim(Mid(srn_from_u, InStrRev(srn_from_u, ",") + 1))) Then

                    If (msfg1.ForeColorSel.Equals(msfg1.BackColorSel)) = False Then

                        msfg1.ForeColorSel = msfg1.BackColorSel

                    End If
                Else
                    If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then
                        msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
                    End If

                End If
            End If
        Else
            If (msfg1.ForeColorSel.Equals(msfg1.BackColorSel)) = False Then
                msfg1.ForeColorSel = msfg1.BackColorSel
            End If

        End If

        ' l_row is never assigned, so it is 0 and column 19 of row 0 is read. For "\4\10", the
        ' first number gives u_col 4 and the last gives 10, which is stored as u_row 9. A
        ' non-numeric part, or text with no backslash, gives 1.
        srn_to_u = msfg1.get_TextMatrix(l_row, 19)
        If InStr(1, srn_to_u, "\", CompareMethod.Binary) > 0 Then
            If IsNumeric(Mid(srn_to_u, 2, InStr(2, srn_to_u, "\", CompareMethod.Binary) - 2)) Then
                u_col = CShort(Mid(srn_to_u, 2, InStr(2, srn_to_u, "\", CompareMethod.Binary) - 2))
            Else
                u_col = 1
            End If

            If IsNumeric(Mid(srn_to_u, InStrRev(srn_to_u, "\") + 1)) Then
                u_row = CShort(Mid(srn_to_u, InStrRev(srn_to_u, "\") + 1))
                If u_row > 0 Then u_row = u_row - 1
            Else
                u_row = 1
            End If



        Else
            u_col = 1 : u_row = 1
        End If


        If msfg1.Rows > 75 Then
            If scrolltype = "R" Then
                scrolltype = ""
            ElseIf scrolltype = "B" Then
                scrolltype = "W"
            End If
        End If

        ' If the column is the same as in the previous snapshot, rows from u_row+1 are shrunk to
        ' 45 twips until the summed heights fit within the grid height minus 400. For example, an
        ' excess of 600 with 240-twip rows drops by 195 per row: 405, 210, 15, then -180, so four
        ' rows shrink. Zero-height rows are skipped.
        If check_condition_cdbl(msfg1.Col, Mid(lfcoltoprow, InStr(lfcoltoprow, "~") + 1), "EQUAL") = True And (scrolltype = "R" Or scrolltype = "B") Then
            ilTotalHeight = sumheight(msfg1.Row)
            If ilTotalHeight > VB6.PixelsToTwipsY(msfg1.Height) - 400 Then
                ilTotalHeight = CInt(ilTotalHeight - (VB6.PixelsToTwipsY(msfg1.Height) - 400))
                i = u_row + 1
                Do Until ilTotalHeight <= 0
                    ' tprow ends one above the last row shrunk.
                    If msfg1.get_RowHeight(i) <> 0 Then ilTotalHeight = ilTotalHeight + 45 - msfg1.get_RowHeight(i) : tprow = i - 1 : msfg1.set_RowHeight(i, 45)
                    i = i + 1
                Loop
            End If
            Call expandshrinkedcolumns(msfg1, msfg1.Row, msfg1.Col)

        ElseIf check_condition_cdbl(msfg1.Row, Mid(lfcoltoprow, InStr(lfcoltoprow, "^") + 1, InStr(lfcoltoprow, "~") - InStr(lfcoltoprow, "^") - 1), "EQUAL") = True And (scrolltype = "W" Or scrolltype = "B") Then
            ilTotalHeight = sumheight(msfg1.Col, True)
            If ilTotalHeight > VB6.PixelsToTwipsX(msfg1.Width) - 100 Then
                ilTotalHeight = CInt(ilTotalHeight - (VB6.PixelsToTwipsX(msfg1.Width) - 100))
                i = u_col + 1
                Do Until ilTotalHeight <= 0
                    If msfg1.get_ColWidth(i) > 0 Then ilTotalHeight = ilTotalHeight + 45 - msfg1.get_ColWidth(i) : msfg1.set_ColWidth(i, 45)
                    i = i + 1
                Loop

            End If

            Call expandshrinkedcolumns(msfg1, msfg1.Row, msfg1.Col)

        End If
        lfcoltoprow = msfg1.LeftCol & "!" & msfg1.TopRow & "^" & msfg1.Row & "~" & msfg1.Col


        Exit Sub
sonu:
        Call msglog(Err.Description & Space(10) & "MSFG1_RowColChange", False, True)
    End Sub


    ''' <summary>
    ''' Sums heights, or widths when colflag is True, from index 0 up to and including uptorow. On
    ''' an error it logs and returns 0, because the result is assigned only after the loop.
    ''' </summary>
    Private Function sumheight(ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        Dim thisRow, TotHght As Integer

        On Error GoTo sonu

        If colflag = False Then
            For thisRow = 0 To uptorow
                TotHght = TotHght + msfg1.get_RowHeight(thisRow)
            Next
            sumheight = TotHght
        Else
            For thisRow = 0 To uptorow
                TotHght = TotHght + msfg1.get_ColWidth(thisRow)
            Next
            sumheight = TotHght
        End If

        Exit Function
sonu:
        Call msglog(Err.Description & Space(10) & "sumheight", False, True)
    End Function
    Public Sub mnurccopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccopy.Click
        On Error GoTo sonu
        ' Copies the current row through the shared routine in "SUB" mode.
        Call rightclick_copy_row(msfg1, "SUB", 0, False)
        Exit Sub
sonu:
        Call msglog(Err.Description & Space(10) & "mnurccopy_Click", False, True)


    End Sub
    Public Sub mnurccut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccut.Click
        On Error GoTo sonu

        Call rightclick_cut_row(msfg1, "SUB")
        Exit Sub

sonu:
        Call msglog(Err.Description & Space(10) & "mnurccut_Click", False, True)
    End Sub
    ''' <summary>
    ''' Deletes the row through the shared routine, then re-enables saving on billing forms
    ''' (IsBilling = 1).
    ''' </summary>
    Public Sub mnurcdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcdelete.Click
        On Error GoTo sonu
        Call rightclick_delete_row(msfg1, "SUB")
        If IsBilling = 1 Then cmdsave.Enabled = True
        Exit Sub
sonu:
        Call msglog(Err.Description & Space(10) & "mnurcdelete_Click", False, True)
    End Sub

End Class
