' Checks IF-formula results when the compared value is text, looks up global constants and grid
' values by label, and condenses monthly sub-grid rows into grouped summary rows. GetGridSummary
' drives the grouping: it decodes its comma-separated code, finds the target row in MsfgDummy2,
' follows each of the twelve month rows of frmmain.msfg1 to a sub-grid in frmmain.MSFGsw, and
' passes each qualifying row to MergeRowsAndSumValues. The caller and the merge share a key-to-row
' dictionary and a ByRef next-row counter across all months, so rows with the same group key from
' different months collapse into one summary row. Merged values are formatted through the current
' MSFGforms row, whose columns 3 and 4 are rewritten for each output column.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module ModProcessFormula

    ''' <summary>
    ''' Recomputes an IF result by plain string comparison and logs when it differs from
    ''' old_method_result; nothing is returned to the caller.
    ''' </summary>
    Public Sub report_if_formula_mismatch(ByVal snum1 As String, ByVal snum2 As String, ByVal code As String, ByVal old_method_result As String)
        Dim is_NA As Boolean
        On Error GoTo errhandler
        Dim new_Method_result As String
        ' A numeric left operand needs no check, so the sub exits without comparing.
        If Not IsNumeric(snum1) Then
            snum1 = UCase(Trim(snum1))
            If snum1 = "" Then
                is_NA = True
            ElseIf snum1 = "NA" Then
                is_NA = True
            ElseIf snum1 = "NIL" Then
                is_NA = True
            ElseIf snum1 = "N A" Then
                is_NA = True
            End If
            ' Blank, NA, NIL and N A left operands are treated as not applicable and are never
            ' compared or logged.
            If Not is_NA Then
                If UCase(Trim(snum1)) = UCase(Trim(snum2)) Then
                    ' Takes the text between the last "?" and the last ":" as the true branch,
                    ' e.g. code "x=y?10:20" gives Mid(code, 5, 2) = "10"; the else branch below
                    ' would give "20".
                    new_Method_result = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
                Else
                    new_Method_result = Trim(Mid(code, InStrRev(code, ":") + 1))
                End If
                If old_method_result <> new_Method_result Then
                    ' The logged firstno is the upper-cased, trimmed snum1, and formula_bfor_eval
                    ' is read from module state.
                    SpecialErrorMsgLog("'IF' formula right part numeric but left is string. Please inform tax department to check urgently.", "report_if_formula_mismatch", "formula=" + formula_bfor_eval + ",IF_formula=" + code + ",firstno=" + snum1 + ",secondno=" + snum2 + ",old result:" + old_method_result + ",new result:" + new_Method_result, Nothing, True, True, False, False, -1)
                End If
            End If
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "report_if_formula_mismatch", False, True)
    End Sub
    ''' <summary>
    ''' Returns True and fills ValueStr when the constant exists; on a miss it sets Dicnry_Err to 1,
    ''' logs the key and returns False.
    ''' </summary>
    Public Function GetGlobConstantValue_frmDicnry(ByVal constName As String, ByRef ValueStr As String, Optional ByRef schema_error As String = "") As Boolean
        On Error GoTo errHand
        Dim Retval As Boolean = False
        ' Keys are matched upper-cased and trimmed, so callers may pass any case or padding; on a
        ' miss TryGetValue leaves ValueStr at Nothing.
        If globconst_Dicnry.TryGetValue(UCase(Trim(constName)), ValueStr) = False Then
            Retval = False
            Dicnry_Err = 1
            SpecialErrorMsgLog("GlobConst Dictionary Key Not Found.", "GetGlobConstantValue_frmDicnry2", "Key : " & constName, Nothing, True, True, False, False, -1)
            Return Retval
        Else
            Return True
        End If
        Exit Function
errHand:
        Retval = False
        Dicnry_Err = 1
        ' On an unexpected error the message is appended to schema_error rather than replacing it,
        ' so one string can collect errors from several calls.
        schema_error += Space(10) & "$%$ Proc: GetGlobConstantValue_frmDicnry   Error :" & Err.Description & " $%$"
        SpecialErrorMsgLog(Err.Description, "GetGlobConstantValue_frmDicnry", "GlobConst Dictionary Error", Nothing, True, True, False, False, -1)
        Return Retval
    End Function
    ''' <summary>
    ''' Returns the last column of the first data row whose column 0 matches the name, or "" when no
    ''' row matches or an error is raised.
    ''' </summary>
    Public Function get_targetcol_val_pdf(ByVal msfg1 As winhidegrid, ByVal targetcol_name As String) As String
        get_targetcol_val_pdf = ""
        On Error GoTo ErrHand
        Dim i As Integer
        ' Drops one character from each end of the name, so a 5-character argument yields its
        ' middle 3; a name shorter than 2 characters gives Mid a negative length, which raises an
        ' error and leads to the handler.
        targetcol_name = Mid(targetcol_name, 2, Len(targetcol_name) - 2)
        targetcol_name = UCase(targetcol_name)
        ' Row 0 is skipped because the search starts at row 1.
        For i = 1 To msfg1.Rows - 1
            If UCase(Trim(msfg1.get_TextMatrix(i, 0))) = targetcol_name Then
                Return Trim(msfg1.get_TextMatrix(i, msfg1.Cols - 1))
            End If
        Next i
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "get_targetcol_val_pdf", False, True)
    End Function
    ''' <summary>
    ''' Returns 1 when any row's column 0, upper-cased with every "{" removed, starts with xmltag;
    ''' otherwise it returns the Byte default 0. grd1 is late-bound, so any grid exposing Rows and
    ''' get_TextMatrix works.
    ''' </summary>
    Private Function XMLPathExists(ByVal xmltag As String, ByVal grd1 As Object) As Byte
        On Error GoTo ErrHand
        Dim i As Integer
        Dim sTmp As String
        For i = 0 To grd1.Rows - 1
            sTmp = UCase(Trim(grd1.get_TextMatrix(i, 0)))
            sTmp = Replace(sTmp, "{", "")
            ' A position of 1 means a prefix match; the text comparison ignores case.
            If InStr(1, sTmp, xmltag, vbTextCompare) = 1 Then
                XMLPathExists = 1
                Exit For
            End If
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "XMLPathExists", False, True)
    End Function
    ''' <summary>
    ''' Wraps getcolnum and returns its result unchanged, adding log entries when the column is not
    ''' found.
    ''' </summary>
    Public Function getcolnum_with_log(ByRef colName As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal headrow As Integer = 0, Optional ByRef SubGrid As String = "", Optional ByRef instr_Srch As Boolean = False) As Integer
        On Error GoTo errHandler
        getcolnum_with_log = -1
        getcolnum_with_log = getcolnum(colName, msfg1, headrow, SubGrid, instr_Srch)
        If getcolnum_with_log = -1 Then
            msglog("Colnum not found, instr_Srch:" + CStr(instr_Srch) + ", Colname = " + colName + ";" + Space(10) + "getcolnum_with_log", False, True)
            If instr_Srch = False Then
                ' This retry with instr_Srch = True only diagnoses the miss; the function still
                ' returns -1 even when the substring search would have found the column.
                If getcolnum(colName, msfg1, headrow, SubGrid, True) <> -1 Then
                    SpecialErrorMsgLog("Colnum not found in equal logic, but column found in Instr Logic", "getcolnum_with_log", "headrow:=" + CStr(headrow) + ",SubGrid:=" + SubGrid + ",instr_Srch:=" + CStr(instr_Srch) + ",Colname:=" + colName, msfg1, True, False, False, False, -1)
                End If
            End If
        End If
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "getcolnum_with_log", False, True)
    End Function

    ''' <summary>
    ''' Builds grouped summary rows in MsfgDummy2 for the current form row and returns
    ''' "`G`GSTR1_HSN_GRP`G`" when the period is ALLMONTH, or "" otherwise or on error.
    ''' </summary>
    Public Function GetGridSummary(ByVal msfMsfgSW As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        GetGridSummary = ""
        On Error GoTo errHandler
        Dim groupByCols, sumCols, ColumnOrderCols, chk_num, code_array() As String
        Dim GridSw_row, Dummy1_row As Boolean
        Dim weekmonthlystr As String = ""
        chk_num = "" : groupByCols = ""
        Dim cms_num, fms_num, key As String
        Dim i, colno, plus_pos As Integer
        Dim groupByCols_Arr, sumCols_Arr, ColumnOrderCols_Arr, replaceforzero_Arr, coma_Arr As String()
        Dim msfgMsfgForms_CurrRow_val As Integer
        Dim forms_medium, SpecialxmlFlag As Byte
        Dim msfgdummy2 As AxwingridCAERPV1.Axwingrid
        Dim legalEntityID_int As Integer
        Dim Op_var_rowin_MSfgSw14 As String
        Dim curr_msfg_row, inputfiledel_num As Integer
        sumCols = "" : ColumnOrderCols = ""
        Dim ReportTypeIsInput As Boolean = False
        Dim ColumnGroupByValue As New Dictionary(Of String, String)
        key = ""
        curr_msfg_row = -1
        ' Expects at least seven comma-separated fields: period, cms_num, fms_num, chk_num,
        ' group-by columns, sum columns and output column order; with fewer fields the indexing
        ' raises an error and the function returns "".
        code_array = Split(code, ",")
        weekmonthlystr = code_array(0)
        cms_num = code_array(1)
        fms_num = code_array(2)
        chk_num = code_array(3)
        groupByCols = code_array(4)
        sumCols = code_array(5)
        ColumnOrderCols = code_array(6)
        ' Each list loses its `GP`, `SM` or `CO` marker and is then split on backticks into column
        ' numbers.
        groupByCols = Replace(groupByCols, "`GP`", "")
        sumCols = Replace(sumCols, "`SM`", "")
        ColumnOrderCols = Replace(ColumnOrderCols, "`CO`", "")

        groupByCols_Arr = Split(groupByCols, "`")
        sumCols_Arr = Split(sumCols, "`")
        ColumnOrderCols_Arr = Split(ColumnOrderCols, "`")

        msfgdummy2 = CType(frmmain.Controls("MsfgDummy2"), AxwingridCAERPV1.Axwingrid)
        Dim msfgMsfgForms_CurrRow As String
        Dummy1_row = False
        msfgMsfgForms_CurrRow = ""
        replaceforzero_Arr = Nothing
        coma_Arr = Nothing
        ' The current MSFGforms row supplies the label (column 1) and optional comma lists in
        ' columns 3 and 4 that MergeRowsAndSumValues applies one element per output column.
        globvar_Dicnry.TryGetValue("Mdiitax_MsfgForms_CurrRow", msfgMsfgForms_CurrRow_val)
        msfgMsfgForms_CurrRow = Trim(MDIItax.MSFGforms.get_TextMatrix(msfgMsfgForms_CurrRow_val, 1))
        If Trim(MDIItax.MSFGforms.get_TextMatrix(msfgMsfgForms_CurrRow_val, 3)) <> "" Then replaceforzero_Arr = Split(Trim(MDIItax.MSFGforms.get_TextMatrix(msfgMsfgForms_CurrRow_val, 3)), ",")
        If Trim(MDIItax.MSFGforms.get_TextMatrix(msfgMsfgForms_CurrRow_val, 4)) <> "" Then coma_Arr = Split(Trim(MDIItax.MSFGforms.get_TextMatrix(msfgMsfgForms_CurrRow_val, 4)), ",")
        globvar_Dicnry.TryGetValue("Forms_Medium", forms_medium)
        globvar_Dicnry.TryGetValue("SpecialxmlFlag", SpecialxmlFlag)
        Dim rowCount, DummyCount As Integer
        ' Finds the MsfgDummy2 row labelled like the current form and blanks its label; if none
        ' matches, DummyCount keeps its default of 0.
        For rowCount = 0 To msfgdummy2.Rows - 1
            If Trim(msfgdummy2.get_TextMatrix(rowCount, 1)) = msfgMsfgForms_CurrRow Then
                msfgdummy2.set_TextMatrix(rowCount, 1, "")
                DummyCount = rowCount
                Exit For
            End If
        Next
        Dim nullstr As String
        nullstr = msfgdummy2.get_TextMatrix(DummyCount, 11)
        ' Column 11 of that row lists the destination column numbers, in the same order as
        ' ColumnOrderCols_Arr.
        Dim DummyInputColums() As String = Split(nullstr, ",")

        If UCase(Trim(weekmonthlystr)) = "ALLMONTH" Then
            ' The selected row is saved because merging moves filemodule.rowsel; it is restored
            ' after the loop and also in the error handler.
            curr_msfg_row = filemodule.rowsel
            For i = 1 To 12
                If i < 4 OrElse i > 12 Then
                    ' Both branches give a two-digit month, e.g. i = 3 gives "9.80.03.00.00.00"
                    ' and i = 11 gives "9.80.11.00.00.00".
                    key = Replace("9.80.$M$.00.00.00", "$M$", "0" & CStr(i))
                Else
                    key = Replace("9.80.$M$.00.00.00", "$M$", IIf(i < 10, "0" & CStr(i), i))
                End If
                GridSw_row = False
                colno = searchforindex(frmmain.msfg1, key, 0, 0, GridSw_row, 0, "")
                If colno > 0 Then
                    plus_pos = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(colno, 17)), "+")
                    If plus_pos > 0 Then
                        ' The text after "+" in column 17 of the month row is the index of the
                        ' sub-grid in frmmain.MSFGsw; Val turns it into a number.
                        inputfiledel_num = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(colno, 17)), plus_pos + 1))
                        Dim index As Integer
                        Dim SubGrid As AxwingridCAERPV1.Axwingrid = frmmain.MSFGsw.Item(inputfiledel_num)
                        Op_var_rowin_MSfgSw14 = ""
                        For index = 0 To SubGrid.Rows - 1
                            ' The left side is upper-cased but cms_num is not, so only an
                            ' upper-case cms_num can match.
                            If UCase(Trim(SubGrid.get_TextMatrix(index, 8))) = cms_num Then
                                legalEntityID_int = 0
                                ' InStr minus 1 is the length of the part before "+"; no "+" gives
                                ' -1 and a leading "+" gives 0, and both skip the match.
                                legalEntityID_int = InStr(1, Trim(SubGrid.get_TextMatrix(index, 17)), "+") - 1
                                If legalEntityID_int > 0 Then
                                    If UCase(Trim(Mid(SubGrid.get_TextMatrix(index, 17), 1, legalEntityID_int))) = UCase(Trim(fms_num)) Then
                                        Op_var_rowin_MSfgSw14 = UCase(Trim(SubGrid.get_TextMatrix(index, 17)))
                                    End If
                                End If
                                ' The search stops at the first row whose column 8 matches,
                                ' whether or not its prefix matched fms_num.
                                Exit For
                            End If
                        Next

                        If Op_var_rowin_MSfgSw14 <> "" Then
                            ReportTypeIsInput = False
                            ' Scanning resumes just after the matched row, looking for rows whose
                            ' column 0 equals that row's full column 17 value.
                            For index = index + 1 To SubGrid.Rows - 1
                                If UCase(Trim(SubGrid.get_TextMatrix(index, 0))) = UCase(Trim(Op_var_rowin_MSfgSw14)) Then
                                    If UCase(Trim(SubGrid.get_TextMatrix(index, 14))) = chk_num AndAlso InStr(1, SubGrid.get_TextMatrix(index, 20), "±A±EMPTY±A±", CompareMethod.Text) = 0 Then
                                        ReportTypeIsInput = True
                                        MergeRowsAndSumValues(SubGrid, index, msfgdummy2, DummyCount, msfgMsfgForms_CurrRow_val, msfgMsfgForms_CurrRow, groupByCols, sumCols, groupByCols_Arr, sumCols_Arr, ColumnOrderCols_Arr, DummyInputColums, replaceforzero_Arr, coma_Arr, ColumnGroupByValue, forms_medium, SpecialxmlFlag)
                                    Else
                                        ' Once a qualifying row has been merged, the first later
                                        ' row in the same group that fails the check ends the
                                        ' scan; rows from other groups are passed over.
                                        If ReportTypeIsInput Then Exit For
                                    End If
                                End If
                            Next index
                        End If
                    End If
                End If
                ' The progress bar advances once per month, twelve steps in all.
                Call IncrmtProgressBar(frmReport.pbar_frm1.Item(0), 1, frmReport.lblpercent)
            Next
            filemodule.rowsel = curr_msfg_row
            curr_msfg_row = -1
            GetGridSummary = "`G`" & "GSTR1_HSN_GRP" & "`G`"
        End If
        ColumnGroupByValue = Nothing
        Erase code_array
        Erase groupByCols_Arr
        Erase sumCols_Arr
        Erase ColumnOrderCols_Arr
        Erase DummyInputColums
        Erase replaceforzero_Arr
        Erase coma_Arr
        Exit Function
errHandler:
        ' Restores the saved selection only if the ALLMONTH loop had saved one.
        If curr_msfg_row <> -1 Then
            filemodule.rowsel = curr_msfg_row
        End If
        msglog(Err.Description & Space(10) & "GetGridSummary", False, True)
    End Function
    ''' <summary>
    ''' Adds the source row to the summary in msfgdummy2: a new group key gets a new row, and an
    ''' existing key has its sum columns added, with other columns kept only while all merged rows
    ''' agree.
    ''' </summary>
    Public Sub MergeRowsAndSumValues(ByVal MsfgSW As AxwingridCAERPV1.Axwingrid, ByVal MsfgSW_row As Integer, ByVal msfgdummy2 As AxwingridCAERPV1.Axwingrid, ByRef msfgdummy_row As Integer, ByVal Mdiitax_MsfgForms_CurrRow As Integer, ByVal label_str As String, ByVal groupByCols As String, ByVal sumCols As String, ByVal groupByCols_Arr() As String, ByVal sumCols_Arr() As String, ByVal ColumnOrderCols_Arr() As String, ByVal inputcols_Arr() As String, ByVal replaceforzero_Arr() As String, ByVal coma_Arr() As String, ByRef Dictionary_groupByVal As Dictionary(Of String, String), ByVal forms_medium As Byte, ByVal Specialxmlflag As Byte)
        Dim msfgdummy_row_val As Integer
        Try
            Dim KeyTgt As String
            Dim group_index As Integer
            Dim sum_var, Coltgt_strval As String
            Dim first, last, i As Integer
            KeyTgt = ""
            sum_var = "" : Coltgt_strval = ""
            first = LBound(groupByCols_Arr, 1)
            last = UBound(groupByCols_Arr, 1)
            ' Joins the upper-cased, trimmed group-by values with "|$|", e.g. values "abc" and
            ' "18" become "ABC|$|18" once the trailing separator is cut below.
            For i = first To last
                KeyTgt &= UCase(Trim(MsfgSW.get_TextMatrix(MsfgSW_row, groupByCols_Arr(i)))) & "|$|"
            Next
            KeyTgt = Mid(KeyTgt, 1, Len(KeyTgt) - 3)
            If Not (Dictionary_groupByVal.ContainsKey(KeyTgt)) Then
                'new group
                filemodule.rowsel = msfgdummy_row
                addrow(CType(msfgdummy2, AxwingridCAERPV1.Axwingrid), CType(1, Byte), True, False, False)

                For i = LBound(inputcols_Arr, 1) To UBound(inputcols_Arr, 1)
                    Coltgt_strval = ""
                    ' ColumnOrderCols_Arr is indexed with the bounds of inputcols_Arr, so the two
                    ' lists must be parallel; if it is shorter, the exception is caught and
                    ' logged.
                    Coltgt_strval = Trim(ColumnOrderCols_Arr(i))
                    If Coltgt_strval <> "" Then
                        sum_var = MsfgSW.get_TextMatrix(MsfgSW_row, CShort(Coltgt_strval))
                        ' Writes this column's replace-for-zero and comma settings into MSFGforms
                        ' columns 3 and 4, which get_format_value reads from that row; the cells
                        ' keep the last element written.
                        If replaceforzero_Arr IsNot Nothing Then MDIItax.MSFGforms.set_TextMatrix(Mdiitax_MsfgForms_CurrRow, 3, replaceforzero_Arr(i))
                        If coma_Arr IsNot Nothing Then MDIItax.MSFGforms.set_TextMatrix(Mdiitax_MsfgForms_CurrRow, 4, coma_Arr(i))
                        sum_var = get_format_value(Mdiitax_MsfgForms_CurrRow, sum_var, label_str, False, False, forms_medium, Specialxmlflag, False)
                        msfgdummy2.set_TextMatrix(msfgdummy_row, inputcols_Arr(i), sum_var)
                    End If
                Next
                ' The row number is stored as text, and the ByRef counter advances so the caller's
                ' next new group goes to the following row.
                Dictionary_groupByVal.Add(KeyTgt, CStr(msfgdummy_row))
                msfgdummy_row += 1
            Else
                ' The stored row text is converted back to Integer through the ByRef argument.
                Dictionary_groupByVal.TryGetValue(KeyTgt, msfgdummy_row_val)
                'existing group
                For i = LBound(inputcols_Arr, 1) To UBound(inputcols_Arr, 1)
                    Coltgt_strval = ""
                    Coltgt_strval = Trim(ColumnOrderCols_Arr(i))
                    If Coltgt_strval <> "" Then
                        ' Backticks around both sides keep column numbers whole, e.g. "`12`5`"
                        ' does not contain "`2`"; group-by columns are skipped because the key
                        ' already makes them equal.
                        If InStr(1, "`" & groupByCols & "`", "`" & Coltgt_strval & "`") = 0 Then
                            If InStr(1, "`" & sumCols & "`", "`" & Coltgt_strval & "`") > 0 Then
                                sum_var = ""
                                ' When both values are blank, sum_var stays "" and is formatted as
                                ' such instead of being summed to zero.
                                If Trim(msfgdummy2.get_TextMatrix(msfgdummy_row_val, inputcols_Arr(i))) = "" AndAlso MsfgSW.get_TextMatrix(MsfgSW_row, Coltgt_strval) = "" Then
                                    group_index = 0
                                Else
                                    group_index = 1
                                End If
                                ' Both sides go through val_clear_coma before they are added; the
                                ' numeric result becomes a string under Option Strict Off.
                                If group_index = 1 Then sum_var = val_clear_coma(msfgdummy2.get_TextMatrix(msfgdummy_row_val, inputcols_Arr(i))) + val_clear_coma(MsfgSW.get_TextMatrix(MsfgSW_row, Coltgt_strval))
                                If replaceforzero_Arr IsNot Nothing Then MDIItax.MSFGforms.set_TextMatrix(Mdiitax_MsfgForms_CurrRow, 3, replaceforzero_Arr(i))
                                If coma_Arr IsNot Nothing Then MDIItax.MSFGforms.set_TextMatrix(Mdiitax_MsfgForms_CurrRow, 4, coma_Arr(i))
                                sum_var = get_format_value(Mdiitax_MsfgForms_CurrRow, sum_var, label_str, False, False, forms_medium, Specialxmlflag, False)
                                msfgdummy2.set_TextMatrix(msfgdummy_row_val, inputcols_Arr(i), sum_var)
                            Else
                                ' A column that is neither grouped nor summed is blanked as soon
                                ' as two merged rows differ, ignoring case and padding.
                                If UCase(Trim(msfgdummy2.get_TextMatrix(msfgdummy_row_val, inputcols_Arr(i)))) <> UCase(Trim(MsfgSW.get_TextMatrix(MsfgSW_row, Coltgt_strval))) Then
                                    msfgdummy2.set_TextMatrix(msfgdummy_row_val, inputcols_Arr(i), "")
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Err.Description holds the caught exception's message, so the log names the actual
            ' failure.
            msglog(Err.Description & Space(10) & "MergeRowsAndSumValues", False, True)
        End Try
    End Sub
End Module
