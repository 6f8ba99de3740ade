' Helpers for a grid-driven formula engine. Two routines find a target row, by the descriptor text
' in column 17 or by the serial in column 8, and pass its value lookup to get_value_at_index.
' Another expands [FORM1GETVALF(@...)] tokens through get_result_from_formula, and two more
' recolor a row's input/output cells when its IOCOLORNR keyword changes. The lookups overwrite the
' shared frow and put it back after the call, so get_value_at_index reads the row chosen here.
' Each routine logs its errors through msglog with its own name and returns whatever result it had
' so far.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports TelvaNix.ModTB
Imports TelvaNix.ModFilter
Imports TelvaNix.modFunction3
Imports TelvaNix.modFunctionworkpaper
Imports TelvaNix.modFunction2
Imports TelvaNix.filemodule
Imports TelvaNix.WorkPaperFormula
Imports System.Linq
Imports TelvaNix.Support
Imports TelvaNix.modFunction4

Partial Module ModProcessFormula
    ''' <summary>
    ''' Splits code at its first comma into a row descriptor and a column list. With no comma, Mid
    ''' gets a negative length, raises, and lands in the handler, so "" is returned. With
    ''' GST_Software = 1 and an "@" prefix the row is found by searchforindex; otherwise rows from
    ''' 20 to the end are scanned.
    ''' </summary>
    Private Function search_subwindow_And_Getval_YRCH(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        'to process GetVal for subwindow for income deduction grid
        Dim retval As String = ""
        On Error GoTo schk1
        Dim print_gv As String = Trim(Mid(code, 1, InStr(1, code, ",") - 1))
        Dim ix As Integer
        Dim row_part_test As String
        Dim givenColList As String
        Dim temp_frow As Integer
        'RaptorGST|GetVal(@GST_ITC,'89')
        If Mid(print_gv, 1, 1) = "@" And GST_Software = 1 Then
            print_gv = Mid(print_gv, 2)
            ix = searchforindex(msfg1, print_gv, 0, 0, True, 0, "")
            If ix > 0 Then
                ' Only descriptor rows holding "+" carry values; frow is forced to 0 for the call
                ' and restored after it.
                If InStr(1, msfg1.TextMatrix(ix, 17), "+") > 0 Then
                    givenColList = Trim(Mid(code, InStr(1, code, ",") + 1))
                    temp_frow = frow
                    frow = 0
                    retval = get_value_at_index(msfg1, givenColList, False, False, msfg1.TextMatrix(ix, 17))
                    frow = temp_frow
                End If
            End If
        Else
            For ix = 20 To msfg1.Rows - 1
                row_part_test = msfg1.TextMatrix(ix, 17)
                ' The InStr test is only a substring prefilter; the exact, case-insensitive match
                ' is on the text before "+", so "ABC + 1" matches print_gv "abc".
                If InStr(1, row_part_test, print_gv, vbTextCompare) > 0 Then
                    If InStr(1, row_part_test, "+") > 0 Then
                        If UCase(Trim(Mid(row_part_test, 1, InStr(1, row_part_test, "+") - 1))) = UCase(Trim(print_gv)) Then
                            givenColList = Trim(Mid(code, InStr(1, code, ",") + 1))
                            temp_frow = frow
                            frow = 0
                            retval = get_value_at_index(msfg1, givenColList, False, False, row_part_test)
                            frow = temp_frow
                            Exit For
                        End If
                    Else
                        ' A row that names the descriptor without "+" ends the search at once with
                        ' "", so a later row with "+" is never reached.
                        If UCase(Trim(row_part_test)) = UCase(Trim(print_gv)) Then
                            Return retval
                        End If
                    End If
                End If
            Next
        End If
        Return retval
schk1:
        msglog(Err.Description & Space(10) & "search_subwindow_And_Getval_YRCH", False, True)
        Return retval
    End Function

    ''' <summary>
    ''' TargetRange is late bound and used as a spreadsheet range exposing find and Replace. CR/LF
    ''' pairs, lone CR and lone LF are removed, and tabs become spaces; each Replace runs only when
    ''' find reports a hit.
    ''' </summary>
    Sub RemoveNewLineChars_XlImport(ByRef TargetRange)
        'Function added to BlueLineError on Nov 15, 2019
        Dim oRange
        On Error GoTo schk
        oRange = TargetRange
        If Not oRange.find("" & vbCrLf & "") Is Nothing Then
            oRange.Replace("" & vbCrLf & "", "")
        End If
        If Not oRange.find("" & vbCr & "") Is Nothing Then
            oRange.Replace("" & vbCr & "", "")
        End If
        If Not oRange.find("" & vbLf & "") Is Nothing Then
            oRange.Replace("" & vbLf & "", "")
        End If
        If Not oRange.find("" & vbTab & "") Is Nothing Then
            oRange.Replace("" & vbTab & "", " ")
        End If
        oRange = Nothing
        Exit Sub
schk:
        msglog(Err.Description & Space(10) & "RemoveNewLineChars_XlImport", False, True)
    End Sub

    Public Function check_and_get_value_at_index(ByRef g1 As AxwingridCAERPV1.Axwingrid, ByRef str1 As String) As String
        'This function adeed on Aug 29, 2018 for treating a formula like @Q114,'%'==> replace '%' with row till find serial if not got
        'match value then search by name and get row for it
        Dim ix As Integer
        Dim jx As Integer

        Dim strName1 As String
        Dim searchstr As String
        Dim upper_str As String
        Dim temp_frow As Integer
        Dim retnValue As String = ""

        On Error GoTo schk1
        searchstr = ""
        strName1 = ""
        If InStr(1, str1, ",") > 0 Then
            strName1 = Mid(str1, 1, InStr(1, str1, ",") - 1)
            searchstr = Mid(str1, InStr(1, str1, ",") + 1)
            searchstr = Trim(Replace(searchstr, ")", ""))
        End If
        If searchstr <> "" Then
            For ix = 0 To g1.Rows - 1
                If Trim(g1.TextMatrix(ix, 8)) = searchstr Then
                    If InStr(1, g1.TextMatrix(ix, 17), "+") > 0 Then
                        upper_str = UCase(Trim(g1.TextMatrix(ix, 17)))
                        For jx = ix + 1 To g1.Rows - 1
                            If UCase(Trim(g1.TextMatrix(jx, 0))) = upper_str Then
                                temp_frow = frow
                                frow = jx
                                ' Outside GST the descriptor argument is passed empty; under GST
                                ' the matched column-0 text is passed along.
                                If Not GST_Software = 1 Then
                                    retnValue = get_value_at_index(g1, strName1, False, False, "")
                                Else
                                    retnValue = get_value_at_index(g1, strName1, False, False, g1.TextMatrix(jx, 0))
                                End If
                                frow = temp_frow
                                Exit For
                            End If
                        Next
                    End If
                    ' Only the first row whose serial matches is tried; if it has no "+" or no
                    ' later row matches, "" is returned.
                    Exit For
                End If
            Next
        Else
            retnValue = get_value_at_index(g1, str1, False, False, "")
        End If
        Return retnValue
schk1:
        msglog(Err.Description & Space(10) & "check_and_get_value_at_index", False, True)
        Return retnValue
    End Function

    ''' <summary>
    ''' Acts only for "IOCOLORNR"; any other formula_val does nothing.
    ''' </summary>
    Public Sub current_id_process(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal formula_val As String, Optional ByRef row As Integer = 0, _
       Optional ByRef col_list As String = "")
        On Error GoTo schk
        Dim arr() As String
        Dim as1 As Integer
        Dim arr_1() As String
        Dim temp_arr(,) As String
        Dim i, j, k As Integer
        Dim no_rwcl_chg_org_state As Byte = no_rwcl_chg
        Select Case formula_val
            Case "IOCOLORNR"
                i = msfg1.Row
                j = msfg1.Col
                ' Coloring is skipped for grid MSFGFRM1 on form MDIITAX, but the selection is
                ' still restored.
                If Not (UCase(getGridname(msfg1)) = "MSFGFRM1" And UCase(msfg1.FindForm.Name) = "MDIITAX") Then
                    If Trim(col_list) = "" Then
                        ' With no explicit list, the columns come from the row's column 11 text,
                        ' cut by the bracketed SepCut arguments. Each piece goes through Val, so a
                        ' non-numeric piece becomes column 0.
                        temp_arr = form_SepCutArgArr("SepCut", ",", "[", "]")
                        arr_1 = str_cut(temp_arr, Trim(msfg1.TextMatrix(row, 11)), -1) 'checked cut data from formula constrants
                        For k = 0 To UBound(arr_1)
                            ModTB.setIOCellColor(msfg1, row, Val(arr_1(k)), -1, "", "", "")
                        Next
                        arr_1 = Nothing
                        temp_arr = Nothing
                    Else
                        arr = Split(col_list, ",")
                        If col_list = "" Then
                            as1 = -1
                        Else
                            as1 = UBound(arr)
                        End If
                        For k = LBound(arr) To as1
                            If Trim(arr(k)) <> "" Then
                                ' CShort raises on a non-numeric entry, sending control to the
                                ' handler, which restores no_rwcl_chg.
                                ModTB.setIOCellColor(msfg1, row, CShort(arr(k)), -1, "", "", "")
                            End If
                        Next
                    End If
                End If
                ' The selection saved on entry is put back while no_rwcl_chg is held at 1, then
                ' the flag returns to its entry value.
                no_rwcl_chg = 1
                msfg1.Row = i
                msfg1.Col = j
                no_rwcl_chg = no_rwcl_chg_org_state
        End Select
        Exit Sub
schk:
        no_rwcl_chg = no_rwcl_chg_org_state
        msglog(Err.Description & Space(10) & "current_id_process", False, True)
    End Sub

    ''' <summary>
    ''' Compares a cell's old and new text for each keyword in the list, which here holds only
    ''' IOCOLORNR.
    ''' </summary>
    Public Sub value_changed_related_process(msfg1 As AxwingridCAERPV1.Axwingrid, GivValu As String, old_Val As String, row As Integer)
        Dim arr(), arr_1() As String
        Dim arr1, old_col_val, col_newval, joined_gotVal As String
        Dim as1 As Integer
        Dim j As Integer, k As Integer
        joined_gotVal = ""
        On Error GoTo schk
        arr_1 = Split("IOCOLORNR", ",")
        If "IOCOLORNR" = "" Then
            as1 = -1
        Else
            as1 = UBound(arr_1)
        End If
        For j = LBound(arr_1) To as1
            If arr_1(j) <> "" Then
                ' When the keyword was added or removed, the row is recolored from its column 11
                ' constraints.
                If InStr(1, old_Val, arr_1(j), vbTextCompare) > 0 And InStr(1, GivValu, arr_1(j), vbTextCompare) = 0 Then
                    current_id_process(msfg1, arr_1(j), row, "")
                ElseIf InStr(1, old_Val, arr_1(j), vbTextCompare) = 0 And InStr(1, GivValu, arr_1(j), vbTextCompare) > 0 Then
                    current_id_process(msfg1, arr_1(j), row, "")
                ElseIf InStr(1, old_Val, arr_1(j), vbTextCompare) > 0 And InStr(1, GivValu, arr_1(j), vbTextCompare) > 0 Then
                    'check for old_get_value with new get_vlaue for diff of values if not same then var l_ngot_val = old_get_val&","newgot_val
                    old_col_val = getSpaceColSpecialStringValues(old_Val, arr_1(j), 0)

                    col_newval = getSpaceColSpecialStringValues(GivValu, arr_1(j), 0)

                    If old_col_val <> col_newval Then
                        ' When both lists are present they are merged without duplicates, so old
                        ' "3,5" and new "5,7" give "3,5,7" and columns that lose or gain the
                        ' setting are both recolored. If either list is empty, the whole row is
                        ' recolored.
                        If Not old_col_val = "" And Not col_newval = "" Then
                            arr1 = old_col_val & "," & col_newval
                            arr = Split(arr1, ",")
                            If arr1 = "" Then
                                as1 = -1
                            Else
                                as1 = UBound(arr)
                            End If
                            For k = LBound(arr) To as1
                                If Not arr(k) = "" Then
                                    If Not joined_gotVal = "" Then
                                        ' Wrapping both sides in commas keeps "5" from matching
                                        ' inside "15".
                                        If InStr(1, "," & joined_gotVal & ",", "," & arr(k) & ",") = 0 Then
                                            joined_gotVal = joined_gotVal & "," & arr(k)
                                        End If
                                    Else
                                        joined_gotVal = arr(k)
                                    End If
                                End If
                            Next
                            If joined_gotVal <> "" Then current_id_process(msfg1, arr_1(j), row, joined_gotVal)
                        Else
                            current_id_process(msfg1, arr_1(j), row, "")
                        End If
                    End If
                End If
            End If
        Next

        Exit Sub
schk:
        msglog(Err.Description & Space(10) & "value_changed_related_process", False, True)
    End Sub

    Sub replaceFORM1GETVALF(ByRef givenformula As String)
        'Function added on July 23/2019
        'In panel window for GST software it is important, given formula has [FORM1GETVALF(@5)] , this is to get formula from grid
        Dim InnerValue As String
        Dim InnerArgument As String
        Dim tempFormula As String
        Dim givenFormRuleResult As String
        On Error GoTo schk
        tempFormula = givenformula
        Do While InStr(1, tempFormula, "[FORM1GETVALF(@", vbTextCompare) > 0
            InnerValue = Mid(tempFormula, InStr(1, tempFormula, "[FORM1GETVALF(@", vbTextCompare))
            ' The token runs to the first ")]" after its start. If there is none, the later Mid
            ' gets a negative length and raises, so the handler logs it and givenformula keeps the
            ' replacements already made.
            InnerValue = Mid(InnerValue, 1, InStr(1, InnerValue, ")]") + 1)
            InnerArgument = Mid(InnerValue, InStr(1, InnerValue, "[FORM1GETVALF(@", vbTextCompare) + Len("[FORM1GETVALF(@"))
            InnerArgument = Mid(InnerArgument, 1, InStr(1, InnerArgument, ")]") - 1)
            If InStr(1, InnerArgument, "*", vbBinaryCompare) = 0 Then
                givenFormRuleResult = get_result_from_formula(frmmain.msfg1, InnerValue)
                ' Replace ignores case and changes every copy of the token at once.
                givenformula = Replace(givenformula, InnerValue, givenFormRuleResult, , , vbTextCompare)
            End If
            ' Removing the token from the working copy, whether or not it was evaluated, is what
            ' lets the loop advance; skipped "*" tokens would otherwise repeat forever.
            tempFormula = Replace(tempFormula, InnerValue, "", , , vbBinaryCompare)
        Loop

        Exit Sub
schk:
        msglog(Err.Description & Space(10) & "replaceFORM1GETVALF", False, True)
    End Sub

End Module
