' Handles the save command and the events of two grids, msfg1 and msfg_fbt, on this form. Each
' grid event handler passes its own grid to a common routine and, on error, logs the message
' together with the handler's name through msglog. Saving first recalculates the current row of
' msfg1 and copies msfg1 into the frmmain array grid picked by frmArrayIndex. It then saves and
' rebuilds the MDI caption from the file name and frmmain fields. Row and column changes go
' through common_rwclchng_and_scroll, which narrows rows or columns so the current cell stays in
' view, and stores the grid position in lfcoltoprow for the next change.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Redraw is turned off while formulas run and the grid is copied, then restored to its earlier
    ''' value, so the grid does not repaint cell by cell.
    ''' </summary>
    Public Sub mnusave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusave.Click

        On Error GoTo ErrHandler
        Call makeinvisible()
        Dim a4 As Boolean
        With msfg1
            a4 = .Redraw
            .Redraw = False
            Call processformula(msfg1, rowsel)
            dataentered = True
            ' Column 17 of the main grid's selected row gets "+" and this form's index only when
            ' it has no "+" yet, so saving again does not append a second time. Str puts a leading
            ' space before a positive number, so index 3 gives "+ 3".
            If InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 17), "+") <= 0 Then
                frmmain.msfg1.TextMatrix(rowselmain, 17) = frmmain.msfg1.TextMatrix(rowselmain, 17) & "+" & Str(frmArrayIndex)
            End If
            ' The array-grid copy is made before process_save is called, so the save step runs
            ' after this form's edits are copied.
            Call SalGrid_to_ArrayGrid(msfg1, frmmain.MSFGsw(frmArrayIndex))
            msfg1.Redraw = a4
        End With
        Call process_save(frmmain.CommonDialog1Save, frmmain.msfg1, False)
        ' The caption is rebuilt only when a file name is set. The branch order matters: WTX and
        ' 92E are tested before the GST flag.
        If Trim(curfile) <> "" Then
            If special_sw_name = "WTX" Then
                Dim a2 As String
                ' Takes the text after the last backslash. For example, "D:\work\abc.fbt" gives
                ' "abc.fbt". With no backslash, InStrRev returns 0 and the whole name is kept.
                a2 = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1)
                With MDIItax
                    .Text = a2 & " - Wealth Tax - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End With
            ElseIf special_sw_name = "92E" Then 'Form 3CEB
                Dim a2 As String
                a2 = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1)
                With MDIItax
                    .Text = a2 & " - Form 3CEB - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End With
            ElseIf GST_Software = 1 Then
                Dim a2 As String
                a2 = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1)
                With MDIItax
                    ' The GST caption shows F.Y. instead of A.Y. and leaves out lblchangestatus.
                    .Text = a2 & " - GST - " & Space(10) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End With

            Else
                Dim a2 As String
                a2 = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1)
                With MDIItax
                    .Text = a2 & " - FBT - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End With
            End If
            Call ChangeMDIcaption()
        End If

        Exit Sub
ErrHandler:
        ' If an error left Redraw off, the saved state is put back. a4 is still False when the
        ' error came before Redraw was read.
        If msfg1.Redraw = False Then msfg1.Redraw = a4
        Call msglog(Err.Description & Space(10) & "mnusave_Click", False, True)
    End Sub
    Private Sub msfg_fbt_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.DblClick
        On Error GoTo ErrHandler
        Call grid_DblClick_event(msfg_fbt)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg_fbt_DblClick", False, True)
    End Sub
    Private Sub msfg1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.DblClick
        On Error GoTo ErrHandler
        Call grid_DblClick_event(msfg1)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_DblClick_EH", False, True)
    End Sub
    ''' <summary>
    ''' Column 10 of the current row holds a code string. A "C" in it, in any case, renames the
    ''' field and recalculates that row's formulas. Without a "C", only GST mode acts, and only
    ''' after UnlockWithMsg succeeds.
    ''' </summary>
    Private Sub grid_DblClick_event(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        If InStr(1, UCase(msfg.TextMatrix(msfg.Row, 10)), "C") > 0 Then
            Call changefieldname(msfg, msfg.Row, msfg.Col)
            Dim a4 As Boolean
            With msfg
                a4 = .Redraw
                .Redraw = False
                Call processformula(msfg, msfg.Row)
                .Redraw = a4
            End With
        Else
            If GST_Software = 1 Then
                If Not (UnlockWithMsg(Me, 1)) Then
                    Exit Sub
                End If
                If Lstfbt.Visible = False Then
                    ' The pick list opens only while Lstfbt is hidden and the row's code marks
                    ' this column with "P". txtinput is placed over the cell only when
                    ' checkwhetherinputposition returns this same column.
                    If ThisColHasControl(msfg.TextMatrix(msfg.Row, 10), "P", msfg.Col) Then
                        If checkwhetherinputposition(msfg, msfg.Row, msfg.Col) = msfg.Col Then
                            Call placetxtinput(msfg, txtinput, msfg.Row, msfg.Col)
                        End If
                        Call selectfromlist(msfg, , lstsalaryitems, rssublist, msfg.Row, msfg.Col)
                        Call displaylistbox_common(msfg, lstsalaryitems, txtinput, pictooltip, 1)
                        With lstsalaryitems
                            .BringToFront()
                            If .Visible = True Then .Focus()
                        End With
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "grid_DblClick_event", False, True)
    End Sub
    Private Sub msfg1_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.EnterCell
        On Error GoTo ErrHandler
        Call grid_entercell_event(msfg1)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_EnterCell", False, True)
    End Sub
    Private Sub msfg_fbt_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.EnterCell
        On Error GoTo ErrHandler
        Call grid_entercell_event(msfg_fbt)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg_fbt_EnterCell", False, True)
    End Sub

    Public Sub msfg1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg1.KeyDownEvent
        On Error GoTo ErrHandler
        ' Keys are ignored while the form is hidden. The msfg_fbt handler below has no such check.
        If Me.Visible = False Then Exit Sub

        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If
        Call Me.FormKeyDownEvent(eventArgs.keyCode, eventArgs.Shift)
        ' keyCode is checked again after FormKeyDownEvent. A value of 0 at this point stops the
        ' grid's own key handling.
        If eventArgs.keyCode = 0 Then Exit Sub
        Call grid_keydown_event(eventArgs.keyCode, eventArgs.Shift, Me, msfg1, txtinput)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_KeyDown", False, True)
    End Sub

    Private Sub msfg_fbt_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg_fbt.KeyDownEvent
        On Error GoTo ErrHandler

        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If
        Call Me.FormKeyDownEvent(eventArgs.keyCode, eventArgs.Shift)
        If eventArgs.keyCode = 0 Then Exit Sub
        Call grid_keydown_event(eventArgs.keyCode, eventArgs.Shift, Me, msfg_fbt, txtinput)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg_fbt_KeyDown", False, True)
    End Sub
    Private Sub msfg1_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg1.MouseMoveEvent
        On Error GoTo ErrHandler
        ' Uses the sender's MousePosition, read late-bound, instead of the event's x and y as the
        ' mouse-up handlers do.
        Call grid_mousemove_event(Me, msfg1, lblgtooltip, eventArgs.button, eventArgs.Shift, Val(eventSender.MousePosition.X), Val(eventSender.MousePosition.y), True, True)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_MouseMove", False, True)
    End Sub
    Private Sub msfg1_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfg1.MouseUpEvent
        On Error GoTo ErrHandler
        Call grid_mouseup_event(msfg1, eventArgs.button, eventArgs.Shift, eventArgs.x, eventArgs.y, 4)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_MouseUp", False, True)
    End Sub
    Private Sub msfg_fbt_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfg_fbt.MouseUpEvent
        On Error GoTo ErrHandler
        Call grid_mouseup_event(msfg_fbt, eventArgs.button, eventArgs.Shift, eventArgs.x, eventArgs.y, 4)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg_fbt_MouseUp", False, True)
    End Sub

    Public Sub msfg_fbt_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.RowColChange
        On Error GoTo ErrHandler
        ' For msfg_fbt, the flag skips all row/column handling.
        If no_rwcl_chg = 1 Then Exit Sub
        Call grid_rowcolchange_event(msfg_fbt)
        Call common_rwclchng_and_scroll(msfg_fbt)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg_fbt_RowColChange", False, True)
    End Sub
    Private Sub msfg1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.RowColChange
        On Error GoTo ErrHandler
        ' For msfg1, grid_rowcolchange_event runs before the flag check, so the flag skips only
        ' the scroll step.
        Call grid_rowcolchange_event(msfg1)
        If no_rwcl_chg = 1 Then Exit Sub

        Call common_rwclchng_and_scroll(msfg1)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_RowColChange", False, True)
    End Sub
    ''' <summary>
    ''' Shrinks rows or columns after the frozen ones, then calls expandshrinkedcolumns, so the
    ''' current cell fits in view. lfcoltoprow from the previous call tells whether the move was
    ''' along a column or along a row.
    ''' </summary>
    Private Sub common_rwclchng_and_scroll(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim xht As Integer
        Dim i As Integer
        Dim byc As Integer
        Dim byr As Integer
        ' Cell (0, 19) holds a marker such as "\3\5". The number after the first character up to
        ' the next backslash becomes byc (here 3). The number after the last backslash, less one
        ' when positive, becomes byr (here 4). A missing or non-numeric part defaults to 1.
        If InStr(1, msfg.TextMatrix(0, 19), "\") > 0 Then
            If IsNumeric(Mid(msfg.TextMatrix(0, 19), 2, InStr(2, msfg.TextMatrix(0, 19), "\") - 2)) Then
                byc = CShort(Mid(msfg.TextMatrix(0, 19), 2, InStr(2, msfg.TextMatrix(0, 19), "\") - 2))
            Else
                byc = 1
            End If
            If IsNumeric(Mid(msfg.TextMatrix(0, 19), InStrRev(msfg.TextMatrix(0, 19), "\") + 1)) Then
                byr = CShort(Mid(msfg.TextMatrix(0, 19), InStrRev(msfg.TextMatrix(0, 19), "\") + 1))
                If byr > 0 Then
                    byr -= 1
                End If
            Else
                byr = 1
            End If
        Else
            byc = 1
            byr = 1
        End If

        ' With more than 75 rows or in GST mode, row-direction shrinking is turned off: "R"
        ' becomes "" and "B" becomes "W".
        If msfg.Rows > 75 Or GST_Software = 1 Then
            If scrolltype = "R" Then
                scrolltype = ""
            ElseIf scrolltype = "B" Then
                scrolltype = "W"
            End If
        End If
        If GST_Software <> 1 Then
            ' lfcoltoprow has the form "LeftCol!TopRow^Row~Col". For "1!1^5~3", the text after "~"
            ' is "3", the previous column. That value is compared with the current column under
            ' the "EQUAL" condition, and this branch also needs row scrolling ("R" or "B").
            If (check_condition_cdbl(msfg.Col, Mid(lfcoltoprow, InStr(lfcoltoprow, "~") + 1), "EQUAL")) AndAlso (scrolltype = "R" Or scrolltype = "B") Then
                xht = sumheight(msfg, msfg.Row)

                ' Heights are in twips, with a 400-twip margin. The overflow is removed by setting
                ' rows after byr to 45 twips, skipping hidden rows. For example, with an overflow
                ' of 500 and rows of 300, the first row leaves 245 and the second leaves -10, so
                ' the loop stops.
                If xht > PixelsToTwipsY(msfg.Height) - 400 Then
                    xht -= PixelsToTwipsY(msfg.Height) - 400
                    i = byr + 1
                    While xht > 0
                        If msfg.RowHeight(i) <> 0 Then
                            xht = xht + 45 - msfg.RowHeight(i)
                            msfg.RowHeight(i) = 45
                        End If
                        i = i + 1
                    End While
                End If
                Call expandshrinkedcolumns(msfg, msfg.Row, msfg.Col)
            ElseIf check_condition_cdbl(msfg.Row, Mid(lfcoltoprow, InStr(lfcoltoprow, "^") + 1, InStr(lfcoltoprow, "~") - InStr(lfcoltoprow, "^") - 1), "EQUAL") And (scrolltype = "W" Or scrolltype = "B") Then
                xht = sumheight(msfg, msfg.Col, True)

                If xht > PixelsToTwipsX(msfg.Width) - 100 Then
                    xht -= PixelsToTwipsX(msfg.Width) - 100
                    i = byc + 1
                    While xht > 0
                        ' Only columns with a positive width are shrunk, so columns of zero width
                        ' stay as they are.
                        If msfg.ColWidth(i) > 0 Then
                            xht = xht + 45 - msfg.ColWidth(i)
                            msfg.ColWidth(i) = 45
                        End If
                        i = i + 1
                    End While
                End If
                Call expandshrinkedcolumns(msfg, msfg.Row, msfg.Col)
            End If
        Else
            ' In GST mode there is no shrinking. Only expandshrinkedcolumns runs, under the same
            ' direction tests.
            If (check_condition_cdbl(msfg.Col, Mid(lfcoltoprow, InStr(lfcoltoprow, "~") + 1), "EQUAL")) And (scrolltype = "R" Or scrolltype = "B") Then
                Call expandshrinkedcolumns(msfg, msfg.Row, msfg.Col)
            ElseIf check_condition_cdbl(msfg.Row, Mid(lfcoltoprow, InStr(lfcoltoprow, "^") + 1, InStr(lfcoltoprow, "~") - InStr(lfcoltoprow, "^") - 1), "EQUAL") And (scrolltype = "W" Or scrolltype = "B") Then
                Call expandshrinkedcolumns(msfg, msfg.Row, msfg.Col)
            End If
        End If
        ' The position is stored here for the next call to compare against. It is skipped when an
        ' error jumps to the handler.
        lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow & "^" & msfg.Row & "~" & msfg.Col
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "common_rwclchng_and_scroll", False, True)
    End Sub
    ''' <summary>
    ''' Adds the heights of rows 0 through uptorow inclusive, or column widths when colflag is True.
    ''' The result starts at 0. For example, three rows of 240 up to row 2 give 720. On an error,
    ''' the sum reached so far is returned after logging.
    ''' </summary>
    Private Function sumheight(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        On Error GoTo ErrHandler
        Dim i As Integer
        If colflag = False Then
            For i = 0 To uptorow
                sumheight = sumheight + msfg.RowHeight(i)

            Next i
        Else
            For i = 0 To uptorow
                sumheight = sumheight + msfg.ColWidth(i)

            Next i
        End If

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "sumheight", False, True)
    End Function

End Class
