' Converts or checks one imported XML field value by a rule key, and removes flagged rows from a
' TDS import grid. XMlImportValidation reads the validation table rows named by the key. When rows
' exist, it rewrites strValue to the convertto of the first row with a matching alias, or of a
' "#D#" default row filtered by status. When none exist, it applies a built-in format check chosen
' by the key, with strValue serving as both input and output. DeleteRowsForTDSImport finds grid
' rows by category and, for each one, sets the shared rowsel/colsel and the grid's current cell
' before calling frmmain.textitemchange(49, 0).
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports AxwingridCAERPV1

Partial Module modFunction2

    ''' <summary>
    ''' strValue may come back converted, reformatted, blanked or untouched, so only the Boolean
    ''' says whether the value was accepted. A key with no table rows and no branch below falls
    ''' through with False and strValue unchanged.
    ''' </summary>
    Function XMlImportValidation(ByRef strValue As String, ByRef key As String, ByRef DOBstr As String, ByRef Statusstr As String) As Boolean
        On Error GoTo Errhandler


        Dim validationRec As Recordset
        Dim j As Integer
        Dim match As Boolean
        Dim newperiod As String
        Dim str_validation_result As Boolean = False
        validationRec = New Recordset
        ' Quotes in key are doubled so it stays inside the SQL string literal. Every exit path
        ' below closes this recordset.
        validationRec.Open("select * from validation where validationname='" & Replace(key, "'", "''") & "'", ConConvrtFormula, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        ' For SC, a non-blank DOBstr short-circuits everything: the value is blanked and False is
        ' returned without reading any row.
        If key = "SC" Then
            If Trim(DOBstr) <> "" Then
                strValue = ""
                validationRec.Close()
                validationRec = Nothing
                Return str_validation_result
            End If
        End If

        ' The format checks below run only when the table has no rows for this key. Some failures
        ' blank strValue and others leave it as it was.
        If Not (validationRec.EOF And validationRec.BOF) Then
            validationRec.MoveFirst()
            match = False
            While validationRec.EOF = False
                ' Each row has up to seven alias columns. Null ones are skipped and the rest
                ' compare trimmed and upper-cased, so " abc " matches "ABC". The first row and
                ' alias hit in recordset order wins.
                For j = 1 To 7
                    If (IsDBNull(validationRec.Fields("alias" & j).Value) = True) Then Continue For
                    If UCase(Trim(validationRec.Fields("alias" & j).Value)) = UCase(Trim(strValue)) Then

                        'Add support of response status...
                        If UCase(Trim(key)) = "RS" Or UCase(Trim(key)) = "SC" Or UCase(Trim(key)) = "SX" Then
                            ' Statusstr must appear as a substring of the upper-cased resapply. A
                            ' null resapply lets the row apply whatever the status is.
                            If IsDBNull(validationRec.Fields("resapply").Value) = False AndAlso InStr(1, UCase(Trim(validationRec.Fields("resapply").Value)), UCase(Trim(Statusstr)), CompareMethod.Binary) = 0 Then
                                ' Leaving here moves on to the next row, and then to the "#D#"
                                ' default search with match still False.
                                Exit For
                            End If
                        End If
                        strValue = validationRec.Fields("convertto").Value
                        str_validation_result = True
                        match = True
                        If validationRec.State = 1 Then
                            validationRec.Close()
                        End If
                        validationRec = Nothing
                        Return str_validation_result
                    End If
                Next
                validationRec.MoveNext()
            End While
            ' For ST, an unmatched value is blanked. For every other key the "#D#" search runs,
            ' and if it also fails, strValue keeps its original text and False is returned.
            If key <> "ST" Then
                If match = False Then
                    validationRec.MoveFirst()
                    While validationRec.EOF = False

                        For j = 1 To 7
                            If (IsDBNull(validationRec.Fields("alias" & j).Value) = True) Then Continue For
                            If UCase(Trim(validationRec.Fields("alias" & j).Value)) = "#D#" Then
                                ' Unlike the alias pass, the default row is filtered by status for
                                ' every key. Here a null resapply disqualifies the row instead of
                                ' letting it apply to all statuses.
                                If IsDBNull(validationRec.Fields("resapply").Value) = True OrElse InStr(1, UCase(Trim((validationRec.Fields("resapply").Value))), UCase(Trim(Statusstr)), CompareMethod.Binary) <= 0 Then
                                    Continue For
                                End If
                                strValue = validationRec.Fields("convertto").Value
                                str_validation_result = True
                                match = True
                                If validationRec.State = 1 Then
                                    validationRec.Close()
                                End If
                                validationRec = Nothing
                                Return str_validation_result
                            End If
                        Next

                        validationRec.MoveNext()
                    End While
                    If validationRec.State = 1 Then
                        validationRec.Close()
                    End If
                End If
            Else
                strValue = ""
                If validationRec.State = 1 Then
                    validationRec.Close()
                End If
            End If
        Else


            ' Example: "123 4567" loses its spaces to "1234567", is cut to "123456" and, being
            ' numeric, becomes "123 456". Fewer than six characters after removing spaces blanks
            ' the value.
            If key = "PIN" Then
                strValue = Replace(strValue, " ", "")
                If Len(strValue) < 6 Then
                    strValue = ""
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result

                End If
                If Len(strValue) > 6 Then
                    strValue = VB.Mid(strValue, 1, 6)
                End If
                If IsNumeric(strValue) Then
                    strValue = VB.Mid(strValue, 1, 3) & " " & VB.Mid(strValue, 4, 3)
                    str_validation_result = True
                Else
                    strValue = ""
                End If

            ElseIf (key = "N") Or (key = "B") Then
                ' N and B only strip spaces and test IsNumeric; the number is not otherwise
                ' reformatted.
                strValue = Replace(strValue, " ", "")
                If IsNumeric(strValue) = False Then
                    strValue = ""
                Else
                    str_validation_result = True
                End If
            ElseIf key = "PH" Then

                strValue = Replace(strValue, " ", "")
                ' Only '(', ')', '-' and characters that IsNumeric accepts may appear. An empty
                ' value skips the loop and is accepted.
                For j = 1 To Len(strValue)
                    If ((AscW(Mid(strValue, j, 1)) = 40) Or (AscW(Mid(strValue, j, 1)) = 41) Or (AscW(Mid(strValue, j, 1)) = 45) Or (IsNumeric(Mid(strValue, j, 1)))) = False Then
                        strValue = ""
                        close_recordsetcommon(validationRec, 0, 0, True)
                        Return str_validation_result
                    End If
                Next
                str_validation_result = True

            ElseIf key = "P" Then

                ' P is accepted as given, with no change to strValue.
                str_validation_result = True
                close_recordsetcommon(validationRec, 0, 0, True)
                Return str_validation_result
            ElseIf key = "AD" Then
                strValue = StrConv(strValue, vbProperCase)
                str_validation_result = True
            ElseIf key = "PAN" Then
                ' Example: "abcde 1234 f" becomes "abcde1234f" and passes the checks: length ten,
                ' five letters, four numeric characters and a final letter. It is returned
                ' upper-cased as "ABCDE 1234 F".
                strValue = Replace(strValue, " ", "")
                If Not Len(strValue) = 10 Then
                    strValue = ""
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result
                End If
                For j = 1 To 5
                    If ((AscW(UCase(Mid(strValue, j, 1))) >= 65) And (AscW(UCase(Mid(strValue, j, 1))) <= 90)) = False Then
                        strValue = ""
                        close_recordsetcommon(validationRec, 0, 0, True)
                        Return str_validation_result
                    End If
                Next
                If Not IsNumeric(Mid(strValue, 6, 4)) Or Not ((AscW(UCase(Mid(strValue, 10, 1))) >= 65) And (AscW(UCase(Mid(strValue, 10, 1))) <= 90)) Then
                    strValue = ""
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result
                End If
                strValue = UCase(Mid(strValue, 1, 5) + " " + Mid(strValue, 6, 4) + " " + Mid(strValue, 10, 1))
                str_validation_result = True
            ElseIf key = "A" Then
                str_validation_result = True
            ElseIf key = "DB" Then
                ' Accepted only when OtherCommmonValidation returns an empty string; strValue is
                ' not altered in this branch.
                If OtherCommmonValidation("DB", strValue) = "" Then
                    str_validation_result = True
                End If
            ElseIf key = "I" Then

                If Not IsNumeric(strValue) Then
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result
                End If

                For j = 1 To Len(strValue)
                    key = Asc(Mid(strValue, j, 1))
                    If (key >= 48) And (key <= 57) Then

                    Else
                        close_recordsetcommon(validationRec, 0, 0, True)
                        Return str_validation_result
                    End If
                Next
                If (Len(strValue) > 0) And (Not Len(strValue) = 10) Then
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result
                End If
                If Mid(strValue, 1, 1) = "0" Then
                    close_recordsetcommon(validationRec, 0, 0, True)
                    Return str_validation_result
                End If
                str_validation_result = True

            ElseIf (key = "DW") Or (key = "DE") Then
                ' The number before the first '-' in frmmain.txtname(2), minus one, is the year
                ' whose 1 April is the earliest date accepted. If that text has no '-', Mid
                ' receives a negative length and the error handler returns False.
                strValue = datevalidity(Trim(strValue), 0, 0)
                If CommonObj.is_date_fromDLL(strValue) = True Then
                    'Here we are checking whether date is in previous FY..
                    newperiod = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
                    If CDate(strValue) >= CDate("1-Apr-" & newperiod) Then
                        str_validation_result = True
                    End If

                End If

            End If
        End If
        If validationRec.State = 1 Then
            validationRec.Close()
        End If
        validationRec = Nothing
        Return str_validation_result
' Any runtime error lands here, is logged and returns the result so far, so strValue may already
' have been altered.
Errhandler:
        msglog(Err.Description & " XMlImportValidation ", False, True)
        close_recordsetcommon(validationRec, 0, 0, True)
        Return str_validation_result
    End Function

    ''' <summary>
    ''' A category without '*' deletes at most one row. A category with '*' scans downward and may
    ''' delete several.
    ''' </summary>
    Sub DeleteRowsForTDSImport(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef str_category As String)
        On Error GoTo errhandler
        Dim index As Integer
        Dim keysearch As Boolean
        Dim star As Integer
        If InStr(1, str_category, "*") = 0 Then
            index = modFunction.searchforindex(msfg1, str_category, 20, 0, False, 0, "")

            ' Only a row whose column 17 contains '+' is deleted. colsel is the last character of
            ' column 11, so "x3" gives column 3; a non-digit there raises an error that the
            ' handler logs.
            star = InStr(1, Trim(msfg1.get_TextMatrix(index, 17)), "+")
            If star > 0 Then
                rowsel = index
                colsel = CShort(Mid(msfg1.get_TextMatrix(rowsel, 11), Len(msfg1.get_TextMatrix(rowsel, 11))))
                msfg1.Row = rowsel
                msfg1.Col = colsel
                frmmain.textitemchange(49, 0) 'deletion
            End If
        Else
            index = modFunction.searchforcategory(msfg1, str_category, 20, 0, "")
            While index <= msfg1.Rows - 1
                keysearch = False
                If Trim(msfg1.get_TextMatrix(index, 14)) = str_category Then

                    'case of ABCH
                    If Trim(msfg1.get_TextMatrix(index, 9)) = "0" Then
                        'Now to check next one also is ABCH?

                        If index + 1 <= msfg1.Rows - 1 Then
                            ' A row whose column 9 is "0" is deleted only when the next row is
                            ' also "0" in the same category. The first such row without a
                            ' qualifying successor ends the whole scan, and a qualifying row that
                            ' is the last grid row is left alone. Rows of another category are
                            ' skipped.
                            If Trim(msfg1.get_TextMatrix(index + 1, 9)) = "0" And Trim(msfg1.get_TextMatrix(index + 1, 14)) = str_category Then
                                'Proceed with deletion...
                                msfg1.Row = index
                                msfg1.Col = 1
                                rowsel = index
                                colsel = 1
                                frmmain.textitemchange(49, 0) 'deletion
                                ' keysearch keeps index in place after a deletion, so the same
                                ' position is tested again instead of stepping past the row that
                                ' follows.
                                keysearch = True
                            Else
                                Exit While
                            End If
                        End If
                    End If

                End If
                If Not keysearch Then
                    index = index + 1
                End If

            End While

        End If
        Exit Sub
errhandler:
        ' Errors are logged with the routine name and the sub ends; deletions already made stay.
        msglog(Err.Description & Space(10) & "DeleteRowsForTDSImport", False, True)
    End Sub


End Module
