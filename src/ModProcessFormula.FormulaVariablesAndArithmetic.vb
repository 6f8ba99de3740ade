' Evaluates the arithmetic and date functions of the formula language and keeps a module-wide
' key/value store of formula variables. Each function takes its call text, such as "(a,b,c)", and
' returns the result as a string. The numeric helpers share one pattern: they substitute @ index
' references through process_index_parameter using the grid, then read the first argument from
' position 2 up to the first comma. Later arguments are read up to commas and the closing
' parenthesis, and Val converts each one, so non-numeric text counts as 0. Every function traps
' its own errors and logs them through msglog or SpecialErrorMsgLog instead of raising them.
Imports AxwingridCAERPV1

Partial Module ModProcessFormula
    ''' <summary>
    ''' Shared by the whole module. It stays Nothing until EditFormulaVar first stores a value, so
    ''' readers must allow for Nothing. Keys use the default comparer, which is case-sensitive.
    ''' </summary>
    Public FormulaVar As Dictionary(Of String, String)

    ''' <summary>
    ''' Returns the stored value, or an empty string when the store is not created yet or the key is
    ''' absent, so callers cannot tell a missing variable from one stored as empty.
    ''' </summary>
    Function GetFormulaVar(VarKey As String) As String
        Dim VarStr As String = ""
        GetFormulaVar = ""
        Try
            If FormulaVar IsNot Nothing Then
                If FormulaVar.TryGetValue(VarKey, VarStr) Then
                    GetFormulaVar = VarStr
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetFormulaVar", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Any RemoveVar other than 1 sets the variable: the key is added or overwritten, and the
    ''' dictionary is created on first use. Removing a missing key, or removing from an uncreated
    ''' store, does nothing. A Nothing key raises inside the dictionary and is only logged.
    ''' </summary>
    Sub EditFormulaVar(VarKey As String, Optional VarVal As String = "", Optional RemoveVar As Byte = 0)
        Try
            If RemoveVar = 1 Then
                If FormulaVar IsNot Nothing Then
                    If FormulaVar.ContainsKey(VarKey) = True Then
                        FormulaVar.Remove(VarKey)
                    End If
                End If
            Else
                If FormulaVar Is Nothing Then
                    FormulaVar = New Dictionary(Of String, String)
                End If
                If FormulaVar.ContainsKey(VarKey) = True Then
                    FormulaVar(VarKey) = VarVal
                Else
                    FormulaVar.Add(VarKey, VarVal)
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "EditFormulaVar", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Expects text like "name(interval,date1,date2)". Everything after the first "(", minus its
    ''' last character, is taken as the argument list. The result stays empty when either date ends
    ''' up empty.
    ''' </summary>
    Public Function date_difference(ByVal msfg1 As Axwingrid, ByVal Code_str As String) As String
        Dim datevar1 As String, strinterval As String
        Dim formuladate1 As String, formuladate2 As String
        Dim formuladate1time As String, formuladate2time As String

        date_difference = ""
        On Error GoTo L0
        If InStr(1, Code_str, "@", CompareMethod.Binary) > 0 Then Code_str = process_index_parameter(msfg1, Code_str, False)

        strinterval = Mid(Code_str, InStr(1, Code_str, "(", CompareMethod.Binary) + 1)
        strinterval = Left(strinterval, Len(strinterval) - 1)

        ' The interval is the text before the first comma, date1 lies between the first and last
        ' comma, and date2 follows the last comma. For "m,1/1/2020 10:15,5/1/2020" this yields
        ' "m", "1/1/2020 10:15" and "5/1/2020".
        datevar1 = Mid(strinterval, 1, InStr(1, strinterval, ",", CompareMethod.Binary) - 1)
        formuladate1 = Mid(strinterval, InStr(1, strinterval, ",", CompareMethod.Binary) + 1, InStrRev(strinterval, ",", -1, CompareMethod.Binary) - InStr(1, strinterval, ",", CompareMethod.Binary) - 1)
        formuladate2 = Mid(strinterval, InStrRev(strinterval, ",", -1, CompareMethod.Binary) + 1)

        ' A colon marks a time, which runs from two characters before the first colon to the end,
        ' so "1/1/2020 10:15" gives time "10:15" and date "1/1/2020". Only the date part goes
        ' through datevalidity, and the time is appended again afterwards. A colon in the first
        ' two positions leaves the value untouched and unvalidated.
        If InStr(1, formuladate1, ":", CompareMethod.Binary) > 0 Then
            If InStr(1, formuladate1, ":", CompareMethod.Binary) - 2 > 0 Then
                formuladate1time = Mid(formuladate1, InStr(1, formuladate1, ":", CompareMethod.Binary) - 2)
                formuladate1 = Replace(formuladate1, Trim(formuladate1time), "")
                If Trim(formuladate1) <> "" Then
                    formuladate1 = datevalidity(Trim(formuladate1), 0, 0)
                    If formuladate1 <> "" Then formuladate1 = formuladate1 & Space(1) & Trim(formuladate1time)
                Else
                    formuladate1 = Trim(formuladate1time)
                End If
            End If
        Else
            formuladate1 = datevalidity(Trim(formuladate1), 0, 0)
        End If


        ' Same date and time splitting as for the first date.
        If InStr(1, formuladate2, ":", CompareMethod.Binary) > 0 Then
            If InStr(1, formuladate2, ":", CompareMethod.Binary) - 2 > 0 Then
                formuladate2time = Mid(formuladate2, InStr(1, formuladate2, ":", CompareMethod.Binary) - 2)
                formuladate2 = Replace(formuladate2, Trim(formuladate2time), "")
                If Trim(formuladate2) <> "" Then
                    formuladate2 = datevalidity(Trim(formuladate2), 0, 0)
                    If formuladate2 <> "" Then formuladate2 = formuladate2 & Space(1) & Trim(formuladate2time)
                Else
                    formuladate2 = Trim(formuladate2time)
                End If
            End If

        Else
            formuladate2 = datevalidity(Trim(formuladate2), 0, 0)
        End If

        ' Any code other than Y is passed lowercased as DateDiff's string interval, so it must be
        ' one DateDiff accepts. The Long result is converted to a string on return.
        If formuladate1 <> "" And formuladate2 <> "" Then
            If UCase(datevar1) = "Y" Then 'suppose "DateDiff(""yyyy"",#1/1/97#,#26 May 2009 11:15:05#)
                date_difference = DateDiff(DateInterval.Year, CDate(formuladate1), CDate(formuladate2))
            Else
                date_difference = DateDiff(LCase(datevar1), CDate(formuladate1), CDate(formuladate2))
            End If
        End If
        Exit Function
L0:
        msglog(Err.Description & " date_difference ", False, True)
    End Function
    ''' <summary>
    ''' Substitutes global variables through assign_variables only when $X, $Y or $Z appears in any
    ''' letter case and the text contains neither GETVALS nor GETSUMCS. Otherwise the code comes
    ''' back unchanged.
    ''' </summary>
    Private Function ReplaceGlobVarInFormula(ByVal code As String) As String
        On Error GoTo L0
        ReplaceGlobVarInFormula = code
        If InStr(1, UCase(code), "$X", CompareMethod.Binary) > 0 Or _
            InStr(1, UCase(code), "$Y", CompareMethod.Binary) > 0 Or _
            InStr(1, UCase(code), "$Z", CompareMethod.Binary) > 0 Then
            If InStr(1, UCase(code), "GETVALS", CompareMethod.Binary) <= 0 And InStr(1, UCase(code), "GETSUMCS", CompareMethod.Binary) <= 0 Then
                ReplaceGlobVarInFormula = assign_variables(code)
            End If
        End If

        Exit Function
L0:
        msglog(Err.Description & Space(10) & "ReplaceGlobVarInFormula", False, True)
    End Function

    ''' <summary>
    ''' Sums all comma-separated arguments of "(a,b,...)". A `++` marker placed directly after the
    ''' first character clamps a negative total to 0.
    ''' </summary>
    Private Function add_n_parameters(ByVal msfg1 As Axwingrid, ByVal code As String) As String
        Dim zero_result_flg As Boolean
        On Error GoTo L0

        If InStr(1, code, "`++`", CompareMethod.Binary) = 2 Then
            zero_result_flg = True
            code = Replace(code, "`++`", "", 1, 1, CompareMethod.Binary)
        End If

        Dim strVal As String
        Dim partV As Double, sumstr As Double

        Dim add_n_param2 As String, diff As Double
        If InStr(1, code, "@", CompareMethod.Binary) > 0 Then code = process_index_parameter(msfg1, code, False)

        ' Position 1 is skipped as the opening parenthesis. Text with no comma gives Mid a
        ' negative length, which raises an error and ends in the log.
        sumstr = Val(Trim(Mid(code, 2, InStr(1, code, ",", CompareMethod.Binary) - 2)))
        code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))

        While Trim(code) <> ""
            If InStr(1, code, ",", CompareMethod.Binary) > 0 Then
                partV = Val(Trim(Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)))
                code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
            Else
                ' The last argument ends at the closing parenthesis.
                partV = Val(Trim(Mid(code, 1, InStr(1, code, ")", CompareMethod.Binary) - 1)))
                code = ""
            End If
            sumstr = sumstr + partV
        End While
        ' Worked example: "(`++`5,-8)" becomes "(5,-8)", sums to -3 and returns "0".
        If zero_result_flg = True And sumstr < 0 Then
            strVal = "0"
        Else
            strVal = CStr(sumstr)
        End If

        ' With GST_Software set to 1, an exponent-form result is returned through removeExponent.
        ' For ay_First_part 2024 or later, the converted form is only compared and a mismatch
        ' logged, while strVal is still returned. The "E" test ignores case.
        If GST_Software = 1 Then
            'wingst code was called with wingst version < 2022 hence exponent need to handle
            If InStr(1, strVal, "E", CompareMethod.Text) > 0 Then
                add_n_parameters = removeExponent(strVal)
                Exit Function
            End If
        ElseIf ay_First_part >= 2024 Then
            'FomuluCode.DLL changes are not compaitble in 2023
            If InStr(1, strVal, "E", CompareMethod.Text) > 0 Then
                add_n_param2 = removeExponent(strVal)
                If (strVal <> add_n_param2) Then
                    diff = Math.Abs(strVal - add_n_param2)
                    SpecialErrorMsgLog("add_n_parameters value mistmatch", "add_n_parameters", "sum = " & sumstr & " add_n_parameters = " & strVal & ", add_n_param2 = " & add_n_param2 & " diff = " & diff, msfg1, True, False, False, False, -1)
                End If
            End If
        End If
        add_n_parameters = strVal
        Exit Function
L0:
        msglog(Err.Description & " add_n_parameters ", False, True)

    End Function

    ''' <summary>
    ''' A negative exponent is rounded half up to two decimals: "1E-05" scales to 0.001, Int(0.501)
    ''' gives 0, and the result is "0". A positive exponent goes through CDec, whose text form has
    ''' no exponent. Any other text is returned as is, and on error the input is returned.
    ''' </summary>
    Public Function removeExponent(ByVal srcval As String) As String
        On Error GoTo L0

        Dim tempval As String

        If InStr(1, srcval, "E-", CompareMethod.Text) > 0 Then
            tempval = System.Convert.ToDouble(CDec(srcval)) * 100
            tempval = Int(tempval + 0.5)
            removeExponent = tempval / 100
        ElseIf InStr(1, srcval, "E+", CompareMethod.Text) > 0 Then
            removeExponent = CDec(srcval)
        Else
            removeExponent = srcval
        End If
        Exit Function

L0:
        removeExponent = srcval
        msglog(Err.Description & " removeExponent ", False, True)
    End Function

    ''' <summary>
    ''' Raises the first argument to the power of the second, so "(2,10)" gives "1024".
    ''' </summary>
    Private Function get_power_value(ByVal msfg1 As Axwingrid, ByVal code As String) As String
        On Error GoTo L0
        Dim no As Double, power As Double, Num As Double
        If InStr(1, code, "@", CompareMethod.Binary) > 0 Then code = process_index_parameter(msfg1, code, False)

        no = Val(Trim(Mid(code, 2, InStr(1, code, ",", CompareMethod.Binary) - 2)))
        code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
        power = Val(Trim(Mid(code, 1, InStr(1, code, ")", CompareMethod.Binary) - 1)))

        Num = Val(CStr(no ^ power))
        get_power_value = CStr(Num)
        Exit Function
L0:
        msglog(Err.Description & " get_power_value ", False, True)
    End Function

    ''' <summary>
    ''' Multiplies all arguments in order, starting from the first. A non-numeric argument counts as
    ''' 0 and so makes the product 0.
    ''' </summary>
    Private Function multiply_n_parameters(ByVal msfg1 As Axwingrid, ByVal code As String) As String
        On Error GoTo L0
        Dim sumstr As Double, partV As Double
        If InStr(1, code, "@", CompareMethod.Binary) > 0 Then code = process_index_parameter(msfg1, code, False)

        sumstr = Val(Trim(Mid(code, 2, InStr(1, code, ",", CompareMethod.Binary) - 2)))
        code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
        While code <> ""
            If InStr(1, code, ",", CompareMethod.Binary) > 0 Then
                partV = Val(Trim(Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)))
                code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
            Else
                partV = Val(Trim(Mid(code, 1, InStr(1, code, ")", CompareMethod.Binary) - 1)))
                code = ""
            End If
            sumstr = sumstr * partV
        End While
        ' removeExponent's string result is converted back into the Double sumstr before CStr
        ' builds the returned text.
        If GST_Software = 1 Then
            'wingst code was called with wingst version < 2022 hence exponent need to handle
            If InStr(1, CStr(sumstr), "E", CompareMethod.Text) > 0 Then sumstr = removeExponent(CStr(sumstr))
        End If
        multiply_n_parameters = CStr(sumstr)
        Exit Function
L0:
        msglog(Err.Description & " multiply_n_parameters ", False, True)
    End Function

    ''' <summary>
    ''' Divides the first argument by the second. Text after a second comma has no effect because
    ''' Val stops at the comma.
    ''' </summary>
    Private Function division(ByVal msfg1 As Axwingrid, ByVal code As String) As String
        On Error GoTo L0
        Dim sumstr As Double, partV As Double
        If InStr(1, code, "@", CompareMethod.Binary) > 0 Then code = process_index_parameter(msfg1, code, False)

        sumstr = Val(Trim(Mid(code, 2, InStr(1, code, ",", CompareMethod.Binary) - 2)))
        code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
        partV = Val(Trim(Mid(code, 1, InStr(1, code, ")", CompareMethod.Binary) - 1)))
        ' A zero numerator or divisor gives 0, so the result is never Infinity or NaN text;
        ' "(10,0)" returns "0".
        If partV = 0 Or sumstr = 0 Then
            sumstr = 0
        Else
            sumstr = sumstr / partV
        End If
        If GST_Software = 1 Then
            'wingst code was called with wingst version < 2022 hence exponent need to handle
            If InStr(1, CStr(sumstr), "E", CompareMethod.Text) > 0 Then sumstr = removeExponent(CStr(sumstr))
        End If
        division = CStr(sumstr)
        Exit Function
L0:
        msglog(Err.Description & " division ", False, True)
    End Function
    ''' <summary>
    ''' Rounds the first argument by the second. Precision 0 to 9 means decimal places, while 10 or
    ''' more means the multiple to round to. The absolute value is rounded and the sign restored
    ''' afterwards, and a negative precision leaves the value unchanged. With avoid_process_index
    ''' set to True, @ references are not substituted.
    ''' </summary>
    Public Function round_off(ByVal msfg1 As Axwingrid, ByVal code As String, Optional ByVal avoid_process_index As Boolean = False) As String
        Dim roundoff_0_5_7_1 As Boolean
        Dim roundoff_sign As Boolean
        On Error GoTo L0

        Dim Num As Double, precision As Integer, remainder As Double
        Dim ret_Val As Double

        ' From year part 2020 the newer rounding is the default and a `DR` marker turns it off.
        ' Before 2020 it is off unless a ¬ marker is present. Markers are removed before parsing.
        If ay_First_part >= 2020 Then
            roundoff_0_5_7_1 = True
            If InStr(1, code, "`DR`", CompareMethod.Binary) > 0 Then
                code = Replace(code, "`DR`", "", , , CompareMethod.Binary)
                roundoff_0_5_7_1 = False
            End If
        Else
            If InStr(1, code, "¬", CompareMethod.Binary) > 0 Then
                code = Replace(code, "¬", "", , , CompareMethod.Binary)
                roundoff_0_5_7_1 = True
            End If
        End If

        If avoid_process_index = False Then
            If InStr(1, code, "@", CompareMethod.Binary) > 0 Then code = process_index_parameter(msfg1, code, False)
        End If

        Num = Val(Trim(Mid(code, 2, InStr(1, code, ",", CompareMethod.Binary) - 2)))
        code = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
        precision = Val(Trim(Mid(code, 1, InStr(1, code, ")", CompareMethod.Binary) - 1)))
        'Error Description In round_off: (5)Invalid procedure call or argument, while calculating= if:3=2 then 1=round_off((sum:2-5300)/10,0) else 1= round_off(sum:2-5300,0) Table Name=F10IT08F1_Prapatra06

        If Num < 0 Then
            roundoff_sign = True
            Num = Num * (-1)
        End If

        ' Distance above the next lower multiple: 1234.5 at precision 10 gives 4.5.
        If precision <> 0 Then
            remainder = Num - (Int(Num / precision) * precision)
        Else
            remainder = 0
        End If

        ' At 100 or more the value is truncated to the lower multiple. The exception is precision
        ' exactly 100 under the newer rule, which rounds at a remainder of 50.
        If precision >= 100 Then

            If roundoff_0_5_7_1 = True And precision = 100 Then
                'earlier we discarded digits beyond 100 eg 799 to 700 but now we have to consider them
                'eg. 751 = 800 for precision 100
                If remainder >= 50 Then
                    Num = Num + precision - remainder
                Else
                    Num = Num - remainder
                End If

            Else
                Num = Num - remainder
            End If

        ElseIf precision < 100 And precision >= 10 Then
            ' The two rules differ only for fractional remainders. A remainder of 4.5 (1234.5 at
            ' precision 10) gives 1240 under the older test (>4) and 1230 under the newer one
            ' (>=5).
            If roundoff_0_5_7_1 = False Then
                If remainder > 4 Then
                    Num = Num + precision - remainder
                Else
                    Num = Num - remainder
                End If
            Else
                If remainder >= 5 Then
                    Num = Num + precision - remainder
                Else
                    Num = Num - remainder
                End If
            End If

        ElseIf (precision >= 0 And precision < 10) Then
            ' Precision here is decimal places, rounded half up with Int: 3.14159 at precision 2
            ' becomes 314.159, Int(314.659) gives 314, and the result is 3.14. From year part 2023
            ' the scaled value passes through Convert_to_cdec before dividing back.
            Num = Num * 10 ^ precision
            Num = Int(Num + 0.5)
            If ay_First_part >= 2023 Then
                Num = Convert_to_cdec(Num) / 10 ^ precision
            Else
                Num = Num / 10 ^ precision
            End If
        End If

        If roundoff_sign = True Then
            ret_Val = Num * (-1)
        Else
            ret_Val = Num
        End If
        round_off = CStr(ret_Val)
        Exit Function
L0:
        ' Parsing failures such as a missing comma land here. The remaining code text and Num are
        ' logged, and no result is assigned.
        SpecialErrorMsgLog(Err.Description, "round_off", "code=" & code & ", Num=" & Num & ", avoid_process_index=" & avoid_process_index, msfg1, True, False, False, False, -1)
    End Function

End Module
