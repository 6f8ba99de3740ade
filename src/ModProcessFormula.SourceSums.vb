' Computes totals for formula codes by scanning grid rows. One routine picks the enter-detail grid
' or a form grid and hands the code to get_sum_cat_str. Another walks category rows and reads
' values from the matching frmmain.MSFGsw sub-table. The other two walk the row block that
' arrindexposition returns for a leading digit and total a column wherever a row's provenance
' string matches. Every call to get_sum_cat_str is wrapped by saving frow, zeroing it and then
' restoring it, and a zero total comes back as an empty string.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module ModProcessFormula

    ''' <summary>
    ''' Uses the frmmain enter-detail grid when Form matches the current form or reference table and
    ''' that grid is loaded. Otherwise it uses MDIItax.MSFGFRM1(2) for FORM3CD and MSFGFRM1(1) for
    ''' any other form. msfg1 is ByVal, so the reassignment only affects this call. When the detail
    ''' grid is loaded with a state other than 11, nothing is calculated and "" is returned.
    ''' </summary>
    Private Function form1_get_sum_cat_str(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String, ByRef Form As String) As String

        On Error GoTo ErrHand
        Dim run_field_cal As Boolean
        form1_get_sum_cat_str = ""
        If (UCase(Form) = UCase(frmforms_form_name) Or UCase(Form) = UCase(ref_table_name)) And loaded_enterdet_grd > 0 Then
            If loaded_enterdet_grd = 11 Then run_field_cal = True
            msfg1 = frmmain.Controls("msfg_enter_det")
        Else
            run_field_cal = True
            If UCase(Trim(Form)) = "FORM3CD" Then
                msfg1 = MDIItax.MSFGFRM1(2)
            Else
                msfg1 = MDIItax.MSFGFRM1(1)
            End If
        End If
        ' frow is shared module state read by get_sum_cat_str. Zeroing it for the call and
        ' restoring it afterwards leaves the caller's current row as it was.
        Dim saved_frow As Integer
        saved_frow = frow
        frow = 0
        If run_field_cal Then form1_get_sum_cat_str = get_sum_cat_str(msfg1, code, True, False, "")
        frow = saved_frow
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "form1_get_sum_cat_str", False, True)
    End Function

    ''' <summary>
    ''' Walks the category rows of msfg1 and, for each one, opens the sub-table frmmain.MSFGsw(col)
    ''' named in that row. It adds a value from each sub-table whose index row matches the code, or
    ''' joins the values with "|" when the separator marker is present.
    ''' </summary>
    Private Function sum_of_subtable_value_in_source(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim col, r, c2, c3, i, j, OL As Integer
        Dim fieldtype As String
        Dim cal_val_str As String
        Dim fieldval, val_to_display As String
        Dim fieldtypeafterin As Integer
        Dim run_field_cal, return_cell_val, separator_colpresent As Boolean
        Dim display_col_str, displaycode As String
        Dim sum_val As Double
        Dim saved_frow As Integer
        On Error GoTo ErrHand
        display_col_str = ""
        displaycode = ""
        val_to_display = ""
        ' The two markers are exclusive: "ß" switches the result from a numeric sum to a
        ' "|"-joined list, and only when it is absent is "`CS`" looked for, which makes each
        ' sub-table value come from get_sum_cat_str instead of a direct cell read.
        If (InStr(1, code, "ß", CompareMethod.Binary) > 0) Then
            code = Replace(code, "ß", "", 1, -1, CompareMethod.Binary)
            separator_colpresent = True
        ElseIf (InStr(1, code, "`CS`", CompareMethod.Text) > 0) Then
            code = Replace(code, "`CS`", "", 1, -1, CompareMethod.Text)
            run_field_cal = True
        End If
        Dim categ_str, prov_str As String
        ' The code is consumed field by field at each comma: category, then provenance, then
        ' source column text, then the index part.
        categ_str = UCase(Trim(Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)))
        code = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)
        prov_str = Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)
        code = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)

        '--------------------adding here for displaycolumn feas. 20160520

        If Not run_field_cal Then
            ' With a prov_str such as "(5IN7", the text between the first character and "IN" gives
            ' display_col_str "5", and Val after the first "N" gives c3 = 7. An "N" inside the
            ' display text would be found first.
            display_col_str = Trim(Mid(prov_str, 2, InStr(1, prov_str, "IN", CompareMethod.Binary) - 2))
            c3 = Val(Trim(Mid(prov_str, InStr(1, prov_str, "N", CompareMethod.Binary) + 1)))

        End If

        Dim source_col_str, source_index_str, tcode As String
        source_col_str = UCase(Trim(Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)))
        code = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)

        '--------------------adding here for displaycolumn feas. 20160520
        If Not run_field_cal Then
            source_index_str = Trim(Mid(code, 2, InStr(1, code, "IN", CompareMethod.Binary) - 2))
            c2 = Val(Trim(Mid(code, InStr(1, code, "N", CompareMethod.Binary) + 1)))
        Else
            ' In the `CS` form the fourth field carries the index, for example "(3IN4" gives c2 =
            ' 4 and source_index_str "3". The rest, minus its last character, becomes tcode, and
            ' it is rebuilt with prov_str as "(prov,tcode)" for get_sum_cat_str.
            source_index_str = UCase(Trim(Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)))
            c2 = Val(Trim(Mid(source_index_str, InStr(1, source_index_str, "N", CompareMethod.Binary) + 1)))
            source_index_str = Trim(Mid(source_index_str, 2, InStr(1, source_index_str, "IN", CompareMethod.Binary) - 2))
            code = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)
            tcode = Mid(code, 1, Len(code) - 1)
            displaycode = "(" & prov_str & "," & tcode & ")"
        End If

        sum_val = 0
        col = 0

        ' Rows above 20 of msfg1 are never examined.
        OL = 20
        For i = OL To msfg1.Rows - 1

            ' Column 17 holds "CATEGORY+n". The text before "+" must equal categ_str, and n
            ' selects the MSFGsw sub-table. A non-numeric n makes CShort raise, which ends in the
            ' error handler.
            fieldtype = Trim(msfg1.TextMatrix(i, 17))
            fieldtypeafterin = InStr(1, fieldtype, "+")
            If fieldtypeafterin > 0 Then
                If UCase(Trim(Mid(fieldtype, 1, fieldtypeafterin - 1))) = categ_str Then
                    col = CShort(Trim(Mid(fieldtype, fieldtypeafterin + 1)))
                    If col > 0 Then
                        ' The result of searchforindex is tested as a Boolean, so a match at row 0
                        ' counts the same as no match.
                        r = searchforindex(frmmain.MSFGsw(col), source_index_str, 0, 0, False, 0, "")
                        If r Then
                            If UCase(Trim(frmmain.MSFGsw(col).TextMatrix(r, c2))) = source_col_str Then
                                If Not run_field_cal Then
                                    ' r is reused: once the source row has passed the c2 column
                                    ' check, the display row is looked up and its c3 cell is read.
                                    r = searchforindex(frmmain.MSFGsw(col), display_col_str, 0, 0, False, 0, "")
                                    If r Then
                                        If Not separator_colpresent Then
                                            ' Thousands separators are stripped before Val, so
                                            ' "1,250" adds 1250.
                                            sum_val = sum_val + Val(Replace(Trim(frmmain.MSFGsw(col).TextMatrix(r, c3)), ",", "", 1, -1, CompareMethod.Binary))
                                        Else
                                            val_to_display = val_to_display & Trim(frmmain.MSFGsw(col).TextMatrix(r, c3)) & "|"
                                        End If
                                    End If
                                Else
                                    saved_frow = frow
                                    frow = 0
                                    cal_val_str = get_sum_cat_str(frmmain.MSFGsw(col), displaycode, False, False, "")
                                    frow = saved_frow
                                    If Not separator_colpresent Then
                                        sum_val = sum_val + Val(Replace(Trim(cal_val_str), ",", "", 1, -1, CompareMethod.Binary))
                                    Else
                                        val_to_display = val_to_display & Trim(cal_val_str) & "|"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' A zero sum returns "". Joined values come back with a leading bar and a bar after each
        ' value, for example "|10|20|".
        If Not separator_colpresent Then
            If sum_val <> 0 Then sum_of_subtable_value_in_source = CStr(sum_val) Else sum_of_subtable_value_in_source = ""
        Else
            If val_to_display <> "" Then sum_of_subtable_value_in_source = "|" & val_to_display Else sum_of_subtable_value_in_source = ""
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "sum_of_subtable_value_in_source", False, True)
    End Function

    ''' <summary>
    ''' Totals column c2 of msfg1 over the rows in the block for the code's leading digit, whose
    ''' column 8 provenance matches the code once two positions are ignored.
    ''' </summary>
    Private Function sum_of_index_in_source(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim r, m, col As Integer
        Dim prov_str As String
        Dim prov_col_str As String
        Dim source_col_str, source_index_str As String
        Dim fieldval As String
        Dim fieldtype As String
        Dim c2, c1, i As Integer
        Dim sum_val As Double
        On Error GoTo ErrHand

        ' For a code such as "x12ab3IN7", prov_str is "12ab3" and c2 is 7. The search is
        ' case-sensitive, so lowercase letters are not mistaken for "N".
        prov_str = Trim(Mid(code, 2, InStr(1, code, "IN", CompareMethod.Binary) - 2))
        c2 = Val(Trim(Mid(code, InStr(1, code, "N", CompareMethod.Binary) + 1)))
        col = Val(Left(prov_str, 1))
        ' arrindexposition gives the first row of the block for that leading digit, and -1 means
        ' there is none, so the sum stays 0.
        r = arrindexposition(col)
        sum_val = 0
        Dim cat_of_prov_str, prov_of_prov_str As String
        Dim prov_col As Integer
        If r <> -1 Then
            For i = r To msfg1.Rows - 1
                prov_col_str = msfg1.TextMatrix(i, 8)
                ' The block ends at the first row whose column 8 starts with a larger digit, so
                ' rows are expected to be grouped by that digit in ascending order.
                If Val(Mid(Trim(prov_col_str), 1, 1)) > col Then Exit For
                fieldtype = msfg1.TextMatrix(i, 19)
                If InStr(1, fieldtype, "\") > 0 Then
                    ' The number after the last "\" in column 19 is the split position. Rows
                    ' without a "\" are skipped.
                    prov_col = Val(Mid(fieldtype, InStrRev(fieldtype, "\", -1, CompareMethod.Binary) + 1))
                    ' The characters at prov_col and prov_col+1 are left out of both sides. With
                    ' prov_col = 3 and prov_str "12ab3", "12" and "3" are compared, so "12zz3"
                    ' also matches.
                    cat_of_prov_str = Mid(prov_col_str, 1, prov_col - 1)
                    prov_of_prov_str = Mid(prov_col_str, prov_col + 2)
                    If cat_of_prov_str = Mid(prov_str, 1, prov_col - 1) And prov_of_prov_str = Mid(prov_str, prov_col + 2) Then
                        fieldval = Trim(msfg1.TextMatrix(i, c2))
                        If fieldval <> "" Then sum_val = sum_val + Val(Replace(fieldval, ",", "", 1, -1, CompareMethod.Binary))
                    End If
                End If
            Next
        End If
        If sum_val <> 0 Then
            sum_of_index_in_source = CStr(sum_val)
        Else
            sum_of_index_in_source = ""
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "sum_of_index_in_source", False, True)
    End Function

    ''' <summary>
    ''' Sums column c1 over the leading-digit block for rows whose column 1 text contains the
    ''' category and whose column 14 provenance matches. From the 2016 year, rows flagged negative
    ''' are logged instead of being summed.
    ''' </summary>
    Private Function sum_of_categ_str_in_source(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim b, col_num As Integer
        Dim cat_str, prov_str As String
        Dim run_field_cal As Boolean
        Dim cat_str_of_prov_str, prov_of_prov_str, prov_col_str As String
        Dim fromtype, totype As String
        Dim r, i, m, prov_col, c1, c2 As Integer
        Dim col_ref As String
        Dim flag_cmp As Boolean
        Dim cn, cn_state_ref As String
        Dim v_fieldval As String
        Dim sum_val As Double
        On Error GoTo ErrHand
        prov_str = ""
        Dim tempcode As String = code
        ' checkblankflag is module state. It is cleared on every call and set only when the code
        ' contains "~".
        checkblankflag = False
        If (InStr(1, code, "~", CompareMethod.Binary) > 0) Then
            checkblankflag = True
            code = Replace(code, "~", "", 1, -1, CompareMethod.Binary)
        End If
        ' The `OL` marker is honoured only when ay_First_part is 2016 or later. It adds the
        ' requirement that DefaultListCheck reports "LIST" for the row.
        If ay_First_part >= 2016 Then
            If (InStr(1, tempcode, "`OL`", CompareMethod.Text) > 0) Then
                run_field_cal = True
                tempcode = Replace(tempcode, "`OL`", "", 1, -1, CompareMethod.Text)
            End If
        End If
        ' Parsing starts at "@". For "...@5A3UP12,SALARY)", source_col_str is "@5A3UP12" and
        ' cat_str is "SALARY", taken up to the first ")" after "@".
        c2 = InStr(1, tempcode, "@", CompareMethod.Binary)
        Dim source_col_str As String = Trim(Mid(tempcode, c2, InStr(c2, tempcode, ",", CompareMethod.Binary) - c2))
        cat_str = UCase(Trim(Mid(tempcode, InStr(c2, tempcode, ",", CompareMethod.Binary) + 1, InStr(c2, tempcode, ")", CompareMethod.Binary) - InStr(c2, tempcode, ",", CompareMethod.Binary) - 1)))
        ' "@5A3UP12" gives prov_str "5A3" and c1 = 12, and the DN form is read the same way. When
        ' neither marker is present, prov_str stays "" and the block lookup uses digit 0.
        If InStr(1, UCase(source_col_str), "UP", CompareMethod.Binary) > 0 Then 'up10p13
            prov_str = Trim(Mid(source_col_str, 2, InStr(1, source_col_str, "UP", CompareMethod.Text) - 2))
            c1 = Val(Trim(Mid(source_col_str, InStr(1, source_col_str, "P", CompareMethod.Text) + 1)))
        ElseIf InStr(1, UCase(source_col_str), "DN", CompareMethod.Binary) > 0 Then 'dn10n13
            prov_str = Trim(Mid(source_col_str, 2, InStr(1, source_col_str, "DN", CompareMethod.Text) - 2))
            c1 = Val(Trim(Mid(source_col_str, InStr(1, source_col_str, "N", CompareMethod.Text) + 1)))
        End If

        r = Val(Left(prov_str, 1))
        m = arrindexposition(r)
        sum_val = 0
        If m <> -1 Then
            For i = m To msfg1.Rows - 1
                If Val(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, 1)) > r Then Exit For
                fromtype = msfg1.TextMatrix(i, 19)
                flag_cmp = False
                If InStr(1, fromtype, "\") > 0 Then
                    If run_field_cal Then
                        ' An empty cat_str matches every row, because InStr with an empty search
                        ' string returns its start position.
                        If InStr(1, UCase(Trim(msfg1.TextMatrix(i, 1))), cat_str) > 0 Then
                            If UCase(Trim(DefaultListCheck(msfg1, i, 1, 0))) = "LIST" Then
                                flag_cmp = True
                            End If
                        End If
                    Else
                        If InStr(1, UCase(Trim(msfg1.TextMatrix(i, 1))), cat_str) > 0 Then
                            flag_cmp = True
                        End If
                    End If

                    If flag_cmp Then
                        prov_col = Val(Mid(fromtype, InStrRev(fromtype, "\", -1, CompareMethod.Binary) + 1))
                        ' Unlike sum_of_index_in_source, the provenance compared here is column
                        ' 14, not column 8, split at the same prov_col rule.
                        totype = msfg1.TextMatrix(i, 14)
                        cat_str_of_prov_str = Mid(totype, 1, prov_col - 1)
                        prov_of_prov_str = Mid(totype, prov_col + 2)
                        If cat_str_of_prov_str = Mid(prov_str, 1, prov_col - 1) And prov_of_prov_str = Mid(prov_str, prov_col + 2) Then
                            col_ref = msfg1.TextMatrix(i, c1)
                            ' notblank is only ever set here, never cleared, so it records whether
                            ' any matched cell was filled while "~" was in effect.
                            If Not (Trim(col_ref) = "") AndAlso checkblankflag Then
                                notblank = True
                            End If
                            ' A "-" in column 10 marks the row as negative. Before 2016 its
                            ' absolute value is subtracted. From 2016 it is reported through
                            ' SpecialErrorMsgLog and left out of the sum.
                            If InStr(1, Trim(msfg1.TextMatrix(i, 10)), "-") > 0 Then 'added here for -ve field handing  20160316
                                If ay_First_part >= 2016 Then
                                    SpecialErrorMsgLog("Negative Value Unhandled", "sum_of_categ_str_in_source-1", "fieldtype=" + msfg1.TextMatrix(i, 10) + ", CellVal = " + col_ref + ", desc = " + msfg1.TextMatrix(0, 1) + ", tCode=" & tempcode, msfg1, True, False, False, False, -1)
                                Else
                                    sum_val = sum_val + (Math.Abs(val_clear_coma(col_ref)) * -1)
                                End If
                            Else
                                sum_val += val_clear_coma(col_ref)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' A net zero, including values that cancel out, is returned as "".
        If sum_val <> 0 Then
            sum_of_categ_str_in_source = CStr(sum_val)
        Else
            sum_of_categ_str_in_source = ""
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "sum_of_categ_str_in_source", False, True)
    End Function

End Module
