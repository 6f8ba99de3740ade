' Moves pending year-change values from the yearchange table into the main grid frmmain.msfg1 and
' the subwindow grids frmmain.MSFGsw, one window group per call. A first query finds the
' alphabetically first pending newwindowname, and a second query loads that group's rows in
' newindex order. Each row is written straight into the main grid, into an existing subwindow, or
' into a subwindow found or created through column 17 of the main grid. After a grid row's cells
' are written, input checks and formulas are rerun for it, and the table row is marked Updated and
' saved. The method then calls itself for the next group, and it shares state through globals such
' as rowsel, totalsubwindowcolumns, Processformula_calledproc and versionopenflag.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module ModYrch
    Private Sub yrchdbtogrid(ByRef ConnYrCh As ADODB.Connection)

        ' Any runtime error jumps to the handler at the end, which logs it and closes the
        ' recordset, so a failure ends this call without recursing further.
        On Error GoTo VBRigErrorRoutine
        Dim rowel As Integer
        Dim colel As Short
        Dim ColEx As String
        Dim ColIndex As String
        Dim ColnwExcel As String
        Dim newval As String
        Dim Collookfor As String
        Dim Startrow As String
        Dim r10staterow As Integer

        Dim SWID As Short
        Dim CurValue As String
        Dim PrevIndex As String
        Dim PrVal As String
        Dim Sheetno As String

        Dim rowcnt As Integer
        Dim newwindname As Boolean
        Dim SWIDNO As Integer

        Dim PrevIndexcl As String
        Dim PrevValuecl As String
        Dim SWIDcl As String

        Dim RefrecCAEYrch As New ADODB.Recordset
        Dim PrevYR As String
        Dim grouphandled As Boolean


        ' A client-side cursor is set before Open, because the property only takes effect on a
        ' closed recordset.
        RefrecCAEYrch.CursorLocation = CursorLocationEnum.adUseClient
        If RefrecCAEYrch.State = 1 Then RefrecCAEYrch.Close()
        PrevYR = Mid(Trim(frmmain.txtname(2).Text), 3, 2)
        PrevYR = PrevYR & Mid(Trim(frmmain.txtname(2).Text), 8, 2)
        ' The condition reads as (GST_Software = 1) = False, so the first branch runs in non-GST
        ' mode. There, rows for a first year before 2018 take no GST filter and later years
        ' exclude GST = 'YES' rows. GST mode selects only rows whose trimmed, upper-cased GST is
        ' 'YES'.
        If GST_Software = 1 = False Then
            If ay_First_part < 2018 Then
                ' Pending means Status does not contain CurStatus_Char or is null, Updated is
                ' still null and values is present. Quotes in CurStatus_Char are doubled so they
                ' stay inside the SQL literal.
                RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false order by newwindowname ", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Else
                RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false and (ucase(trim(yearchange.GST)) <> 'YES' or isnull(yearchange.GST) = true) order by newwindowname ", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            End If
        Else
            RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false and ucase(trim(yearchange.GST)) = 'YES' order by newwindowname ", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If

        ' Only the first row matters here: with ordering by newwindowname, it names the group that
        ' this call handles.
        If Not RefrecCAEYrch.EOF And Not RefrecCAEYrch.BOF Then
            RefrecCAEYrch.MoveFirst()
            SWIDcl = RefrecCAEYrch.Fields("newwindowname").Value
            RefrecCAEYrch.Close()

            ' The group is reloaded with the same pending and GST filters but ordered by newindex.
            ' Here the year test reads the first four characters of txtname(2), not ay_First_part.
            If GST_Software = 1 = False Then
                If Val(Mid(frmmain.txtname(2).Text, 1, 4)) < 2018 Then
                    RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname= '" & Replace(SWIDcl, "'", "''") & "' and isnull(values)=false and isnull(Updated)=true order by newindex", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Else
                    RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname= '" & Replace(SWIDcl, "'", "''") & "' and isnull(values)=false and isnull(Updated)=true and (ucase(trim(GST))<> 'YES' or isnull(GST) = true) order by newindex ", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                End If
            Else
                RefrecCAEYrch.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname= '" & Replace(SWIDcl, "'", "''") & "' and isnull(values)=false and isnull(Updated)=true and ucase(trim(GST))='YES' order by newindex", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            End If
            newwindname = False
            ' creat_sw_ok_yrch marks the rows of a group without values Updated, so only an empty
            ' group leaves nothing marked.
            grouphandled = Not (RefrecCAEYrch.EOF And RefrecCAEYrch.BOF)
            ' VB's And does not short-circuit, so creat_sw_ok_yrch is called even for an empty
            ' group. MoveFirst then rewinds, because that function gets the same recordset and its
            ' cursor position afterwards is not relied on.
            If Not RefrecCAEYrch.EOF And Not RefrecCAEYrch.BOF And creat_sw_ok_yrch(RefrecCAEYrch) Then
                RefrecCAEYrch.MoveFirst()
                ' The MAIN group writes into msfg1 itself, and a single record may fill several
                ' consecutive sheets of rows.
                If Trim(SWIDcl) = "MAIN" Then

                    Do Until RefrecCAEYrch.EOF
                        ' Startrow is the index text used to find the target row. It is rewritten
                        ' below for each further sheet.
                        Startrow = Trim(RefrecCAEYrch.Fields("newindex").Value)
                        Dim rownumber As Integer
                        rownumber = searchforindex(frmmain.msfg1, Startrow, 0, 1, False, 0, "")
                        ' r10staterow is the number after the last backslash in column 19 of the
                        ' found row. For "ab\5" it is 5, and that is the position of the two-digit
                        ' sheet number inside Startrow.
                        r10staterow = Val(Mid(Trim(frmmain.msfg1.TextMatrix(rownumber, 19)), InStrRev(Trim(frmmain.msfg1.TextMatrix(rownumber, 19)), "\") + 1))
                        newval = RefrecCAEYrch.Fields("values").Value
                        PrevIndexcl = RefrecCAEYrch.Fields("PrevIpIdentity").Value

                        ' The values field holds one block per sheet, each ended by the literal
                        ' block separator. PrevIpIdentity is laid out the same way and is consumed
                        ' in step with it.
                        Do Until newval = ""
                            ' The leading block is cut from newval, ending Len(sValSep) - 1
                            ' characters past the start of the block separator. The value split
                            ' below then finds a terminator after the block's last value.
                            CurValue = Mid(newval, 1, InStr(1, newval, "%#$#%#$@$#") + Len(sValSep) - 1)
                            PrevValuecl = Mid(PrevIndexcl, 1, InStr(1, PrevIndexcl, "%#$#%#$@$#") + Len(sValSep) - 1)
                            ' A trailing backslash is appended so that the last column name is
                            ' also ended. For example, "3\5\CHK(7)" becomes "3\5\CHK(7)\".
                            ColnwExcel = RefrecCAEYrch.Fields("newcolumn").Value.ToString & "\"
                            ' Column names, new values and previous values are taken one at a time
                            ' in step, so the nth column receives the nth value.
                            Do Until CurValue = ""
                                Collookfor = (Mid(ColnwExcel, 1, InStr(1, ColnwExcel, "\") - 1))
                                ColIndex = Mid(CurValue, 1, InStr(1, CurValue, sValSep) - 1)
                                PrVal = Mid(PrevValuecl, 1, InStr(1, PrevValuecl, sValSep) - 1)
                                ' The search uses text compare, so "chk(" also matches. For
                                ' "CHK(7)", Val of the text from position 5 gives 7. The checkbox
                                ' in column 7 is then set through GetOrPutStr with a
                                ' "CHECKBOX,col,row,value" command.
                                If InStr(1, Collookfor, "CHK(", 1) > 0 Then
                                    Collookfor = Val(Mid(Collookfor, 5))
                                    GetOrPutStr(frmmain.msfg1, "CHECKBOX," & Collookfor & "," & rownumber & "," & ColIndex, True, False)
                                Else
                                    ' ImportedCellMakeInputFinal is called with the previous value
                                    ' before the cell is overwritten. The column name string
                                    ' becomes a column index by implicit conversion under Option
                                    ' Strict Off.
                                    ImportedCellMakeInputFinal(frmmain.msfg1, Collookfor, rownumber, True, PrVal)
                                    frmmain.msfg1.TextMatrix(rownumber, Collookfor) = ColIndex
                                End If
                                ColnwExcel = Mid(ColnwExcel, InStr(1, ColnwExcel, "\") + 1)
                                CurValue = Mid(CurValue, InStr(1, CurValue, sValSep) + Len(sValSep))
                                PrevValuecl = Mid(PrevValuecl, InStr(1, PrevValuecl, sValSep) + Len(sValSep))
                            Loop
                            ' Once every column of the row is written, input checks and formulas
                            ' are rerun for that row. rowsel is set first so that processformula
                            ' works on the same row.
                            Inpvaldn_basedonFormula(frmmain.msfg1, rownumber, True, True, True, -1, "")
                            rowsel = rownumber
                            ' Processformula_calledproc names this procedure only for the duration
                            ' of the call, and it is cleared straight after. Only the MAIN path
                            ' sets it.
                            Processformula_calledproc = "yrchdbtogrid"
                            Call processformula(frmmain.msfg1, rownumber, False, False, False, False, False, False, "", 0)
                            Processformula_calledproc = ""

                            ' Both strings move past the full literal separator, so the next pass
                            ' reads the next sheet's block.
                            newval = Mid(newval, InStr(1, newval, "%#$#%#$@$#") + Len("%#$#%#$@$#"))
                            PrevIndexcl = Mid(PrevIndexcl, InStr(1, PrevIndexcl, "%#$#%#$@$#") + Len("%#$#%#$@$#"))
                            If newval <> "" Then
                                ' The next sheet's row index is the current two-digit number plus
                                ' one, zero-padded. For example, with r10staterow 5, "R10A03B"
                                ' becomes "R10A" & "04" & "B" = "R10A04B", and that row is then
                                ' looked up again.
                                Sheetno = Val(Mid(Trim(Startrow), r10staterow, 2)) + 1
                                If Len(Trim(Sheetno)) < 2 Then
                                    Sheetno = "0" & Sheetno
                                End If
                                Startrow = Mid(Trim(Startrow), 1, r10staterow - 1) & Sheetno & Mid(Trim(Startrow), r10staterow + 2)
                                rownumber = searchforindex(frmmain.msfg1, Startrow, 0, 1, False, 0, "")
                            End If
                        Loop
                        ' Setting Updated and saving removes the row from the pending filter, so
                        ' later queries skip it.
                        RefrecCAEYrch.Fields("Updated").Value = "True"
                        RefrecCAEYrch.Update()
                        RefrecCAEYrch.MoveNext()
                    Loop
                Else
                    ' Equal, non-null old and new window names on the group's first row mean the
                    ' values go into subwindows that already exist.
                    If Not IsDBNull(RefrecCAEYrch.Fields("oldwindowname").Value) AndAlso Not IsDBNull(RefrecCAEYrch.Fields("newwindowname").Value) AndAlso RefrecCAEYrch.Fields("oldwindowname").Value = RefrecCAEYrch.Fields("newwindowname").Value Then
                        ' When CheckSubwindowCount is false, the rows are only marked Updated,
                        ' with no grid writes.
                        If CheckSubwindowCount(RefrecCAEYrch.Fields("oldwindowname").Value, MDIItax.MSFGYRCH, frmmain.msfg1) Then
                            Do Until RefrecCAEYrch.EOF
                                ' The loop stops at the first row whose old and new names differ.
                                ' That row and later rows stay pending for a later call.
                                If Not IsDBNull(RefrecCAEYrch.Fields("oldwindowname").Value) AndAlso Not IsDBNull(RefrecCAEYrch.Fields("newwindowname").Value) AndAlso RefrecCAEYrch.Fields("oldwindowname").Value <> RefrecCAEYrch.Fields("newwindowname").Value Then
                                    Exit Do
                                End If


                                ' arindexposition lists subwindow numbers, each ended by sColSep,
                                ' and values and PrevIpIdentity hold one matching block per
                                ' subwindow. For example, "2" & sColSep & "5" & sColSep writes
                                ' block one into MSFGsw(2) and block two into MSFGsw(5).
                                ColEx = RefrecCAEYrch.Fields("arindexposition").Value
                                newval = RefrecCAEYrch.Fields("values").Value
                                PrevIndex = RefrecCAEYrch.Fields("PrevIpIdentity").Value
                                Do Until ColEx = ""
                                    CurValue = Mid(newval, 1, InStr(1, newval, sColSep) - 1)
                                    colel = (Mid(ColEx, 1, InStr(1, ColEx, sColSep) - 1))
                                    PrevValuecl = Mid(PrevIndex, 1, InStr(1, PrevIndex, sColSep) - 1)
                                    ' The row is found by newindex within that subwindow's own
                                    ' grid, not in msfg1.
                                    rowel = searchforindex(frmmain.MSFGsw(colel), RefrecCAEYrch.Fields("newindex").Value, 0, 1, False, 0, "")

                                    ColnwExcel = RefrecCAEYrch.Fields("newcolumn").Value.ToString & "\"
                                    Do Until CurValue = ""
                                        Collookfor = Mid(ColnwExcel, 1, InStr(1, ColnwExcel, "\") - 1)
                                        ColIndex = Mid(CurValue, 1, InStr(1, CurValue, sValSep) - 1)
                                        PrVal = Mid(PrevValuecl, 1, InStr(1, PrevValuecl, sValSep) - 1)
                                        If InStr(1, Collookfor, "CHK(", 1) > 0 Then
                                            Collookfor = Val(Mid(Collookfor, 5))
                                            GetOrPutStr(frmmain.MSFGsw(colel), "CHECKBOX," & Collookfor & "," & rowel & "," & ColIndex, True, False)
                                        Else
                                            ImportedCellMakeInputFinal(frmmain.MSFGsw(colel), Collookfor, rowel, True, PrVal)


                                            frmmain.MSFGsw(colel).TextMatrix(rowel, Collookfor) = ColIndex
                                        End If
                                        ColnwExcel = Mid(ColnwExcel, InStr(1, ColnwExcel, "\") + 1)
                                        CurValue = Mid(CurValue, InStr(1, CurValue, sValSep) + Len(sValSep))
                                        PrevValuecl = Mid(PrevValuecl, InStr(1, PrevValuecl, sValSep) + Len(sValSep))
                                    Loop
                                    Inpvaldn_basedonFormula(frmmain.MSFGsw(colel), rowel, True, True, True, -1, "")
                                    rowsel = rowel
                                    Call processformula(frmmain.MSFGsw(colel), rowel, False, False, False, False, False, False, "", 0)
                                    ' All three strings drop their leading block together, so the
                                    ' subwindow number, the values and the previous values stay
                                    ' aligned.
                                    newval = Mid(newval, InStr(1, newval, sColSep) + Len(sColSep))
                                    ColEx = Mid(ColEx, InStr(1, ColEx, sColSep) + Len(sColSep))
                                    PrevIndex = Mid(PrevIndex, InStr(1, PrevIndex, sColSep) + Len(sColSep))
                                Loop

                                RefrecCAEYrch.Fields("Updated").Value = "True"
                                RefrecCAEYrch.Update()
                                RefrecCAEYrch.MoveNext()
                            Loop
                        Else
                            Do Until RefrecCAEYrch.EOF
                                If Not IsDBNull(RefrecCAEYrch.Fields("oldwindowname").Value) AndAlso Not IsDBNull(RefrecCAEYrch.Fields("newwindowname").Value) AndAlso RefrecCAEYrch.Fields("oldwindowname").Value <> RefrecCAEYrch.Fields("newwindowname").Value Then
                                    Exit Do
                                End If
                                RefrecCAEYrch.Fields("Updated").Value = "True"

                                RefrecCAEYrch.Update()
                                RefrecCAEYrch.MoveNext()
                            Loop

                        End If
                    Else
                        ' arrindexposition maps headstartrow to a row of msfg1, where -1 means no
                        ' row was found. The scan then starts at that row to look for the window
                        ' name in column 17.
                        If Not IsDBNull(RefrecCAEYrch.Fields("headstartrow").Value) AndAlso arrindexposition(RefrecCAEYrch.Fields("headstartrow").Value) <> -1 Then
                            rowcnt = arrindexposition(RefrecCAEYrch.Fields("headstartrow").Value)
                            For rowel = rowcnt To frmmain.msfg1.Rows - 1
                                ' A "+" in column 17 marks a row already linked to a subwindow, as
                                ' "name+number".
                                If InStr(1, frmmain.msfg1.TextMatrix(rowel, 17), "+") > 0 Then
                                    ' Rows whose name before "+" differs from newwindowname
                                    ' (trimmed, case-insensitive) are skipped, as are all rows
                                    ' when newwindowname is null.
                                    If IsDBNull(RefrecCAEYrch.Fields("newwindowname").Value) = True OrElse (UCase(Trim(Mid(frmmain.msfg1.TextMatrix(rowel, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(rowel, 17), "+") - 1))) <> UCase(Trim(CStr(RefrecCAEYrch.Fields("newwindowname").Value)))) Then Continue For
                                    newwindname = True
                                    SWID = Trim(Mid(frmmain.msfg1.TextMatrix(rowel, 17), InStr(1, frmmain.msfg1.TextMatrix(rowel, 17), "+") + 1))

                                    ' Every remaining row of the group is written into the one
                                    ' subwindow found, starting from the current record.
                                    Do Until RefrecCAEYrch.EOF

                                        CurValue = (RefrecCAEYrch.Fields("values").Value)
                                        PrevIndex = RefrecCAEYrch.Fields("PrevIpIdentity").Value
                                        Do Until CurValue = ""
                                            ColEx = Mid(CurValue, 1, InStr(1, CurValue, sColSep) - 1)

                                            ' rowel, the For variable, is reused for the subwindow
                                            ' row. This is harmless only because Exit For follows
                                            ' the record loop.
                                            rowel = searchforindex(frmmain.MSFGsw(SWID), RefrecCAEYrch.Fields("newindex").Value, 0, 1, False, 0, "")

                                            PrevValuecl = Mid(PrevIndex, 1, InStr(1, PrevIndex, sColSep) - 1)
                                            ColnwExcel = RefrecCAEYrch.Fields("newcolumn").Value.ToString & "\"
                                            ' Each sColSep block is split into sValSep-ended
                                            ' values, which are matched one to one with the
                                            ' backslash-separated column names.
                                            Do Until ColEx = ""
                                                Collookfor = Mid(ColnwExcel, 1, InStr(1, ColnwExcel, "\") - 1)
                                                ColIndex = Mid(ColEx, 1, InStr(1, ColEx, sValSep) - 1)
                                                PrVal = Mid(PrevValuecl, 1, InStr(1, PrevValuecl, sValSep) - 1)
                                                If InStr(1, Collookfor, "CHK(", 1) > 0 Then
                                                    Collookfor = Val(Mid(Collookfor, 5))
                                                    GetOrPutStr(frmmain.MSFGsw(SWID), "CHECKBOX," & Collookfor & "," & rowel & "," & ColIndex, True, False)
                                                Else
                                                    ImportedCellMakeInputFinal(frmmain.MSFGsw(SWID), Collookfor, rowel, True, PrVal)
                                                    frmmain.MSFGsw(SWID).TextMatrix(rowel, Collookfor) = ColIndex
                                                End If

                                                ColnwExcel = Mid(ColnwExcel, InStr(1, ColnwExcel, "\") + 1)
                                                ColEx = Mid(ColEx, InStr(1, ColEx, sValSep) + Len(sValSep))
                                                PrevValuecl = Mid(PrevValuecl, InStr(1, PrevValuecl, sValSep) + Len(sValSep))
                                            Loop
                                            Inpvaldn_basedonFormula(frmmain.MSFGsw(SWID), rowel, True, True, True, -1, "")
                                            rowsel = rowel
                                            Call processformula(frmmain.MSFGsw(SWID), rowel, False, False, False, False, False, False, "", 0)
                                            CurValue = Mid(CurValue, InStr(1, CurValue, sColSep) + Len(sColSep))

                                            PrevIndex = Mid(PrevIndex, InStr(1, PrevIndex, sColSep) + Len(sColSep))
                                        Loop
                                        RefrecCAEYrch.Fields("Updated").Value = "True"
                                        ' The subwindow number is saved back in the same
                                        ' number-plus-sColSep form that the existing-subwindow
                                        ' path parses from arindexposition.
                                        RefrecCAEYrch.Fields("arindexposition").Value = SWID & sColSep
                                        RefrecCAEYrch.Update()

                                        RefrecCAEYrch.MoveNext()
                                    Loop
                                    Exit For
                                Else
                                    ' A row without "+" whose whole column 17 text equals the
                                    ' window name is a window with no subwindow yet, so one is
                                    ' created there.
                                    If (IsDBNull(RefrecCAEYrch.Fields("newwindowname").Value) OrElse UCase(Trim(frmmain.msfg1.TextMatrix(rowel, 17))) <> UCase(Trim(CStr(RefrecCAEYrch.Fields("newwindowname").Value)))) Then Continue For

                                    newwindname = True
                                    ' totalsubwindowcolumns is saved before the subwindow is
                                    ' created and restored after the rows are written. Any change
                                    ' the creation makes to it does not last beyond this group.
                                    SWIDNO = totalsubwindowcolumns
                                    Call create_subwindow_yrch(frmmain.msfg1, UCase(Trim(CStr(RefrecCAEYrch.Fields("newwindowname").Value))), rowel, False, 0, False)

                                    ' SWID is read back from column 17 after the call. This code
                                    ' therefore needs create_subwindow_yrch to leave the new
                                    ' subwindow number after a "+" in that row.
                                    SWID = Trim(Mid(frmmain.msfg1.TextMatrix(rowel, 17), InStr(1, frmmain.msfg1.TextMatrix(rowel, 17), "+") + 1))
                                    Do Until RefrecCAEYrch.EOF


                                        CurValue = (RefrecCAEYrch.Fields("values").Value)
                                        PrevIndex = RefrecCAEYrch.Fields("PrevIpIdentity").Value
                                        Do Until CurValue = ""
                                            ColEx = Mid(CurValue, 1, InStr(1, CurValue, sColSep) - 1)

                                            rowel = searchforindex(frmmain.MSFGsw(SWID), RefrecCAEYrch.Fields("newindex").Value, 0, 1, False, 0, "")

                                            PrevValuecl = Mid(PrevIndex, 1, InStr(1, PrevIndex, sColSep) - 1)
                                            ColnwExcel = RefrecCAEYrch.Fields("newcolumn").Value.ToString & "\"
                                            Do Until ColEx = ""
                                                Collookfor = Mid(ColnwExcel, 1, InStr(1, ColnwExcel, "\") - 1)
                                                ColIndex = Mid(ColEx, 1, InStr(1, ColEx, sValSep) - 1)
                                                PrVal = Mid(PrevValuecl, 1, InStr(1, PrevValuecl, sValSep) - 1)
                                                If InStr(1, Collookfor, "CHK(", 1) > 0 Then
                                                    Collookfor = Val(Mid(Collookfor, 5))
                                                    GetOrPutStr(frmmain.MSFGsw(SWID), "CHECKBOX," & Collookfor & "," & rowel & "," & ColIndex, True, False)
                                                Else
                                                    ImportedCellMakeInputFinal(frmmain.MSFGsw(SWID), Collookfor, rowel, True, PrVal)
                                                    frmmain.MSFGsw(SWID).TextMatrix(rowel, Collookfor) = ColIndex
                                                End If

                                                ColnwExcel = Mid(ColnwExcel, InStr(1, ColnwExcel, "\") + 1)
                                                ColEx = Mid(ColEx, InStr(1, ColEx, sValSep) + Len(sValSep))
                                                PrevValuecl = Mid(PrevValuecl, InStr(1, PrevValuecl, sValSep) + Len(sValSep))
                                            Loop
                                            Inpvaldn_basedonFormula(frmmain.MSFGsw(SWID), rowel, True, True, True, -1, "")
                                            rowsel = rowel
                                            Call processformula(frmmain.MSFGsw(SWID), rowel, False, False, False, False, False, False, "", 0)
                                            CurValue = Mid(CurValue, InStr(1, CurValue, sColSep) + Len(sColSep))

                                            PrevIndex = Mid(PrevIndex, InStr(1, PrevIndex, sColSep) + Len(sColSep))
                                        Loop
                                        RefrecCAEYrch.Fields("Updated").Value = "True"
                                        RefrecCAEYrch.Fields("arindexposition").Value = SWID & sColSep
                                        RefrecCAEYrch.Update()
                                        RefrecCAEYrch.MoveNext()
                                    Loop
                                    totalsubwindowcolumns = SWIDNO
                                    Exit For
                                End If
                            Next
                        Else
                            ' With no usable headstartrow and an empty listtext, only the current
                            ' record is marked Updated. No subwindow is made, and the group's
                            ' other rows wait for the recursive call.
                            If IsDBNull(RefrecCAEYrch.Fields("listtext").Value) OrElse Trim(RefrecCAEYrch.Fields("listtext").Value.ToString()) = "" Then
                                newwindname = True
                                RefrecCAEYrch.Fields("Updated").Value = "True"

                                RefrecCAEYrch.Update()
                                RefrecCAEYrch.MoveNext()
                            End If
                        End If

                        ' This block is reached when the column 17 scan found no matching row, or
                        ' when headstartrow is unusable but listtext is present.
                        If Not newwindname Then
                            ' A headstartrow that maps to no row (-1) is looked up with the
                            ' "OTHERSOURCE" flag. Otherwise the plain lookup is used, and either
                            ' way the returned row hosts the new subwindow.
                            If Not IsDBNull(RefrecCAEYrch.Fields("headstartrow").Value) AndAlso arrindexposition(RefrecCAEYrch.Fields("headstartrow").Value) = -1 Then
                                rowel = listselected_yrch(frmmain.msfg1, RefrecCAEYrch.Fields("headstartrow").Value, RefrecCAEYrch.Fields("listtext").Value, True, "OTHERSOURCE")
                            Else
                                rowel = listselected_yrch(frmmain.msfg1, RefrecCAEYrch.Fields("headstartrow").Value, RefrecCAEYrch.Fields("listtext").Value, False, "")
                            End If
                            SWIDNO = totalsubwindowcolumns
                            ' The subwindow is created at the row that listselected_yrch returned,
                            ' and its number is then read back from column 17 as above.
                            Call create_subwindow_yrch(frmmain.msfg1, UCase(Trim(CStr(RefrecCAEYrch.Fields("newwindowname").Value))), rowel, False, 0, False)



                            SWID = Trim(Mid(frmmain.msfg1.TextMatrix(rowel, 17), InStr(1, frmmain.msfg1.TextMatrix(rowel, 17), "+") + 1))
                            Do Until RefrecCAEYrch.EOF
                                CurValue = RefrecCAEYrch.Fields("values").Value
                                PrevIndex = RefrecCAEYrch.Fields("PrevIpIdentity").Value
                                Do Until CurValue = ""
                                    ColEx = Mid(CurValue, 1, InStr(1, CurValue, sColSep) - 1)

                                    rowel = searchforindex(frmmain.MSFGsw(SWID), RefrecCAEYrch.Fields("newindex").Value, 0, 1, False, 0, "")

                                    PrevValuecl = Mid(PrevIndex, 1, InStr(1, PrevIndex, sColSep) - 1)
                                    ColnwExcel = RefrecCAEYrch.Fields("newcolumn").Value.ToString & "\"
                                    Do Until ColEx = ""
                                        Collookfor = Mid(ColnwExcel, 1, InStr(1, ColnwExcel, "\") - 1)
                                        ColIndex = Mid(ColEx, 1, InStr(1, ColEx, sValSep) - 1)
                                        PrVal = Mid(PrevValuecl, 1, InStr(1, PrevValuecl, sValSep) - 1)
                                        If InStr(1, Collookfor, "CHK(", 1) > 0 Then
                                            Collookfor = Val(Mid(Collookfor, 5))
                                            GetOrPutStr(frmmain.MSFGsw(SWID), "CHECKBOX," & Collookfor & "," & rowel & "," & ColIndex, True, False)
                                        Else
                                            ImportedCellMakeInputFinal(frmmain.MSFGsw(SWID), Collookfor, rowel, True, PrVal)
                                            frmmain.MSFGsw(SWID).TextMatrix(rowel, Collookfor) = ColIndex
                                        End If

                                        ColnwExcel = Mid(ColnwExcel, InStr(1, ColnwExcel, "\") + 1)
                                        ColEx = Mid(ColEx, InStr(1, ColEx, sValSep) + Len(sValSep))
                                        PrevValuecl = Mid(PrevValuecl, InStr(1, PrevValuecl, sValSep) + Len(sValSep))
                                    Loop
                                    Inpvaldn_basedonFormula(frmmain.MSFGsw(SWID), rowel, True, True, True, -1, "")
                                    rowsel = rowel
                                    Call processformula(frmmain.MSFGsw(SWID), rowel, False, False, False, False, False, False, "", 0)
                                    CurValue = Mid(CurValue, InStr(1, CurValue, sColSep) + Len(sColSep))

                                    PrevIndex = Mid(PrevIndex, InStr(1, PrevIndex, sColSep) + Len(sColSep))
                                Loop
                                RefrecCAEYrch.Fields("Updated").Value = "True"
                                ' As in the other creation paths, each record stores its target
                                ' subwindow number in arindexposition.
                                RefrecCAEYrch.Fields("arindexposition").Value = SWID & sColSep
                                RefrecCAEYrch.Update()
                                RefrecCAEYrch.MoveNext()
                            Loop
                            ' The saved subwindow column count is restored once the whole group
                            ' has been written.
                            totalsubwindowcolumns = SWIDNO
                        End If
                    End If
                End If
            End If
            ' Each call handles only the first window group and marks its rows Updated, so the
            ' next call moves on to the next group. Recursion stops when the first query finds no
            ' pending rows or the reopened group query finds none, and depth grows by one for
            ' each window group.
            If grouphandled Then Call yrchdbtogrid(ConnYrCh)
        End If
        ' The recordset is closed only after any recursive call has returned, so each nesting
        ' level closes its own recordset.
        If RefrecCAEYrch.State = 1 Then RefrecCAEYrch.Close()
        ' Exit Sub keeps normal flow from falling into the error handler.
        Exit Sub
VBRigErrorRoutine:
        ' The log line carries the error text and the procedure name.
        Call msglog(Err.Description & Space(10) & "yrchdbtogrid", False, True)
        ' versionopenflag is cleared on error, and the recordset is closed through
        ' close_recordsetcommon.
        versionopenflag = False
        Call close_recordsetcommon(RefrecCAEYrch, 0, 0, True)
    End Sub

End Module
