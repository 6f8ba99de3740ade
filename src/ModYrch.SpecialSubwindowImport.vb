' Copies values from the MSFGYRCH-style source grid into a target grid and removes rows left
' empty. CHKandDO_SpecialSubwindow_YRCH is the entry point. It looks up the MDIItax.MSFGSWB4YRCH
' grid for the subwindow, calls special_sw_getinputsfromfileyrch to copy mapped values, stores the
' largest "+" suffix from column 17 in the target grid's Tag, and then clears the source grid. The
' copy step matches rows on the key in column 8 and reads column pairs from the yearchange table.
' It recalculates rows through processformula and can open linked child windows.
' DeleteBlankFlexRowsYRCH is a separate pass that deletes candidate rows whose input columns are
' blank, and each routine logs its errors through msglog.
#Region "Imports"
Imports ADODB
Imports AxwingridCAERPV1
#End Region

Partial Module ModYrch

    ''' <summary>
    ''' Deletes a row only when every test holds. Column 9 is "0", column 11 is not "1", column 17
    ''' has no "+" and column 19 has no "F". Column 14 must equal the next row's column 14, and the
    ''' checked input columns must be blank. Because of the column 14 test, the last row of a run
    ''' with the same column 14 value is never removed.
    ''' </summary>
    Public Sub DeleteBlankFlexRowsYRCH(ByRef GrdYrch As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L0
        Dim flgDeleteRow As Boolean
        Dim col1 As Integer
        Dim col2 As Integer
        Dim flgBlankRow As Boolean
        Dim srtCol As Integer
        ' Scanning starts here. For the MSFGYRCH grid it is moved past the header rows and the
        ' leading "MAIN" rows whose column 8 starts with "0".
        Dim firstMainRow As Integer = 0
        Dim MSFG1 As AxwingridCAERPV1.Axwingrid = GrdYrch
        ' For example, rows "A", "MAIN" (col 8 "0.1"), "MAIN" (col 8 "2") give firstMainRow = 2,
        ' so rows 0 and 1 are never examined.
        If UCase$(Trim(getGridname(GrdYrch))) = "MSFGYRCH" Then
            Do While UCase$(Trim(MSFG1.get_TextMatrix(firstMainRow, 0))) <> "MAIN"
                firstMainRow = firstMainRow + 1
            Loop
            Do While UCase$(Trim(MSFG1.get_TextMatrix(firstMainRow, 0))) = "MAIN"
                If Left$(LTrim(MSFG1.get_TextMatrix(firstMainRow, 8)), 1) = "0" Then
                    firstMainRow = firstMainRow + 1
                Else
                    Exit Do
                End If
            Loop
        End If
        ' The upper bound is Rows - 2 because each row is compared with the row after it. The
        ' bound is evaluated only once, so it does not shrink as rows are removed.
        For rr As Integer = firstMainRow To MSFG1.Rows - 2 'bcoz we need to compare current rowindex and rowindex next to it.
            ' Re-checks the live row count after RemoveItem, because the For limit still reflects
            ' the original size of the grid.
            If rr > MSFG1.Rows - 2 Then Exit For
            flgDeleteRow = False
            If Trim(MSFG1.get_TextMatrix(rr, 9)) = "0" Then
                If Trim(MSFG1.get_TextMatrix(rr, 14)) = Trim(MSFG1.get_TextMatrix(rr + 1, 14)) Then
                    If InStr(1, MSFG1.get_TextMatrix(rr, 19), "F") = 0 Then
                        If InStr(1, MSFG1.get_TextMatrix(rr, 17), "+") = 0 Then
                            If Trim(MSFG1.get_TextMatrix(rr, 11)) <> "1" Then
                                ' When ay_First_part is at least 2020, a column 27 marker
                                ' (case-insensitive) makes column 1 count as an input column.
                                ' Without the marker, a non-blank column 1 is only the entry
                                ' condition.
                                If ay_First_part >= 2020 And InStr(1, MSFG1.get_TextMatrix(rr, 27), "$%FirstcolNR$%", vbTextCompare) > 0 Then flgDeleteRow = True
                                If Trim(MSFG1.get_TextMatrix(rr, 1)) <> "" Or flgDeleteRow Then
                                    flgBlankRow = True
                                    If flgDeleteRow Then
                                        srtCol = 1
                                    Else
                                        srtCol = 2
                                    End If
                                    ' The row stays a candidate only if columns srtCol through 7
                                    ' are all blank after trimming.
                                    For col1 = srtCol To 7
                                        If Trim(MSFG1.get_TextMatrix(rr, col1)) <> "" Then
                                            flgBlankRow = False
                                            Exit For
                                        End If
                                    Next col1
                                    If flgBlankRow Then
                                        Dim OpIndx As Integer
                                        ' For the MSFGYRCH grid only one or two columns are
                                        ' checked: 35 before 2016, or both 35 and 36 from 2016.
                                        ' Backslashes are stripped before the blank test, so a
                                        ' value of "\\" counts as blank.
                                        If UCase$(Trim(getGridname(GrdYrch))) = "MSFGYRCH" Then
                                            If ay_First_part < 2016 Then
                                                OpIndx = 35
                                            Else
                                                OpIndx = 36
                                                If Trim(MSFG1.get_TextMatrix(rr, 35)) <> "" Then
                                                    flgBlankRow = False
                                                End If
                                            End If
                                            If Trim(Replace$(MSFG1.get_TextMatrix(rr, OpIndx), "\", "")) <> "" Then
                                                flgBlankRow = False
                                            End If
                                        Else
                                            If ay_First_part < 2016 Then
                                                srtCol = 35
                                            Else
                                                srtCol = 36
                                            End If
                                            ' For other grids, every column from 35 or 36 up to
                                            ' the last column must be blank.
                                            For col2 = srtCol To MSFG1.Cols - 1
                                                If Trim(MSFG1.get_TextMatrix(rr, col2)) <> "" Then
                                                    flgBlankRow = False
                                                    Exit For
                                                End If
                                            Next col2
                                        End If
                                        If flgBlankRow Then
                                            MSFG1.RemoveItem(rr)
                                            ' Steps back after the removal so the For increment
                                            ' lands on the row that moved up into position rr, and
                                            ' that row is tested too.
                                            rr = rr - 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next rr
        MSFG1 = Nothing

        Exit Sub
' Errors, including running past the grid while searching for "MAIN", end up here and are logged,
' not raised. Rows already removed stay removed.
L0:
        msglog(Err.Description & Space(10) & "DeleteBlankFlexRowsYRCH", False, True)
    End Sub

    ''' <summary>
    ''' Runs only on the form named FRMFBT and only when a source grid index is found whose Tag is
    ''' not empty. With DeleteYRCH True it skips the import and only clears the source grid.
    ''' </summary>
    Public Sub CHKandDO_SpecialSubwindow_YRCH(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, SubWindName As String, Optional ByRef DeleteYRCH As Boolean = False)
        Dim index As Integer
        On Error GoTo L0
        If UCase$(msfg1.FindForm.Name) <> "FRMFBT" Then Exit Sub

        'Checking whether the tax data specifies that this subwind is involved..
        If Get_FRM1GrdIndx_GivenWindowYRCH(SubWindName & "_YRCH", index, True, "") Then
            If MDIItax.MSFGSWB4YRCH(index).Tag = "" Then Exit Sub
        Else
            Exit Sub
        End If
        'Use the information Like the Row Numbers )
        'for indexing, And subwindow mapped to from ay.Mdb (Grid
        'info) and values previously input in ay. mdb, and
        'Do the filtration.
        Dim rr As Integer
        Dim rr1 As Integer
        ' The diff-index import runs after the standard import and only for GST_Software = 1 with
        ' ay_First_part of 2021 or later.
        If DeleteYRCH = False Then
            special_sw_getinputsfromfileyrch(ConOtherAY, msfg1, MDIItax.MSFGSWB4YRCH(index), "", 0, SubWindName, True, SubWindName)
            If GST_Software = 1 And ay_First_part >= 2021 Then
                special_sw_getinputsfromfileyrch_diff_index(ConOtherAY, msfg1, MDIItax.MSFGSWB4YRCH(index), "", 0, SubWindName, True, SubWindName)
            End If
            For rr = 0 To msfg1.Rows - 1
                If InStr(1, msfg1.get_TextMatrix(rr, 17), "+") > 0 Then
                    ' Reads the number after the first "+" in column 17, and the Tag keeps the
                    ' largest one. For example, "AB+12" gives 12, so a Tag of "5" becomes 12. Val
                    ' returns 0 for a non-numeric suffix, which leaves the Tag unchanged.
                    rr1 = Val(Mid$(msfg1.get_TextMatrix(rr, 17), InStr(1, msfg1.get_TextMatrix(rr, 17), "+") + 1))
                    If rr1 > Val(msfg1.Tag) Then msfg1.Tag = rr1
                End If
            Next rr
            dataentered = True
        End If
        ' Clears the source grid on both paths, after the import when one ran, so the same source
        ' data is not applied twice.
        ClearITRGrid(MDIItax.MSFGSWB4YRCH(index))

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "CHKandDO_SpecialSubwindow_YRCH", False, True)
    End Sub

    ''' <summary>
    ''' msfg1 is the target grid and MSFGYRCH is the source. Rows whose column 9 is not "0" and
    ''' whose column 11 is not blank are filled from the first source row in the window's range with
    ''' the same column 8 key.
    ''' </summary>
    Public Sub special_sw_getinputsfromfileyrch(ByRef ConnYrCh As ADODB.Connection,
                                               ByRef msfg1 As AxwingridCAERPV1.Axwingrid,
                                               ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid,
                                               ByRef filename As String, StartRow As Integer, windowname As String, flgMainWind As Boolean, orgSubwindName As String)
        On Error GoTo L0
        Dim arrIndex() As Integer = Nothing
        Dim Recs As New ADODB.Recordset
        Dim i As Integer
        Dim rr As Integer
        Dim srr As Integer
        Dim erw As Integer
        Dim index As Integer
        Dim flgdontprocess As Boolean
        Dim rowsel As Integer
        Dim prevTotalCols As Integer
        Dim chng As Boolean = False

        Dim ChangeFromOldCol As String
        Dim ChangeToNewCol As String
        Dim tmpstr As String
        Dim dummy As String

        ' Drops any "+suffix" from the window name, so "WIN+3" is matched as "WIN".
        If InStr(windowname, "+") > 0 Then
            windowname = Trim(Mid$(Trim(windowname), 1, InStr(1, Trim(windowname), "+") - 1))
        End If
        Dim Yrch_Start As Integer = 0
        ' A main window uses the source rows from 0 up to the row before the first one whose
        ' column 0 holds "+". If no such row exists, the loop leaves srr at Rows, and the
        ' decrement makes it the last row.
        If flgMainWind Then
            'It is a Main window
            If ChkRowDelForsw(windowname & "_MAIN") Then
                Exit Sub
            End If
            For srr = 0 To MSFGYRCH.Rows - 1
                If InStr(1, MSFGYRCH.get_TextMatrix(srr, 0), "+") > 0 Then
                    Exit For
                End If
            Next srr
            srr = srr - 1
        Else
            ' A subwindow uses the contiguous block of source rows whose column 0 equals the
            ' window name, ignoring case. Yrch_Start is its first row and srr its last.
            For Yrch_Start = 0 To MSFGYRCH.Rows - 1
                If UCase$(Trim(MSFGYRCH.get_TextMatrix(Yrch_Start, 0))) = UCase$(Trim(windowname)) Then Exit For
            Next Yrch_Start
            For srr = Yrch_Start To MSFGYRCH.Rows - 1
                If UCase$(Trim(MSFGYRCH.get_TextMatrix(srr, 0))) <> UCase$(Trim(windowname)) Then Exit For
            Next srr
            srr = srr - 1
        End If

        For rr = StartRow To msfg1.Rows - 1
            If Trim(msfg1.get_TextMatrix(rr, 9)) <> "0" And Trim(msfg1.get_TextMatrix(rr, 11)) <> "" Then
                dummy = Trim(msfg1.get_TextMatrix(rr, 8))
                ' Rows whose column 8 differs are skipped. Only the first matching source row is
                ' used, because the Exit For at the loop's end leaves after one match.
                For erw = Yrch_Start To srr
                    If Trim(MSFGYRCH.get_TextMatrix(erw, 8)) <> dummy Then Continue For
                    flgdontprocess = False
                    Dim tmp As String = ""
                    ' A main-window source row whose column 17 reads like "CHILD+n" points to a
                    ' child window. If that child is flagged by ChkRowDelForsw, the target row
                    ' gets no import at all.
                    If flgMainWind And Trim(MSFGYRCH.get_TextMatrix(erw, 17)) <> "" And
                        Trim(MSFGYRCH.get_TextMatrix(erw, 17)) <> "-" Then
                        If InStr(1, MSFGYRCH.get_TextMatrix(erw, 17), "+") > 0 Then
                            tmp = Mid$(MSFGYRCH.get_TextMatrix(erw, 17), 1, InStr(1, MSFGYRCH.get_TextMatrix(erw, 17), "+") - 1)

                            If ChkRowDelForsw(tmp) Then
                                flgdontprocess = True
                            End If
                        End If

                    End If
                    If flgdontprocess Then Exit For
                    ' Wrapping column 11 in commas matches a "1" that stands alone in the list.
                    ' For example, "1,4" matches but "11,4" does not.
                    If InStr(1, "," & msfg1.get_TextMatrix(rr, 11) & ",", ",1,") > 0 Then
                        If InStr(1, MSFGYRCH.get_TextMatrix(erw, 1), ":") > 0 And
                           InStr(1, msfg1.get_TextMatrix(rr, 1), ":") > 0 Then
                            ' Keeps the target's label up to and including the colon and takes the
                            ' text after the colon from the source. For example, "Name: x" with
                            ' source "Item: y" becomes "Name: y".
                            msfg1.set_TextMatrix(rr, 1, Mid$(msfg1.get_TextMatrix(rr, 1), 1, InStr(1, msfg1.get_TextMatrix(rr, 1), ":")) & Mid$(MSFGYRCH.get_TextMatrix(erw, 1), InStr(1, MSFGYRCH.get_TextMatrix(erw, 1), ":") + 1))
                        End If
                    End If
                    ' Column 1, or column 3 when column 19 has "F", is the one column that does
                    ' not trigger a formula recalculation when it is written.
                    If InStr(1, msfg1.get_TextMatrix(rr, 19), "F") > 0 Then
                        index = 3
                    Else
                        index = 1
                    End If

                    ' Single quotes are doubled because these values are built into the SQL text.
                    Dim sqlStatus As String = Replace(CurStatus_Char, "'", "''")
                    Dim sqlWindow As String = Replace(orgSubwindName & "#" & windowname, "'", "''")
                    Dim sqlIndex As String = Replace(dummy, "'", "''")
                    ' The yearchange rows are filtered by status, window name
                    ' ("orgSubwind#window") and new index. Which query runs depends on
                    ' GST_Software and ay_First_part, and for 2021 onward under GST the old index
                    ' must also equal the key.
                    If GST_Software <> 1 Then
                        If ay_First_part < 2018 Then
                            Recs.Open("select * from yearchange where (instr(1,Status,'" & sqlStatus & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & sqlWindow & "') and (Trim(newindex)='" & sqlIndex & "')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
                        Else
                            Recs.Open("select * from yearchange where (instr(1,Status,'" & sqlStatus & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & sqlWindow & "') and (Trim(newindex)='" & sqlIndex & "') and (Ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
                        End If
                    Else
                        If ay_First_part >= 2021 Then
                            Recs.Open("select * from yearchange where (instr(1,Status,'" & sqlStatus & "')<=0 or isnull(status) = true) and (Trim(oldindex)='" & sqlIndex & "') and (ucase(trim(newwindowname))='" & sqlWindow & "') and (Trim(newindex)='" & sqlIndex & "') and (Ucase(trim(GST))='YES')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
                        Else
                            Recs.Open("select * from yearchange where (instr(1,Status,'" & sqlStatus & "')<=0 or isnull(status) = true) and (ucase(trim(newwindowname))='" & sqlWindow & "') and (Trim(newindex)='" & sqlIndex & "') and (Ucase(trim(GST))='YES')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
                        End If
                    End If

                    If Recs.EOF = False And Recs.BOF = False Then
                        Do While Recs.EOF = False
                            Dim addRec_YRCH As Boolean = False
                            ' GST_Software = 0 accepts every row. From 2022 under GST, a row is
                            ' used only if IsConditionColumnAcceptable approves it for this source
                            ' row.
                            If GST_Software = 0 Then
                                addRec_YRCH = True
                            ElseIf ay_First_part >= 2022 Then
                                If IsConditionColumnAcceptable(MSFGYRCH, Recs, erw, 0) Then addRec_YRCH = True
                            Else
                                addRec_YRCH = True
                            End If
                            If addRec_YRCH = True Then
                                ChangeFromOldCol = Trim(Recs.Fields("oldcolumn").Value)
                                ChangeToNewCol = Trim(Recs.Fields("newcolumn").Value)
                                If ChangeFromOldCol = "" Or ChangeToNewCol = "" Then

                                Else
                                    ' oldcolumn and newcolumn are backslash-separated column lists
                                    ' paired by position. A trailing "\" is appended so the loop
                                    ' can take one item per pass. For example, "3\5" and "4\6"
                                    ' copy source column 3 to target column 4, then 5 to 6.
                                    ChangeFromOldCol = ChangeFromOldCol & "\"
                                    ChangeToNewCol = ChangeToNewCol & "\"
                                    Do While InStr(1, ChangeFromOldCol, "\") > 0
                                        i = Val(Mid$(ChangeFromOldCol, 1, InStr(1, ChangeFromOldCol, "\") - 1))
                                        tmpstr = Val(Mid$(ChangeToNewCol, 1, InStr(1, ChangeToNewCol, "\") - 1))
                                        ' From 2020 the copied text goes through
                                        ' GetModifiedListText before it is written. Earlier years
                                        ' copy it unchanged.
                                        If ay_First_part >= 2020 Then
                                            msfg1.set_TextMatrix(rr, tmpstr, GetModifiedListText(MSFGYRCH, windowname, MSFGYRCH.get_TextMatrix(erw, i), erw, "", True, True))
                                        Else
                                            msfg1.set_TextMatrix(rr, tmpstr, MSFGYRCH.get_TextMatrix(erw, i))
                                        End If
                                        ' When ChkPrevYearInput approves the copied cell,
                                        ' ImportedCellMakeInputFinal is called on the target cell.
                                        If ChkPrevYearInput(MSFGYRCH, i, erw, windowname, Trim(Recs.Fields("oldindex").Value), windowname, Trim(Recs.Fields("newindex").Value), tmpstr) = True Then
                                            ImportedCellMakeInputFinal(msfg1, tmpstr, rr, False, "")
                                        End If
                                        ' processformula reads filemodule.rowsel, so the row
                                        ' pointer is set to rr for the call and restored
                                        ' afterward.
                                        If tmpstr <> index Then
                                            rowsel = filemodule.rowsel
                                            filemodule.rowsel = rr
                                            processformula(msfg1, rr, False, False, False, False, False, False, "", 0)
                                            filemodule.rowsel = rowsel
                                        End If
                                        ChangeToNewCol = Mid$(ChangeToNewCol, InStr(1, ChangeToNewCol, "\") + 1)
                                        ChangeFromOldCol = Mid$(ChangeFromOldCol, InStr(1, ChangeFromOldCol, "\") + 1)
                                    Loop
                                End If
                            End If
                            Recs.MoveNext()
                        Loop
                    End If

                    ' Closes after each source row so the same Recordset object can be reopened
                    ' for the next one.
                    Recs.Close()
                    ' Only a linked main-window row reaches this branch. colsel takes the last
                    ' comma item of column 11, so "1,4" gives 4.
                    If tmp <> "" Then
                        msfg1.Col = 1
                        msfg1.Row = rr
                        filemodule.rowsel = rr
                        filemodule.colsel = Val(Trim(Mid$(Trim(msfg1.get_TextMatrix(rr, 11)), InStrRev(Trim(msfg1.get_TextMatrix(rr, 11)), ",") + 1)))
                        ' totalsubwindowcolumns is saved and restored around the child-window
                        ' call.
                        prevTotalCols = totalsubwindowcolumns
                        chng = False
                        gotochildwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MSFGYRCH.get_TextMatrix(erw, 17)), arrIndex, True, GetGridIndex(MSFGYRCH, "", ""), orgSubwindName, chng)
                        totalsubwindowcolumns = prevTotalCols
                        ' If the child window reports a change, the whole import stops and the
                        ' category step below does not run.
                        If chng Then Exit Sub
                    End If
                    Exit For
                Next erw
            End If
        Next rr
        arrIndex = Nothing
        ' Category rows are filled for the same source range, but only when GST_Software is 0 or
        ' when it is 1 before 2021.
        If GST_Software = 0 Or (GST_Software = 1 And ay_First_part < 2021) Then
            special_sw_getrowsofcategoryyrch(ConnYrCh, msfg1, MSFGYRCH, filename, StartRow, windowname, flgMainWind, Yrch_Start, srr, orgSubwindName)
        End If
        Recs = Nothing

        Exit Sub
' On error the failure is logged and the Recordset is closed through close_recordsetcommon. Cells
' written before the error keep their new values.
L0:
        arrIndex = Nothing
        dummy = Err.Description & Space(10) & "special_sw_getinputsfromfileyrch"
        msglog(dummy, False, True)
        close_recordsetcommon(Recs, 0, 0, True)
    End Sub

End Module
