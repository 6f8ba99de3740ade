' Copies a sub-window's rows from the previous-year grid MSFGYRCH into the current grid msfg1, one
' category at a time. For each eligible category row in msfg1, it opens the yearchange column
' mappings for that window and index. It then adds a msfg1 row for each matching source row that
' check_DB and ListItemsExistCheck do not reject, copies the mapped cells into it and recalculates
' formulas. The shared globals rowsel, colsel and totalsubwindowcolumns are set before calls such
' as addrow, checkforaddrow, processformula and gotochildwindowwhileopen and restored afterwards
' where the code saves them. An opened child window can end the whole run early by setting
' disableupdation.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module ModYrch
    ''' <summary>
    ''' Scanning starts at the row after StartRow, and the source rows startrow_yrch to lastrow_yrch
    ''' are searched for every category. Mapping rows are matched on newwindowname equal to
    ''' orgSubwindName, "#" and the shortened window name.
    ''' </summary>
    Private Sub special_sw_getrowsofcategoryyrch(ByRef ConnYrCh As ADODB.Connection, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByRef filename As String, ByVal StartRow As Integer, ByVal windowname As String, ByVal flgMainWind As Boolean, ByVal startrow_yrch As Integer, ByVal lastrow_yrch As Integer, ByVal orgSubwindName As String)
        '------------------------------------------------------------------------------------------------
        ' Copied from : special_getrowsofcategoryyrch
        '------------------------------------------------------------------------------------------------
        On Error GoTo ErrHandler

        Dim foundrowsnew As Boolean
        Dim matchrows() As Integer
        Dim modiffound As Boolean
        Dim i, OldCol, OldColPrev, NewCol, NewColPrev As Integer
        Dim index As String
        Dim foundcomponentwhilehavingindex As Boolean
        Dim SomethingInFirst As String
        Dim value As String
        ' col_index counts the rows added under the current category, so it both positions the new
        ' rows and sets how far the outer loop jumps.
        Dim col_index, colFirst As Integer
        Dim rsmatch As New ADODB.Recordset
        Dim foundoldrow As Boolean
        Dim SomethingInFirstOne As Integer
        Dim colSecond, FromString_ins, ToString_ins As String
        Dim tempwindowname As String
        Dim OldColumn As Boolean
        Dim currentrow, ColFormula As Integer
        Dim ColBak As Integer
        Dim disableupdation As Boolean

        tempwindowname = windowname
        ' Only the part before the first "+" is used as the window name, so "Sales + Extra"
        ' becomes "Sales".
        If InStr(1, windowname, "+") > 0 Then
            windowname = Trim(Mid(Trim(windowname), 1, InStr(1, Trim(windowname), "+") - 1))
        End If

        currentrow = StartRow
        ' The jump skips the category row plus every row just added under it: with StartRow 5 the
        ' first row read is 6, and if two rows are added there the next row read is 6 + 2 + 1 = 9.
        ' msfg1.Rows grows as rows are added, so the bound is re-read on every pass.
        Do While currentrow + col_index + 1 < msfg1.Rows - 1
            currentrow = currentrow + col_index + 1
            col_index = 0
            ' A category row has "0" in column 9 and a non-empty, non-"-" column list in column
            ' 11.
            If Trim(msfg1.TextMatrix(currentrow, 9)) = "0" And Trim(msfg1.TextMatrix(currentrow, 11)) <> "-" And Trim(msfg1.TextMatrix(currentrow, 11)) <> "" Then
                index = Trim(msfg1.TextMatrix(currentrow, 14))
                foundrowsnew = False
                col_index = 0
                ' When AvoidCategory is True the category is skipped and no recordset is opened
                ' for it.
                If AvoidCategory(windowname, index) = True Then
                Else
                    ' An "F" in column 19 makes column 3, instead of column 1, the key column that
                    ' is checked and copied first.
                    If InStr(1, msfg1.TextMatrix(currentrow, 19), "F") > 0 Then
                        colFirst = 3
                    Else
                        colFirst = 1
                    End If

                    ' GST software reads only GST mappings. Otherwise, years before 2018 take
                    ' every mapping, and later years exclude GST ones.
                    If GST_Software = 1 Then
                        rsmatch.Open("select * from yearchange where (instr(1,Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & Replace(orgSubwindName, "'", "''") & "#" & Replace(windowname, "'", "''") & "') and (Trim(newindex)='" & Replace(index, "'", "''") & "') and (Ucase(Trim(GST))='YES')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Else
                        If ay_First_part < 2018 Then
                            rsmatch.Open("select * from yearchange where (instr(1,Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & Replace(orgSubwindName, "'", "''") & "#" & Replace(windowname, "'", "''") & "') and (Trim(newindex)='" & Replace(index, "'", "''") & "')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        Else
                            rsmatch.Open("select * from yearchange where (instr(1,Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & Replace(orgSubwindName, "'", "''") & "#" & Replace(windowname, "'", "''") & "') and (Trim(newindex)='" & Replace(index, "'", "''") & "') and (Ucase(Trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        End If
                    End If

                    'modified on 060815
                    For i = startrow_yrch To lastrow_yrch
                        ' Once at least one row has matched, the first later source row with a
                        ' different index ends the scan for this category.
                        If foundrowsnew = True And Trim(MSFGYRCH.TextMatrix(i, 14)) <> Trim(index) Then

                            rowsel = currentrow + col_index - 1
                            If InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0 Then
                                'check for 2 this index twice
                                ColBak = colsel
                                ' checkforaddrow reads colsel, so it briefly points at colFirst
                                ' and is then restored.
                                colsel = colFirst
                                Call checkforaddrow(msfg1, 0)
                                colsel = ColBak
                            End If
                            Exit For
                        End If

                        ' A source row qualifies when it has the same index, "0" in column 9 and a
                        ' non-empty key cell.
                        If Trim(MSFGYRCH.TextMatrix(i, 14)) = index And Trim(MSFGYRCH.TextMatrix(i, 9)) = "0" And Trim(MSFGYRCH.TextMatrix(i, colFirst)) <> "" Then
                            foundrowsnew = True

                            If check_DB(MSFGYRCH.TextMatrix(i, colFirst), i, index, windowname) = False Then
                                'code added on 03072015
                                modiffound = False

                                ' A True result means ListItemsExistCheck handled the row, and
                                ' nothing is added or mapped for it.
                                If ListItemsExistCheck(windowname, msfg1, MSFGYRCH, i, currentrow, col_index, modiffound, True, False, -1, -1, Nothing) = True Then
                                Else
                                    modiffound = True
                                    col_index = col_index + 1
                                    rowsel = currentrow + col_index - 1
                                    ' addrow is called with rowsel set to currentrow + col_index -
                                    ' 1, and that same row then receives the copied values.
                                    Call addrow(msfg1, 0, False, False, False)
                                    ' Commas wrap both sides so that only whole column numbers
                                    ' match: for the list "13", ",13," does not contain ",3,", so
                                    ' column 3 is not filled.
                                    If InStr(1, "," & msfg1.TextMatrix(currentrow + col_index - 1, 11) & ",", "," & colFirst & ",") > 0 Then

                                        ' From 2022 on, values pass through GetModifiedListText
                                        ' instead of being copied as they are.
                                        If Not ay_First_part >= 2022 Then
                                            msfg1.TextMatrix(currentrow + col_index - 1, colFirst) = MSFGYRCH.TextMatrix(i, colFirst)
                                        Else
                                            msfg1.TextMatrix(currentrow + col_index - 1, colFirst) = GetModifiedListText(MSFGYRCH, windowname, MSFGYRCH.TextMatrix(i, colFirst), i, "", True, False)
                                        End If
                                    End If

                                End If

                                If modiffound = True Then
                                    If rsmatch.EOF = False And rsmatch.BOF = False Then
                                        ' Every mapping row is applied in turn to the row just
                                        ' added.
                                        Do While rsmatch.EOF = False
                                            foundoldrow = False
                                            ' From 2022 on, a mapping applies only if
                                            ' IsConditionColumnAcceptable accepts it for this
                                            ' source row.
                                            If ay_First_part >= 2022 Then
                                                If IsConditionColumnAcceptable(MSFGYRCH, rsmatch, i, 0) = True Then
                                                    foundoldrow = True
                                                End If
                                            Else
                                                foundoldrow = True
                                            End If

                                            If foundoldrow = True Then
                                                'columns of larger subwindow
                                                FromString_ins = Trim(rsmatch.Fields("oldcolumn").Value)
                                                ToString_ins = Trim(rsmatch.Fields("newcolumn").Value)
                                                If FromString_ins <> "" And ToString_ins <> "" Then
                                                    ' The old and new lists are paired by position. For
                                                    ' oldcolumn "2\3" and newcolumn "4\5", source column
                                                    ' 2 goes to column 4 and source column 3 goes to
                                                    ' column 5. A trailing "\" lets the loop treat the
                                                    ' last entry like the others.
                                                    FromString_ins = FromString_ins & "\"
                                                    ToString_ins = ToString_ins & "\"
                                                    'convert all old and new columns into variables since more than 1 old column can be merged into one new
                                                    Do While InStr(1, FromString_ins, "\") > 0
                                                        OldColPrev = Val(Mid(FromString_ins, 1, (InStr(1, FromString_ins, "\") - 1)))
                                                        NewColPrev = Val(Mid(ToString_ins, 1, (InStr(1, ToString_ins, "\") - 1)))
                                                        If Not ay_First_part >= 2022 Then
                                                            msfg1.TextMatrix(currentrow + col_index - 1, NewColPrev) = MSFGYRCH.TextMatrix(i, OldColPrev)
                                                        Else
                                                            msfg1.TextMatrix(currentrow + col_index - 1, NewColPrev) = GetModifiedListText(MSFGYRCH, windowname, MSFGYRCH.TextMatrix(i, OldColPrev), i, "", True, False)
                                                        End If
                                                        ' When ChkPrevYearInput returns True, the copied
                                                        ' cell is marked as final input.
                                                        If ChkPrevYearInput(MSFGYRCH, OldColPrev, i, windowname, Trim(rsmatch.Fields("oldindex").Value), windowname, Trim(rsmatch.Fields("newindex").Value), NewColPrev) = True Then
                                                            ImportedCellMakeInputFinal(msfg1, NewColPrev, currentrow + col_index - 1, False, "")
                                                        End If
                                                        ' Copying into any column other than the key column
                                                        ' triggers formula processing on the new row, with
                                                        ' rowsel saved in ColFormula and restored
                                                        ' afterwards.
                                                        If NewColPrev <> colFirst Then
                                                            ColFormula = rowsel
                                                            rowsel = currentrow + col_index - 1
                                                            processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                                                            rowsel = ColFormula
                                                        End If
                                                        ToString_ins = Mid(ToString_ins, (InStr(1, ToString_ins, "\") + 1))
                                                        FromString_ins = Mid(FromString_ins, (InStr(1, FromString_ins, "\") + 1))
                                                    Loop
                                                End If
                                            End If

                                            rsmatch.MoveNext()
                                        Loop
                                        ' Rewinding lets the same mappings be reused for the next
                                        ' matching source row of this category.
                                        rsmatch.MoveFirst()
                                    End If
                                    ' On the main window, a child-window reference in column 17 is
                                    ' followed only when both the source row and the new row have
                                    ' one.
                                    If flgMainWind = True And Trim(MSFGYRCH.TextMatrix(i, 17)) <> "" And Trim(MSFGYRCH.TextMatrix(i, 17)) <> "-" Then
                                        If Trim(msfg1.TextMatrix(currentrow + col_index - 1, 17)) <> "" And Trim(msfg1.TextMatrix(currentrow + col_index - 1, 17)) <> "-" Then
                                            If InStr(1, MSFGYRCH.TextMatrix(i, 17), "+") > 0 Then
                                                ' The part of the reference before "+" is checked
                                                ' with ChkRowDelForsw, and the child window is
                                                ' opened only when that check returns False.
                                                SomethingInFirst = Mid(MSFGYRCH.TextMatrix(i, 17), 1, InStr(1, MSFGYRCH.TextMatrix(i, 17), "+") - 1)
                                                If ChkRowDelForsw(SomethingInFirst) = False Then
                                                    msfg1.Col = 1
                                                    msfg1.Row = currentrow + col_index - 1
                                                    rowsel = msfg1.Row
                                                    ' colsel becomes the last number in column 11, so
                                                    ' the list "1,3,5" gives 5.
                                                    colsel = Val(Trim(Mid(Trim(msfg1.TextMatrix(currentrow + col_index - 1, 11)), InStrRev(Trim(msfg1.TextMatrix(currentrow + col_index - 1, 11)), ",") + 1)))
                                                    ' totalsubwindowcolumns is saved because opening the
                                                    ' child window can change it, and it is restored
                                                    ' afterwards.
                                                    SomethingInFirstOne = totalsubwindowcolumns
                                                    disableupdation = False

                                                    gotochildwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MSFGYRCH.TextMatrix(i, 17)), matchrows, True, GetGridIndex(MSFGYRCH, "", ""), orgSubwindName, disableupdation)

                                                    totalsubwindowcolumns = SomethingInFirstOne
                                                    ' If the child window sets disableupdation, the
                                                    ' recordset is closed and the whole run stops.
                                                    If disableupdation = True Then
                                                        rsmatch.Close()
                                                        Exit Sub
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If 'code added on 03072015
                            End If
                        End If
                    Next i
                    ' The recordset is closed for each category because the next category opens it
                    ' with a different index.
                    rsmatch.Close()
                End If
            End If
        Loop
        rsmatch = Nothing
        Exit Sub
' Any runtime error is logged with the method name, and the recordset is closed through
' close_recordsetcommon.
ErrHandler:
        msglog(Err.Description & Space(10) & "special_sw_getrowsofcategoryyrch", False, True)
        close_recordsetcommon(rsmatch, 0, 0, True)
    End Sub

End Module
