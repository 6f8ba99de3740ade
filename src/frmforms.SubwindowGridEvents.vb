' Closes the child grid msfg_fbt, which edits detail rows behind one cell of a main grid, and
' routes that grid's events. backtosubwindow validates the child grid and copies its rows into the
' main grid as hidden rows. When nothing was entered, it calls common_del_child instead, which
' drops the child rows and blanks the parent cell. Both then re-enable the main controls, reopen
' rssublist if strOpenSublist is pending, and recalculate formulas. Both rely on the filemodule
' fields rowselsub/colselsub (the parent cell) and rowsel/colsel (the active cell). The event
' handlers pass work to shared grid routines, and grid_Scroll_event turns scrolling into column
' and row narrowing.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the child grid has been closed, either by deleting it or by merging it. It
    ''' returns False when subtomainisok fails, when the user declines the subwindowtomain message
    ''' with importall at 0, or on error. When bFromErr_reValid is set, the Toolbar3 first-button
    ''' click for error views 1 and 16 is skipped.
    ''' </summary>
    Private Function backtosubwindow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef bFromErr_reValid As Boolean = False) As Boolean
        ' j first holds the saved Redraw state and later holds the index of each row appended to
        ' msfg1; k and l hold the column counts of the main grid and the child grid.
        Dim I, j, k, l, m As Integer
        Dim lstmaininpnew As Boolean
        Dim filldesc As String
        Dim rowsel_old As Integer
10:     On Error GoTo ErrHandler
110:    pictooltip.Visible = False
120:    lbltooltip.Visible = False
130:    AddToLast100EventsGrid("B2SW~" & filemodule.xml_err_view)
140:    rowsel_old = filemodule.rowsel
150:    If filemodule.rowsel < msfg_fbt.Rows Then
            ' rowsel can be at or beyond the last row, so the Row property is only set when rowsel
            ' is in range.
            msfg_fbt.Row = filemodule.rowsel
        End If
160:    If lstsalaryitems.Visible Then
            ' Records whether the salary list was open before it is hidden, so subtomainisok can
            ' tell that the input came from that list.
            lstmaininpnew = True
        Else
            lstmaininpnew = False
        End If
170:    lstsalaryitems.Visible = False
180:    If txtinput.Visible Then
190:        filemodule.dontgolostfocus = False
200:        txtinput_Leave(txtinput, New System.EventArgs())
210:    End If
220:    filemodule.rowsel = 0
230:    j = msfg_fbt.Redraw
240:    msfg_fbt.Redraw = False
250:    Pic_Note.Tag = ""
        ' Recalculates with rowsel forced to 0 and painting suspended; the caller's selection is
        ' put back from rowsel_old right after this call.
        processformula(msfg_fbt, filemodule.rowsel, False, False, False, False, False, False, "", 0)
260:    msfg_fbt.Redraw = j
270:    filemodule.rowsel = rowsel_old
280:    If filemodule.rowsel < msfg_fbt.Rows Then
            ' Uses the same range guard as before, because formula processing may have changed the
            ' row count.
            msfg_fbt.Row = filemodule.rowsel
        End If
290:    lbl_Note.Visible = False
300:    Pic_Note.Visible = False
310:    If Trim(lbl_Note.Tag) <> "" Then
320:        msfg_fbt.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg_fbt.Height) + Val(lbl_Note.Tag))
330:        lbl_Note.Tag = ""
340:    End If
350:    If Not filemodule.dataenteredinchildgrid Then
360:        If InStr(1, Trim(msfg_fbt.TextMatrix(0, 27)), "$%DS$%") = 0 Then
370:            common_del_child(MSFGform1(filemodule.gridid))
380:            backtosubwindow = True
390:            If Not bFromErr_reValid Then
400:                If filemodule.xml_err_view = 1 Or filemodule.xml_err_view = 16 Then
410:                    If InStr(1, filemodule.ErrWindowNme, "|") > 0 Then
420:                        Call Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
430:                    End If
440:                End If
450:            End If
460:            Exit Function
470:        End If
480:    Else
490:        filemodule.dataentered = True
500:    End If
510:    If filemodule.ay_First_part >= 2020 Then
            ' For years from 2024 with importall 6 or 7, the imported-row marking is left alone.
            ' Otherwise rows are marked "E" if the sub-table was edited, and that flag is cleared,
            ' or "O" if it was not.
            If filemodule.ay_First_part >= 2024 And (filemodule.importall = 6 Or filemodule.importall = 7) Then
            Else
520:            If filemodule.is_subtable_edited = 1 Then
530:                subwindow_change_imported_char(msfg_fbt, "E")
540:                filemodule.is_subtable_edited = 0
550:            Else
560:                subwindow_change_imported_char(msfg_fbt, "O")
570:            End If
            End If
580:    End If
590:    If Not subtomainisok(msfg_fbt, txtinput, Me, lstmaininpnew) Then
            ' Leaves the child grid open and the return value at its default False, so the user
            ' stays in the sub-window.
            Exit Function
        End If
600:    makeinvisible()
610:    removeblankrow(msfg_fbt, False, False, 0, False)
620:    processformula(msfg_fbt, filemodule.rowsel, False, False, False, False, False, False, "", 0)
630:    filemodule.rowsel = filemodule.rowselsub
640:    filemodule.colsel = filemodule.colselsub
650:    filldesc = subwindowtomain(MSFGform1(filemodule.gridid), msfg_fbt, filemodule.rowsel, filemodule.colsel, False, 0)
660:    If filldesc <> "" Then
670:        If displaymessage(filldesc, 0, "-1") <> "YES" And filemodule.importall = 0 Then
680:            filemodule.rowsel = 0
690:            msfg_fbt.Focus()
700:            backtosubwindow = False
710:            Exit Function
720:        End If
730:    End If
        ' From here the merge is committed. Each child row is appended to msfg1 with column 0 set
        ' to msfg_fbt.Tag and a height of 0, so it stays hidden. Only columns 1 to min(k,l)-1 are
        ' copied. For example, with k=30 and l=20, columns 1 to 19 are copied and columns 20 to 29
        ' stay blank. A pending rssublist reopen uses Resume Next, so a failed reopen does not
        ' abort the merge.
        AddToLast100EventsGrid("B2SW1~" & filemodule.xml_err_view)
740:    fradummy.Visible = False
750:    msfg1.Enabled = True
760:    frahead.Enabled = True
770:    VScroll1.Enabled = True
780:    msfg_fbt.Visible = False
800:    For I = 0 To MSFGform1.Count() - 1
810:        MSFGform1(I).Enabled = True
820:    Next I
830:    mnuExcelImportRC.Visible = False
840:    mnuExcelImportRC1.Visible = False
850:    If strOpenSublist <> "" Then
860:        On Error Resume Next
870:        If rssublist.State = ObjectStateEnum.adStateOpen Then rssublist.Close()
880:        rssublist.Open(strOpenSublist, ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, 1)
890:        On Error GoTo ErrHandler
900:        strOpenSublist = ""
910:    End If
920:    Call removecombopic(msfg_fbt)
930:    flags_reset(msfg1)
940:    inchildwindow = False
950:    dataenteredinchildgrid = False
960:    ClearUndoGrid(Me, False, Nothing)
970:    k = msfg1.Cols
980:    l = msfg_fbt.Cols
990:    For I = 0 To msfg_fbt.Rows - 1
1000:       msfg1.Rows = msfg1.Rows + 1
1010:       j = msfg1.Rows - 1
1020:       If k > 0 Then msfg1.TextMatrix(j, 0) = msfg_fbt.Tag
1030:       For m = 1 To k - 1
1040:           If m >= l Then Exit For
1050:           msfg1.TextMatrix(j, m) = msfg_fbt.TextMatrix(I, m)
1060:       Next m
1070:       msfg1.RowHeight(j) = 0
1080:   Next I
1090:   j = msfg1.Redraw
1100:   msfg1.Redraw = 0
1110:   processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
1120:   msfg1.Redraw = j
1130:   If converterToITR = 0 Then
1140:       If filemodule.colsel > 2 Then
1150:           Call placetxtinput(msfg1, txtinput, filemodule.rowsel, filemodule.colsel)
1160:       Else
1170:           nextinputbox(msfg1, txtinput, filemodule.rowsel, filemodule.colsel, False, False, False)
1180:       End If
1190:   End If
        ' Reports the cell changes gathered while the sub-window was open, then empties the stack
        ' so the next session starts clean.
        CheckAndReportSubToMainError(celltextchangestack)
        celltextchangestack = ""
1200:   If msfg1.Visible Then
            ' Focus is only requested when the main grid is showing.
            msfg1.Focus()
        End If

1210:   If Not bFromErr_reValid Then
1220:       If filemodule.xml_err_view = 1 Or filemodule.xml_err_view = 16 Then
1230:           If InStr(1, filemodule.ErrWindowNme, "|") > 0 Then
1240:               Call Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
1250:           End If
1260:       End If
1270:   End If

1280:   backtosubwindow = True
1290:   Exit Function

' On any error the main grid is made visible again and the change stack is cleared. The log
' records the failing line label through Erl, and the function returns False.
ErrHandler:
1300:   msfg1.Visible = True
        celltextchangestack = ""
1310:   SpecialErrorMsgLog(Err.Description, "backtosubwindow", "dataenteredinchildgrid=" & dataenteredinchildgrid & ", strOpenSublist=" & strOpenSublist & " ,ErrWindowNme=" & filemodule.ErrWindowNme & " ,Erl=" & Erl(), msfg1, True, False, False, False, -1)
    End Function

    ''' <summary>
    ''' Closes the child grid without saving. It deletes the child rows stored for the parent row
    ''' rowselsub, blanks the parent cell, and restores Row/Col and rowsel/colsel to that cell
    ''' before recalculating. Unlike backtosubwindow, a failure while reopening rssublist here jumps
    ''' to the error handler. The final recalculation and focus run under Resume Next.
    ''' </summary>
    Private Sub common_del_child(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        ' j holds the saved Redraw state, so each painting suspension can be undone to its prior
        ' value.
        Dim I, j As Integer

10:     On Error GoTo ErrHandler
30:     fradummy.Visible = False
40:     msfg_fbt.Visible = False
50:     pictooltip.Visible = False
60:     lbltooltip.Visible = False
70:     msfg1.Enabled = True
80:     frahead.Enabled = True
90:     VScroll1.Enabled = True
110:    For I = 0 To MSFGform1.Count() - 1
120:        MSFGform1(I).Enabled = True
130:    Next I
140:    mnuExcelImportRC.Visible = False
150:    mnuExcelImportRC1.Visible = False
160:    AddToLast100EventsGrid("CmnDC")
170:    If strOpenSublist <> "" Then
180:        If rssublist.State = ObjectStateEnum.adStateOpen Then rssublist.Close()
190:        rssublist.Open(strOpenSublist, ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, 1)
200:        strOpenSublist = ""
210:    End If
220:    flags_reset(msfg1)
230:    j = msfg1.Redraw
240:    msfg1.Redraw = 0
250:    deletechildsubwindow(filemodule.rowselsub, msfg1)
260:    msfg1.Redraw = j
270:    If Trim(lbl_Note.Tag) <> "" Then
280:        msfg_fbt.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg_fbt.Height) + Val(lbl_Note.Tag))
290:        lbl_Note.Tag = ""
300:    End If
310:    Pic_Note.Tag = ""
320:    lbl_Note.Visible = False
330:    Pic_Note.Visible = False
340:    msfg1.TextMatrix(filemodule.rowselsub, filemodule.colselsub) = ""
350:    filemodule.rowsel = filemodule.rowselsub
360:    filemodule.colsel = filemodule.colselsub
370:    msfg1.Row = filemodule.rowselsub
380:    msfg1.Col = filemodule.colselsub
390:    inchildwindow = False
400:    ClearUndoGrid(Me, False, Nothing)
410:    makeinvisible()
420:    On Error Resume Next
430:    j = msfg1.Redraw
440:    msfg1.Redraw = 0
450:    processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
460:    msfg1.Redraw = j
470:    msfg1.Focus()
480:    On Error GoTo ErrHandler
490:    Exit Sub
' Logs the parent cell coordinates with the failing line label.
ErrHandler:
500:    SpecialErrorMsgLog(Err.Description, "common_del_child", "ColNumber=" & filemodule.colselsub & " rowselsub=" & filemodule.rowselsub & ",Erl=" & Erl(), msfg1, True, False, False, False, -1)
    End Sub

    ''' <summary>
    ''' Each handler below forwards its event to a shared grid routine and logs any error with the
    ''' handler's name instead of raising it.
    ''' </summary>
    Private Sub msfg_fbt_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.EnterCell
        On Error GoTo ErrHandler
        Call grid_entercell_event(msfg_fbt)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_EnterCell", False, True)
    End Sub

    Private Sub msfg_fbt_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg_fbt.KeyDownEvent
        On Error GoTo ErrHandler
        If lblgtooltip.Visible Then lblgtooltip.Visible = False
        FormKeyDownEvent(eventArgs.KeyCode, eventArgs.Shift)
        ' A key code of 0 after FormKeyDownEvent stops the key from reaching the grid handler.
        If eventArgs.KeyCode = 0 Then Exit Sub
        ' Appends a marker to proc_stack before the grid handles the key.
        proc_stack &= ">cy"
        grid_keydown_event(eventArgs.KeyCode, eventArgs.Shift, Me, msfg_fbt, txtinput)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_KeyDown", False, True)
    End Sub

    Private Sub msfg_fbt_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg_fbt.KeyPressEvent
        On Error GoTo ErrHandler
        ' The form-level handler sees the key before the grid handler does.
        FormKeyPressEvent(eventArgs.KeyAscii)
        grid_keypress_event(msfg_fbt, eventArgs.KeyAscii, Me, txtinput)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_KeyPress", False, True)
    End Sub

    Private Sub msfg_fbt_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg_fbt.MouseDownEvent
        On Error GoTo ErrHandler
        grid_mousedown_event(eventArgs.Button, eventArgs.Shift, eventArgs.X, eventArgs.Y, Me, msfg_fbt, txtinput)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFg_fbt_MouseDown", False, True)
    End Sub

    Private Sub msfg_fbt_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfg_fbt.MouseUpEvent
        On Error GoTo ErrHandler
        grid_mouseup_event(msfg_fbt, eventArgs.Button, eventArgs.Shift, eventArgs.X, eventArgs.Y, 3)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_MouseUp", False, True)
    End Sub

    Public Sub msfg_fbt_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.RowColChange
        On Error GoTo ErrHandler
        Call grid_rowcolchange_event(msfg_fbt)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_RowColChange", False, True)
    End Sub

    Private Sub msfg_fbt_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.Scroll
        On Error GoTo ErrHandler
        grid_Scroll_event(msfg_fbt)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFG1_Scroll", False, True)
    End Sub

    ''' <summary>
    ''' Simulates scrolling by keeping LeftCol and TopRow at 1 and narrowing the next column or row
    ''' instead. lfcol and tprow count how far this has gone. Input boxes and lists are hidden first
    ''' because their positions no longer match the cells.
    ''' </summary>
    Private Sub grid_Scroll_event(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        txtinput.Visible = False
        filemodule.dontgolostfocus = False
        lstsalaryitems.Visible = False
        Lstfbt.Visible = False
        Fralstfbt.Visible = False
        ' For grids over 75 rows, row simulation is turned off: "R" becomes "" and "B" becomes
        ' "W", which keeps only the column behaviour.
        If msfg.Rows > 75 Then
            If scrolltype = "R" Then
                scrolltype = ""
            ElseIf scrolltype = "B" Then
                scrolltype = "W"
            End If
        End If
        ' lfcoltoprow holds "LeftCol!TopRow^Row~Col" from the previous call. A changed left column
        ' means a horizontal scroll; otherwise the event is treated as vertical.
        If msfg.LeftCol <> Mid(lfcoltoprow, 1, InStr(lfcoltoprow, "!") - 1) Then
            If scrolltype = "W" Or scrolltype = "B" Then
                ' Scrolling right narrows one more column, but only while lfcol+1 stays below the
                ' last column index.
                If msfg.LeftCol > 1 And filemodule.lfcol + 1 < msfg.Cols - 1 Then
                    filemodule.lfcol = filemodule.lfcol + 1
                    ' Columns 5 to 35 are skipped as a block. When lfcol goes from 4 to 5, it
                    ' becomes 35 and column 36 is narrowed. A grid without column 36 keeps lfcol
                    ' at 4.
                    If filemodule.lfcol > 4 And filemodule.lfcol <= 35 Then
                        If 36 < msfg.Cols Then filemodule.lfcol = 35 Else filemodule.lfcol = 4
                    End If
                    ' A width of 45 collapses the column without hiding it, so it can be told
                    ' apart from hidden zero-width columns when scrolling back.
                    msfg.ColWidth(filemodule.lfcol + 1) = 45
                    msfg.LeftCol = 1
                ElseIf msfg.LeftCol < 1 Then
                    ' An lfcol between 6 and 34 is pulled back to 4, matching the block jump made
                    ' when scrolling right.
                    If filemodule.lfcol < 35 And filemodule.lfcol > 5 Then
                        filemodule.lfcol = 4
                    End If
                    If msfg.ColWidth(filemodule.lfcol + 1) < 75 And msfg.ColWidth(filemodule.lfcol + 1) > 0 Then
                        msfg.ColWidth(filemodule.lfcol + 1) = 1150
                        filemodule.lfcol = filemodule.lfcol - 1
                        msfg.LeftCol = 1
                    End If
                End If
            End If
        Else
            If scrolltype = "R" Or scrolltype = "B" Then
                ' Scrolling down narrows the next visible row to 45 and skips hidden rows of
                ' height 0. For example, with tprow 3, row 5 at height 0 and row 6 visible, the
                ' loop advances tprow to 5 and narrows row 6.
                If msfg.TopRow > 1 Then
                    filemodule.tprow = filemodule.tprow + 1
                    ' Stops at the last row, so RowHeight is never read past the grid's end.
                    If Not (filemodule.tprow + 1 > msfg.Rows - 1) Then
                        If msfg.RowHeight(filemodule.tprow + 1) > 0 Then
                            msfg.RowHeight(filemodule.tprow + 1) = 45
                        Else
                            Do While msfg.RowHeight(filemodule.tprow + 1) = 0
                                filemodule.tprow = filemodule.tprow + 1
                                If filemodule.tprow + 1 > msfg.Rows - 1 Then Exit Do
                                If msfg.RowHeight(filemodule.tprow + 1) > 0 Then
                                    msfg.RowHeight(filemodule.tprow + 1) = 45
                                    Exit Do
                                End If
                            Loop
                        End If
                    End If
                    msfg.TopRow = 1
                ElseIf msfg.TopRow < 1 Then
                    If Not (filemodule.tprow + 1 < 0) Then
                        If msfg.RowHeight(filemodule.tprow + 1) < 75 And msfg.RowHeight(filemodule.tprow + 1) > 0 Then
                            msfg.RowHeight(filemodule.tprow + 1) = filemodule.rowheight
                            filemodule.tprow = filemodule.tprow - 1
                            msfg.TopRow = 1
                        Else
                            Do While msfg.RowHeight(filemodule.tprow + 1) = 0
                                filemodule.tprow = filemodule.tprow - 1
                                If filemodule.tprow < 0 Then Exit Do
                                If msfg.RowHeight(filemodule.tprow + 1) < 75 And msfg.RowHeight(filemodule.tprow + 1) > 0 Then
                                    msfg.RowHeight(filemodule.tprow + 1) = filemodule.rowheight
                                    filemodule.tprow = filemodule.tprow - 1
                                    msfg.TopRow = 1
                                    Exit Do
                                End If
                            Loop
                        End If
                    End If
                End If
            End If
        End If
        ' A pending input-box placement runs only if its column is visible. The counter allows at
        ' most six nested placements before it is reset below.
        If filemodule.placetxtflag Then
            If msfg.ColIsVisible(filemodule.colsel) Then
                If Not (PlacetxtcalRecursiveCount > 5) Then
                    PlacetxtcalRecursiveCount = PlacetxtcalRecursiveCount + 1
                    placetxtinput(msfg, txtinput, filemodule.rowsel, filemodule.colsel)
                End If
            End If
            filemodule.placetxtflag = False
        End If
        ' The counter is reset after every scroll event, including on error, so later placements
        ' are not blocked.
        PlacetxtcalRecursiveCount = 0
        ' Saves the current position for the next call's horizontal-or-vertical comparison.
        Me.lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow & "^" & msfg.Row & "~" & msfg.Col
        LockWindowUpdate(-1)
        Exit Sub
ErrHandler:
        PlacetxtcalRecursiveCount = 0
        msglog(Err.Description & Space(10) & "grid_Scroll_event", False, True)
    End Sub

End Class
