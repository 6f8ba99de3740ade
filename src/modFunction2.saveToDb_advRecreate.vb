' Writes the rows of MSFGrecreateOthers that apply to the current form (column 3 contains "," plus
' the form name from its fifth character, plus ",") into a per-year ITR_MIS database as INSERT
' statements. A first pass copies each matched row's value count and "^"-joined values from
' MSFGforms into columns 9 and 10. The grid is then sorted, and consecutive rows with the same
' column 4 table name are gathered into one statement, with column 5 as the target column. Runs of
' rows with a non-blank column 6 are laid out in a temporary grid, pruned of empty rows and stored
' as one XML value. The grid's sort order and column count are restored at the end.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2

    Public Sub saveToDb_advRecreate(ByRef recreateAssyr As String, ByRef AssNamPAN As String)
        On Error GoTo L0
        Dim XBLNK As Boolean, j As Integer, m As Integer, k As Integer, n As Integer
        Dim cnt As Integer
        Dim valu As Integer, ky As Integer, filldtFrmName As String, pvouch As Integer

        Dim tmpStr As String, tmpstr1 As String, fndval As String

        Dim ValArr() As String, LastVal As String, rgvalArr() As String, ILastVal As Integer, rgILastVal As Integer
        Dim rgVal_forgetPVW As String, rgVal As String
        Dim assnamPanTmp As String
        Dim Strquery As String

        Dim AdoConn As ADODB.Connection
        Dim IsRecords As Integer
        Dim Grd As AxwingridCAERPV1.Axwingrid
        Dim AssNm_Pan As String
        Dim RowLoopcnt As Integer
        Dim updatefileldVal As String
        Dim scratchCols As Boolean

        tmpStr = "" : LastVal = ""

        valu = 1 : pvouch = 1 : cnt = 1

        ' Two scratch columns are added for the duration of the routine. The flag set next lets
        ' the error handler remove them only if they were actually added.
        MDIItax.MSFGrecreateOthers.Cols = MDIItax.MSFGrecreateOthers.Cols + 2
        scratchCols = True

        For j = 1 To MDIItax.MSFGrecreateOthers.Rows - 1

            If InStr(1, MDIItax.MSFGrecreateOthers.TextMatrix(j, 3), "," & Mid(filemodule.frmforms_form_name, 5) & ",", CompareMethod.Text) > 0 Then

                ' The search resumes at cnt, one past the previous match. A row whose match sits
                ' above an earlier match is therefore never found, so both grids must list shared
                ' keys in the same order.
                For m = cnt To MDIItax.MSFGforms.Rows - 1


                    If MDIItax.MSFGrecreateOthers.TextMatrix(j, 1) = MDIItax.MSFGforms.TextMatrix(m, 1) Then

                        MDIItax.MSFGrecreateOthers.TextMatrix(j, 9) = MDIItax.MSFGforms.TextMatrix(m, 6)


                        ' Column 6 of MSFGforms holds the index of the last value column. For a
                        ' value of 9, columns 7 to 9 are joined as "a^b^c^", leaving a trailing
                        ' "^". For a value of 7 or less, only column 7 is taken.
                        If CDbl(MDIItax.MSFGforms.TextMatrix(m, 6)) > 7 Then
                            tmpstr1 = ""
                            For k = 7 To CDbl(MDIItax.MSFGforms.TextMatrix(m, 6))

                                tmpstr1 = tmpstr1 & MDIItax.MSFGforms.TextMatrix(m, k) & "^"

                            Next

                        Else
                            tmpstr1 = MDIItax.MSFGforms.TextMatrix(m, 7)

                        End If
                        MDIItax.MSFGrecreateOthers.TextMatrix(j, 10) = tmpstr1
                        cnt = m + 1
                        Exit For
                    End If
                Next

            Else

            End If

        Next

        Dim sortfrmVal, sortfrmIndex As String

        ' The grouping loop below flushes a statement each time column 4 changes. This sort on
        ' columns 4 and 5 therefore decides how many statements one table receives.
        sortfrmVal = 4 & "#" & 5 & "," & 5 & "#" & 5
        sortfrmIndex = 4 & "#" & 5
        modTB.Sort_GridData(MDIItax.MSFGrecreateOthers, 1, 1, MDIItax.MSFGrecreateOthers.Rows - 1, sortfrmVal, sortfrmIndex)

        ky = 1 : AdoConn = New ADODB.Connection
        ' The database name is built from the assessment year. For AssYear "2023-2024", Mid(…,3,2)
        ' gives "23" and Mid(…,8,2) gives "24", so the name is "ITR_MIS2324".
        AdoConn.ConnectionString = modFunction4.GetConStr("ITR_MIS" & Mid(filemodule.AssYear, 3, 2) & Mid(filemodule.AssYear, 8, 2))
        AdoConn.Open()
        updatefileldVal = ""
        filldtFrmName = "msfgtemp_SG"
        ' A temporary grid is added to frmmain to lay out multi-value data for XML serialisation.
        ' It is removed again on both the normal and the error exit.
        ModFilter.addGridControl(frmmain, filldtFrmName)
        ' IsRecords is -1 until the first matching row. After that it holds the previously
        ' processed row, whose column 4 is compared against the current row to detect a table
        ' change.
        IsRecords = -1
        Grd = frmmain.Controls.Item(filldtFrmName)

        For RowLoopcnt = 1 To MDIItax.MSFGrecreateOthers.Rows - 1

            If InStr(1, MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 3), "," & Mid(filemodule.frmforms_form_name, 5) & ",", CompareMethod.Text) > 0 Then
                If IsRecords = -1 Then
                    IsRecords = RowLoopcnt
                End If

                ' A non-blank column 6 marks a sub-field row; all of its sub-fields are stored
                ' together as one XML value. Rows with a blank column 6 take the single-value
                ' branch further down.
                If Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 6)) <> "" Then
                    ' When the table changes, the pending statement for the previous table is
                    ' executed first. Both strings are then cleared so a new statement can begin.
                    If UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(IsRecords, 4))) <> UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 4))) Then
                        If Not (Trim(LastVal) = "") And Not (Trim(tmpStr) = "") Then
                            ' For the "General Info" table only, the key passed on gets
                            ' "\[DATE_TIME]#" plus the current timestamp appended.
                            If UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(IsRecords, 4))) = UCase(Trim("General Info")) Then
                                assnamPanTmp = AssNamPAN & "\" + "[DATE_TIME]" & "#" & Format(Now, "dd-MMM-yyyy HH:mm:ss")
                            Else
                                assnamPanTmp = AssNamPAN
                            End If

                            Strquery = AddAssNmPan_ITRMIS(1, assnamPanTmp, tmpStr, LastVal)
                            AdoConn.Execute(Strquery)
                        End If

                        tmpStr = ""
                        LastVal = ""

                    End If

                    ' The temporary grid is reset to a single header cell, "Rowid", before each
                    ' run is laid out.
                    CObj(frmmain.Controls(filldtFrmName)).rows = 1
                    CObj(frmmain.Controls(filldtFrmName)).cols = 1

                    Call CObj(frmmain.Controls(filldtFrmName)).Clear()
                    CObj(frmmain.Controls(filldtFrmName)).set_TextMatrix(0, 0, "Rowid")

                    ky = RowLoopcnt

                    ' RowLoopcnt is extended over the following rows that have a non-blank column
                    ' 6 and the same column 4 and column 5 as row ky. Because RowLoopcnt is also
                    ' the outer loop variable, the outer loop skips the rows consumed here. For
                    ' example, if rows 5 to 7 match, ky is 5, RowLoopcnt ends at 7, and the next
                    ' outer pass starts at row 8.
                    For k = ky To MDIItax.MSFGrecreateOthers.Rows - 1
                        If Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6)) = "" Then
                            Exit For
                        Else
                            If (UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(ky, 5))) <> UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 5)))) Or (UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(ky, 4))) <> UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 4)))) Then
                                Exit For
                            Else
                                RowLoopcnt = k
                            End If
                        End If
                    Next

                    ' When the run spans more than one row, only that row range is sorted
                    ' numerically by column 8.
                    If ky <> RowLoopcnt Then
                        MDIItax.MSFGrecreateOthers.Col = 8 ' target column for sorting.
                        MDIItax.MSFGrecreateOthers.Row = ky
                        MDIItax.MSFGrecreateOthers.RowSel = RowLoopcnt
                        MDIItax.MSFGrecreateOthers.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
                    End If


                    ' rgVal lists each distinct column 6 name as "[name]," and rgVal_forgetPVW
                    ' lists the row index of its first occurrence at the same position. A later
                    ' duplicate appends its column 10 to the first row's column 10 with "^" and is
                    ' then blanked. For example, if rows 5 and 7 both hold "[Amt]", row 5 ends
                    ' with its own values, then "^", then row 7's values.
                    rgVal = "" : rgVal_forgetPVW = ""


                    For k = ky To RowLoopcnt

                        If InStr(1, MDIItax.MSFGrecreateOthers.TextMatrix(k, 3), "," & Mid(filemodule.frmforms_form_name, 5) & ",", CompareMethod.Text) > 0 Then


                            If (InStr(1, "," & rgVal & ",", ",[" & Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6)) & "]" & ",", CompareMethod.Text) > 0) Then


                                ValArr = Split(rgVal, ",")

                                ILastVal = IIf(rgVal = "", -1, UBound(ValArr))

                                rgvalArr = Split(rgVal_forgetPVW, ",")

                                rgILastVal = IIf(rgVal_forgetPVW = "", -1, UBound(rgvalArr))
                                For n = LBound(ValArr) To ILastVal

                                    If UCase(Trim(ValArr(n))) = "[" & UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6))) & "]" Then
                                        MDIItax.MSFGrecreateOthers.TextMatrix(rgvalArr(n), 10) = MDIItax.MSFGrecreateOthers.TextMatrix(rgvalArr(n), 10) & "^" & MDIItax.MSFGrecreateOthers.TextMatrix(k, 10)
                                        MDIItax.MSFGrecreateOthers.TextMatrix(k, 10) = ""
                                    End If
                                Next
                            Else ' If frmfldName. Not in array
                                rgVal = rgVal & "[" & Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6)) & "]" & ","
                                rgVal_forgetPVW = rgVal_forgetPVW & CStr(k) & ","


                            End If

                        Else
                        End If
                    Next

                    ' AssNm_Pan collects the column 6 names of rows whose column 1 contains "RN".
                    ' Those columns are ignored when deciding whether a temporary-grid row is
                    ' empty.
                    AssNm_Pan = ""

                    rgVal = ""
                    For k = ky To RowLoopcnt 'Reading Values From master Grid
                        If InStr(1, MDIItax.MSFGrecreateOthers.TextMatrix(k, 3), "," & Mid(filemodule.frmforms_form_name, 5) & ",", CompareMethod.Text) > 0 Then

                            tmpstr1 = MDIItax.MSFGrecreateOthers.TextMatrix(k, 10)
                            ' Each distinct column 6 name becomes one temporary-grid column with
                            ' that name as its header. Its "^"-separated values are checked by
                            ' validatedata_4ItrMIS and written into rows 1 onward, and rows are
                            ' added as needed.
                            If InStr(1, "," & rgVal & ",", ",[" & Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6)) & "]" & ",", CompareMethod.Text) = 0 Then
                                rgVal = rgVal & "," & "[" & Trim(MDIItax.MSFGrecreateOthers.TextMatrix(k, 6)) & "]"
                                Grd.Cols = Grd.Cols + 1
                                Grd.set_TextMatrix(0, Grd.Cols - 1, MDIItax.MSFGrecreateOthers.TextMatrix(k, 6))

                                If InStr(1, MDIItax.MSFGrecreateOthers.TextMatrix(k, 1), "RN", CompareMethod.Text) > 0 Then AssNm_Pan = AssNm_Pan & MDIItax.MSFGrecreateOthers.TextMatrix(k, 6) & ","

                                ValArr = Split(tmpstr1, "^")
                                ILastVal = IIf(tmpstr1 = "", -1, UBound(ValArr))

                                For m = LBound(ValArr) To ILastVal

                                    fndval = ValArr(m)
                                    fndval = validatedata_4ItrMIS(fndval, MDIItax.MSFGrecreateOthers.TextMatrix(k, 7), True)
                                    If (m + 1) > Grd.rows - 1 Then
                                        Grd.rows = Grd.rows + 1
                                    End If

                                    Grd.set_TextMatrix(m + 1, Grd.Cols - 1, Trim(fndval))

                                Next
                            End If
                        Else
                        End If
                    Next

                    If Grd.rows > 1 Then
                        ' Rows are scanned bottom-up so that RemoveItem does not shift rows still
                        ' to be visited. A row is kept only if some cell outside the AssNm_Pan
                        ' columns is non-blank and passes check_condition_cdbl(0, value,
                        ' "NOTEQUAL").
                        For m = Grd.rows - 1 To 1 Step -1
                            XBLNK = True
                            For k = 1 To Grd.Cols - 1
                                If Not Trim(Grd.get_TextMatrix(m, k)) = "" Then
                                    If check_condition_cdbl(0, Trim(Grd.get_TextMatrix(m, k)), "NOTEQUAL") Then
                                        If InStr(1, "," & AssNm_Pan & ",", "," & Trim(Grd.get_TextMatrix(0, k)) & ",", CompareMethod.Text) = 0 Then
                                            XBLNK = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            If (XBLNK) Then
                                Grd.RemoveItem(m)

                            End If
                        Next


                        ' After pruning, column 0 is renumbered 1..n so the Rowid values stay
                        ' consecutive.
                        For m = 1 To Grd.rows - 1

                            Grd.set_TextMatrix(m, 0, m)

                        Next


                        updatefileldVal = ""
                        If Grd.rows > 1 Then
                            ' The grid is serialised only when data rows remain. If none remain,
                            ' nothing is added to the statement for this column.
                            updatefileldVal = XmlStrng4Db(frmmain.Controls.Item(filldtFrmName))
                        Else
                            updatefileldVal = ""
                        End If

                        If Not Trim(updatefileldVal) = "" Then
                            updatefileldVal = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "ISO-8859-1" & Chr(34) & "?>" & updatefileldVal
                            ' The statement is kept as two open strings: "insert into [table] (
                            ' [col]," and "values('…','". Single quotes in the value are doubled.
                            ' Both strings are later passed to AddAssNmPan_ITRMIS to form the
                            ' executed query.
                            If LastVal = "" And tmpStr = "" Then

                                tmpStr = "insert into [" & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 4) & "] ( [" _
                           & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 5) & "]," : LastVal = "values('" & Replace(updatefileldVal, "'", "''") & "','" : updatefileldVal = ""

                            Else
                                tmpStr = tmpStr & "[" & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 5) & _
                                     "]," : LastVal = LastVal & Replace(updatefileldVal, "'", "''") & "','" : updatefileldVal = ""
                            End If

                        End If
                    End If
                Else
                    ' In the single-value path, column 10 is validated with the final argument
                    ' False and written back into the grid before it is used.
                    fndval = Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10))
                    If Not fndval = "" Then MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10) = validatedata_4ItrMIS(fndval, MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 7), False)

                    ' The table is unchanged, so this column is appended to the pending statement.
                    ' A blank column 10 adds nothing.
                    If Trim(UCase(MDIItax.MSFGrecreateOthers.TextMatrix(IsRecords, 4))) = UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 4))) Then

                        If Not Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10)) = "" Then

                            If LastVal = "" And tmpStr = "" Then

                                tmpStr = "insert into [" & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 4) & "] ( [" _
                                   & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 5) & "]," : LastVal = "values('" & Replace(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10), "'", "''") & "','"

                            Else

                                tmpStr = tmpStr & "[" & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 5) & _
                                     "],"

                                LastVal = LastVal & Replace(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10), "'", "''") & "','"

                            End If
                        Else

                        End If
                    Else

                        ' The table has changed, so the pending statement is executed. A new
                        ' statement is then started from this row, or both strings are cleared if
                        ' its value is blank.
                        If Not (Trim(LastVal) = "") And Not (Trim(tmpStr) = "") Then

                            If UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(IsRecords, 4))) = UCase(Trim("General Info")) Then
                                assnamPanTmp = AssNamPAN & "\" + "[DATE_TIME]" & "#" & Format(Now, "dd-MMM-yyyy HH:mm:ss")
                            Else
                                assnamPanTmp = AssNamPAN
                            End If

                            Strquery = AddAssNmPan_ITRMIS(1, assnamPanTmp, tmpStr, LastVal)
                            AdoConn.Execute(Strquery)
                        End If

                        If Not Trim(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10)) = "" Then


                            tmpStr = "insert into [" & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 4) & "] ( [" _
                            & MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 5) & "]," : LastVal = "values('" & Replace(MDIItax.MSFGrecreateOthers.TextMatrix(RowLoopcnt, 10), "'", "''") & "','"

                        Else
                            tmpStr = ""
                            LastVal = ""
                        End If


                    End If
                End If

                ' This records the last row handled, which for a sub-field run is the end of the
                ' run, so the next table-change test compares against it.
                IsRecords = RowLoopcnt
            End If
        Next

        ' The statement for the last table is still pending after the loop and is executed here.
        If Not (LastVal = "") And Not (tmpStr = "") Then

            If UCase(Trim(MDIItax.MSFGrecreateOthers.TextMatrix(IsRecords, 4))) = UCase(Trim("General Info")) Then
                assnamPanTmp = AssNamPAN & "\" + "[DATE_TIME]" & "#" & Format(Now, "dd-MMM-yyyy HH:mm:ss")
            Else
                assnamPanTmp = AssNamPAN
            End If

            Strquery = AddAssNmPan_ITRMIS(1, assnamPanTmp, tmpStr, LastVal)
            AdoConn.Execute(Strquery)
        End If

        ' The full grid is re-sorted numerically by column 2, which undoes the column 4/5 ordering
        ' applied earlier.
        MDIItax.MSFGrecreateOthers.Col = 2 ' target column for sorting.
        MDIItax.MSFGrecreateOthers.Row = 0
        MDIItax.MSFGrecreateOthers.RowSel = MDIItax.MSFGrecreateOthers.Rows - 1
        MDIItax.MSFGrecreateOthers.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending

        frmmain.Controls.Remove(frmmain.Controls.Item(filldtFrmName))
        AdoConn.Close()
        AdoConn = Nothing
        MDIItax.MSFGrecreateOthers.Cols = MDIItax.MSFGrecreateOthers.Cols - 2

        Exit Sub
L0:
        ' The error path logs the error with the routine name, closes the connection through the
        ' shared helper, removes the temporary grid and drops the scratch columns if they were
        ' added.
        msglog(Err.Description & Space(10) & "saveToDb_advRecreate", False, True)
        close_adodbconnection_common(AdoConn, True)
        RemoveGridControl(filldtFrmName)
        If scratchCols Then MDIItax.MSFGrecreateOthers.Cols = MDIItax.MSFGrecreateOthers.Cols - 2
    End Sub

End Module
