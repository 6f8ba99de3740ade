' Validates one value against the rules stored in one row of a grid control and returns the
' problems it finds as one string of comma-ended messages, or "" when the value passes.
' XMLValidateData first reads the row's rule columns: expected value, type name, allowed-value
' list, lengths, pattern, digit limit, upper and lower limits, flag letters and custom message. It
' then runs its checks in a fixed order, and each check appends to the accumulator s. Some checks
' also rewrite the ByRef value, so the caller can get back a normalized spelling or an encoded
' string. If any check failed and the row has a custom message, that message replaces the
' collected text. A runtime error is caught, logged and reported through error_desc.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ModXML
    ''' <summary>
    ''' row selects the grid row that holds the rules for this value. Specialxmlflag 3 or 4,
    ''' together with SetNillable, enables the early exits for blank values and lets an empty list
    ''' item clear the blank messages. json works with the global gst_software to switch on several
    ''' integer, number, decimal and date checks. value is ByRef and may come back changed.
    ''' </summary>
    Function XMLValidateData(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef row As Integer, ByRef value As String, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef SetNillable As Boolean = False, Optional ByRef json As Byte = 0, Optional ByRef error_desc As String = "") As String
        ' bvalid becomes True when the row makes the field required, and every later blank-value
        ' message depends on it. berror is reused by each check block, and its meaning changes
        ' from block to block. In the allowed-value check True means a match was found; in most
        ' pattern blocks True means the value passed.
        Dim berror, bvalid As Boolean
        Dim cnt, count2, ichar As Integer
        Dim s_expected_value, s_type, s_like, s_decimal, s_len, s_lenmin, s_lenmax, s_max_value, s_min_value, sdatatype, sexpectedlist, stemp, stemp2, sresponse, sflag, s, chr As String
        Dim arrA() As String
        Dim i, ubnd As Integer
        ' The result is set before the error handler is armed. An error anywhere before the final
        ' assignment therefore leaves the result as "", and only error_desc and the log show that
        ' something failed.
        XMLValidateData = ""
        On Error GoTo err_

        s_expected_value = ""
        s = ""
        ' The early exits for blank values apply only when Specialxmlflag is 3 or 4; with any
        ' other flag a blank value goes on to the normal checks. Blank here means empty after
        ' trimming, so a value of spaces counts. With SetNillable the function returns "" at once,
        ' without reading any rule.
        If Trim(value) = "" Then
            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                If SetNillable = True Then
                    Exit Function
                Else
                    ' Without SetNillable, a blank is accepted only when column 3 is empty or "-"
                    ' and column 35 reads TRUE in any letter case.
                    If Trim(msfgxml.TextMatrix(row, 3)) = "" Or Trim(msfgxml.TextMatrix(row, 3)) = "-" Then

                        If Trim(UCase(msfgxml.TextMatrix(row, 35))) = "TRUE" Then
                            XMLValidateData = ""
                            Exit Function
                        End If
                    End If
                End If


            End If
        End If

        ' Each rule column uses "-" or blank to mean that there is no rule, and every check below
        ' tests for both. Column 20 holds the pattern, 15 a fixed value or TRUE, and 14 the comma
        ' list of allowed values. Column 12 holds the type name; 16, 17 and 29 the exact, maximum
        ' and minimum length; 21 the digit limit; 22 and 23 the upper and lower limits. Column 4
        ' is a flag string searched for B, N, /AC/ and /UTF8/.
        s_like = msfgxml.TextMatrix(row, 20)
        sdatatype = msfgxml.TextMatrix(row, 15)
        s_type = msfgxml.TextMatrix(row, 14)
        stemp = msfgxml.TextMatrix(row, 12)
        s_len = msfgxml.TextMatrix(row, 16)
        s_lenmax = msfgxml.TextMatrix(row, 17)
        s_lenmin = msfgxml.TextMatrix(row, 29)
        s_decimal = msfgxml.TextMatrix(row, 21)
        s_max_value = msfgxml.TextMatrix(row, 22)
        stemp2 = msfgxml.TextMatrix(row, 4)
        s_min_value = msfgxml.TextMatrix(row, 23)

        ' Column 15 reading TRUE makes the field required without fixing its value. Any other
        ' non-empty text there also makes it required, and becomes the exact value expected later.
        If UCase(sdatatype) = "TRUE" Then
            bvalid = True
        ElseIf Trim(sdatatype) <> "-" And Trim(sdatatype) <> "" Then
            bvalid = True
            s_expected_value = sdatatype
        ElseIf Trim(s_type) <> "-" And Trim(s_type) <> "" Or Trim(s_len) <> "-" And Trim(s_len) <> "" Or UCase(stemp) = "DATE" Then
            bvalid = True
        ElseIf Trim(s_like) <> "-" And Trim(s_like) <> "" Then
            If Trim(s_like) = "|(\s*[0-9a-zA-Z_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]+\s*)+" Or Trim(s_like) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]*)\s*)" Or Trim(s_like) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&]*)\s*)" Then
            Else
                bvalid = True
            End If
        End If

        ' A $%LIKE$% pattern can undo the requirement set above. bvalid is cleared when the text
        ' right after the opening marker is "|", or when the pattern contains $%OR$% and one of
        ' its alternatives is empty.
        If bvalid Then
            If Trim(s_like) <> "-" And Trim(s_like) <> "" Then
                ' Expected layout: "$%LIKE$%alt1$%OR$%alt2$%LIKE$%", optionally followed by a
                ' section wrapped in $%LIKE_ERRMSG$% markers. The marker test ignores letter case,
                ' because both sides are upper-cased.
                If UCase(VB.Left(Trim(s_like), Len("$%LIKE$%"))) = "$%LIKE$%" Then
                    If Mid(Trim(s_like), Len("$%LIKE$%") + 1, 1) = "|" Then
                        bvalid = False
                    Else
                        ' Only patterns with more than one alternative are split here. A
                        ' single-alternative pattern can clear bvalid only through the leading "|"
                        ' test above.
                        If InStr(1, s_like, "$%OR$%", vbTextCompare) > 0 Then
                            sexpectedlist = Mid(Trim(s_like), Len("$%LIKE$%") + 1)
                            ' Keeps only the text between the two $%LIKE$% markers. If the closing
                            ' marker is missing, InStr returns 0 and Mid is given a length of -1.
                            ' That raises an error, and the function ends through err_ with "".
                            sexpectedlist = Trim(Mid(sexpectedlist, 1, InStr(1, sexpectedlist, "$%LIKE$%", vbTextCompare) - 1))
                            arrA = Split(sexpectedlist, "$%OR$%", , vbTextCompare)

                            ' An empty list forces ubnd to -1 so the loop does not run. Example:
                            ' "$%LIKE$%A*$%OR$%$%LIKE$%" splits into "A*" and "", and the empty
                            ' second alternative clears bvalid, making the field optional.
                            If sexpectedlist = "" Then
                                ubnd = -1
                            Else
                                ubnd = UBound(arrA)
                            End If

                            For i = 0 To ubnd
                                If Trim(arrA(i)) = "" Then
                                    bvalid = False
                                    Exit For
                                End If
                            Next i
                        End If

                    End If
                End If
            End If
        End If

        ' There are two routes to the blank-value message. The first is a required field that is
        ' blank. The second is a field that is not required but whose type column names something
        ' other than STRING, TOKEN, NORMALIZEDSTRING or DECIMALEMPTY; so a blank INTEGER that
        ' reaches this point is reported even with no other rule. Several later Replace calls look
        ' for this exact wording, so it must be kept in step with them.
        If bvalid = True And Len(Trim(value)) <= 0 Then
            s = s & "Blank value not permitted !" & ","
        ElseIf bvalid = False And UCase(stemp) <> "STRING" And UCase(stemp) <> "TOKEN" And UCase(stemp) <> "DECIMALEMPTY" And Trim(stemp) <> "-" And Trim(stemp) <> "" And Len(Trim(value)) <= 0 And UCase(stemp) <> "NORMALIZEDSTRING" Then
            s = s & "Blank value not permitted !" & ","
        End If


        ' Both sides are trimmed but the comparison is case-sensitive. Expected "Y" accepts " Y ",
        ' but rejects "y".
        If Trim(s_expected_value) <> "" Then
            If Trim(value) <> Trim(s_expected_value) Then
                s = s & "Expected Value is " & s_expected_value & ","
            End If
        End If

        ' Type-specific checks, keyed on column 12 in upper case; a type not listed gets no type
        ' check. Several cases treat an empty or zero value as a soft blank: they add "Blank
        ' value. Re-check," and remove the stricter "Blank value not permitted !," already in s.
        If (Trim(stemp) <> "-") And (Trim(stemp) <> "") Then
            Select Case UCase(stemp)
                Case "STRING", "TOKEN", "NORMALIZEDSTRING"
                    ' Any letter B in column 4, in either case, turns on the soft blank for the
                    ' string types. Only an exactly empty value triggers it; a value made of
                    ' spaces does not.
                    If InStr(1, UCase(stemp2), "B") > 0 Then
                        If value = "" Then
                            s = s & "Blank value. Re-check,"
                            s = Replace(s, "Blank value not permitted !,", "")
                        End If
                    End If
                Case "DATE"

                    ' XMLDateCheck decides which date text is accepted. A blank required date gets
                    ' a hint about the format instead.
                    If value <> "" Then
                        If Not XMLDateCheck(value) Then
                            s = s & "Invalid Date ! Format DD-MMM-YYYY,"
                        End If
                    End If
                    If Len(Trim(value)) <= 0 And bvalid = True Then
                        s = s & "Date format should be DD-MMM-YYYY,"
                    End If


                Case "NONNEGATIVEINTEGER", "UNSIGNEDLONG", "UNSIGNEDINT"
                    ' Each test here appends on its own, so one bad value can collect several
                    ' messages. "12.5" gets "Decimals not allowed," because Val gives 12.5, which
                    ' is more than Int's 12, and it also gets "Dot (.) not permitted!,". "-3" gets
                    ' both the less-than-zero message and the negative-value message.
                    If value <> "" Then
                        If Not IsNumeric(value) Then
                            s = s & "Invalid number !,"
                        End If
                        If Val(value) < 0 Then
                            s = s & "Value cannot be less than zero!,"
                        End If
                        If Val(value) > Int(Val(value)) Then
                            s = s & "Decimals not allowed,"
                        End If
                        If InStr(1, value, ".", vbBinaryCompare) > 0 Then
                            s = s & "Dot (.) not permitted!,"
                        End If
                        If InStr(1, value, "-", vbBinaryCompare) > 0 Then
                            s = s & "negative value not permitted!,"
                        End If
                    End If
                    ' With an N flag in column 4, the literal text "0" is treated as a soft blank.
                    ' "00" and "0.0" do not trigger it, because the comparison is on the text and
                    ' not the number.
                    If InStr(1, UCase(stemp2), "N") > 0 And value = "0" Then
                        s = s & "Blank value. Re-check,"
                        s = Replace(s, "Blank value not permitted !,", "")
                    End If
                ' INTEGER and LONG accept a minus sign. Like the unsigned group, they reject any
                ' dot and any value with a fraction.
                Case "INTEGER", "LONG"
                    If value <> "" Then
                        If Not IsNumeric(value) Then
                            s = s & "Invalid number !,"
                        End If
                        If Val(value) > Int(Val(value)) Then
                            s = s & "Decimals not allowed,"
                        End If
                        If InStr(1, value, ".", vbBinaryCompare) > 0 Then
                            s = s & "Dot (.) not permitted!,"
                        Else
                            ' The leading-zero rule applies only when gst_software is 1, or when
                            ' it is 0 and json is 1. It also needs a numeric value longer than one
                            ' character: "07" is rejected, while "0" on its own is not.
                            If gst_software = 1 Or (gst_software = 0 And json = 1) Then
                                If IsNumeric(value) AndAlso Len(value) > 1 AndAlso Left(value, 1) = "0" Then
                                    s = s & "First digit cannot be zero,"
                                End If
                            End If
                        End If
                    Else
                        ' In the same modes, an empty INTEGER or LONG gets the soft blank message
                        ' instead of the strict one.
                        If gst_software = 1 Or (gst_software = 0 And json = 1) Then
                            s = s & "Blank value. Re-check,"
                            s = Replace(s, "Blank value not permitted !,", "")
                        End If
                    End If
                    If InStr(1, UCase(stemp2), "N") > 0 And value = "0" Then
                        s = s & "Blank value. Re-check,"
                        s = Replace(s, "Blank value not permitted !,", "")
                    End If
                ' The floating types only need IsNumeric text. A decimal-place limit is added for
                ' rows flagged /AC/.
                Case "FLOAT", "DECIMAL", "DOUBLE", "DECIMALFRAC", "DECIMAL0"
                    If value <> "" Then
                        If Not IsNumeric(value) Then
                            s = s & "Invalid number !,"
                        End If
                    End If
                    If InStr(1, UCase(stemp2), "N") > 0 And value = "0" Then
                        s = s & "Blank value. Re-check,"
                        s = Replace(s, "Blank value not permitted !,", "")
                    End If
                    ' Decimal places are limited only when column 4 contains /AC/ in any case and
                    ' column 31 holds a positive number. With column 31 at 2 and value "10.125",
                    ' the text after the dot is "125", three characters, so "More than 2 decimals
                    ' are not allowed!," is added. A value without a dot is never counted.
                    If InStr(1, msfgxml.TextMatrix(row, 4), "/AC/", vbTextCompare) > 0 Then
                        If Val(msfgxml.TextMatrix(row, 31)) > 0 Then
                            If InStr(1, value, ".", vbBinaryCompare) > 0 Then
                                If Len(Mid(value, InStr(1, value, ".", vbBinaryCompare) + 1)) > Val(msfgxml.TextMatrix(row, 31)) Then
                                    s = s & "More than " & Val(msfgxml.TextMatrix(row, 31)) & " decimals are not allowed!,"
                                End If
                            End If
                        End If
                    End If
                ' For NUMBER, IsNumeric is tested only when gst_software is 0 and json is 1. Any
                ' non-empty pattern in column 20 triggers a fixed regex for number syntax instead
                ' of the stored pattern: "01" fails it, and "-1.5e3" passes. An empty NUMBER
                ' always gets the soft blank message.
                Case "NUMBER"
                    If value <> "" Then
                        If gst_software = 0 And json = 1 Then
                            If Not IsNumeric(value) Then
                                s = s & "Invalid number !,"
                            End If
                        End If
                        If (Trim(s_like) <> "-") And (Trim(s_like) <> "") Then
                            If patternvalidation_regexismatch("^(-?(?:0|[1-9]\d*)(?:\.\d+)?(?:[eE][+-]?\d+)?)$", value) = False Then s = s & Space(1) & "Validation failed. Not in proper format." & ","
                        End If
                        If InStr(1, UCase(stemp2), "N") > 0 And value = "0" Then
                            s = s & "Blank value. Re-check,"
                            s = Replace(s, "Blank value not permitted !,", "")
                        End If
                    Else
                        s = s & "Blank value. Re-check,"
                        s = Replace(s, "Blank value not permitted !,", "")
                    End If
                    ' This repeats the decimal-place rule of the floating group, but only when
                    ' gst_software is 0 and json is 1.
                    If gst_software = 0 And json = 1 Then
                        If InStr(1, msfgxml.TextMatrix(row, 4), "/AC/", vbTextCompare) > 0 Then
                            If Val(msfgxml.TextMatrix(row, 31)) > 0 Then
                                If InStr(1, value, ".", vbBinaryCompare) > 0 Then
                                    If Len(Mid(value, InStr(1, value, ".", vbBinaryCompare) + 1)) > Val(msfgxml.TextMatrix(row, 31)) Then
                                        s = s & "More than " & Val(msfgxml.TextMatrix(row, 31)) & " decimals are not allowed!,"
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "BOOLEAN"
                    If value <> "" Then
                        ' The comparison ignores case, so "true", "False" and "TRUE" all pass.
                        If UCase(value) <> "TRUE" And UCase(value) <> "FALSE" Then
                            s = s & "Value must be a Boolean  data type."
                        End If
                    End If
            End Select
        End If
        If Trim(s_type) <> "-" And Trim(s_type) <> "" Then
            ' The allowed-value check runs when a value is present or the field is required, so an
            ' optional blank skips it. Which of three matching routes is used depends on
            ' filemodule.ay_First_part and Specialxmlflag, and only the first route can rewrite
            ' value.
            If value <> "" Or bvalid = True Then

                ' sflag collects the text shown in the failure message and starts with "(". The
                ' closing step before the message turns it into a bracketed list.
                sexpectedlist = s_type
                sflag = "("
                berror = False
                ' When filemodule.ay_First_part is 2015 or more, the list is given a closing comma
                ' so that every item can be searched as ",item,". A single item "A" becomes "A,".
                ' Commas on both sides stop partial hits: value "B" does not match inside "AB,C,".
                If Not filemodule.ay_First_part < 2015 Then
                    If Right(sexpectedlist, 1) <> "," Then
                        If InStrRev(sexpectedlist, ",") > 0 Then
                            sexpectedlist = Mid(sexpectedlist, 1, InStrRev(sexpectedlist, ","))
                        Else
                            sexpectedlist = sexpectedlist & ","
                        End If
                    End If
                    ' An exact match is tried first; failing that, a case-insensitive match copies
                    ' the list's own spelling into value. With list "Yes,No," and value "yes",
                    ' text compare finds ",yes," at position 1 of ",Yes,No,". Mid then takes 3
                    ' characters from position 2, which gives "Yes".
                    If InStr(1, "," & sexpectedlist, "," & value & ",", vbBinaryCompare) > 0 Then
                        berror = True
                    ElseIf InStr(1, "," & sexpectedlist, "," & value & ",", vbTextCompare) > 0 Then
                        berror = True
                        value = Mid("," & sexpectedlist, InStr(1, "," & sexpectedlist, "," & value & ",", vbTextCompare) + 1, Len(value))
                    Else
                        ' On no match the list as it stands goes into the message. Its last comma
                        ' is dropped when the bracket is closed.
                        sflag = sflag & sexpectedlist
                    End If
                ElseIf Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                    ' The search ignores case and uses the list as stored, with no comma added. So
                    ' an item can match only where a comma follows it in the list.
                    If InStr(1, "," & sexpectedlist, "," & value & ",", vbTextCompare) > 0 Then
                        berror = True
                    Else
                        sflag = sflag & sexpectedlist
                    End If
                Else
                    ' This route walks the list one item at a time up to each comma, copying each
                    ' item into sflag for the message. It compares without regard to case, and
                    ' only items that are followed by a comma are compared.
                    Do While InStr(1, sexpectedlist, ",", vbBinaryCompare) > 0
                        sflag = sflag & Mid(sexpectedlist, 1, InStr(1, sexpectedlist, ",", vbBinaryCompare) - 1) & ","
                        If UCase(value) = UCase(Mid(sexpectedlist, 1, InStr(1, sexpectedlist, ",", vbBinaryCompare) - 1)) Then
                            berror = True
                            Exit Do
                        End If
                        sexpectedlist = Mid(sexpectedlist, InStr(1, sexpectedlist, ",", vbBinaryCompare) + 1)
                    Loop
                End If


                If Not berror Then
                    ' When sflag ends in a comma, dropping it and adding ")" turns
                    ' "(A,B," into "(A,B)", which is shown as "(A, B)".
                    sflag = IIf(Right(sflag, 1) = ",", Mid(sflag, 1, Len(sflag) - 1), sflag) & ")"
                    s = s & "Value should be any one of the following viz. " & Replace(sflag, ",", ", ") & ", "
                Else
                    ' An empty item in the list, as in ",A," or "A,,B,", lets a blank value match.
                    ' With Specialxmlflag 3 or 4, that match also removes any blank-value messages
                    ' added earlier, so the listed blank counts as valid.
                    If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                        If value = "" Then
                            s = Replace(s, "Blank value. Re-check,", "")
                            s = Replace(s, "Blank value not permitted !,", "")
                        End If
                    End If

                End If
            End If
        End If

        ' All three length checks use the untrimmed value, so surrounding spaces count. Val reads
        ' the leading number of the rule column: s_len "6" with value "12345" gives "Length should
        ' be 6,".
        If (Trim(s_len) <> "-") And (Trim(s_len) <> "") Then
            If Len(value) <> Val(s_len) Then
                s = s & "Length should be " & Val(s_len) & ","
            End If
        End If


        ' The maximum length is compared with Len of the raw text. With s_lenmax "5", the value
        ' "ABC  " of five characters passes, but "ABCDEF" fails.
        If (Trim(s_lenmax) <> "-") And (Trim(s_lenmax) <> "") Then
            If Len(value) > Val(s_lenmax) Then
                s = s & "Length cannot exceed " & Val(s_lenmax) & ","
            End If
        End If


        ' The minimum length works the same way. Because the value is not trimmed, padding spaces
        ' can satisfy it.
        If (Trim(s_lenmin) <> "-") And (Trim(s_lenmin) <> "") Then
            If Len(value) < Val(s_lenmin) Then
                s = s & "Minimum Length should be " & Val(s_lenmin) & ","
            End If
        End If


        If (Trim(s_like) <> "-") And (Trim(s_like) <> "") Then
            ' Pattern checks run only on a non-empty value. Blank values were handled by the
            ' checks above, so no branch below ever sees "".
            If value <> "" Then
                ' The $%LIKE$% form applies the VB Like operator, not a regex, to each
                ' alternative, and the value passes if any alternative matches. A leading "|" is
                ' dropped first. "$%LIKE$%A##$%OR$%B##$%LIKE$%" accepts "A12" and "B07" but
                ' rejects "C12", because # stands for one digit in Like.
                If UCase(VB.Left(Trim(s_like), Len("$%LIKE$%"))) = "$%LIKE$%" Then

                    sexpectedlist = Mid(Trim(s_like), Len("$%LIKE$%") + 1)
                    sexpectedlist = Trim(Mid(sexpectedlist, 1, InStr(1, sexpectedlist, "$%LIKE$%", vbTextCompare) - 1))
                    If VB.Left(sexpectedlist, 1) = "|" Then sexpectedlist = Mid(sexpectedlist, 2)
                    arrA = Split(sexpectedlist, "$%OR$%", , vbTextCompare)

                    If sexpectedlist = "" Then
                        ubnd = -1
                    Else
                        ubnd = UBound(arrA)
                    End If

                    ' berror means that some alternative matched. It is reset here because earlier
                    ' blocks may have left it True.
                    berror = False

                    For i = 0 To ubnd
                        If value Like Trim(arrA(i)) Then
                            berror = True
                            Exit For
                        End If
                    Next i

                    If berror = False Then
                        ' On failure, the text between two $%LIKE_ERRMSG$% markers is passed to
                        ' MsgWelrezo, and whatever it leaves in sresponse becomes the message.
                        ' The pattern must contain both markers; otherwise Mid gets a length of -1
                        ' and raises an error.
                        sexpectedlist = Trim(Mid(s_like, InStr(1, s_like, "$%LIKE_ERRMSG$%", vbTextCompare) + Len("$%LIKE_ERRMSG$%")))
                        sexpectedlist = Trim(Mid(sexpectedlist, 1, InStr(1, sexpectedlist, "$%LIKE_ERRMSG$%", vbTextCompare) - 1))
                        sresponse = "YES"
                        Call MsgWelrezo(sexpectedlist, "", "", sresponse)
                        s = s & sresponse & ","
                    End If

                Else

                    ' The remaining branches recognise particular pattern strings by their exact
                    ' text and check them with hand-written code, not a regex engine. Only a
                    ' pattern that none of them recognises reaches patternvalidation_regexismatch
                    ' at the end. Changing a pattern's text in the row data therefore moves it to
                    ' the regex fallback unless the branch here changes too. The single letters A,
                    ' O, G and H require the value to be that exact letter.
                    If s_like = "A" Or s_like = "O" Or s_like = "G" Or s_like = "H" Then


                        If value = s_like Then
                        Else
                            s = s & "Value should be equal to " & s_like & ","
                        End If

                    ElseIf s_like = "[1-9]{1}[0-9]{9}" Then
                        ' IsNumeric, the first digit and the length are tested separately, so each
                        ' failed rule adds its own message. "0123" passes IsNumeric but collects
                        ' both the first-digit message and the length message.
                        If Not IsNumeric(value) Then
                            s = s & "Only number characters are allowed,"
                        End If
                        If Mid(value, 1, 1) = "0" Then
                            s = s & "First digit in a mobile number cannot be zero,"
                        End If
                        If Len(Trim(value)) <> 10 Then
                            s = s & "Mobile number should contain only 10 digits,"
                        End If
                    ElseIf s_like = "[1-9]{1}[0-9]{9}|[1-9]{1}[0-9]{4,9}" Then
                        ' After trimming, the value must have 5 to 10 characters, and its first
                        ' character must not be "0".
                        If Not IsNumeric(value) Then
                            s = s & "Only number characters are allowed,"
                        End If
                        If Mid(value, 1, 1) = "0" Then
                            s = s & "First digit in a mobile number cannot be zero,"
                        End If
                        If Len(Trim(value)) < 5 Or Len(Trim(value)) > 10 Then
                            s = s & "Please check! Mobile number should be of 10 digits, if it is of India and if it is of a foreign country, should contain at least 5 digits.,"
                        End If
                    ElseIf s_like = "[0-9]{1,6}" Then
                        ' Only IsNumeric and the length are tested, so "1.5" or "-12" pass this
                        ' pattern.
                        If Not IsNumeric(value) Then s = s & "Expected a number,"
                        If Len(value) > 6 Then s = s & "Length cannot exceeds 6,"
                    ElseIf s_like = "[0-9]{1,5}" Then
                        If Not IsNumeric(value) Then s = s & "Expected a number,"
                        If Len(value) > 5 Then s = s & "Length cannot exceeds 5,"
                    ElseIf s_like = "[0-9A-Za-z]{1,3}" Or s_like = "[0-9A-Za-z]{1,2}" Then
                        If value <> "" Then
                            ' Each character is upper-cased before its code is tested. Codes 65 to
                            ' 90 are A to Z and 48 to 57 are 0 to 9, so lower-case letters pass.
                            ' One message is added for each bad character: "a--" collects two.
                            For cnt = 1 To Len(value)
                                If (Asc(UCase(Mid(value, cnt, 1))) >= 65 And Asc(UCase(Mid(value, cnt, 1))) <= 90) = False And (Asc(UCase(Mid(value, cnt, 1))) >= 48 And Asc(UCase(Mid(value, cnt, 1))) <= 57) = False Then
                                    s = s & "Should contain letter between A-Z & number between 0-9,"
                                End If
                            Next cnt
                        End If
                        If s_like = "[0-9A-Za-z]{1,3}" And Len(value) > 3 Then
                            s = s & "Length exceeds maximum limit of 3,"
                        End If
                        If s_like = "[0-9A-Za-z]{1,2}" And Len(value) > 2 Then
                            s = s & "Length exceeds maximum limit of 2,"
                        End If
                    ElseIf s_like = "[A-Z]{5}[0-9]{4}[A-Z]{1}" Or s_like = "[A-Z][A-Z][A-Z][A-Z][A-Z]\d\d\d\d[A-Z]" Or s_like = "[A-Za-z]{5}[0-9]{4}[A-Za-z]" Then
                        ' The value must have 10 characters: positions 1 to 5 uppercase A to Z
                        ' with no case folding, 6 to 9 numeric according to IsNumeric, and 10
                        ' uppercase A to Z. "ABCDE1234F" passes and "abcde1234f" fails at position
                        ' 1. The length message appears only for a required field. A failure among
                        ' the first five sets berror, so the second test is skipped.
                        If value <> "" Then
                            If Len(value) <> 10 And bvalid Then s = s & "Length is not equal to 10,"
                            If value <> "" And Len(value) = 10 Then
                                For cnt = 1 To 5
                                    If (Asc(Mid(value, cnt, 1)) >= 65 And Asc(Mid(value, cnt, 1)) <= 90) = False Then
                                        s = s + "First 5 characters should be uppercase alphabets, next 4 characters should be numbers and last character should be uppercase alphabet,"
                                        berror = True
                                        Exit For
                                    End If
                                Next cnt
                                If Not berror Then
                                    If Not IsNumeric(Mid(value, 6, 4)) Or (Asc(Mid(value, 10, 1)) >= 65 And Asc(Mid(value, 10, 1)) <= 90) = False Then
                                        s = s + "First 5 characters should be uppercase alphabets, next 4 characters should be numbers and last character should be uppercase alphabet,"
                                    End If
                                End If

                            End If
                        End If
                    ElseIf s_like = "[A-Z]{4}[0-9]{5}[A-Z]{1}|[0]" Or s_like = "[A-Z][A-Z][A-Z][A-Z]\d\d\d\d\d[A-Z]" Then
                        ' Same shape with 4 letters, 5 digits and a final letter. A value of "0"
                        ' is accepted outright, matching the "|[0]" alternative of the pattern.
                        If value <> "0" Then
                            If Len(value) <> 10 Then s = s & "Length is not equal to 10,"
                            If value <> "" And Len(value) = 10 Then
                                For cnt = 1 To 4
                                    If (Asc(Mid(value, cnt, 1)) >= 65 And Asc(Mid(value, cnt, 1)) <= 90) = False Then
                                        s = s + "First 4 characters should be uppercase alphabets, next 5 characters should be numbers and last character should be uppercase alphabet,"
                                        berror = True
                                        Exit For
                                    End If
                                Next cnt
                                If Not berror Then
                                    If Not IsNumeric(Mid(value, 5, 5)) Or (Asc(Mid(value, 10, 1)) >= 65 And Asc(Mid(value, 10, 1)) <= 90) = False Then
                                        s = s + "First 4 characters should be uppercase alphabets, next 5 characters should be numbers and last character should be uppercase alphabet,"
                                    End If
                                End If

                            End If
                        End If
                    ElseIf Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-5]{1}|99" Or Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-6]{1}|99" Or Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-7]{1}|99" Or Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-6]{1}" Or Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-7]{1}" Then
                        ' These patterns are two-digit code lists. The value must be exactly two
                        ' ASCII digits, and its number must lie in 1 to 35, 1 to 36 or 1 to 37,
                        ' set by the pattern's last range, or equal 99 where the pattern ends in
                        ' "|99". With the 3[0-5] variant, "07" and "99" pass, "36" fails, and "00"
                        ' fails because Val gives 0.
                        berror = True
                        If Len(value) = 2 Then
                            For cnt = 1 To 2
                                ichar = Asc(Mid(value, cnt, 1))
                                If Not ((ichar >= 48 And ichar <= 57)) Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If berror Then
                            If Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-5]{1}|99" Then
                                If Not ((Val(value) >= 1 And Val(value) <= 35) Or (Val(value) = 99)) Then berror = False
                            ElseIf Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-6]{1}|99" Then
                                If Not ((Val(value) >= 1 And Val(value) <= 36) Or (Val(value) = 99)) Then berror = False
                            ElseIf Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-6]{1}" Then
                                If Not ((Val(value) >= 1) And (Val(value) <= 36)) Then berror = False
                            ElseIf Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-7]{1}|99" Then
                                If Not ((Val(value) >= 1 And Val(value) <= 37) Or (Val(value) = 99)) Then berror = False
                            ElseIf Trim(s_like) = "0[1-9]{1}|1[0-9]{1}|2[0-9]{1}|3[0-7]{1}" Then
                                If Not ((Val(value) >= 1) And (Val(value) <= 37)) Then berror = False
                            End If
                        End If
                        If berror = False Then
                            s = s & "Invalid value. Please select from the list only.,"
                        End If
                    ElseIf Trim(s_like) = "[A-Za-z]{4}[0][A-Za-z0-9]{6}" Then
                        ' The value must have 11 characters: four letters of either case, the
                        ' digit 0, then six letters or digits. "ABCD0123456" passes, and
                        ' "ABCD1123456" fails at position 5.
                        berror = True
                        If Len(value) = 11 Then
                            For cnt = 1 To Len(value)
                                ichar = Asc(Mid(value, cnt, 1))
                                If cnt <= 4 Then
                                    If Not ((ichar >= 65 And ichar <= 90) Or (ichar >= 97 And ichar <= 122)) Then
                                        berror = False
                                        Exit For
                                    End If
                                ElseIf cnt = 5 Then
                                    If Not (ichar = 48) Then
                                        berror = False
                                        Exit For
                                    End If
                                Else
                                    If Not ((ichar >= 65 And ichar <= 90) Or (ichar >= 97 And ichar <= 122) Or (ichar >= 48 And ichar <= 57)) Then
                                        berror = False
                                        Exit For
                                    End If
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid format. Acceptable format is: ZZZZ0XXXXXX  (11 characters) where 'Z' can be any alphabet, fifth character must be '0' and 'X' can be any alphabet or any one of the '0' to '9' digits."
                        End If
                    ElseIf Trim(s_like) = "|S|L" Then
                        ' Only "S" or "L" in upper case is accepted; "s" fails.
                        If value <> "" And value <> "S" And value <> "L" Then
                            s = s & "Invalid value.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{15}" Then
                        ' The value must be exactly 15 characters, each an ASCII digit from 48 to
                        ' 57. "12345678901234" fails on length alone.
                        berror = True
                        If Len(value) = 15 Then
                            For cnt = 1 To Len(value)
                                ichar = Asc(Mid(value, cnt, 1))
                                If Not ((ichar >= 48 And ichar <= 57)) Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If

                        If Not berror Then
                            s = s & "Invalid format. All characters should be numeric and length should be 15.,"
                        End If
                    ElseIf Trim(s_like) = "(20)[0-9]{2}" Then
                        ' "2024" passes; "1999" fails on its first two digits and "20ab" fails in
                        ' the loop. Val reads the first two characters, so "20" is the only prefix
                        ' that passes.
                        berror = True
                        If Len(value) = 4 Then
                            If Val(Mid(value, 1, 2)) = 20 Then
                                For cnt = 3 To Len(value)
                                    ichar = Asc(Mid(value, cnt, 1))
                                    If Not ((ichar >= 48 And ichar <= 57)) Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            Else
                                berror = False
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid year.,"
                        End If
                    ElseIf Trim(s_like) = "[0-9]{4}" Then
                        ' The value must be exactly four ASCII digits, with no range limit, so
                        ' "0000" passes.
                        berror = True
                        If Len(value) = 4 Then
                            For cnt = 1 To Len(value)
                                ichar = Asc(Mid(value, cnt, 1))
                                If Not ((ichar >= 48 And ichar <= 57)) Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If

                        If Not berror Then
                            s = s & "Invalid value. Please select from the list only.,"
                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z\s0-9'.,#-/ &]{3,100}" Then
                        ' Inside brackets, "#-/" is a character range in Like, covering # through
                        ' / in code order, just as it is in the regex being mirrored. The regex's
                        ' \s is reduced to a plain space. The length bounds of 3 to 100 are
                        ' checked before the character loop.
                        berror = True
                        If Len(value) >= 3 And Len(value) <= 100 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9'.,#-/ &]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Minimum length should be 3 characters,"

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z\s0-9'.,_!@#-/;$%^*()+=}{? &]{3,150}" Then
                        ' Same method for the wider character set with 3 to 150 characters. The
                        ' "#-/" pair is again read as a range.
                        berror = True
                        If Len(value) >= 3 And Len(value) <= 150 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9'.,_!@#-/;$%^*()+=}{? &]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Minimum length should be 3 characters,"

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z\s0-9'.,_!@#-/;$%^*()+=}{? &]{15,300}" Then
                        ' The same character set with a length of 15 to 300 characters. A shorter
                        ' value fails before its characters are looked at.
                        berror = True
                        If Len(value) >= 15 And Len(value) <= 300 Then
                            For cnt = 1 To Len(value)

                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9'.,_!@#-/;$%^*()+=}{? &]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Minimum length should be 15 characters."

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z\s0-9.'&]{1,125}" Then
                        ' From 1 to 125 characters, each a letter, digit, dot, apostrophe, space
                        ' or ampersand.
                        berror = True
                        If Len(value) >= 1 And Len(value) <= 125 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9.' &]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Min 1 character, max 125 characters. Permitted characters are - a to z, 0 to 9, ., ', &.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9][.][0-9]" Then
                        ' The whole value is matched with Like: one digit, a dot, then one digit
                        ' and nothing else. "1.5" passes and "10.5" fails.
                        If Not (value Like "[0-9][.][0-9]") Then
                            s = s & "Invalid value.,"
                        End If
                    ElseIf Trim(s_like) = "|[a-zA-Z0-9]{8}" Or Trim(s_like) = "[a-zA-Z0-9]{8}" Or Trim(s_like) = "|[A-Za-z0-9]{8}" Or Trim(s_like) = "[A-Za-z0-9]{8}" Then

                        ' The four spellings, with or without a leading "|" and with either letter
                        ' range first, are handled alike. The value must be exactly 8 ASCII
                        ' letters or digits.
                        berror = True
                        If Len(value) = 8 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid format. Acceptable format is: XXXXXXXX (8 characters) where 'X' can be an alphabet or a number."

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,3}" Then
                        ' The {0,n} digit families differ only in n and in the message text. Since
                        ' an empty value never reaches this section, the upper bound is the only
                        ' length limit that has any effect.
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 3) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If

                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 3.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,4}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 4) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If

                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 4.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,5}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 5) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 5.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,6}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 6) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 6.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,14}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 14) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 14.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,20}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 20) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. All characters must be numeric and length must be lesser than or equal to 20.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,7}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 7) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! All characters must be numeric (0 to 9) and length should not exceed 7.,"

                        End If
                    ElseIf Trim(s_like) = "[0-9]{0,15}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 15) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! All characters must be numeric (0 to 9) and length should not exceed 15.,"

                        End If

                    ElseIf Trim(s_like) = "[A-Za-z0-9]{1}[A-Za-z0-9\s]{0,7}" Then
                        ' The first character must be a letter or digit, and the rest letters,
                        ' digits or spaces, 1 to 8 in all. "A B" passes, and " AB" fails on its
                        ' first character. The regex's \s is reduced to a plain space.
                        berror = True
                        If Len(value) >= 1 And Len(value) <= 8 And Left(value, 1) Like "[A-Za-z0-9]" Then
                            For cnt = 2 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[A-Za-z0-9 ]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! Value should be within 1 to 8 characters. Only alpha-numeric characters (0 to 9, a-z, A-Z) are allowed.,"

                        End If
                    ElseIf Trim(s_like) = "[A-Za-z0-9]{1}[A-Za-z0-9\s]{0,14}" Then
                        ' Same rule with up to 15 characters; a trailing space is allowed, a
                        ' leading one is not.
                        berror = True
                        If Len(value) >= 1 And Len(value) <= 15 And Left(value, 1) Like "[A-Za-z0-9]" Then
                            For cnt = 2 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[A-Za-z0-9 ]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! Value should be within 1 to 15 characters. Only alpha-numeric characters (0 to 9, a-z, A-Z) are allowed.,"

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z0-9-' ,;/&(_).]{0,25}" Then
                        ' Up to 25 characters, each from the listed set of letters, digits and
                        ' punctuation.
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 25) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9-' ,;/&(_).]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! Length should not exceed 25 and only alpha-numeric (0 to 9, a-z, A-Z) or the following special characters are allowed:" & vbCrLf & "  -',;/&(_).,"

                        End If
                    ElseIf Trim(s_like) = "[^-\s][a-zA-Z0-9-' ,;/&(_).]{0,100}" Or Trim(s_like) = "^[^-\s][a-zA-Z0-9-' ,;/&(_).]{0,100}$" Then
                        berror = True
                        ' A leading "-" or space is rejected first. After that, up to 101
                        ' characters are allowed, one more than {0,100}, because the regex counts
                        ' its first character separately.
                        If Left(value, 1) = "-" Or Left(value, 1) = " " Then
                            berror = False
                        Else
                            If (Len(value) >= 0 And Len(value) <= 101) Then
                                If Len(value) > 0 Then
                                    For cnt = 1 To Len(value)
                                        If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9-' ,;/&(_).]") Then
                                            berror = False
                                            Exit For
                                        End If
                                    Next cnt
                                End If
                            Else
                                berror = False
                            End If
                        End If
                        If Not berror Then
                            s = s & "More than 101 characters are not allowed & only following special characters allowed:  " & " - ' , ; / & ( _ ) ." & vbCrLf & "Note: First character cannot be '-' or space."

                        End If
                    ElseIf Trim(s_like) = "^[\w\.\-\,\@\;\/\#\(\)\\\[\]\{\}\:\&\$\*\?\|\^\'\+\!\~\%\""\`][\w\s\.\-\,\@\$\*\;\?\|\^\/\#\(\)\\\[\]\{\}\:\&\'\+\!\~\%\""\`]{0,100}$" Then
                        ' "[" and "]" cannot be written inside a Like bracket list, so they are
                        ' compared directly; a "-" at the start of the list is literal. A space
                        ' passes anywhere except position 1: "a b" passes and " ab" fails.
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 101) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[-a-zA-Z0-9_.,@;/#()\{}:&$*?|^'+!~%""`]" Or Mid(Trim(value), cnt, 1) = "[" Or Mid(Trim(value), cnt, 1) = "]") Then
                                        If cnt = 1 Or Mid(value, cnt, 1) <> " " Then
                                            berror = False
                                            Exit For
                                        End If
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "More than 101 characters are not allowed & only alpha-numeric (0 to 9, a-z, A-Z) or the following special characters allowed: " & "  _.-,@;/#()\[]{}:&$*?|^'+!~%""`" & vbCrLf & "Note: Space is not allowed in first character."

                        End If
                    ElseIf Trim(s_like) = "(?!0{12})[0-9]{12}" Then
                        ' Only digits are allowed, and a value whose Val is 0 is rejected.
                        ' "000000000000" fails even though every character is a digit.
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 12) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If berror And Val(value) = 0 Then berror = False
                        If Not berror Then
                            s = s & "Invalid value! All characters must be numeric and length must be equal to 12 with at least one non-zero digit.,"

                        End If
                    ElseIf s_like = "[0-9]{1,10}" Then
                        ' From 1 to 10 ASCII digits, checked one character at a time so that signs
                        ' and dots fail.
                        berror = True
                        If Len(value) >= 1 And Len(value) <= 10 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! All characters must be numeric and length must be lesser than or equal to 10.,"

                        End If
                    ElseIf s_like = "[0-9]{1,14}" Then
                        berror = True
                        If Len(value) >= 1 And Len(value) <= 14 Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! Value should be numeric with length not exceeding 14 digits.,"

                        End If
                    ElseIf s_like = "^-?[0-9]{1,14}" Then
                        ' An optional leading minus is removed into chr, and 1 to 14 digits must
                        ' remain. "-123" passes; "-" fails because nothing is left after the sign.
                        berror = True
                        chr = value
                        If Left(chr, 1) = "-" Then chr = Mid(chr, 2)
                        If Len(chr) >= 1 And Len(chr) <= 14 Then
                            For cnt = 1 To Len(chr)
                                If Not (Mid(chr, cnt, 1) Like "[0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value! Value should be either positive or negative number with length not exceeding 14 digits.,"

                        End If
                    ElseIf s_like = "([0-9]{0,14}|-[0-9]{0,14})" Then
                        ' The first character must be a digit or a minus. With a minus the length
                        ' may reach 15 so that 14 digits can follow, and the loop starts after the
                        ' sign. "-12" passes, and "1-2" fails at position 2.
                        berror = True
                        If (Left(value, 1) Like "[-0-9]" And Len(value) >= 1) And Len(value) <= IIf(Left(value, 1) = "-", 15, 14) Then
                            For cnt = IIf(Left(value, 1) = "-", 2, 1) To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If

                        If Not berror Then
                            s = s & "Invalid value! Value should be either positive or  negative number and should not exceed  14 digits.,"

                        End If
                    ElseIf s_like = "([0-9]{0,20}|-[0-9]{0,20})" Then
                        ' Same rule with 20 digits, or 21 characters when a leading minus is
                        ' present.
                        berror = True
                        If (Left(value, 1) Like "[-0-9]" And Len(value) >= 1) And Len(value) <= IIf(Left(value, 1) = "-", 21, 20) Then
                            For cnt = IIf(Left(value, 1) = "-", 2, 1) To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt
                        Else
                            berror = False
                        End If

                        If Not berror Then
                            s = s & "Invalid value! Value should be either positive or  negative number and should not exceed  20 digits.,"

                        End If
                    ElseIf Trim(s_like) = "|(\s*[0-9a-zA-Z_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]+\s*)+" Or Trim(s_like) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]*)\s*)" Or Trim(s_like) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&]*)\s*)" Then
                        ' The three free-text patterns, which stay optional through the check near
                        ' the top. The value is trimmed for the character loop, so surrounding
                        ' spaces pass, but a value made only of spaces is rejected. Brackets and
                        ' the hyphen get separate Like tests. A character outside the list still
                        ' passes if it is one of the listed accented letters. The pattern tested
                        ' first rejects the double quote; the other two accept it.
                        berror = True
                        If Trim(s_like) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&]*)\s*)" Then
                            If Len(value) > 0 And Trim(value) = "" Then
                                s = s & "Invalid value! Only alpha-numeric characters (0 to 9, a-z, A-Z) or the following special characters are allowed:" & vbCrLf & "  _=!@#$%^*(){}[]|\:;',.?/~`-+<>&" & vbCrLf & vbCrLf & "The value contains special characters other than the characters listed above.,"
                                berror = False

                            Else
                                For cnt = 1 To Len(Trim(value))
                                    If Not ((Mid(Trim(value), cnt, 1) Like "[0-9a-zA-Z_=!@#$%^*(){}|\:;',.?/~`+<>& ]") Or (Mid(Trim(value), cnt, 1) Like "[[]") Or (Mid(Trim(value), cnt, 1) Like "-") Or (Mid(Trim(value), cnt, 1) Like "[]]")) Then
                                        If Not (Mid(Trim(value), cnt, 1) Like "[ŠŽšžŸÀÁÂÃÄÅÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝŸàáâãäåçèéêëìíîïðñòóôõöøùúûüýÿ]") Then
                                            s = s & "Invalid value! Only alpha-numeric characters (0 to 9, a-z, A-Z) or the following special characters are allowed:" & vbCrLf & "  _=!@#$%^*(){}[]|\:;',.?/~`-+<>&" & vbCrLf & vbCrLf & "The value contains special characters other than the characters listed above.,"
                                            berror = False
                                            Exit For
                                        End If

                                    End If
                                Next cnt
                            End If


                        Else

                            If Len(value) > 0 And Trim(value) = "" Then
                                s = s & "Invalid value! Only alpha-numeric characters (0 to 9, a-z, A-Z) or the following special characters are allowed:" & vbCrLf & "  _=!@#$%^*(){}[]|\:;',.?/~`-+<>&""" & vbCrLf & vbCrLf & "The value contains special characters other than the characters listed above.,"
                                berror = False

                            Else
                                For cnt = 1 To Len(Trim(value))
                                    If Not ((Mid(Trim(value), cnt, 1) Like "[0-9a-zA-Z_=!@#$%^*(){}|\:;',.?/~`+<>&""" & " ]") Or (Mid(Trim(value), cnt, 1) Like "[[]") Or (Mid(Trim(value), cnt, 1) Like "-") Or (Mid(Trim(value), cnt, 1) Like "[]]")) Then
                                        If Not (Mid(Trim(value), cnt, 1) Like "[ŠŽšžŸÀÁÂÃÄÅÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝŸàáâãäåçèéêëìíîïðñòóôõöøùúûüýÿ]") Then
                                            s = s & "Invalid value! Only alpha-numeric characters (0 to 9, a-z, A-Z) or the following special characters are allowed:" & vbCrLf & "  _=!@#$%^*(){}[]|\:;',.?/~`-+<>&""" & vbCrLf & vbCrLf & "The value contains special characters other than the characters listed above.,"
                                            berror = False
                                            Exit For
                                        End If

                                    End If
                                Next cnt
                            End If


                        End If
                        ' After a pass, if column 4 carries /UTF8/ and achpres returns more than
                        ' zero for the accented letters, value is replaced by the result of
                        ' GetUTF8EncodedString. The caller receives that text through the ByRef
                        ' parameter.
                        If berror Then
                            If InStr(1, stemp2, "/UTF8/", vbTextCompare) > 0 Then
                                If achpres(value, "ŠŽšžŸÀÁÂÃÄÅÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝŸàáâãäåçèéêëìíîïðñòóôõöøùúûüýÿ", 0) > 0 Then
                                    value = GetUTF8EncodedString(value)
                                End If
                            End If
                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z0-9]([/-]?(((\d*[1-9]\d*)*[a-zA-Z])|(\d*[1-9]\d*[a-zA-Z]*))+)*[0-9]*" Or Trim(s_like) = "[a-zA-Z0-9]([/-]?(((\d*[1-9]\d*)*[a-zA-Z/-])|(\d*[1-9]\d*[a-zA-Z]*))+)*[0-9]*" Then
                        ' The value must have 1 to 20 characters, start with a letter or digit,
                        ' end with a digit and contain at least one digit from 1 to 9. From
                        ' position 3 on, a letter, / or - that follows digits needs a non-zero
                        ' digit in that run. Each / or - must be followed by digits that include a
                        ' non-zero digit, or by a letter. "A10/5" passes; "A0/5" fails because the
                        ' run before "/" is only "0".
                        If Len(value) >= 1 And Len(value) <= 20 Then
                            berror = False
                            If Left(value, 1) Like "[a-zA-Z0-9]" And Right(value, 1) Like "[0-9]" Then
                                For cnt = 1 To Len(value)
                                    If Mid(value, cnt, 1) Like "[1-9]" Then
                                        berror = True
                                        Exit For
                                    End If
                                Next cnt
                                If berror Then
                                    For cnt = 2 To Len(value)
                                        If Mid(value, cnt, 1) Like "[a-zA-Z/-]" Then
                                            ' This walks back over the run of digits just before
                                            ' the current character, stopping at position 2, and
                                            ' looks for any digit from 1 to 9.
                                            If cnt > 2 And Mid(value, cnt - 1, 1) Like "[0-9]" Then
                                                berror = False
                                                For count2 = cnt - 1 To 2 Step -1
                                                    If Not (Mid(value, count2, 1) Like "[0-9]") Then Exit For
                                                    If Mid(value, count2, 1) Like "[1-9]" Then
                                                        berror = True
                                                        Exit For
                                                    End If
                                                Next count2
                                            End If
                                            If berror And Mid(value, cnt, 1) Like "[/-]" Then
                                                If Mid(value, cnt + 1, 1) Like "[0-9]" Then
                                                    berror = False
                                                    ' The scan of digits after a separator moves the For
                                                    ' counter itself. After Next, the outer loop resumes
                                                    ' just past the first non-zero digit, or ends on a
                                                    ' non-digit that has already failed.
                                                    cnt = cnt + 1
                                                    Do While Mid(value, cnt, 1) Like "[0-9]"
                                                        If Mid(value, cnt, 1) Like "[1-9]" Then
                                                            berror = True
                                                            Exit Do
                                                        End If
                                                        cnt = cnt + 1
                                                    Loop

                                                Else


                                                    ' A separator followed by something other than a
                                                    ' digit needs a letter next under the first pattern;
                                                    ' the second pattern also allows another / or -.
                                                    If Trim(s_like) = "[a-zA-Z0-9]([/-]?(((\d*[1-9]\d*)*[a-zA-Z/-])|(\d*[1-9]\d*[a-zA-Z]*))+)*[0-9]*" And Not Mid(value, cnt + 1, 1) Like "[a-zA-Z/-]" Then
                                                        berror = False
                                                    ElseIf Trim(s_like) = "[a-zA-Z0-9]([/-]?(((\d*[1-9]\d*)*[a-zA-Z])|(\d*[1-9]\d*[a-zA-Z]*))+)*[0-9]*" And Not Mid(value, cnt + 1, 1) Like "[a-zA-Z]" Then
                                                        berror = False

                                                    End If

                                                End If

                                            End If

                                        ElseIf Not (Mid(value, cnt, 1) Like "[0-9]") Then
                                            berror = False
                                        End If
                                        If Not berror Then Exit For
                                    Next cnt
                                End If
                            End If
                            If Not berror Then
                                s = s & "Invalid value! All characters must be alpha-numeric (0 to 9, a-z, A-Z)." & vbCrLf & "However, special characters /- are allowed after first character provided each such character is followed by alpha-numeric values(at least one non-zero digit if numeric).,"
                            End If
                        Else
                            berror = False
                            s = s & "Invalid value! Length should be between 1 to 20 characters.,"
                        End If
                    ElseIf Trim(s_like) = "\S*" Then
                        ' Only the ASCII space is searched for, so tabs and other whitespace pass.
                        If InStr(1, value, Space(1), vbBinaryCompare) > 0 Then
                            s = s & "Invalid value! 'Space' not allowed.,"

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z0-9]{0,7}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 7) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If

                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Each character should be Alpha-Numeric and length should be lesser than or equal to 7.,"

                        End If
                    ElseIf Trim(s_like) = "[a-zA-Z0-9]{0,8}" Then
                        berror = True
                        If (Len(value) >= 0 And Len(value) <= 8) Then
                            If Len(value) > 0 Then
                                For cnt = 1 To Len(value)
                                    If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9]") Then
                                        berror = False
                                        Exit For
                                    End If
                                Next cnt
                            End If

                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid value. Each character should be Alpha-Numeric and length should be lesser than or equal to 8.,"

                        End If
                    ElseIf Trim(s_like) = "-|.{44}" Then
                        ' The value must be a single "-" or exactly 44 characters of any kind.
                        If Not (value = "-") And Not Len(value) = 44 Then
                            s = s & "Invalid value! Value can either be a '-' (hyphen) or a text of length '44' containing any characters.,"
                        End If
                    ElseIf gst_software = 0 And (ay_First_part >= 2021 Or Specialxmlflag = 3) And json = 1 And (Trim(s_like) = "([12]\d{3}-(0[1-9]|1[0-2])-(0[1-9]|[12]\d|3[01]))" Or Trim(s_like) = "([12]\d{3}-(0[1-9]|1[0-2])-(0[1-9]|[12]\d|3[01]))|0001-01-01") Then
                        ' For these date patterns XMLDateCheck decides validity in place of the
                        ' regex. The branch is taken only when gst_software is 0 and json is 1,
                        ' and either ay_First_part is 2021 or later or Specialxmlflag is 3.
                        If Not XMLDateCheck(value) Then
                            s = s & "Invalid Date ! Format DD-MMM-YYYY,"
                        End If
                        If Len(Trim(value)) <= 0 And bvalid = True Then
                            s = s & "Date format should be DD-MMM-YYYY,"
                        End If
                    ElseIf InStr(1, s_like, "|", vbBinaryCompare) > 0 And gst_software <> 1 Then
                        ' When gst_software is not 1, any other pattern containing "|" is treated
                        ' as a list of literal alternatives compared exactly and case-sensitively,
                        ' not as a regex. "X|Y|Z" accepts "Y" but rejects "y" and "X|Y". The
                        ' message shows the list with commas.
                        If value <> "" Then
                            sexpectedlist = s_like & "|"
                            berror = False
                            Do While InStr(1, sexpectedlist, "|", vbBinaryCompare) > 0
                                If value = Mid(sexpectedlist, 1, InStr(1, sexpectedlist, "|", vbBinaryCompare) - 1) Then
                                    berror = True
                                    Exit Do
                                End If
                                sexpectedlist = Mid(sexpectedlist, InStr(1, sexpectedlist, "|", vbBinaryCompare) + 1)
                            Loop

                            If Not berror Then
                                s = s & "Value should be any one of the following viz. " & Replace(s_like, "|", ",") & ","

                            End If
                        End If
                    ElseIf Replace(Replace(Replace(s_like, "\d", "Ò"), "Ò", "\d", 1, 1), "Ò", "") = "\d" Then
                        ' Reached only by patterns made entirely of repeated "\d". Each "\d"
                        ' becomes "Ò", the first is changed back and the rest are removed, so
                        ' "\d\d\d" ends as "\d" while "\d\w" does not. The expected length is the
                        ' pattern without backslashes: "\d\d\d" gives "ddd", which is 3.
                        If Not IsNumeric(value) Then
                            s = s & "Expected a number,"
                        End If
                        If Not (Len(value) = Len(Replace(s_like, "\", ""))) Then
                            s = s & "Length should be " & Len(Replace(s_like, "\", "")) & ","
                        End If

                    ElseIf Trim(s_like) = "([\.a-zA-Z0-9_-])+@([a-zA-Z0-9_-])+(([a-zA-Z0-9_-])*\.([a-zA-Z0-9_-])+)+" _
                        Or Trim(s_like) = "([\.a-zA-Z0-9_\-])+@([a-zA-Z0-9_\-])+(([a-zA-Z0-9_\-])*\.([a-zA-Z0-9_\-])+)+" Then
                        ' Both the escaped and the unescaped spelling of this address pattern go
                        ' to email_validate instead of the regex.
                        If email_validate(value) = False Then s = s & "E-Mail validation failed,"

                    ElseIf gst_software = 0 And InStr(1, s_like, "[a-zA-Z0-9]", vbBinaryCompare) > 0 And Replace(s_like, "[a-zA-Z0-9]", "", , , vbBinaryCompare) = "" Then
                        ' Reached only by patterns made entirely of repeated "[a-zA-Z0-9]", where
                        ' each repeat stands for one required character. The length is found by
                        ' replacing each repeat with "X": three repeats give "XXX", so the value
                        ' must be exactly 3 ASCII letters or digits.
                        berror = True
                        If Len(Replace(s_like, "[a-zA-Z0-9]", "X", vbTextCompare)) = Len(value) Then
                            For cnt = 1 To Len(value)
                                ichar = Asc(Mid(value, cnt, 1))
                                If Not ((ichar >= 97 And ichar <= 122) Or (ichar >= 65 And ichar <= 90) Or (ichar >= 48 And ichar <= 57)) Then
                                    berror = False
                                    Exit For
                                End If
                            Next cnt

                        Else
                            berror = False

                        End If

                        If Not berror Then
                            s = s & "Invalid format. Each character should be Alpha-Numeric and length should be equal to " & Len(Replace(s_like, "[a-zA-Z0-9]", "X", vbTextCompare)) & ".,"

                        End If
                    ElseIf gst_software = 0 And (Trim(s_like) = "[0-9][0-9][0-9][0-9]-[0-9][0-9]" Or Trim(s_like) = "(20)[0-9]{2}-[0-9]{2}" Or Trim(s_like) = "[1-9][0-9][0-9][0-9]-[0-9][0-9]") Then
                        ' The value must have 7 characters, with "-" at position 5 and ASCII
                        ' digits everywhere else. The "(20)" variant also needs "20" at the start,
                        ' and the "[1-9]" variant needs a non-zero first digit. "2012-13" passes
                        ' all three variants; "0012-13" fails the "(20)" and "[1-9]" variants.
                        berror = True
                        If Len(value) = 7 Then
                            If Trim(s_like) = "(20)[0-9]{2}-[0-9]{2}" And Not Mid(value, 1, 2) = "20" Then berror = False
                            If Trim(s_like) = "[1-9][0-9][0-9][0-9]-[0-9][0-9]" And Not (Left(value, 1) Like "[1-9]") Then berror = False
                            If berror Then
                                For cnt = 1 To Len(value)
                                    If cnt = 5 Then
                                        If Not Mid(value, cnt, 1) = "-" Then
                                            berror = False
                                            Exit For
                                        End If
                                    Else
                                        ichar = Asc(Mid(value, cnt, 1))
                                        If Not ((ichar >= 48 And ichar <= 57)) Then
                                            berror = False
                                            Exit For
                                        End If
                                    End If
                                Next cnt
                            End If
                        Else
                            berror = False
                        End If
                        If Not berror Then
                            s = s & "Invalid format. Acceptable format is: YYYY-YY  Ex: 2012-13.,"
                        End If
                    ElseIf gst_software = 0 And Trim(s_like) = "[a-zA-Z0-9./-]{9,17}" Then
                        ' Bad characters and bad length get different messages. The character loop
                        ' stops at the first bad character, so only one message is added.
                        berror = True
                        If (Len(value) >= 9 And Len(value) <= 17) Then
                            For cnt = 1 To Len(value)
                                If Not (Mid(value, cnt, 1) Like "[a-zA-Z0-9./-]") Then
                                    berror = False
                                    s = s & "Invalid value! Only alpha-numeric characters (0 to 9, a-z, A-Z) and special characters ./- are allowed.,"
                                    Exit For
                                End If
                            Next cnt

                        Else
                            berror = False
                            s = s & "Invalid value! Length should be between 9 to17 characters.,"
                        End If

                    Else
                        ' Any pattern not recognised above goes to patternvalidation_regexismatch
                        ' unchanged. The message it produces starts with a space.
                        If patternvalidation_regexismatch(s_like, value) = False Then s = s & Space(1) & "Validation failed. Not in proper format." & ","
                    End If
                End If
            End If
        End If
        ' For the digit limit, minus signs are removed before counting, and the check applies only
        ' to numeric text. With a limit of 4 and value "-12345", "12345" has 5 characters, so
        ' "Total number of digits cannot exceed 4," is added.
        If Trim(s_decimal) <> "-" And Trim(s_decimal) <> "" Then
            If value <> "" Then
                If IsNumeric(Replace(value, "-", "")) And ((Len(Replace(value, "-", ""))) > Val(s_decimal)) Then
                    s = s & "Total number of digits cannot exceed " & Val(s_decimal) & ","

                End If
            End If
        End If

        If Trim(s_max_value) <> "-" And Trim(s_max_value) <> "" Then
            If value <> "" Then
                ' Non-date limits are compared with Val, which reads only the leading number. Date
                ' limits go through CDate on both sides, only when is_date_fromDLL accepts both
                ' the value and the limit.
                If UCase(Trim(stemp)) <> "DATE" Then
                    ' With a limit of "100" and value "150kg", Val gives 150, which is more than
                    ' 100, so the message is added even though the value is not numeric.
                    If Val(value) > Val(s_max_value) Then
                        s = s & "value cannot exceed " & Val(s_max_value) & ","
                    End If
                Else
                    If CommonObj.is_date_fromDLL(value) AndAlso CommonObj.is_date_fromDLL(s_max_value) AndAlso CDate(value) > CDate(s_max_value) Then
                        s = s & "Date cannot exceed " & s_max_value & ","
                    End If

                End If
            End If
        End If
        If Trim(s_min_value) <> "-" And Trim(s_min_value) <> "" Then
            If value <> "" Then
                ' A numeric value is compared with Val on both sides: with a limit of "10", the
                ' value "7" gets "value cannot be less than 10,". The date branch is reached only
                ' for text that IsNumeric rejects on a DATE row.
                If IsNumeric(value) And Val(value) < Val(s_min_value) Then
                    s = s & "value cannot be less than " & Val(s_min_value) & ","
                ElseIf UCase(stemp) = "DATE" Then
                    If CommonObj.is_date_fromDLL(value) = True And CommonObj.is_date_fromDLL(s_min_value) = True Then
                        If CDate(value) < CDate(s_min_value) Then
                            s = s & "Date should be greater than " & s_min_value & ","
                        End If
                    End If
                End If
            End If
        End If
        ' A custom message in column 26 replaces all collected text, but only when some check has
        ' failed. Text starting with "[" or "S#" is evaluated by get_result_from_formula against
        ' frmmain.msfg1; any other text is used as it stands.
        If s <> "" Then
            With msfgxml
                If Trim(.TextMatrix(row, 26)) <> "" And Trim(.TextMatrix(row, 26)) <> "-" Then
                    If Left(LTrim(.TextMatrix(row, 26)), 1) = "[" Or Left(LTrim(.TextMatrix(row, 26)), 2) = "S#" Then
                        s = get_result_from_formula(frmmain.msfg1, .TextMatrix(row, 26))
                    Else
                        s = .TextMatrix(row, 26)

                    End If

                    ' Text after the first "M%" is passed to MsgWelrezo with "YES" in the
                    ' response argument. Whatever MsgWelrezo leaves there becomes the message.
                    If InStr(1, s, "M%", vbBinaryCompare) > 0 Then
                        sresponse = Mid(s, InStr(1, s, "M%", vbBinaryCompare) + 2)
                        s = "YES"
                        Call MsgWelrezo(sresponse, "", "", s)
                    End If
                    ' The message always gets one closing comma here, matching the comma-ended
                    ' pieces built above.
                    s = s & ","

                End If

            End With

        End If
        ' After the result is assigned, control falls through into err_. There Err.Number is 0, so
        ' nothing more happens.
        XMLValidateData = s
        Erase arrA
err_:
        ' On an error, error_desc receives the error text, ten spaces and the function name, and
        ' msglog records it. The return value stays as it was when the error happened, which is ""
        ' unless the final assignment had already run.
        If Err.Number <> 0 Then
            error_desc = Err.Description & Space(10) & "XMLValidateData"
            Call msglog(Err.Description & "XMLValidateData", False, True)
        End If

    End Function


End Module
