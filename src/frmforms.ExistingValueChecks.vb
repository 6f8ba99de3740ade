' Checks and clears the input values of the grids in MSFGform1 that belong to a set of form IDs,
' and sends rows of the trial balance grid to special-index processing. A grid belongs to the set
' when the ID in its cell (1,16) appears in the comma-separated strID, compared without regard to
' case. In each row, column 11 holds the value column number or a comma list of them, column 12
' lists IO columns, and column 10 carries control and "P" property flags. A "+" in column 17 marks
' rows that deleteOldValues clears through deletechildsubwindow rather than cell by cell.
' processformula and deletechildsubwindow read the shared rowsel and colsel, so each caller sets
' both before those calls.
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once a matching grid is found to hold a value in one of its input cells.
    ''' XlFlexImport chooses between two scans with different rules, described below. Rows whose
    ''' column 10 contains "P" are never tested in either scan.
    ''' </summary>
    Public Function anyValueExist(ByVal strID As String, Optional ByRef chk_spl_subwind As Boolean = False, Optional ByRef msgStr As String = "", Optional ByVal Check_NoTbImprtrow As Boolean = False, Optional ByVal XlFlexImport As Boolean = False, Optional ByRef fromTB As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim frm_index As Integer, row_index As Integer, rows_limit As Integer
        Dim col_arr() As String, col_index As Integer, str_col As String, col_index2 As Integer
        Dim str_form As String, io_type As String = "", Exist_IOCellVal As Boolean, tmpStr As String
        Dim int_IOCell As Integer, int_TololCell As Integer
        Dim ResultStr As String, arr As Object, arr_len As Integer
        Dim indexOfIO As Integer, int_logic_tot As Integer
        ' Import scan: only visible rows are tested, and column 11 may hold several columns.
        If XlFlexImport Then
            ' fromTB is only ever set to True here; otherwise the caller's value is kept.
            If UCase(Trim(frmmain.msfg1.TextMatrix(1, 16))) = "YES" Then fromTB = True
            For frm_index = 0 To MSFGform1.Count - 1
                If InStr(1, "," & strID & ",", "," & Trim(MSFGform1(frm_index).TextMatrix(1, 16)) & ",", vbTextCompare) > 0 Then
                    For row_index = 1 To MSFGform1(frm_index).Rows - 1
                        If MSFGform1(frm_index).RowHeight(row_index) > 0 Then
                            If Trim(MSFGform1(frm_index).TextMatrix(row_index, 11)) <> "" And Trim(MSFGform1(frm_index).TextMatrix(row_index, 11)) <> "-" Then
                                col_arr = Split(MSFGform1(frm_index).TextMatrix(row_index, 11), ",")
                                If MSFGform1(frm_index).TextMatrix(row_index, 11) = "" Then
                                    arr_len = -1
                                Else
                                    arr_len = UBound(col_arr)
                                End If
                                Exist_IOCellVal = False
                                ' Picks the first listed column that is either a plain cell
                                ' (IsIOCell False) or an IO cell of type "I". col_index2 keeps
                                ' that position after Exit For, so the check below reads that same
                                ' column. Example: with "4,6", where 4 is an "O" cell and 6 is
                                ' plain, column 6 is tested.
                                For col_index2 = 0 To arr_len
                                    If Trim(col_arr(col_index2)) <> "" Then
                                        If IsIOCell(MSFGform1(frm_index), row_index, Val(col_arr(col_index2)), io_type, "", "", "", "", "") = True Then
                                            If io_type = "I" Then
                                                Exist_IOCellVal = True
                                                Exit For
                                            End If
                                        Else
                                            Exist_IOCellVal = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Exist_IOCellVal Then
                                    'check for properties here
                                    If InStr(1, UCase(MSFGform1(frm_index).TextMatrix(row_index, 10)), "P") = 0 Then
                                        ' This Exit For leaves the row loop, not the grid loop, so
                                        ' later grids are still scanned but the True result
                                        ' stands.
                                        If Trim(MSFGform1(frm_index).TextMatrix(row_index, CInt(Val(col_arr(col_index2))))) <> "" Then anyValueExist = True : Exit For
                                    End If
                                End If
                            Else
                                If ThisColHasControl(MSFGform1(frm_index).TextMatrix(row_index, 10), "C", 0, "", True) Then
                                    'NO checking for checkbox..
                                Else
                                    'need not check on normal cells as are not included in the ',' based col claculations.
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' The import scan returns here with whatever it found; the non-import scan never runs
            ' after it.
            Exit Function
        Else
            For frm_index = 0 To MSFGform1.Count - 1
                ' Non-import scan: every row is tested, hidden ones included.
                If InStr(1, "," & strID & ",", "," & Trim(MSFGform1(frm_index).TextMatrix(1, 16)) & ",", vbTextCompare) > 0 Then
                    For row_index = 1 To MSFGform1(frm_index).Rows - 1
                        ' When Check_NoTbImprtrow is set, rows tagged "$%NO_TB_IMP$%" in column 27
                        ' are skipped.
                        If Not (Check_NoTbImprtrow) Or InStr(1, MSFGform1(frm_index).TextMatrix(row_index, 27), "$%NO_TB_IMP$%", vbTextCompare) = 0 Then
                            str_col = MSFGform1(frm_index).TextMatrix(row_index, 11)
                            ' Only rows with a single column number in column 11 are tested here;
                            ' comma lists are passed over.
                            If str_col <> "" And str_col <> "-" And InStr(1, str_col, ",") = 0 Then
                                Exist_IOCellVal = False
                                ' A column missing from the column 12 list is a plain value cell
                                ' and counts at once; a listed column counts only when IsIOCell
                                ' reports type "I".
                                If InStr(1, "," & MSFGform1(frm_index).TextMatrix(row_index, 12) & ",", "," & str_col & ",") = 0 Then
                                    Exist_IOCellVal = True
                                Else
                                    If IsIOCell(MSFGform1(frm_index), row_index, Val(str_col), io_type, "", "", "", "", "") = True Then
                                        If UCase(Trim(io_type)) = "I" Then Exist_IOCellVal = True
                                    End If
                                End If
                                If Exist_IOCellVal Then
                                    'check for properties here
                                    If InStr(1, UCase(MSFGform1(frm_index).TextMatrix(row_index, 10)), "P") = 0 Then
                                        Dim goto_valuenotexist As Integer
                                        ' Worked cases: cell empty and column 17 "" gives 0, so
                                        ' the scan continues; cell "500" gives 1; cell empty but
                                        ' column 17 "+3" also gives 1, so a "+" link counts as a
                                        ' value.
                                        If Trim(MSFGform1(frm_index).TextMatrix(row_index, CInt(Val(str_col)))) = "" AndAlso InStr(1, Trim(MSFGform1(frm_index).TextMatrix(row_index, 17)), "+") <= 0 Then goto_valuenotexist = 0 Else goto_valuenotexist = 1
                                        If goto_valuenotexist Then
                                            anyValueExist = True
                                            Exit Function
                                        End If
                                    Else
                                        'no output for props
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Exit Function
' Errors are logged and the function returns the result set so far, False unless a value was
' already found.
ErrHandler:
        msglog(Err.Description & Space(10) & "anyvalueExist", False, True)
    End Function
    ''' <summary>
    ''' Walks the trial balance rows and passes the rounded amount of each row whose index starts
    ''' with segment 9 to SpecalIndexProcessing_TLY, keyed by the row's special index in column 15.
    ''' </summary>
    Private Function check_specialIndex_ValueExist_frmTB()
        On Error GoTo ErrHandler
        Dim K As Integer, COAC_S As String = ""
        For K = 8 To frmTB.MSFgTrialBal.Rows - 1
            ' Rows flagged "Y" in column 18 are skipped, so only parent rows feed the special
            ' indices.
            If UCase(Trim(frmTB.MSFgTrialBal.TextMatrix(K, 18))) <> "Y" Then 'parent row
                Dim indexString As String
                Dim specialIndexString As String
                indexString = frmTB.MSFgTrialBal.TextMatrix(K, 11)
                specialIndexString = frmTB.MSFgTrialBal.TextMatrix(K, 15)
                If specialIndexString <> "" Then
                    ' The dot is appended so that the InStr below always finds one; for example,
                    ' "9" becomes "9." and its first segment is "9".
                    If InStr(1, indexString, ".") = 0 Then indexString = indexString & "." 'add dot if not added previously
                    ' Trim(CByte(9)) is the text "9", so "9.2" and "9.5" pass but "19.2" does not.
                    If Trim(Mid(indexString, 1, InStr(1, indexString, ".") - 1)) = Trim(CByte(9)) Then
                        ' Column 9 is read with "C" and column 8 with "D"; column 9 wins when both
                        ' are nonzero.
                        If Val(frmTB.MSFgTrialBal.TextMatrix(K, 9)) <> 0 Then
                            COAC_S = frmTB.getActualValue(frmTB.MSFgTrialBal.TextMatrix(K, 9), "C", frmTB.MSFgTrialBal.TextMatrix(K, 20))
                            ' Int(Val + 0.5) rounds half up: 1234.5 gives 1235, 1234.4 gives 1234,
                            ' and -2.5 gives -2.
                            COAC_S = Int(Val(COAC_S) + 0.5)
                            SpecalIndexProcessing_TLY(specialIndexString, COAC_S)
                        ElseIf Val(frmTB.MSFgTrialBal.TextMatrix(K, 8)) <> 0 Then
                            COAC_S = frmTB.getActualValue(frmTB.MSFgTrialBal.TextMatrix(K, 8), "D", frmTB.MSFgTrialBal.TextMatrix(K, 20))
                            COAC_S = Int(Val(COAC_S) + 0.5)
                            SpecalIndexProcessing_TLY(specialIndexString, COAC_S)
                        Else
                            ' The whole trimmed index is compared, so only "9.2" itself matches,
                            ' not "9.21".
                            If Trim(indexString) = Trim(CByte(9)) & ".2" Then
                                If IsTBvertical() And ay_First_part >= 2020 Then
                                    'force no dep/exp valur on the base of parent & & if even parent has val but child has no value, missing index will directly add to childream..
                                    COAC_S = ""
                                Else
                                    ' A zero amount still goes through getActualValue with "C", so
                                    ' the special index receives its result rather than being left
                                    ' out.
                                    COAC_S = frmTB.getActualValue("0", "C", frmTB.MSFgTrialBal.TextMatrix(K, 20))
                                End If
                            Else
                                COAC_S = frmTB.getActualValue("0", "C", frmTB.MSFgTrialBal.TextMatrix(K, 20))
                            End If
                            ' Called for every qualifying row, including rows with both amount
                            ' columns zero.
                            SpecalIndexProcessing_TLY(specialIndexString, COAC_S)
                        End If
                    End If
                End If
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "check_specialIndex_ValueExist_frmTB", False, True)
    End Function
    ''' <summary>
    ''' Clears the old values of the forms in strID, then sets "YES" in the two cells that the
    ''' formulas below locate. A nonzero comboOnly skips the clearing pass, and the "YES" step is
    ''' skipped when CurStatus_Char is "C".
    ''' </summary>
    Public Function deleteOldValues(ByRef strID As String, ByRef pb1 As System.Windows.Forms.ProgressBar, Optional ByRef comboOnly As Byte = 0, Optional ByRef AvoidDele_ItrNoTbImpID As Boolean = False, Optional ByRef XlFlexImport As Boolean = False) As Boolean
        'avoid this loop when you are converting tb ad may loose values for TB import rows which dele. for no tb import rows
        On Error GoTo ErrHandler
        Dim i As Integer, loop_index As Integer, combos_list As String = "", next_col As Integer
        Dim frm_index As Integer, row_index As Integer
        Dim goto_nextCol As Boolean, foldername As String, colForFolder As Integer
        Dim ResultStr As String, arr() As String, arr_len As Integer
        Dim indexOfTO As Integer, indexOfIO As Integer, int_logic_tot As Integer
        Dim str_plus_del As String, col_name As String, row_name As String
        Dim int_toCell As Integer, int_IOCell As Integer, int_TololCell As Integer
        ' rowsel and colsel are shared selection state that processformula and
        ' deletechildsubwindow use. They are saved here and restored before either exit.
        Dim pre_row_sel As Integer = rowsel, pre_col_sel As Integer = colsel, x As Integer, temparr() As String, y As Integer
        Dim colle As String, lim As Integer, io_type As String, Exist_ToCellVal As Boolean, Exist_IOCellVal As Boolean, formName As String
        Dim new_row_num As Integer, old_row_num As Integer, E As Integer, totcell_num As Integer
        If comboOnly = 0 Then
            For frm_index = 0 To MSFGform1.Count() - 1
                If InStr(1, "," & strID & ",", "," & Trim(MSFGform1(frm_index).TextMatrix(1, 16)) & ",", vbTextCompare) > 0 Then
                    For row_index = 1 To MSFGform1(frm_index).Rows - 1
                        ' With AvoidDele_ItrNoTbImpID set, rows tagged "$%NO_TB_IMP$%" in column
                        ' 27 keep their values.
                        If Not (AvoidDele_ItrNoTbImpID) Or InStr(1, MSFGform1(frm_index).TextMatrix(row_index, 27), "$%NO_TB_IMP$%", vbTextCompare) = 0 Then
                            If Trim(MSFGform1(frm_index).TextMatrix(row_index, 11)) <> "" And Trim(MSFGform1(frm_index).TextMatrix(row_index, 11)) <> "-" Then
                                str_plus_del = Trim(MSFGform1(frm_index).TextMatrix(row_index, 17))

                                'this should not be deleted if to cell is containing a combo
                                If InStr(1, str_plus_del, "+") = 0 Then
                                    ' Rows whose column 0 matches an entry saved in combos_list
                                    ' are left as they are. The list grows while rows are read, so
                                    ' only rows after the saving row are protected.
                                    If Trim(MSFGform1(frm_index).TextMatrix(row_index, 0)) = "" Or InStr(1, combos_list, "|" & MSFGform1(frm_index).TextMatrix(row_index, 0) & "|", vbTextCompare) = 0 Then
                                        rowsel = row_index
                                        arr = Split(MSFGform1(frm_index).TextMatrix(row_index, 11), ",")
                                        If MSFGform1(frm_index).TextMatrix(row_index, 11) = "" Then
                                            arr_len = -1
                                        Else
                                            arr_len = UBound(arr)
                                        End If
                                        'determine the cols in the arr array the last col will be the col containig formula in the foll loop and for other it will be added
                                        For loop_index = LBound(arr) To arr_len
                                            int_IOCell = Val(arr(loop_index))
                                            colsel = int_IOCell
                                            MSFGform1(frm_index).TextMatrix(row_index, int_IOCell) = ""
                                        Next
                                        arr = Nothing
                                        ' processformula runs once per row, after all its listed
                                        ' columns are blank, so dependent cells recalculate from
                                        ' empty inputs.
                                        processformula(MSFGform1(frm_index), rowsel, False, False, False, False, False, False, "", 0)
                                    End If
                                Else
                                    If XlFlexImport Then
                                        ' CShort needs column 11 to hold a single number in this
                                        ' branch; anything else raises an error that the handler
                                        ' logs.
                                        int_IOCell = CShort(MSFGform1(frm_index).TextMatrix(row_index, 11))
                                        rowsel = row_index
                                        colsel = int_IOCell
                                        deletechildsubwindow(rowsel, MSFGform1(frm_index))
                                    Else
                                        ' Rows marked "±T±FLEX±T±" in column 20 keep their
                                        ' sub-window unless fromExportBtn is above zero. Their
                                        ' column 17 value goes into combos_list instead, which
                                        ' protects later rows keyed by it in column 0.
                                        If InStr(1, MSFGform1(frm_index).TextMatrix(row_index, 20), "±T±FLEX±T±") > 0 Then
                                            If fromExportBtn > 0 Then
                                                int_IOCell = CShort(MSFGform1(frm_index).TextMatrix(row_index, 11))
                                                rowsel = row_index
                                                colsel = int_IOCell
                                                deletechildsubwindow(rowsel, MSFGform1(frm_index))
                                            Else
                                                combos_list = combos_list & "|" & Trim(MSFGform1(frm_index).TextMatrix(row_index, 17)) & "|"
                                            End If
                                        Else
                                            int_IOCell = CShort(MSFGform1(frm_index).TextMatrix(row_index, 11))
                                            rowsel = row_index
                                            colsel = int_IOCell
                                            deletechildsubwindow(rowsel, MSFGform1(frm_index))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The bar advances once per row of a matching grid and once per grid
                        ' below, and wraps to 0 at Maximum instead of exceeding it.
                        If pb1.Value >= pb1.Maximum Then
                            pb1.Value = 0
                        Else
                            pb1.Value = pb1.Value + 1
                        End If
                    Next
                End If
                If pb1.Value >= pb1.Maximum Then
                    pb1.Value = 0
                Else
                    pb1.Value = pb1.Value + 1
                End If
            Next
        End If
        Dim ay_1 As String, ay_2 As String, ay_first_1_part As String, ay_first_2_part As String, ay_col_1 As Integer
        ' Both literals start with "[", so get_result_from_formula always evaluates them against
        ' frmmain.msfg1; the literal is kept as text only when it starts with neither "[" nor
        ' "S#".
        If VB.Left(LTrim("[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.70.00.00.00.00$|$2:2.70.00.00.00.00$|$3]"), 1) = "[" Or VB.Left(LTrim("[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.70.00.00.00.00$|$2:2.70.00.00.00.00$|$3]"), 2) = "S#" Then
            ay_1 = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.70.00.00.00.00$|$2:2.70.00.00.00.00$|$3]")
        Else
            ay_1 = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.70.00.00.00.00$|$2:2.70.00.00.00.00$|$3]"
        End If
        ' The result is split into a code and a column. For example, "2.70.00.00.00.00$|$2" gives
        ' the code "2.70.00.00.00.00" from the first element and column 2 from the last.
        Dim vArr_1() As String = Split(ay_1, "$|$")
        Dim arr_len_1 As Integer, itemSelection_1 As String
        ' An empty result sets the index to -1, so the lookup below raises an error and control
        ' passes to ErrHandler.
        If ay_1 = "" Then
            arr_len_1 = -1
        Else
            arr_len_1 = UBound(vArr_1)
        End If
        ay_first_1_part = vArr_1(LBound(vArr_1))
        ay_col_1 = CShort(vArr_1(arr_len_1))
        vArr_1 = Nothing

        If VB.Left(LTrim("[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.80.00.00.00.00$|$2:2.80.00.00.00.00$|$3]"), 1) = "[" Or VB.Left(LTrim("[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.80.00.00.00.00$|$2:2.80.00.00.00.00$|$3]"), 2) = "S#" Then
            ay_2 = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.80.00.00.00.00$|$2:2.80.00.00.00.00$|$3]")
        Else
            ay_2 = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?2.80.00.00.00.00$|$2:2.80.00.00.00.00$|$3]"
        End If

        Dim vArr_2() As String = Split(ay_2, "$|$")
        Dim arr_len_2 As Integer, itemSelection_2 As String
        If ay_2 = "" Then
            arr_len_2 = -1
        Else
            arr_len_2 = UBound(vArr_2)
        End If
        ay_first_2_part = vArr_2(LBound(vArr_2))
        ' total_closing is the column that receives "YES" on rows matching the second code.
        Dim total_closing As Integer = CShort(vArr_2(arr_len_2))
        vArr_2 = Nothing

        If CurStatus_Char <> "C" Then
            ' Unlike the clearing pass, this one scans every grid in MSFGform1, and every row from
            ' 0, not only the grids in strID.
            For frm As Integer = 0 To MSFGform1.Count() - 1
                For row As Integer = 0 To MSFGform1(frm).Rows - 1
                    rowsel = row
                    ' The first code is tested first, so a row matching both codes only gets its
                    ' ay_col_1 cell set.
                    If Trim(ay_first_1_part) = Trim(MSFGform1(frm).TextMatrix(row, 8)) Then
                        colsel = ay_col_1
                        ' Checkbox columns must be set through GetOrPutStr with
                        ' "CHECKBOX,col,row,YES", while other columns take the text directly.
                        ' Either way, processformula then recalculates the row.
                        If ThisColHasControl(MSFGform1(frm).TextMatrix(row, 10), "C", colsel, "", False) Then
                            GetOrPutStr(MSFGform1(frm), "CHECKBOX," & ay_col_1 & "," & row & ",YES", True, True)
                        Else
                            MSFGform1(frm).TextMatrix(row, colsel) = "YES"
                        End If
                        processformula(MSFGform1(frm), rowsel, False, False, False, False, False, False, "", 0)
                    ElseIf Trim(ay_first_2_part) = Trim(MSFGform1(frm).TextMatrix(row, 8)) Then
                        colsel = total_closing
                        If ThisColHasControl(MSFGform1(frm).TextMatrix(row, 10), "C", colsel, "", False) Then
                            GetOrPutStr(MSFGform1(frm), "CHECKBOX," & total_closing & "," & row & ",YES", True, True)
                        Else
                            MSFGform1(frm).TextMatrix(row, colsel) = "YES"
                        End If
                        processformula(MSFGform1(frm), rowsel, False, False, False, False, False, False, "", 0)
                    End If
                Next
            Next
        End If
        rowsel = pre_row_sel : colsel = pre_col_sel
        Exit Function
ErrHandler:
        ' The error path also restores the selection before logging, so callers see rowsel and
        ' colsel unchanged.
        rowsel = pre_row_sel : colsel = pre_col_sel
        msglog(Err.Description & Space(10) & "deleteOldValues", False, True)
    End Function
End Class
