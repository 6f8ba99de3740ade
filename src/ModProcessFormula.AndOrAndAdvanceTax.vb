' Evaluates two kinds of formula token against a grid: eval_ANDOR turns one comparison such as
' "a>=b" into the string "TRUE" or "FALSE", and advance_tax sums an amount column over grid rows
' picked by a group code and a cutoff date. Both resolve "@" references through
' get_value_at_index, so a comparison side or the cutoff date can come from a grid cell instead of
' a literal. advance_tax also reads filemodule.frow and switches to frmmain.msfg1 when the formula
' carries the MAIN marker.
Option Strict Off
Option Explicit On

Imports TelvaNix.modFunction
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns "" when no operator is found or an error is logged, so callers must treat "" as
    ''' neither true nor false.
    ''' </summary>
    Private Function eval_ANDOR(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        eval_ANDOR = ""
        On Error GoTo ErrHandler
        Dim val1 As Double = 0.0#
        Dim val2 As Double = 0.0#
        Dim val3, val4, code1, code2, ret_str As String
        ' Operators are tested longest first: ">=" before ">" and "<=" before "<", and "=" last,
        ' because InStr for ">" or "=" would also match inside ">=" and split the text at the
        ' wrong place.
        If InStr(1, code, ">=") > 0 Then
            ' Only a side that itself contains "@" is looked up; the other side goes through Val,
            ' so "@X>10" compares the cell value with 10, and text such as "abc" becomes 0.
            If InStr(1, code, "@") > 0 Then
                code1 = Trim(Mid(code, 1, InStr(1, code, ">=") - 1))
                If InStr(1, code1, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, code1, False, False, ""))
                Else
                    val1 = Val(code1)
                End If
                code2 = Trim(Mid(code, InStr(1, code, ">=") + 2))
                If InStr(1, code2, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, code2, False, False, ""))
                Else
                    val2 = Val(code2)
                End If
            Else
                val1 = Val(Trim(Mid(code, 1, InStr(1, code, ">=") - 1)))
                val2 = Val(Trim(Mid(code, InStr(1, code, ">=") + 2)))
            End If
            ' Both sides pass through round_off with a precision argument of 2 before comparing,
            ' so tiny differences beyond two decimals, e.g. 5.004 against 5, do not change the
            ' result.
            val2 = Val(round_off(msfg1, "(" & val2 & "," & CByte(2) & ")", False))
            val1 = Val(round_off(msfg1, "(" & val1 & "," & CByte(2) & ")", False))
            If val1 >= val2 Then
                ret_str = "TRUE"
            Else
                ret_str = "FALSE"
            End If
            eval_ANDOR = ret_str
        ElseIf InStr(1, code, ">") > 0 Then
            If InStr(1, code, "@") > 0 Then
                code1 = Trim(Mid(code, 1, InStr(1, code, ">") - 1))
                If InStr(1, code1, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, code1, False, False, ""))
                Else
                    val1 = Val(code1)
                End If
                code2 = Trim(Mid(code, InStr(1, code, ">") + 1))
                If InStr(1, code2, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, code2, False, False, ""))
                Else
                    val2 = Val(code2)
                End If
            Else
                val1 = Val(Trim(Mid(code, 1, InStr(1, code, ">") - 1)))
                val2 = Val(Trim(Mid(code, InStr(1, code, ">") + 1)))
            End If
            val2 = Val(round_off(msfg1, "(" & val2 & "," & CByte(2) & ")", False))
            val1 = Val(round_off(msfg1, "(" & val1 & "," & CByte(2) & ")", False))
            If val1 > val2 Then
                ret_str = "TRUE"
            Else
                ret_str = "FALSE"
            End If
            eval_ANDOR = ret_str
        ElseIf InStr(1, code, "<=") > 0 Then
            If InStr(1, code, "@") > 0 Then
                code1 = Trim(Mid(code, 1, InStr(1, code, "<=") - 1))
                If InStr(1, code1, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, code1, False, False, ""))
                Else
                    val1 = Val(code1)
                End If
                code2 = Trim(Mid(code, InStr(1, code, "<=") + 2))
                If InStr(1, code2, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, code2, False, False, ""))
                Else
                    val2 = Val(code2)
                End If
            Else
                val1 = Val(Trim(Mid(code, 1, InStr(1, code, "<=") - 1)))
                val2 = Val(Trim(Mid(code, InStr(1, code, "<=") + 2)))
            End If
            val2 = Val(round_off(msfg1, "(" & val2 & "," & CByte(2) & ")", False))
            val1 = Val(round_off(msfg1, "(" & val1 & "," & CByte(2) & ")", False))
            If val1 <= val2 Then
                ret_str = "TRUE"
            Else
                ret_str = "FALSE"
            End If
            eval_ANDOR = ret_str
        ElseIf InStr(1, code, "<") > 0 Then
            If InStr(1, code, "@") > 0 Then
                code1 = Trim(Mid(code, 1, InStr(1, code, "<") - 1))
                If InStr(1, code1, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, code1, False, False, ""))
                Else
                    val1 = Val(code1)
                End If
                code2 = Trim(Mid(code, InStr(1, code, "<") + 1))
                If InStr(1, code2, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, code2, False, False, ""))
                Else
                    val2 = Val(code2)
                End If
            Else
                val1 = Val(Trim(Mid(code, 1, InStr(1, code, "<") - 1)))
                val2 = Val(Trim(Mid(code, InStr(1, code, "<") + 1)))
            End If
            val2 = Val(round_off(msfg1, "(" & val2 & "," & CByte(2) & ")", False))
            val1 = Val(round_off(msfg1, "(" & val1 & "," & CByte(2) & ")", False))
            If val1 < val2 Then
                ret_str = "TRUE"
            Else
                ret_str = "FALSE"
            End If
            eval_ANDOR = ret_str
        ElseIf InStr(1, code, "=") > 0 Then
            If InStr(1, code, "@") > 0 Then
                code1 = Trim(Mid(code, 1, InStr(1, code, "=") - 1))
                ' Here a side is resolved only when Check_AtContainsIndex returns 1; any other "@"
                ' text is kept as a literal string.
                If Check_AtContainsIndex(code1) = 1 Then
                    val3 = get_value_at_index(msfg1, code1, False, False, "")
                Else
                    val3 = code1
                End If
                code2 = Trim(Mid(code, InStr(1, code, "=") + 1))
                If Check_AtContainsIndex(code2) = 1 Then
                    val4 = get_value_at_index(msfg1, code2, False, False, "")
                Else
                    val4 = code2
                End If
            Else
                val3 = Trim(Mid(code, 1, InStr(1, code, "=") - 1))
                val4 = Trim(Mid(code, InStr(1, code, "=") + 1))
            End If
            ' Only the right side decides the mode: a numeric right side forces a rounded numeric
            ' compare, with a non-numeric left side read by Val as 0.
            If IsNumeric(val4) Then
                val1 = Val(val3)
                val2 = Val(val4)
                val2 = Val(round_off(msfg1, "(" & val2 & "," & CByte(2) & ")", False))
                val1 = Val(round_off(msfg1, "(" & val1 & "," & CByte(2) & ")", False))
                If val1 = val2 Then
                    ret_str = "TRUE"
                Else
                    ret_str = "FALSE"
                End If
            Else
                ' Text equality ignores case and surrounding spaces, so "abc = ABC " gives "TRUE".
                If UCase(Trim(val3)) = UCase(Trim(val4)) Then
                    ret_str = "TRUE"
                Else
                    ret_str = "FALSE"
                End If
            End If
            eval_ANDOR = ret_str
        Else
            ' No comparison operator: the initial "" is returned.
            Exit Function
        End If
        Exit Function
' Errors are logged with the formula text, and the function returns whatever was last assigned,
' normally "".
ErrHandler:
        Call SpecialErrorMsgLog(Err.Description, "eval_ANDOR", "Formula=" & code, msfg1, True, False, False, False, -1)
    End Function

    ''' <summary>
    ''' Sums column col_start over rows whose column 14 equals the group code, optionally limited to
    ''' rows whose date column is on or before a cutoff, and returns the total as text ("0" when
    ''' nothing matches).
    ''' </summary>
    Private Function advance_tax(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim flag_addition, fix_date As Boolean
        Dim count1 As Integer
        Dim days As Integer
        On Error GoTo ErrHandler
        Dim advance_str As String = ""
        Dim col_start As Integer
        Dim season As Boolean
        Dim up_down As String = ""
        ' "NCD" switches the date test to the frow-dependent rule below and is removed so it
        ' cannot disturb parsing.
        If InStr(1, code, "NCD") > 0 Then
            code = Replace(code, "NCD", "")
            fix_date = True
        End If
        Dim date1 As String
        Dim lclmsfg As AxwingridCAERPV1.Axwingrid
        ' The MAIN marker makes every cell read and the row scan use the main form's grid, while
        ' msfg1 is still used for the grid-name check.
        If InStr(1, code, "ÇMAIN") > 0 Then
            code = Replace(code, "ÇMAIN", "")
            lclmsfg = frmmain.msfg1
        Else
            lclmsfg = msfg1
        End If
        Dim nr, i, start_bracket As Integer
        Dim comparison_date, str_str, str_str1 As String
        Dim adv_total As Double = 0
        ' The group token runs from just after the first "@" to the next comma; e.g. "@xUP4,6,@y)"
        ' gives str_str "xUP4", up_down "x" and count1 4, the column holding each row's date.
        start_bracket = InStr(1, code, "@") + 1
        str_str = Trim(Mid(code, start_bracket, InStr(start_bracket, code, ",") - start_bracket))
        ' If neither "UP" nor "DN" occurs, up_down stays "" and count1 stays 0, so rows with an
        ' empty column 14 are matched and column 0 is read as the date.
        If InStr(1, UCase(str_str), "UP") > 0 Then
            up_down = Trim(Mid(str_str, 1, InStrRev(UCase(str_str), "UP") - 1))
            count1 = CInt(Val(Trim(Mid(str_str, InStrRev(UCase(str_str), "UP") + 2))))
        ElseIf InStr(1, UCase(str_str), "DN") > 0 Then
            up_down = Trim(Mid(str_str, 1, InStrRev(UCase(str_str), "DN") - 1))
            count1 = CInt(Val(Trim(Mid(str_str, InStrRev(UCase(str_str), "DN") + 2))))
        End If
        ' Text between the first comma and the first ")" holds the amount column and the cutoff;
        ' for "6,@y" col_start is 6 and "@y" is the cutoff reference.
        str_str1 = Trim(Mid(code, InStr(1, code, ",") + 1, InStr(1, code, ")") - InStr(1, code, ",") - 1))
        col_start = CInt(Val(Mid(str_str1, 1, InStr(1, str_str1, ",") - 1)))
        str_str = Trim(Mid(str_str1, InStr(1, str_str1, ",") + 1))
        ' A third argument only sets flag_addition; its value is discarded.
        If InStr(1, str_str, ",") > 0 Then
            flag_addition = True
            str_str = Mid(str_str, 1, InStr(1, str_str, ",") - 1)
        End If
        If InStr(1, str_str, "@") > 0 Then
            comparison_date = get_value_at_index(lclmsfg, str_str, False, False, "")
        Else
            comparison_date = str_str
        End If
        ' datevalidity normalises the cutoff; an empty result later means rows are summed only
        ' when flag_addition is set.
        date1 = datevalidity(comparison_date, 0, 0)
        nr = lclmsfg.Rows - 1
        ' On the main form, unless the name of msfg1 is MSFGSW, rows below 20 are never scanned;
        ' otherwise days stays 0.
        If UCase(lclmsfg.FindForm.Name) = "FRMMAIN" Then
            If UCase(getGridname(msfg1)) <> "MSFGSW" Then
                days = 20
            End If
        End If

        ' Finds the lowest row of the group by scanning up from the bottom.
        For i = nr To days Step -1
            If Trim(lclmsfg.get_TextMatrix(i, 14)) = up_down Then
                Exit For
            End If
        Next
        ' If no row matched, the loop left i at days - 1, so the next loop never runs and the
        ' result is "0".
        nr = i

        For i = nr To days Step -1
            ' The scan stops at the floor row or when the first digit of column 8 drops below the
            ' first digit of up_down, e.g. a row starting "2" under code "3A".
            If i = days Or Val(Left(Trim(lclmsfg.get_TextMatrix(i, 8)), 1)) < Val(Left(Trim(up_down), 1)) Then  ''''To run the loop upto above condition
                Exit For
            End If
            season = True

            ' Only rows of the same group add to the total; other rows inside the range are
            ' skipped.
            If Trim(lclmsfg.get_TextMatrix(i, 14)) = up_down Then
                str_str1 = datevalidity(lclmsfg.get_TextMatrix(i, count1), 0, 0)
                If str_str1 <> "" Then
                    advance_str = str_str1
                    ' season stays True when the row date or cutoff is missing or not a date,
                    ' which selects the flag_addition rule instead of the date test.
                    If Trim(date1) <> "" And CommonObj.is_date_fromDLL(advance_str) = True And CommonObj.is_date_fromDLL(date1) = True Then
                        season = False
                    End If
                End If
                If Not season Then
                    ' And binds tighter than Or: without NCD a row counts when its date is on or
                    ' before the cutoff; with NCD rows below filemodule.frow need a strictly
                    ' earlier date while rows at or above it accept an equal date.
                    If (CDate(advance_str) <= CDate(date1) And Not fix_date) Or ((CDate(advance_str) < CDate(date1) And i > filemodule.frow Or CDate(advance_str) <= CDate(date1) And i <= filemodule.frow) And fix_date) Then
                        adv_total = adv_total + val_clear_coma(lclmsfg.get_TextMatrix(i, col_start))
                    End If
                Else
                    ' Undated rows are summed only when the formula carried a third argument.
                    If flag_addition Then
                        adv_total = adv_total + val_clear_coma(lclmsfg.get_TextMatrix(i, col_start))
                    End If
                End If
            End If
        Next
        ' val_clear_coma reads each amount cell, and the Double total is returned in its plain
        ' string form.
        advance_tax = CStr(adv_total)
        lclmsfg = Nothing
        Exit Function
' On error the failure is logged through msglog and no total is assigned.
ErrHandler:
        Call msglog(Err.Description & " advance_tax ", False, True)

    End Function

End Module
