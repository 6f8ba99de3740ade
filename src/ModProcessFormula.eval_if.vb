' Evaluates one conditional formula of the form "(left op right)?trueText:falseText" and returns
' the text of the chosen branch. It finds the comparison operator by substring search in a fixed
' order and reads the operands from the text on either side of it. Operands that contain "@" are
' resolved from the grid passed in, through get_value_at_index. Numeric operands go through
' round_off before they are compared, and the equality branch falls back to a case-insensitive
' text comparison. Any runtime error is logged through SpecialErrorMsgLog together with the
' formula.
Option Strict Off
Option Explicit On
Partial Module ModProcessFormula
    ''' <summary>
    ''' The code skips its first character (normally "("), expects ")?" after the right operand,
    ''' then "?" and ":" between the branches. Example: in "(5&gt;=3)?A:B", "&gt;=" is at 3, so left
    ''' = Mid(code,2,1) = "5". The right operand runs from 5 for 6-3-2 = 1 character, giving "3".
    ''' True text lies between the last "?" (7) and the last ":" (9), giving "A", and false text is
    ''' everything after 9, giving "B".
    ''' </summary>
    Private Function eval_if(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        'DESCRIPTION: THIS VB FUNCTION IS USED FOR CONDITIONAL CHECK
        On Error GoTo PROC_ERR

        Dim out_val As String
        ' In VB.NET both names are String here; they keep the raw operand text for the equality
        ' branch.
        Dim lval, rval As String
        Dim val1, val2 As Double
        ' Any operand text that Val cannot parse ends up as 0 in the comparisons.
        val1 = 0
        val2 = 0
        Dim sTmp As String

        ' Operators are tested longest first, ">=" before ">" and "<=" before "<", with "=" last,
        ' because a search for a single ">", "<" or "=" also matches inside ">=" and "<=".
        ' Reordering these branches would send such formulas to the wrong comparison.
        If InStr(1, code, ">=") > 0 Then
            'GREATER THAN EQUAL TO
            If InStr(1, code, "@") > 0 Then
                ' The "@" test above scans the whole formula, so each operand is tested again on
                ' its own. An operand without "@" is read with Val, exactly as in the plain path
                ' below.
                sTmp = Trim(Mid(code, 2, InStr(1, code, ">=") - 2))

                If InStr(1, sTmp, "@") > 0 Then
                    ' A grid reference is first resolved to its value text and then parsed with
                    ' Val, so a reference to non-numeric text compares as 0.
                    val1 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val1 = Val(Trim(Mid(code, 2, InStr(1, code, ">=") - 2)))
                End If

                ' The right operand runs from just after the two-character operator up to the last
                ' ")?". Without ")?", InStrRev gives 0, the length turns negative, Mid raises an
                ' error and control jumps to PROC_ERR.
                sTmp = Trim(Mid(code, InStr(1, code, ">=") + 2, InStrRev(code, ")?") - InStr(1, code, ">=") - 2))

                If InStr(1, sTmp, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val2 = Val(Trim(Mid(code, InStr(1, code, ">=") + 2, InStrRev(code, ")?") - InStr(1, code, ">=") - 2)))
                End If
            Else
                val1 = Val(Trim(Mid(code, 2, InStr(1, code, ">=") - 2)))
                val2 = Val(Trim(Mid(code, InStr(1, code, ">=") + 2, InStrRev(code, ")?") - InStr(1, code, ">=") - 2)))
            End If

            '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
            val2 = Val(round_off(msfg1, "(" & val2 & "," & 2 & ")", False))
            '------------------------------------------------------------------------
            val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))
            ' Both values were rebuilt as text such as "(3.456,2)" and passed to round_off, so
            ' this test compares what round_off returns. Branches split at the last "?" and the
            ' last ":", so the false text must contain neither character.
            If val1 >= val2 Then
                'true part
                out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
            Else
                'false Part
                out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
            End If
            eval_if = out_val

        ElseIf InStr(1, code, ">") > 0 Then
            '/GREATER THAN---------------------------------------------------------
            If InStr(1, code, "@") > 0 Then
                ' Same parsing as the ">=" branch, but the operator is one character wide, so the
                ' offsets use 1 instead of 2.
                sTmp = Trim(Mid(code, 2, InStr(1, code, ">") - 2))

                If InStr(1, sTmp, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val1 = Val(Trim(Mid(code, 2, InStr(1, code, ">") - 2)))
                End If

                sTmp = Trim(Mid(code, InStr(1, code, ">") + 1, InStrRev(code, ")?") - InStr(1, code, ">") - 1))

                If InStr(1, sTmp, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val2 = Val(Trim(Mid(code, InStr(1, code, ">") + 1, InStrRev(code, ")?") - InStr(1, code, ">") - 1)))
                End If
            Else
                val1 = Val(Trim(Mid(code, 2, InStr(1, code, ">") - 2)))
                val2 = Val(Trim(Mid(code, InStr(1, code, ">") + 1, InStrRev(code, ")?") - InStr(1, code, ">") - 1)))
            End If

            '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
            val2 = Val(round_off(msfg1, "(" & val2 & "," & 2 & ")", False))
            '------------------------------------------------------------------------
            val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))

            ' Strictly greater, so equal rounded values take the false text.
            If val1 > val2 Then
                'true part
                out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
            Else
                'false Part
                out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
            End If
            eval_if = out_val

        ElseIf InStr(1, code, "<=") > 0 Then
            'LESS THAN EQUAL TO----------------------------------------------------
            If InStr(1, code, "@") > 0 Then
                ' Mirrors the ">=" branch with "<=" and a two-character offset.
                sTmp = Trim(Mid(code, 2, InStr(1, code, "<=") - 2))
                If InStr(1, sTmp, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val1 = Val(Trim(Mid(code, 2, InStr(1, code, "<=") - 2)))
                End If

                sTmp = Trim(Mid(code, InStr(1, code, "<=") + 2, InStrRev(code, ")?") - InStr(1, code, "<=") - 2))

                If InStr(1, sTmp, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val2 = Val(Trim(Mid(code, InStr(1, code, "<=") + 2, InStrRev(code, ")?") - InStr(1, code, "<=") - 2)))
                End If
            Else
                val1 = Val(Trim(Mid(code, 2, InStr(1, code, "<=") - 2)))
                val2 = Val(Trim(Mid(code, InStr(1, code, "<=") + 2, InStrRev(code, ")?") - InStr(1, code, "<=") - 2)))
            End If

            '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
            val2 = Val(round_off(msfg1, "(" & val2 & "," & 2 & ")", False))
            '------------------------------------------------------------------------
            val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))
            If val1 <= val2 Then
                'true part
                out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
            Else
                'false Part
                out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
            End If
            eval_if = out_val

        ElseIf InStr(1, code, "<") > 0 Then
            'LESS THAN-------------------------------------------------------------
            If InStr(1, code, "@") > 0 Then
                sTmp = Trim(Mid(code, 2, InStr(1, code, "<") - 2))
                If InStr(1, sTmp, "@") > 0 Then
                    val1 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val1 = Val(Trim(Mid(code, 2, InStr(1, code, "<") - 2)))
                End If

                sTmp = Trim(Mid(code, InStr(1, code, "<") + 1, InStrRev(code, ")?") - InStr(1, code, "<") - 1))

                If InStr(1, sTmp, "@") > 0 Then
                    val2 = Val(get_value_at_index(msfg1, sTmp, False, False, ""))
                Else
                    val2 = Val(Trim(Mid(code, InStr(1, code, "<") + 1, InStrRev(code, ")?") - InStr(1, code, "<") - 1)))
                End If
            Else
                val1 = Val(Trim(Mid(code, 2, InStr(1, code, "<") - 2)))
                val2 = Val(Trim(Mid(code, InStr(1, code, "<") + 1, InStrRev(code, ")?") - InStr(1, code, "<") - 1)))
            End If

            '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
            val2 = Val(round_off(msfg1, "(" & val2 & "," & 2 & ")", False))
            '------------------------------------------------------------------------
            val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))

            ' Strictly less, so equal rounded values take the false text.
            If val1 < val2 Then
                'true part
                out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
            Else
                'false Part
                out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
            End If
            eval_if = out_val

        ElseIf InStr(1, code, "=") > 0 Then
            'EQUAL TO---------------------------------------------------------------
            If InStr(1, code, "@") > 0 Then
                ' Here operands are tested with Check_AtContainsIndex, and when it does not return
                ' 1 they stay as raw trimmed text instead of being parsed, so text values can be
                ' compared.
                sTmp = Trim(Mid(code, 2, InStr(1, code, "=") - 2))
                If Check_AtContainsIndex(sTmp) = 1 Then
                    lval = get_value_at_index(msfg1, sTmp, False, False, "")
                Else
                    lval = sTmp
                End If

                sTmp = Trim(Mid(code, InStr(1, code, "=") + 1, InStrRev(code, ")?") - InStr(1, code, "=") - 1))

                If Check_AtContainsIndex(sTmp) = 1 Then
                    rval = get_value_at_index(msfg1, sTmp, False, False, "")
                Else
                    rval = sTmp
                End If
            Else
                lval = Trim(Mid(code, 2, InStr(1, code, "=") - 2))
                rval = Trim(Mid(code, InStr(1, code, "=") + 1, InStrRev(code, ")?") - InStr(1, code, "=") - 1))
            End If

            ' Only the right operand decides the mode. A numeric right side compares both sides as
            ' numbers after rounding, so a non-numeric left side becomes 0; otherwise both sides
            ' are compared as text. Example: "(abc=ABC)?1:0" returns "1".
            If IsNumeric(rval) = True Then

                val1 = Val(lval)
                val2 = Val(rval)             'number without having any formula
                '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
                val2 = Val(round_off(msfg1, "(" & val2 & "," & 2 & ")", False))
                '------------------------------------------------------------------------
                val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))

                If val1 = val2 Then
                    'true part
                    out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
                Else
                    'false Part
                    out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
                End If

                ' Mismatch reporting runs only for numeric equality and only when ay_First_part is
                ' 2021 or more. It receives both operand texts, the formula and the chosen result.
                If ay_First_part >= 2021 Then
                    report_if_formula_mismatch(lval, rval, code, out_val)
                End If
            Else
                ' The text comparison ignores case and surrounding spaces.
                If UCase(Trim(lval)) = UCase(Trim(rval)) Then
                    out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))

                Else
                    out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
                End If
            End If
            eval_if = out_val
        Else
            'NONE
            val1 = Val(Trim(Mid(code, 2, InStr(1, code, ")") - 2)))
            If IsNumeric(val1) = True Then
                '/FIND / CONVERT ROUND OFF VALUE STR------------------------------------
                val1 = Val(round_off(msfg1, "(" & val1 & "," & 2 & ")", False))
                '------------------------------------------------------------------------
            End If
            ' With no operator, the condition is the text from position 2 to the first ")", read
            ' with Val, and it is true only when the rounded value is above zero. So "(0)?A:B",
            ' "(-1)?A:B" and "(abc)?A:B" all return "B".
            If val1 > 0 Then
                'true part
                out_val = Trim(Mid(code, InStrRev(code, "?") + 1, InStrRev(code, ":") - InStrRev(code, "?") - 1))
            Else
                'false Part
                out_val = Trim(Mid(code, InStrRev(code, ":") + 1))
            End If
            eval_if = out_val
        End If

        ' Successful paths leave here, so the handler below runs only after an error jump.
        Exit Function
PROC_ERR:
        ' Every branch assigns eval_if as its last step, so after an error the function returns
        ' Nothing rather than branch text. Callers get no result, only this log entry.
        SpecialErrorMsgLog(Err.Description, "eval_if", "Formula=" & code, msfg1, True, False, False, False, -1)
    End Function

End Module
