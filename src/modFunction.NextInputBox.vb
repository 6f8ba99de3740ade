' Moves the grid's editing text box forward to the next cell that accepts input, after checking
' and recording the edit just made. nextinputbox validates the pending value and stores an undo
' entry. It then searches the rest of the current row, then looks for any later visible row that
' has input, then scans those rows from column 1. If nothing is found, it either hands over to
' f1_nextibox or puts focus back on the current cell. f1_nextibox processes formulas and calls
' nextinputbox again on the next grid in frmforms.MSFGform1, while gen_SlNo numbers a block of
' rows in one category.
Option Strict Off
Option Explicit On

Imports AxwingridCAERPV1
Partial Module modFunction
    Public Sub gen_SlNo(ByRef msfg1 As AxWingrid, ByRef categ As String, ByRef colnum As Integer)

        On Error GoTo ErrHandler

        Dim trow As Integer
        Dim lno As Integer
        Dim catgs As String
        trow = searchforcategory(msfg1, categ, 0, 1, "")
        catgs = categ
        catgs = Replace(catgs, "@", "")

        lno = 1
        Do While msfg1.TextMatrix(trow, 14) = catgs
            msfg1.TextMatrix(trow, colnum) = lno
            lno = lno + 1
            trow = trow + 1
        Loop
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "gen_SlNo", False, True)
    End Sub

    Public Sub nextinputbox(ByVal msfg1 As AxWingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal rw As Integer, ByVal col As Integer, Optional ByRef bFrmformsGridChange As Boolean = False, Optional ByRef listitemshown As Boolean = False, Optional ByVal FromMouseUp As Boolean = False)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim traverseflag As Boolean
        Dim ioflag As String = ""
        Dim k As Integer
        Dim arr() As String
        Dim UBND As Integer
        Dim j As Integer
        Dim procname As String
        Dim notvisibleflag As Boolean
        Dim lastrowflag As Boolean
        Dim x As Integer
        Dim Validation As String
        Dim firmValidation As String = ""
        ' Nothing happens when the selected row is the grid's last row or beyond, e.g. rowsel 9
        ' with Rows = 10.
        If filemodule.rowsel >= msfg1.Rows - 1 Then Exit Sub

        ' A pending edit is validated before moving. On a failure message, the grid selection goes
        ' back to rowsel/colsel and the whole text is selected so the user can correct it, and
        ' navigation is abandoned.
        If filemodule.changeflag Then
            Validation = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, True, False, "")
            If Validation <> "" Then
                MsgBoxvb6(Validation, MsgBoxStyle.Information, "Welrezo")
                msfg1.Row = filemodule.rowsel
                msfg1.Col = filemodule.colsel
                txtinput.Focus()
                txtinput.SelectionStart = 0
                txtinput.SelectionLength = Len(txtinput.Text)
                Exit Sub
            End If

            ' A True result stops navigation here, after validation has passed.
            If GetDetailsFromFirmFileOnPANentry(msfg1) Then Exit Sub


        Else 'Added for formula & data validation extra for firm             
            ' Without a pending edit, only text beginning with "=" is checked. Its validity rule
            ' comes from columns 11 and 15 of the selected row, and only rules whose first letter
            ' is M, N, J or B trigger the cell validation, with that rule passed in.
            If InStr(1, txtinput.Text, "=") = 1 Then
                firmValidation = checkfordatavalidity(Trim(msfg1.TextMatrix(filemodule.rowsel, 11)), Trim(msfg1.TextMatrix(filemodule.rowsel, 15)), -1)
                If Mid(Trim(firmValidation), 1, 1) = "M" Or Mid(Trim(firmValidation), 1, 1) = "N" Or Mid(Trim(firmValidation), 1, 1) = "J" Or Mid(Trim(firmValidation), 1, 1) = "B" Then
                    Validation = check_current_cell_validation(msfg1, txtinput, firmValidation, 0, False, False, False, False, True, False, "")
                    If Validation <> "" Then
                        MsgBoxvb6(Validation, MsgBoxStyle.Information, "Welrezo")
                        msfg1.Row = filemodule.rowsel
                        msfg1.Col = filemodule.colsel
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The undo entry uses the values saved in filemodule and is skipped during an undo or an
        ' Excel import, so replaying or bulk-loading values does not add new undo steps.
        If filemodule.UndoEventInProgress = 0 Then     '' Only If undo is not in progress.
            If flgExcelImport = 0 Then                 '' Only If excel import is not in progress
                AddToUndoGrid(msfg1.FindForm, msfg1, filemodule.UndoEvent_rowsel, filemodule.UndoEvent_colsel, filemodule.OldValue_forUndoSave, filemodule.NewValue_forUndoSave, "TEXTCHANGE", True)
            End If
        End If
        procname = UCase(msfg1.FindForm.Name)

        txtinput.MaxLength = 2000


        ' Scans the columns to the right of col in the same row, skipping zero-width columns. A
        ' column qualifies as an input cell, as a field-name cell, or as a column that column 10's
        ' descriptor marks with a "C" control. The first match gets focus and ends the method.
        For i = col + 1 To msfg1.Cols - 1
            If msfg1.ColWidth(i) > 0 Then
                notvisibleflag = False
                If i = checkwhetherinputexists(msfg1, rw, i) Then
                    traverseflag = True
                    ' Outside GST mode, an IO cell whose flag is "O" or empty is not an entry
                    ' point unless isiocolornrcell says otherwise. Locked cells are excluded next.
                    If GST_Software <> 1 Then
                        If isiocolornrcell(msfg1, rw, i, "", "") = False Then
                            If IsIOCell(msfg1, rw, i, ioflag, "", "", "", "", "") = True Then
                                If ioflag = "O" Or ioflag = "" Then
                                    traverseflag = False
                                End If
                            End If
                        End If
                    End If
                    If traverseflag Then
                        traverseflag = Not IsCellLocked_ForSetFocus(msfg1, rw, i)
                    End If

                    ' dontgolostfocus is True only while the text box is hidden. notvisibleflag
                    ' remembers whether the box was showing, so leave events run only for a box
                    ' that was actually open and not when the move came from a mouse-up.
                    If msfg1.RowHeight(rw) > 0 And traverseflag Then
                        filemodule.dontgolostfocus = True
                        If txtinput.Visible Then
                            notvisibleflag = True
                        End If
                        txtinput.Visible = False
                        filemodule.dontgolostfocus = False
                        focusinputcell(msfg1, txtinput, rw, i, False)
                        If notvisibleflag And (Not FromMouseUp) Then
                            txtinput_leaveEvents(procname, txtinput, listitemshown, False)
                        End If
                        Exit Sub
                    End If
                Else
                    If SetFocusToFieldNameCell(msfg1, rw, i) Then

                        If msfg1.RowHeight(rw) > 0 Then
                            filemodule.dontgolostfocus = True
                            If txtinput.Visible Then
                                notvisibleflag = True
                            End If
                            txtinput.Visible = False
                            filemodule.dontgolostfocus = False
                            focusinputcell(msfg1, txtinput, rw, i, False)
                            If notvisibleflag And (Not FromMouseUp) Then
                                txtinput_leaveEvents(procname, txtinput, listitemshown, False)
                            End If
                            Exit Sub
                        End If
                    Else
                        ' Control columns get focus without hiding the box or running leave
                        ' events. The row must be visible, and either the column is 1 or column 1
                        ' of the row is non-blank.
                        If ThisColHasControl(msfg1.TextMatrix(rw, 10), "C", i, "", False) Then
                            If msfg1.RowHeight(rw) > 0 Then
                                If i = 1 Or Trim(msfg1.TextMatrix(rw, 1)) <> "" Then

                                    focusinputcell(msfg1, txtinput, rw, i, False)

                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' With nothing to the right, CheckForOPCell may still give a column in this row; -1 means
        ' none, and a found column is focused with True as the last argument.
        If msfg1.RowHeight(rw) > 0 Then
            x = CheckForOPCell(msfg1, rw, col)
            If x > -1 Then
                focusinputcell(msfg1, txtinput, rw, x, True)
                Exit Sub
            End If
        End If

        ' lastrowflag starts True and is cleared by the first later visible row that can take
        ' input, and that row is where the second scan begins.
        lastrowflag = True


        For i = rw + 1 To msfg1.Rows - 1
            If msfg1.RowHeight(i) > 0 Then
                If Trim(msfg1.TextMatrix(i, 11)) <> "" And Trim(msfg1.TextMatrix(i, 11)) <> "-" Then

                    ' Column 11 holds a comma-separated list of column numbers, e.g. "3, 5" gives
                    ' entries "3" and " 5", which Val turns into 3 and 5. In GST mode any
                    ' non-blank entry counts.
                    arr = Split(msfg1.TextMatrix(i, 11), ",")
                    If msfg1.TextMatrix(i, 11) = "" Then
                        UBND = -1
                    Else
                        UBND = UBound(arr)
                    End If
                    traverseflag = False
                    For j = 0 To UBND
                        If Trim(arr(j)) <> "" Then
                            If GST_Software <> 1 Then
                                k = Val(arr(j))
                                ' An entry counts if isiocolornrcell is True, or if it is an IO
                                ' cell flagged "I", or if it is not an IO cell at all. Only output
                                ' or unflagged IO cells fail.
                                If isiocolornrcell(msfg1, i, k, "", "") = True Then
                                    traverseflag = True
                                    Exit For
                                Else
                                    k = Val(arr(j))
                                    If IsIOCell(msfg1, i, k, ioflag, "", "", "", "", "") = True Then
                                        If ioflag = "I" Then
                                            traverseflag = True
                                            Exit For
                                        End If
                                    Else
                                        traverseflag = True
                                        Exit For
                                    End If
                                End If
                            Else
                                traverseflag = True
                                Exit For
                            End If
                        End If
                    Next
                    If traverseflag Then
                        lastrowflag = False
                        Exit For
                    End If
                Else
                    ' A row without a column list still counts when its column 10 descriptor has a
                    ' "C" control, or when column 27 contains the marker "$%LW$%", matched without
                    ' regard to case.
                    If ThisColHasControl(msfg1.TextMatrix(i, 10), "C", 0, "", True) Then
                        lastrowflag = False
                        Exit For
                    Else
                        If InStr(1, Trim(msfg1.TextMatrix(i, 27)), "$%LW$%", vbTextCompare) > 0 Then
                            lastrowflag = False
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        ' No later row can take input, so the box is closed. On FRMFORMS outside a child window,
        ' control passes to the next grid; otherwise focus returns to the current cell.
        If lastrowflag Then
            filemodule.dontgolostfocus = True
            notvisibleflag = False
            If txtinput.Visible Then
                notvisibleflag = True
            End If
            txtinput.Visible = False
            filemodule.dontgolostfocus = False
            If procname = "FRMFORMS" And Not filemodule.inchildwindow Then
                f1_nextibox(msfg1, txtinput, bFrmformsGridChange)
            Else
                focusinputcell(msfg1, txtinput, filemodule.rowsel, filemodule.colsel, False)
            End If
            If notvisibleflag And (Not FromMouseUp) Then
                txtinput_leaveEvents(procname, txtinput, listitemshown, False)
            End If
            Exit Sub
        End If
        ' i still holds the row where the search loop exited, so this scan starts there and covers
        ' every column from 1. It uses the same tests as the first scan.
        For x = i To msfg1.Rows - 1
            For j = 1 To msfg1.Cols - 1
                If msfg1.ColWidth(j) > 0 Then
                    If j = checkwhetherinputexists(msfg1, x, j) Then
                        traverseflag = True
                        If GST_Software <> 1 Then
                            If isiocolornrcell(msfg1, x, j, "", "") = False Then
                                If IsIOCell(msfg1, x, j, ioflag, "", "", "", "", "") = True Then
                                    If ioflag = "O" Or ioflag = "" Then
                                        traverseflag = False
                                    End If
                                End If
                            End If
                        End If
                        If traverseflag Then
                            traverseflag = Not IsCellLocked_ForSetFocus(msfg1, x, j)
                        End If

                        If msfg1.RowHeight(x) > 0 And traverseflag Then
                            filemodule.dontgolostfocus = True
                            notvisibleflag = False
                            If txtinput.Visible Then
                                notvisibleflag = True
                            End If
                            txtinput.Visible = False
                            filemodule.dontgolostfocus = False

                            focusinputcell(msfg1, txtinput, x, j, False)
                            If notvisibleflag And (Not FromMouseUp) Then
                                txtinput_leaveEvents(procname, txtinput, listitemshown, False)
                            End If
                            Exit Sub
                        End If
                    Else
                        ' Field-name cells here get focus directly, without hiding the box or
                        ' running leave events.
                        If SetFocusToFieldNameCell(msfg1, x, j) Then
                            traverseflag = True
                            focusinputcell(msfg1, txtinput, x, j, False)
                            Exit Sub
                        Else
                            If ThisColHasControl(msfg1.TextMatrix(x, 10), "C", j, "", False) Then
                                If msfg1.RowHeight(x) > 0 Then
                                    If j = 1 Or Trim(msfg1.TextMatrix(x, 1)) <> "" Then

                                        focusinputcell(msfg1, txtinput, x, j, False)

                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Reached when the qualifying rows held no focusable cell; handled the same way as the
        ' last-row case.
        filemodule.dontgolostfocus = True
        notvisibleflag = False
        If txtinput.Visible Then
            notvisibleflag = True
        End If
        txtinput.Visible = False
        filemodule.dontgolostfocus = False

        If procname = "FRMFORMS" And Not filemodule.inchildwindow Then
            f1_nextibox(msfg1, txtinput, bFrmformsGridChange)
        Else
            focusinputcell(msfg1, txtinput, filemodule.rowsel, filemodule.colsel, False)
        End If
        If notvisibleflag And (Not FromMouseUp) Then
            txtinput_leaveEvents(procname, txtinput, listitemshown, False)
        End If
        Exit Sub
' Resets dontgolostfocus so an error raised while hiding the box cannot leave the flag stuck at
' True.
ErrHandler:
        filemodule.dontgolostfocus = False
        msglog(Err.Description & " nextinputbox ", False, True)
    End Sub


    ''' <summary>
    ''' Continues navigation on FRMFORMS by moving from the current grid to the next one in
    ''' MSFGform1.
    ''' </summary>
    Private Sub f1_nextibox(ByRef msfg1 As AxWingrid, ByRef txtinput As System.Windows.Forms.TextBox, Optional ByRef bFrmformsGridChange As Boolean = False)
        On Error GoTo ErrHandler
        ' Formulas for the selected row are processed only when filemodule.traverseflag is False
        ' and an edit is pending. Processformula_calledproc names this routine only for the
        ' duration of that call.
        If Not filemodule.traverseflag Then
            Processformula_calledproc = "f1_nextibox"

            If filemodule.changeflag Then processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)

            Processformula_calledproc = ""
        End If

        ' On the last grid nothing more happens. Otherwise the row is moved to the grid's last
        ' row, and the caller is told through bFrmformsGridChange that the grid changed.
        If GetGridIndex(msfg1, "", "") <> frmforms.MSFGform1.Count() - 1 Then
            msfg1.Row = msfg1.Rows - 1
            bFrmformsGridChange = True
            ' The next grid is initialised only when it is not already the current gridid.
            If filemodule.gridid <> GetGridIndex(msfg1, "", "") + 1 Then
                frmforms.set_initial_values_in_grid((GetGridIndex(msfg1, "", "") + 1))
            End If


            ' Starting at row 1, column 0 makes the scan in nextinputbox begin at column 1 of the
            ' next grid.
            nextinputbox(frmforms.MSFGform1.Item((GetGridIndex(msfg1, "", "") + 1)), txtinput, 1, 0, False, False, False)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "f1_nextibox", False, True)

    End Sub
End Module
