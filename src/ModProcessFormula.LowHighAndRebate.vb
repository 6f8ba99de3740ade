' Evaluates three kinds of formula function and returns each result as text or a number.
' get_flexindex_cat_str parses an "@name UP|DN, index" argument and scans the grid from a starting
' row, returning column 8 of the first matching row. low_of_n_values and high_of_n_values fold a
' comma-separated list into its minimum or maximum. special_formula_rebatebc derives a rebate
' amount from the condition, the dates and year typed on frmmain, and a sex. The module-level
' flags checkblankflag, notblank and in_subwindow are read and written here, so their values carry
' over between calls.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModProcessFormula
    Private Function get_flexindex_cat_str(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        On Error GoTo errhandler
        Dim flex_value As String = ""
        Dim temp_string As String = ""
        Dim j As Integer = 0
        Dim i As Integer

        Dim skip_blank_row As Boolean
        Dim upflag As Boolean
        Dim row As Integer = 0
        Dim index As String = ""
        Dim xstring As String
        Dim orig_code As String
        ' The marker checks and the parsing below work on this copy. Only code has the "~" removed
        ' from it.
        orig_code = code '2016
        ' checkblankflag is reset on every call. notblank is only ever set to True here and never
        ' cleared, so the caller has to reset it.
        checkblankflag = False

        If InStr(1, code, "~") > 0 Then
            checkblankflag = True
            code = Replace(code, "~", "")
        End If
        If ay_First_part >= 2016 Then
            If InStr(1, orig_code, "`OL`", CompareMethod.Text) > 0 Then
                skip_blank_row = True
                orig_code = Replace(orig_code, "`OL`", "", 1, -1, CompareMethod.Text)
            End If
        End If
        ' Example: orig_code "(@ABCUP, X)". xstring is the text from "@" up to the comma,
        ' "@ABCUP". index is the text between that comma and ")", "X".
        j = InStr(1, orig_code, "@")
        xstring = Trim(Mid(orig_code, j, InStr(j, orig_code, ",") - j))

        index = Trim(Mid(orig_code, InStr(j, orig_code, ",") + 1, InStr(j, orig_code, ")") - InStr(j, orig_code, ",") - 1))
        If InStr(1, UCase(xstring), "UP") > 0 Then
            ' Drops the "@" and the suffix: in "@ABCUP" the last "UP" is at position 5, so
            ' Mid(xstring, 2, 3) gives "ABC". If neither UP nor DN is present, upflag stays False
            ' and the downward scan looks for a blank column 14.
            temp_string = Trim(Mid(xstring, 2, InStrRev(UCase(xstring), "UP") - 2))
            upflag = True

        ElseIf InStr(1, UCase(xstring), "DN") > 0 Then
            temp_string = Trim(Mid(xstring, 2, InStrRev(UCase(xstring), "DN") - 2))
            upflag = False
        End If
        ' A "sub" marker makes the scan use frmmain.msfg1 from row 20 instead of the grid passed
        ' in, and clears the marker so it is used only once.
        If InStr(1, in_subwindow, "sub") > 0 Then
            in_subwindow = ""
            msfg1 = frmmain.msfg1
            row = 20

        Else
            row = frow

        End If

        If upflag = True Then

            ' With the `OL` marker, a row must also report "LIST" from DefaultListCheck to match.
            If skip_blank_row = True Then
                ' An upward scan starts one row above the start row and stops at the first row
                ' whose column 14 equals the name and whose column 1 contains the index, ignoring
                ' case.
                For i = row - 1 To 0 Step -1

                    If msfg1.get_TextMatrix(i, 14) = temp_string And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), UCase(index)) > 0 And UCase(Trim(DefaultListCheck(msfg1, i, 1, 0))) = "LIST" Then
                        If Trim(msfg1.get_TextMatrix(i, 8)) <> "" Then
                            If checkblankflag = True Then
                                notblank = True
                            End If
                        End If
                        flex_value = Trim(msfg1.get_TextMatrix(i, 8))

                        Exit For

                    End If
                Next
            Else
                For i = row - 1 To 0 Step -1


                    If msfg1.get_TextMatrix(i, 14) = temp_string And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), UCase(index)) > 0 Then
                        If Trim(msfg1.get_TextMatrix(i, 8)) <> "" Then
                            If checkblankflag = True Then
                                notblank = True
                            End If
                        End If
                        flex_value = Trim(msfg1.get_TextMatrix(i, 8))

                        Exit For
                    End If
                Next


            End If

        ElseIf upflag = False Then
            If skip_blank_row = True Then

                ' A downward scan includes the start row itself and runs to the last grid row.
                For i = row To msfg1.Rows - 1 Step 1

                    If msfg1.get_TextMatrix(i, 14) = temp_string And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), UCase(index)) > 0 And UCase(Trim(DefaultListCheck(msfg1, i, 1, 0))) = "LIST" Then
                        If Trim(msfg1.get_TextMatrix(i, 8)) <> "" Then
                            If checkblankflag = True Then
                                notblank = True
                            End If
                        End If
                        flex_value = Trim(msfg1.get_TextMatrix(i, 8))
                        Exit For
                    End If
                Next
            Else

                For i = row To msfg1.Rows - 1 Step 1

                    If msfg1.get_TextMatrix(i, 14) = temp_string And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), UCase(index)) > 0 Then
                        If Trim(msfg1.get_TextMatrix(i, 8)) <> "" Then
                            If checkblankflag = True Then
                                notblank = True
                            End If
                        End If
                        flex_value = Trim(msfg1.get_TextMatrix(i, 8))
                        Exit For
                    End If
                Next
            End If

        End If

        ' When no row matches, or the matching cell is blank, the result is "0" so callers always
        ' get a number.
        If Trim(flex_value) = "" Then
            flex_value = "0"
        End If
        Return flex_value
errhandler:
        msglog(Err.Description & " get_sum_cat_str ", False, True)
    End Function
    Private Function low_of_n_values(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        On Error GoTo errhandler
        Dim dminvalue, principle As Double
        ' Any "@" references are resolved by process_index_parameter before the numbers are
        ' parsed.
        If InStr(1, code, "@") > 0 Then
            code = process_index_parameter(msfg1, code, False)
        End If

        ' The first value is taken between the leading character (assumed "(") and the first
        ' comma. Input with no comma raises an error and goes to the handler. Example "(5, 3, 8)":
        ' the first value is 5, then 3 lowers it to 3, and the last item "8)" is read up to ")".
        ' The result is "3".
        dminvalue = Val(Trim(Mid(code, 2, InStr(1, code, ",") - 2)))
        code = Trim(Mid(code, (InStr(1, code, ",") + 1)))

        While Trim(code) <> ""
            If InStr(1, code, ",") > 0 Then
                principle = Val(Trim(Mid(code, 1, InStr(1, code, ",") - 1)))
                code = Trim(Mid(code, (InStr(1, code, ",") + 1)))
            Else
                principle = Val(Trim(Mid(code, 1, InStr(1, code, ")") - 1)))
                code = ""
            End If

            ' Val turns non-numeric items into 0, so they take part in the minimum as 0.
            If dminvalue > principle Then dminvalue = principle

        End While
        Return CStr(dminvalue)

errhandler:
        msglog(Err.Description & " low_of_n_values ", False, True)

    End Function
    Private Function high_of_n_values(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        On Error GoTo errhandler
        Dim dmaxvalue, principle As Double
        If InStr(1, code, "@") > 0 Then
            code = process_index_parameter(msfg1, code, False)
        End If

        dmaxvalue = Val(Trim(Mid(code, 2, InStr(1, code, ",") - 2)))
        code = Trim(Mid(code, (InStr(1, code, ",") + 1)))

        While Trim(code) <> ""
            If InStr(1, code, ",") > 0 Then
                principle = Val(Trim(Mid(code, 1, InStr(1, code, ",") - 1)))
                code = Trim(Mid(code, (InStr(1, code, ",") + 1)))
            Else
                principle = Val(Trim(Mid(code, 1, InStr(1, code, ")") - 1)))
                code = ""
            End If
            ' The same walk as low_of_n_values, keeping the larger value instead.
            If dmaxvalue < principle Then dmaxvalue = principle
        End While

        Return CStr(dmaxvalue)

errhandler:
        msglog(Err.Description & " high_of_n_values ", False, True)

    End Function
    Private Function special_formula_rebatebc(ByVal code As String) As Double
        On Error GoTo errhandler
        Dim rebate_condition_str As String
        Dim family_rebate_year_type As Byte
        Dim ltaxrebatelimitedtoamt As Byte
        Dim ltaxrebateonlyfullyear As Byte
        Dim ldatfamilyrebateto As Date
        Dim ldatfirstyeardate As Date
        Dim last_day_amt_dob As String
        Dim rebate_first_yy As Integer
        Dim rebate_dob As String
        Dim lstrDOB As String
        Dim lstrdefaultsex As String = ""
        Dim string_formula As String
        Dim string_sex_list As String


        special_formula_rebatebc = 0
        ' Only the INDIVIDUAL status can produce a rebate; any other status returns 0.
        If UCase(Trim(select_status)) <> "INDIVIDUAL" Then
            Exit Function
        Else

            ' Example "(>3, 1500)": the condition is ">3", so the year type is 3 and the amount is
            ' "1500". CByte fails for values outside 0 to 255, and the error goes to the handler.
            rebate_condition_str = Trim(Mid(code, InStr(1, code, "(") + 1))
            rebate_condition_str = Trim(Mid(rebate_condition_str, 1, InStr(1, rebate_condition_str, ",") - 1))
            If InStr(rebate_condition_str, ">") > 0 Then
                family_rebate_year_type = CByte(Mid(rebate_condition_str, InStr(rebate_condition_str, ">") + 1))
            ElseIf InStr(rebate_condition_str, "<") > 0 Then
                family_rebate_year_type = CByte(Mid(rebate_condition_str, InStr(rebate_condition_str, "<") + 1))
            End If

            string_formula = Trim(Mid(code, InStr(1, code, ",") + 1))

            If Not ay_First_part > 2019 Then
                string_formula = Trim(Mid(string_formula, 1, InStr(1, string_formula, ")") - 1))

            Else
                ' After 2019 an optional third argument gives the sex, as in "(<2, 1000, FEMALE)".
                ' The form's option button is used only up to 2019.
                If InStr(1, string_formula, ",") > 0 Then
                    string_sex_list = string_formula
                    string_formula = (Trim(Mid(string_formula, 1, InStr(1, string_formula, ",") - 1)))
                    string_sex_list = Trim(Mid(string_sex_list, InStr(1, string_sex_list, ",") + 1))
                    lstrdefaultsex = Trim(Mid(string_sex_list, 1, InStr(1, string_sex_list, ")") - 1))
                Else
                    string_formula = Trim(Mid(string_formula, 1, InStr(1, string_formula, ")") - 1))
                End If
            End If

            ' The first four characters of txtname(2) give the year whose 31 March ends the
            ' period. txtname(3) holds the date of birth.
            rebate_first_yy = CInt(Val(Mid(Trim(frmmain.txtname(2).Text), 1, 4)))
            rebate_dob = frmmain.txtname(3).Text

            If Trim(rebate_dob) <> "" And CommonObj.is_date_fromDLL(rebate_dob) = True Then
                ' If the date of birth's two-digit year passes this comparison and datevalidity
                ' returned a different four-digit year, the computed date's century is rewritten.
                ' For example, "01-01-2045" becomes "01-01-1945".
                If check_condition_cdbl(Val(Mid(rebate_dob, Len(rebate_dob) - 1)), Mid(CStr(Year(Today)), Len(Year(Today) - 1)), "GREATERTHANANDEQUAL") Then
                    ltaxrebatelimitedtoamt = 1

                End If

                last_day_amt_dob = datevalidity(Trim(rebate_dob), 0, 0)
                If CommonObj.is_date_fromDLL(last_day_amt_dob) = True Then
                    If ltaxrebatelimitedtoamt = 1 And Not Val(Mid(rebate_dob, Len(rebate_dob) - 3)) = Year(CDate(last_day_amt_dob)) Then
                        last_day_amt_dob = Mid(last_day_amt_dob, 1, Len(last_day_amt_dob) - 4) & "19" & Mid(last_day_amt_dob, Len(last_day_amt_dob) - 1)
                    End If
                End If

                ' The full-year flag is cleared when the computed date is not a valid date, falls
                ' in or before 1900, or is not earlier than today.
                If CommonObj.is_date_fromDLL(last_day_amt_dob) = False Or Year(CDate(last_day_amt_dob)) <= 1900 Or DateDiff(DateInterval.Day, CDate(VB6.Format(last_day_amt_dob, "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) <= 0 Then
                    ltaxrebateonlyfullyear = 0
                End If

                ldatfamilyrebateto = CDate(VB6.Format(DateSerial(rebate_first_yy, 3, 31), "dd-mmm-yyyy"))
                ldatfirstyeardate = CDate(VB6.Format(last_day_amt_dob, "dd-mmm-yyyy"))
                If CommonObj.is_date_fromDLL(ldatfirstyeardate) = True Then
                    ' And binds tighter than Or here. Example: type 3 and period ending
                    ' 31-Mar-2020. A first-year date of 1-Apr-2017 is 35 months earlier, which is
                    ' 3*12-1 on a 1 April, so from 2015 on it still counts as a full year.
                    If Math.Abs(DateDiff(DateInterval.Month, ldatfamilyrebateto, ldatfirstyeardate)) >= (family_rebate_year_type * 12) Or _
                    rebate_first_yy >= 2015 And (Math.Abs(DateDiff(DateInterval.Month, ldatfamilyrebateto, ldatfirstyeardate)) = (family_rebate_year_type * 12 - 1)) And DateAndTime.Day(ldatfirstyeardate) = 1 And Month(ldatfirstyeardate) = 4 Then
                        ltaxrebateonlyfullyear = 1
                    End If

                End If
            Else
            End If

            ' lstrDOB holds the sex, either MALE or FEMALE.
            If Not (ay_First_part > 2019) Then
                If frmmain.optfemale.Checked = True Then
                    lstrDOB = "FEMALE"
                Else
                    lstrDOB = "MALE"
                End If
            Else
                If lstrdefaultsex = "" Then
                    lstrDOB = "MALE"
                Else
                    lstrDOB = UCase(lstrdefaultsex)
                End If
            End If


            ' The ">" form pays the amount only for a full year. In every "<" path the sex must be
            ' FEMALE, so MALE always gets 0.
            If InStr(1, rebate_condition_str, ">") Then
                If ltaxrebateonlyfullyear = 1 Then
                    special_formula_rebatebc = (Val(string_formula))
                Else
                    special_formula_rebatebc = 0
                End If
            ElseIf InStr(1, rebate_condition_str, "<") Then
                ' A blank or invalid date of birth leaves the flag at 0, so a FEMALE entry is paid
                ' under "<" in that case.
                If ltaxrebateonlyfullyear = 0 And lstrDOB = "FEMALE" Then
                    special_formula_rebatebc = (Val(string_formula))
                Else
                    last_day_amt_dob = datevalidity(rebate_dob, 0, 0)
                    If CommonObj.is_date_fromDLL(last_day_amt_dob) = True Then
                        ' Otherwise it pays when the date is after 1 April of the year in the
                        ' first four characters of grid cell (0, 22), minus the year type.
                        If CDate(last_day_amt_dob) > DateSerial((CDbl(Mid(Trim(frmmain.msfg1.get_TextMatrix(0, 22)), 1, 4)) - family_rebate_year_type), 4, 1) And lstrDOB = "FEMALE" Then
                            special_formula_rebatebc = (Val(string_formula))
                        Else
                            special_formula_rebatebc = 0

                        End If

                    End If
                End If
            End If

            ' A negative amount is returned as 0.
            If special_formula_rebatebc < 0 Then
                special_formula_rebatebc = 0
            End If
        End If
        Exit Function
errhandler:
        msglog(Err.Description & " special_formula_rebatebc ", False, True)
    End Function

End Module
