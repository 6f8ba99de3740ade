' Recalculates and edits rows of the main worksheet grid, where a row's cell text drives the work:
' column 12 lists output columns, column 14 holds a star-separated grouping key, and columns 1 and
' 19 carry numbered labels. process_all_formula splits a backslash-separated formula, evaluates
' each segment and writes the result to the matching output column, optionally mirroring the last
' result into another row. It uses the shared current row frow and guards against re-entry through
' avoid_pf_all, then replays any row left in pending_pf_rowno. renumberthesources shifts item
' numbers down after a removal, deletesubwindow resets the main grid cell a sub-window fed, and
' changefieldname swaps a vehicle label.
Partial Module modFunction

    ''' <summary>
    ''' Walks down from row and decrements the trailing number in column 1 and the number between
    ''' the first two backslashes in column 19, stopping at the first row outside the group of row
    ''' or when a label would reach zero.
    ''' </summary>
    Public Sub renumberthesources(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer)
        On Error GoTo ErrHandler
        Dim s, nstr As String
        Dim tmprow As Integer
        Dim pos1 As Integer
        Dim tmptext As String
        Dim tmpval As Integer
        Dim flgblank As Boolean
        Dim occ1, occ2 As Integer

        ' The group key is the column 14 text before the first "*"; every later row must share
        ' that prefix to be renumbered.
        pos1 = InStr(1, Trim(msfg1.TextMatrix(row, 14)), "*")
        For tmprow = row To msfg1.Rows - 1

            ' A row whose "*" comes earlier than the starting row's, or that has none, ends the
            ' walk.
            If InStr(1, Trim(msfg1.TextMatrix(tmprow, 14)), "*") >= pos1 Then
                If Mid(Trim(msfg1.TextMatrix(tmprow, 14)), 1, pos1 - 1) = Mid(Trim(msfg1.TextMatrix(row, 14)), 1, pos1 - 1) Then

                    ' Only rows whose column 10 contains "E" get their column 1 label renumbered;
                    ' column 19 is adjusted for every row in the group.
                    If InStr(1, msfg1.TextMatrix(tmprow, 10), "E") > 0 Then
                        flgblank = False
                        If InStr(1, msfg1.TextMatrix(tmprow, 1), ":") > 0 Then
                            tmptext = Trim(Mid(msfg1.TextMatrix(tmprow, 1), 1, InStr(1, msfg1.TextMatrix(tmprow, 1), ":") - 1))
                        Else
                            tmptext = Trim(msfg1.TextMatrix(tmprow, 1))
                        End If
                        ' Reads only the last character, so "Item 7" gives 7 and "Item 12" gives
                        ' 2, which decrements cleanly to "Item 11".
                        tmpval = CInt(Val(Trim(Mid(tmptext, Len(tmptext)))))
                        If tmpval <= 1 Then
                            ' A last digit of 0 or 1 may be part of a two-digit number, so the
                            ' last two characters are read instead: "Item 10" gives 10 and becomes
                            ' "Item 9".
                            tmpval = CInt(Val(Trim(Mid(tmptext, Len(tmptext) - 1))))
                            ' From year 2018 a "-1" suffix is read as 0, which then stops the walk
                            ' at the next line.
                            If ay_First_part >= 2018 Then
                                If tmpval = -1 Then
                                    tmpval = 0
                                End If
                            End If
                            flgblank = True
                        End If
                        ' Exits the whole routine, so the remaining rows below keep their numbers.
                        If tmpval = 0 Then Exit Sub
                        tmpval = tmpval - 1
                        If flgblank Then
                            ' Replaces two characters when two were read, otherwise one, keeping
                            ' the rest of the label as it was.
                            tmptext = Mid(tmptext, 1, Len(tmptext) - 2) & CStr(tmpval)
                        Else
                            tmptext = Mid(tmptext, 1, Len(tmptext) - 1) & CStr(tmpval)
                        End If
                        ' Text after the first colon was set aside before parsing and is appended
                        ' back unchanged.
                        If InStr(1, msfg1.TextMatrix(tmprow, 1), ":") > 0 Then
                            msfg1.TextMatrix(tmprow, 1) = tmptext & ":" & Mid(msfg1.TextMatrix(tmprow, 1), InStr(1, msfg1.TextMatrix(tmprow, 1), ":") + 1)
                        Else
                            msfg1.TextMatrix(tmprow, 1) = tmptext
                        End If
                    End If
                    ' Column 19 holds a number between its first two backslashes; for "a\5\b" the
                    ' result is "a\4\b".
                    If InStr(1, UCase(msfg1.TextMatrix(tmprow, 19)), "\") > 0 Then
                        occ1 = InStr(1, Trim(msfg1.TextMatrix(tmprow, 19)), "\") + 1
                        occ2 = InStr(occ1, Trim(msfg1.TextMatrix(tmprow, 19)), "\")
                        s = Trim(Mid(Trim(msfg1.TextMatrix(tmprow, 19)), occ1, occ2 - occ1))
                        nstr = Val(s) - 1
                        msfg1.TextMatrix(tmprow, 19) = Trim(Mid(Trim(msfg1.TextMatrix(tmprow, 19)), 1, occ1 - 1)) & nstr & Trim(Mid(Trim(msfg1.TextMatrix(tmprow, 19)), occ2))
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & " renumberthesources ", False, True)
    End Sub

    ''' <summary>
    ''' Undoes the current main grid cell after a sub-window is dismissed, and does nothing when
    ''' frmidx is 0.
    ''' </summary>
    Public Sub deletesubwindow(ByRef frmidx As Integer, ByRef frm As Object)
        On Error GoTo ErrHandler
        If frmidx = 0 Then
            Return
        End If
        ' Edit flags are cleared only when data had been entered, and dataentered is reset either
        ' way.
        If dataentered Then
            setflags_forfile_edit(False)
        End If
        dataentered = False
        ' Drops the "+" and everything after it from column 17 of the selected main row.
        If InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 17), "+") > 0 Then
            frmmain.msfg1.TextMatrix(rowselmain, 17) = Trim(Mid(Trim(frmmain.msfg1.TextMatrix(rowselmain, 17)), 1, InStr(1, Trim(frmmain.msfg1.TextMatrix(rowselmain, 17)), "+") - 1))
        End If
        frmmain.msfg1.Row = rowselmain
        frmmain.msfg1.Col = colselmain
        frmmain.msfg1.Text = ""
        ' Cells whose validity result starts with "L" or "W" keep their current colour; any other
        ' result resets both the cell and the input box to white.
        Dim cov As String = checkfordatavalidity(Trim(frmmain.msfg1.TextMatrix(rowselmain, 11)), frmmain.msfg1.TextMatrix(rowselmain, 15), colselmain)
        If Mid(cov, 1, 1) = "L" Or Mid(cov, 1, 1) = "W" Then
        Else
            frmmain.msfg1.CellBackColor = System.Drawing.Color.White
            frmmain.txtinput.BackColor = System.Drawing.Color.White
        End If

        ' Every form except the two named ones has its frmSal1 grid inputs erased and pushed back
        ' into the selected main cell.
        If UCase(Trim(frm.Name)) <> "FRMFBT" And UCase(Trim(frm.Name)) <> "FRMFORMS" Then
            Call erasesubwindowinputs(frmSal1.msfg1, False)
            Call subwindowtomain(frmmain.msfg1, frmSal1.msfg1, rowselmain, colselmain, True, 0)
        End If
        ' Leaves the shared selection pointing at the main grid cell that was just reset.
        rowsel = rowselmain
        colsel = colselmain

        Exit Sub
ErrHandler:
        msglog(Err.Description & " deletesubwindow ", False, True)

    End Sub

    ''' <summary>
    ''' Swaps "Heavy Vehicle" and "Light Vehicle" in one cell; any other text is left untouched.
    ''' </summary>
    Public Sub changefieldname(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer)
        On Error GoTo ErrHandler
        If Trim(msfg1.TextMatrix(row, col)) = "Heavy Vehicle" Then
            msfg1.TextMatrix(row, col) = "Light Vehicle"
        ElseIf Trim(msfg1.TextMatrix(row, col)) = "Light Vehicle" Then
            msfg1.TextMatrix(row, col) = "Heavy Vehicle"
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & " changefieldname ", False, True)
    End Sub
    'provide ForInterITR3cd value if u r calling this function in different form or in middle of detail calculation for itr-3 other than calculation form...
    Public Sub process_all_formula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef ForInterITR3cd As Boolean = False)
        On Error GoTo ErrHandler
        Dim j As Integer
        Dim isfull, outform, cod As Boolean
        Dim m, cend, tflg As Integer
        Dim strform, opstr, code3, tmpval As String
        Dim strpercent, pfval As Boolean
        Dim lastcol As Integer
        Dim initrow As Integer
        Dim ninpfrmula As Boolean
        Dim formulavar As String
        Dim s1 As String
        Dim sear_all_flg As Boolean
        Dim pcode, pcodefull, outcols As String
        Dim blank_d_flg, writepayblnk As Boolean

        ' From year 2020 a nested call while another is running is logged and dropped; in earlier
        ' years it still runs.
        If avoid_pf_all = 1 Then
            If ay_First_part > 2019 Then
                SpecialErrorMsgLog("process_all_formula called recursively", "process_all_formula-2", "PF=" & avoid_pro_formula & ",PFSUB=" & avoid_pf_sub & ",PFALL=" & avoid_pf_all & ",3cd=" & ForInterITR3cd & ",Index=" & msfg1.TextMatrix(frow, 8) & ",code=" & code, msfg1, True, False, False, False, -1) : Exit Sub
            End If
        End If
        avoid_pf_all = 1
        ' initrow keeps the row being processed so frow can be restored after any queued row is
        ' replayed.
        initrow = frow
        pending_pf_rowno = -1

        Dim form(40), aphcd As String
        s1 = "" : aphcd = ""
        ' A "%G%" prefix means the formula is fetched for the row instead of being passed in.
        If Mid(code, 1, 3) = "%G%" Then
            code = get_formula(msfg1, frow, 0)
        End If
        Array.Clear(form, 0, form.Length)
        Dim occstart, occstr, occcomma, occend, total_val_cols As Integer
        ' Column 12 such as "5,7,9" fills form(1) to form(3); form holds 41 entries, so at most 40
        ' output columns fit.
        occstart = 1 : occstr = 1 : pcode = Trim(msfg1.TextMatrix(frow, 12)) : pcodefull = pcode
        If InStr(1, pcode, ",") > 0 Then
            total_val_cols = 1
            form(total_val_cols) = Trim(Mid(pcode, 1, InStr(1, pcode, ",") - 1))
            pcode = Trim(Mid(pcode, InStr(1, pcode, ",") + 1))
            Do While Trim(pcode) <> ""
                total_val_cols = total_val_cols + 1
                If InStr(1, pcode, ",") > 0 Then
                    form(total_val_cols) = Trim(Mid(pcode, 1, InStr(1, pcode, ",") - 1))
                    pcode = Trim(Mid(pcode, InStr(1, pcode, ",") + 1))
                Else
                    form(total_val_cols) = Trim(Mid(pcode, 1))
                    pcode = "" : Exit Do
                End If
            Loop
        Else
            total_val_cols = 1 : form(total_val_cols) = Trim(pcode)
            ' A row with no output columns ("-" or blank) is handed to the dummy formula routine
            ' and the guard flag is cleared before leaving.
            If pcode = "-" Or Trim(pcode) = "" Then
                process_all_dummy_formula(msfg1, code, occstart)
                Array.Clear(form, 0, form.Length) : avoid_pf_all = 0 : Exit Sub
            End If
        End If
        tmpval = Trim(msfg1.TextMatrix(frow, 15))
        ' A "?" in column 15 marks a row mixing input and formula cells, unless column 10 contains
        ' "%%A%%".
        If InStr(1, tmpval, "?") > 0 Then
            aphcd = msfg1.TextMatrix(frow, 10)
            If InStr(1, Trim(aphcd), "%%A%%") = 0 Then
                ninpfrmula = True : s1 = Trim(msfg1.TextMatrix(frow, 11))
            End If
        End If
        occstr = 1 : cend = Len(code)
        ' During Excel import with an exclusion list, extra formula segments are not sent to the
        ' dummy routine and listed columns are not overwritten.
        If (flgExcelImport > 0 And avoid_processformula_xlimport <> "") Then
            sear_all_flg = True
        End If
        For j = occstart To cend
            ' More segments than output columns: the remainder goes to the dummy formula routine.
            If occstr > total_val_cols Then
                If Not sear_all_flg Then
                    process_all_dummy_formula(msfg1, code, occstart)
                End If
                Exit For
            End If
            ' The segment runs from occstart to the next backslash, or to the end of the formula
            ' when none is left.
            occcomma = occstart : occend = InStr(occcomma, code, "\")
            If occend = 0 Then occend = cend + 1
            isfull = False
            If ninpfrmula Then
                formulavar = ""
                ' Cells reported as input ("I") keep what the user typed and their formula is
                ' skipped.
                If IsIOCell(msfg1, frow, Val(form(occstr)), formulavar, "", "", s1, pcodefull, tmpval) = True Then
                    If formulavar = "I" Then isfull = True
                End If
            End If
            If isfull = False Then
                outform = True
                If sear_all_flg Then
                    ' Commas are wrapped round both sides so column 5 matches ",3,5,7," but not
                    ' ",15,".
                    If InStr(1, "," & avoid_processformula_xlimport & ",", "," & Val(form(occstr)) & ",") > 0 Then outform = False
                End If
                If outform Then
                    strform = Trim(Mid(code, occcomma, occend - occcomma))
                    strform = Replace(strform, "@L", "@") : strform = Replace(strform, "@l", "@")
                    ' In GST mode "`AD`" clears the flag that passes "KS" to currformat; otherwise
                    ' "`AC`" sets the flag passed to currformat.
                    If GST_Software = 1 Then
                        blank_d_flg = True
                        If InStr(1, strform, "`AD`") > 0 Then
                            strform = Replace(strform, "`AD`", "") : blank_d_flg = False
                        End If
                    Else
                        writepayblnk = False
                        If InStr(1, strform, "`AC`") > 0 Then
                            strform = Replace(strform, "`AC`", "") : writepayblnk = True
                        End If
                    End If
                    ' notblank is cleared before evaluation and read afterwards to choose between
                    ' writing "0" and leaving a zero result blank.
                    notblank = False : strpercent = False
                    pfval = False
                    ' "§æ" is replaced by the output column number; a bare "§" marks a percent
                    ' result that is not rounded, and "¢£" marks a value written without currency
                    ' formatting.
                    If InStr(1, strform, "§") > 0 Then
                        If InStr(1, strform, "§æ") > 0 Then
                            strform = Replace(strform, "§æ", Val(form(occstr)))
                        Else
                            strform = Replace(strform, "§", "") : strpercent = True
                        End If
                        If InStr(1, strform, "¢£") > 0 Then
                            pfval = True : strform = Replace(strform, "¢£", "")
                        End If
                    End If
                    opstr = get_result_from_formula(msfg1, strform)

                    ' Int(x + 0.5) rounds half up: 12.5 gives 13, 12.49 gives 12, and -2.5 gives
                    ' -2.
                    If IsNumeric(opstr) Then
                        If GST_Software <> 1 Then
                            If strpercent = False Then opstr = Int(Val(opstr) + 0.5)
                        Else
                            If strpercent = False Then
                                If pfval Then opstr = Int(Val(opstr) + 0.5)
                            End If
                        End If
                    End If
                    tflg = frow
                    ' For this caller, output columns above 35 move 14 to the left, so 40 becomes
                    ' 26.
                    If ForInterITR3cd And Val(form(occstr)) > 35 Then
                        form(occstr) = Val(form(occstr)) - 14
                    End If
                    m = CInt(Val(form(occstr)))
                    cod = True
                    ' Only the last output column of the row may be copied to another target row.
                    If occstr < total_val_cols Then
                        cod = False
                    End If
                    If cod Then
                        code3 = Trim(msfg1.TextMatrix(frow, 23))
                        ' Column 23 such as "X,7" names a target found by showoutputrow and target
                        ' column 7; a return of 0 falls back to the current row.
                        If Not (UCase(code3) = "LIST" Or code3 = "-" Or code3 = "" Or ForInterITR3cd = True) Then
                            tflg = showoutputrow(code3, msfg1, frow)
                            If tflg = 0 Then tflg = frow
                            m = Val(Trim(Mid(code3, InStr(1, code3, ",") + 1)))
                            If tflg <> frow Then
                                msfg1.Row = frow : msfg1.Col = CInt(Val(form(occstr)))
                                ' When the result goes to another row, the source cell's text
                                ' colour is set to its background colour.
                                msfg1.CellForeColor = msfg1.CellBackColor
                            End If
                            outcols = Trim(msfg1.TextMatrix(tflg, 11))
                            lastcol = Val(Trim(Mid(outcols, InStrRev(outcols, ",") + 1)))
                            ' If the target row's last listed input column is blank, the copy goes
                            ' to the row above it.
                            If lastcol > 1 Then
                                If Trim(msfg1.TextMatrix(tflg, lastcol)) = "" Then tflg = tflg - 1
                            End If
                        End If
                    End If
                    ' A zero result is written as "0" when column 10 holds "#" or notblank is set,
                    ' otherwise both cells are blanked.
                    If Trim(opstr) = "0" Then
                        If aphcd = "" Then aphcd = msfg1.TextMatrix(frow, 10)
                        If InStr(1, aphcd, "#") > 0 Then
                            msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = "0"
                            If cod Then msfg1.TextMatrix(tflg, m) = "0"
                        Else
                            If notblank Then
                                msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = "0"
                                If cod Then msfg1.TextMatrix(tflg, m) = "0"
                            Else
                                msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = ""
                                If cod Then
                                    msfg1.TextMatrix(tflg, m) = ""
                                End If
                            End If

                        End If
                    Else
                        ' Numeric results are passed through currformat unless marked with "¢£";
                        ' text results are written as returned.
                        If IsNumeric(opstr) Then
                            If Not pfval Then
                                Dim _currFormate As String
                                If GST_Software <> 1 Then
                                    _currFormate = currformat(opstr, True, "", writepayblnk, True)
                                Else
                                    If blank_d_flg Then
                                        _currFormate = currformat(opstr, True, "KS", False, False)
                                    Else
                                        _currFormate = currformat(opstr, True, "", False, False)
                                    End If
                                End If
                                msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = _currFormate
                                If cod Then msfg1.TextMatrix(tflg, m) = _currFormate
                            Else
                                msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = opstr
                                If cod Then msfg1.TextMatrix(tflg, m) = opstr
                            End If
                        Else
                            msfg1.TextMatrix(frow, CInt(Val(form(occstr)))) = opstr
                            If cod Then msfg1.TextMatrix(tflg, m) = opstr
                        End If
                    End If
                End If
            End If
            If occend = 0 Then Exit For
            ' j is set one short of occstart because Next j adds one; occstr moves to the next
            ' output column.
            occstart = occend + 1 : j = occstart - 1 : occstr = occstr + 1
        Next j
        ' From year 2019 fewer segments than output columns is logged; "a\b" with three columns
        ' counts one backslash plus one, two, and is reported.
        If ay_First_part >= 2019 Then
            If occstr - 1 < total_val_cols Then
                If Mid(code, Len(code)) = "\" Then code = Mid(code, 1, Len(code) - 1)
                If Len(code) - Len(Replace(code, "\", "")) + 1 < total_val_cols Then
                    SpecialErrorMsgLog("No. of formula is lesser than no. of output cols", "process_all_formula", "Trow=" & tflg & ",Tcol=" & m & ",frow=" & frow & ",Formula=" & code, msfg1, True, False, False, False, -1)
                End If
            End If
        End If
        Array.Clear(form, 0, form.Length) : avoid_pf_all = 0
        ' A row queued in pending_pf_rowno during this run is recalculated with its column 13
        ' formula now that the guard is cleared, and frow is then restored.
        If pending_pf_rowno <> -1 Then
            If initrow = pending_pf_rowno Then
                frow = initrow
                process_all_formula(msfg1, Trim(msfg1.TextMatrix(frow, 13)), ForInterITR3cd)
                pending_pf_rowno = -1 : frow = initrow
            Else
                frow = pending_pf_rowno
                process_all_formula(msfg1, Trim(msfg1.TextMatrix(frow, 13)), ForInterITR3cd)
                pending_pf_rowno = -1 : frow = initrow
            End If
        End If
        Exit Sub
ErrHandler:
        ' Clearing the guard here keeps a failed run from blocking later calls.
        avoid_pf_all = 0
        SpecialErrorMsgLog(Err.Description, "process_all_formula-1", "Trow=" & tflg & ",Tcol=" & m & ",frow=" & frow & ",Formula=" & code, msfg1, True, False, False, False, -1) : Array.Clear(form, 0, form.Length)
    End Sub
End Module
