' Reshapes the text of a grid cell, or a string passed by reference, according to a
' validation-type code. The code is either supplied by the caller or obtained from
' checkfordatavalidity using columns 11 and 15 of the row at rowsel. Text holding a colon is split
' into a label and a value, and only the value is reshaped. The result goes back into the cell at
' rowsel and colsel when no type was given, otherwise into validationstr. The E, G, date and RS
' types are handled only when a type is passed, and any error is logged through msglog instead of
' being raised.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modFunction

    'Function to validate grid


    Public Sub common_checkValidation_Subwindow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef ValidType As String = "", Optional ByRef validationstr As String = "")
        ' A runtime error anywhere below jumps to BadExit, so callers never see an exception from
        ' this routine.
        On Error GoTo BadExit
        Dim validstr As String
        Dim tempstr As String
        Dim Month1 As Byte, year1 As Byte
        Dim val1 As String
        Dim val2 As String
        ' An empty ValidType selects grid mode: the type comes from the selected row and the text
        ' from the selected cell.
        If Trim(ValidType) = "" Then
            validstr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
            validstr = UCase(Trim(validstr))
            tempstr = Trim(msfg1.TextMatrix(rowsel, colsel))
        Else
            validstr = UCase(Trim(ValidType))
            tempstr = Trim(validationstr)
        End If
        If InStr(1, tempstr, ":") > 0 Then
            ' val1 keeps the colon, so "Name: smith" gives val1 "Name:" and val2 "smith", and the
            ' rebuilt text has exactly one space after the colon.
            val1 = Mid(tempstr, 1, InStr(1, tempstr, ":"))
            val2 = Trim(Mid(tempstr, InStr(1, tempstr, ":") + 1))
            ' The order of tests matters: P is checked first, AU before the general A rule, and XR
            ' before the other X codes.
            If Mid(Trim(validstr), 1, 1) = "P" Then
                TextConvert(val2)
                If Trim(ValidType) = "" Then
                    msfg1.TextMatrix(rowsel, colsel) = val1 & " " & val2
                Else
                    validationstr = val1 & " " & val2
                End If
            Else
                If Mid(Trim(validstr), 1, 2) = "AU" Then
                    If Trim(ValidType) = "" Then
                        ' With AU only the value is uppercased, so "Name: smith" becomes "Name:
                        ' SMITH" and the label keeps its case.
                        msfg1.TextMatrix(rowsel, colsel) = val1 & " " & UCase(val2)
                    Else
                        validationstr = val1 & " " & UCase(val2)
                    End If
                ElseIf Mid(Trim(validstr), 1, 1) = "X" Then
                    ' XR leaves the value's case unchanged, while every other X code uppercases
                    ' it.
                    If Mid(Trim(validstr), 1, 2) = "XR" Then
                        If Trim(ValidType) = "" Then
                            msfg1.TextMatrix(rowsel, colsel) = val1 & " " & val2
                        Else
                            validationstr = val1 & " " & val2
                        End If
                    Else
                        If Trim(ValidType) = "" Then
                            msfg1.TextMatrix(rowsel, colsel) = val1 & " " & UCase(val2)
                        Else
                            validationstr = val1 & " " & UCase(val2)
                        End If
                    End If
                ElseIf Mid(Trim(validstr), 1, 1) = "A" And Mid(Trim(validstr), 1, 2) <> "AE" And Mid(Trim(validstr), 1, 2) <> "DA" Then
                    ' Only the first letter is raised, so "smith" becomes "Smith"; an empty value
                    ' stays empty.
                    val2 = UCase(Mid(val2, 1, 1)) & Mid(val2, 2)
                    If Trim(ValidType) = "" Then
                        msfg1.TextMatrix(rowsel, colsel) = val1 & " " & val2
                    Else
                        validationstr = val1 & " " & val2
                    End If
                End If
            End If
        Else
            If Mid(Trim(validstr), 1, 1) = "P" Then
                TextConvert(tempstr)
                If Trim(ValidType) = "" Then
                    msfg1.TextMatrix(rowsel, colsel) = tempstr
                Else
                    validationstr = tempstr
                End If
            ElseIf Mid(Trim(validstr), 1, 2) = "AU" Then
                If Trim(ValidType) = "" Then
                    msfg1.TextMatrix(rowsel, colsel) = UCase(tempstr)
                Else
                    validationstr = UCase(tempstr)
                End If
            ElseIf Mid(Trim(validstr), 1, 1) = "X" Then
                If Mid(Trim(validstr), 1, 2) = "XR" Then
                    If Trim(ValidType) = "" Then
                        msfg1.TextMatrix(rowsel, colsel) = tempstr
                    Else
                        validationstr = tempstr
                    End If
                Else
                    If Trim(ValidType) = "" Then
                        msfg1.TextMatrix(rowsel, colsel) = UCase(tempstr)
                    Else
                        validationstr = UCase(tempstr)
                    End If
                End If
            ElseIf Mid(Trim(validstr), 1, 1) = "A" And Mid(Trim(validstr), 1, 2) <> "AE" And Mid(Trim(validstr), 1, 2) <> "DA" Then
                If Trim(ValidType) = "" Then
                    msfg1.TextMatrix(rowsel, colsel) = UCase(Left(tempstr, 1)) & Mid(tempstr, 2)
                Else
                    validationstr = UCase(Left(tempstr, 1)) & Mid(tempstr, 2)
                End If
            ElseIf Mid(Trim(validstr), 1, 1) = "E" Then
                If Trim(ValidType) <> "" Then
                    ' Spaces are removed and the text uppercased before regrouping, so "ab12cd
                    ' 3456ef" becomes "AB12C D345 6EF"; text shorter than five characters still
                    ' gets the two separating spaces.
                    tempstr = UCase(Replace(tempstr, " ", ""))
                    tempstr = Mid(tempstr, 1, 5) & Space(1) & Mid(tempstr, 6, 4) & Space(1) & Mid(tempstr, 10)
                    validationstr = tempstr
                End If
            ElseIf Mid(Trim(validstr), 1, 1) = "G" Then
                If Trim(ValidType) <> "" Then
                    tempstr = Replace(tempstr, " ", "")
                    ' After spaces are removed the text is regrouped as three and three, so
                    ' "1234567" becomes "123 456" and characters past the sixth are dropped.
                    tempstr = Mid(tempstr, 1, 3) & " " & Mid(tempstr, 4, 3)
                    validationstr = tempstr
                End If
            ElseIf Mid(Trim(validstr), 1, 2) = "DB" Or Mid(Trim(validstr), 1, 2) = "DW" Or Mid(Trim(validstr), 1, 2) = "DE" Then
                If Trim(ValidType) <> "" Then
                    ' Month1 and year1 are local and their values are not read again here; the
                    ' caller receives whatever string datevalidity returns.
                    tempstr = datevalidity(Trim(tempstr), Month1, year1)
                    validationstr = tempstr
                End If
            ElseIf Mid(Trim(validstr), 1, 2) = "RS" Then
                If Trim(ValidType) <> "" Then
                    ' Matching ignores case and surrounding spaces, and the combo item's own text
                    ' replaces the input; with no match the text stays as typed.
                    For i As Integer = 0 To frmmain.cmbResStatus.Items.Count - 1
                        If UCase(Trim(frmmain.cmbResStatus.Items(i))) = UCase(Trim(tempstr)) Then
                            tempstr = frmmain.cmbResStatus.Items(i)
                            Exit For
                        End If
                    Next i
                    validationstr = tempstr
                End If
            End If
        End If
        Exit Sub
BadExit:
        ' The log line is the error description, ten spaces, then the routine name.
        msglog(Err.Description & Space(10) & "common_checkValidation_Subwindow", False, True)
    End Sub

End Module
