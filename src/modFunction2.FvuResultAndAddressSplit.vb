' Reads the text report of an archive extraction, turns it into a status string and picks out the
' name of the extracted file. It also splits a free-form address into four length-limited fields
' through ByRef outputs. Each routine catches its own errors and passes them to msglog with the
' flags False and True. Neither one shares state with the other.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Partial Module modFunction2
        ''' <summary>
        ''' Returns "SUCCESS", "WRONG PASSWORD", "CANNOT FIND ARCHIVE" or "ERROR". ExtractedFileName
        ''' is set only on SUCCESS, and only when a known extension follows the last "Extracting".
        ''' Otherwise it keeps the value the caller passed in.
        ''' </summary>
        Public Function ReadResultOfFvuExtraction(ByVal ResultFile As String, ByRef ExtractedFileName As String, ByVal pb As System.Windows.Forms.ProgressBar) As String
            On Error GoTo ERR1
            Dim FileNo, FN1, startPos As Integer
            Dim FileData As String
            Dim pdfPos As String
            Dim tdsPos, txtPos, xlsPos As Integer
            Dim VFile As Scripting.FileSystemObject
            Dim SuccessState As String
            Dim errmsg As String
            Dim errFlg, msgFlg As Boolean
            VFile = New Scripting.FileSystemObject
            ' The status starts as "ERROR", so the missing-file exit, the unmatched-text branch
            ' and the error handler all return it unless a match has already replaced it.
            SuccessState = "ERROR"
            If VFile.FileExists(ResultFile) = False Then
                errmsg = "Result file not found after Extraction " & Space(10) & "ReadResultOfFvuExtraction" & Space(10)
                errFlg = False
                msgFlg = True
                Call msglog(errmsg, errFlg, msgFlg)
                VFile = Nothing
                ReadResultOfFvuExtraction = SuccessState
                Exit Function
            End If
            FileNo = FreeFile()
            FileOpen(FileNo, ResultFile, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' FN1 mirrors the open handle, so the handler at ERR1 closes the file only if the
            ' failure happened while it was still open.
            FN1 = FileNo
            ' The whole report is read as one string, using the file's length in bytes as the
            ' character count.
            FileData = InputString(FileNo, FileLen(ResultFile))
            FileClose(FileNo)
            FN1 = 0

            ' The checks run in this order, so a report containing "Everything is Ok" counts as
            ' success even if it also contains one of the failure phrases. Text comparison ignores
            ' case.
            If InStr(1, FileData, "Everything is Ok", CompareMethod.Text) > 0 Then
                SuccessState = "SUCCESS"
            ElseIf InStr(1, FileData, "Wrong password", CompareMethod.Text) > 0 Then
                SuccessState = "WRONG PASSWORD"
            ElseIf InStr(1, FileData, "cannot find archive", CompareMethod.Text) > 0 Then
                SuccessState = "CANNOT FIND ARCHIVE"
            Else
                errmsg = "While extracting Form26AS txt file ,unexpected result occured" & Space(10) & "ReadResultOfFvuExtraction" & Space(10)
                errFlg = False
                msgFlg = True
                Call msglog(errmsg, errFlg, msgFlg)
            End If

            If SuccessState = "SUCCESS" Then
                ' Passing -1 makes InStrRev search from the end, so the last "Extracting" line in
                ' the report supplies the file name.
                startPos = InStrRev(FileData, "Extracting", -1, CompareMethod.Text)
                If startPos > 0 Then
                    startPos = startPos + Len("Extracting")
                    ' All four extensions are searched from the same start, and the checks below
                    ' prefer .tds, then .txt, then .xls, then .PDF, whatever their order in the
                    ' text.
                    tdsPos = InStr(startPos, FileData, ".tds", CompareMethod.Text)
                    txtPos = InStr(startPos, FileData, ".txt", CompareMethod.Text)
                    xlsPos = InStr(startPos, FileData, ".xls", CompareMethod.Text)
                    pdfPos = InStr(startPos, FileData, ".PDF", CompareMethod.Text)
                    If tdsPos > 0 Then
                        tdsPos = tdsPos + Len(".tds")
                        ' Example: for "Extracting  abc.txt", startPos is 11 and ".txt" is found
                        ' at 16, giving 20. Mid(FileData, 11, 9) is "  abc.txt", which trims to
                        ' "abc.txt".
                        ExtractedFileName = Trim(Mid(FileData, startPos, tdsPos - startPos))
                    ElseIf txtPos > 0 Then
                        txtPos = txtPos + Len(".txt")
                        ExtractedFileName = Trim(Mid(FileData, startPos, txtPos - startPos))
                    ElseIf xlsPos > 0 Then
                        xlsPos = xlsPos + Len(".xls")
                        ExtractedFileName = Trim(Mid(FileData, startPos, xlsPos - startPos))
                    ElseIf pdfPos > 0 Then
                        pdfPos = pdfPos + Len(".PDF")
                        ExtractedFileName = Trim(Mid(FileData, startPos, pdfPos - startPos))
                    End If
                End If
            End If
            VFile = Nothing
            ReadResultOfFvuExtraction = SuccessState
            Exit Function
ERR1:
            ' The status returned is whatever value had been reached before the error.
            errmsg = Err.Description & Space(10) & "ReadResultOfFvuExtraction" & Space(10)
            errFlg = False
            msgFlg = True
            Call msglog(errmsg, errFlg, msgFlg)
            If FN1 <> 0 Then
                FileClose(FN1)
            End If

            ReadResultOfFvuExtraction = SuccessState
            Exit Function

        End Function

        ''' <summary>
        ''' The result is delivered only through the four ByRef fields. In normal mode the total
        ''' budget is 175 characters, with widths of 15, 60, 50 and 50. With bForSeparateWindow = 1
        ''' the budget is 200 characters, with 50 for each field.
        ''' </summary>
        Public Function Newusr_AddressSplit_Upto2324(ByVal sFullAddress As String, ByRef sFlatDoor As String, ByRef sBuliding As String, ByRef sRoadStreet As String, ByRef sAreaLocality As String, Optional ByVal bForSeparateWindow As Byte = 0) As Object
            Dim k As Integer
            Dim ix As Integer
            Dim CharCount As Integer
            Dim strRest As String
            Dim strTmp As String
            Dim strLoc As String
            Dim chk As String
            On Error GoTo errHandler
            chk = LTrim(sFullAddress)

            ' Line breaks become backtick markers so line boundaries become the preferred split
            ' points. Doubled commas are collapsed and one trailing comma is dropped, but only
            ' when the text contained a line break.
            If InStr(chk, vbCrLf) > 0 Then
                chk = Replace(chk, vbCrLf, "`")
                chk = Replace(chk, ",,", ",")
                chk = Replace(chk, ", , ", ", ")
                chk = Replace(chk, ", , ", ", ")
                chk = Replace(chk, ", , ", ", ")
                If Len(Trim(chk)) <> 0 Then
                    If Mid$(Trim(chk), Len(Trim(chk)), 1) = "," Then
                        chk = Mid$(Trim(chk), 1, Len(Trim(chk)) - 1)
                    End If
                End If
            End If

            ' CharCount holds the room left for the fields after the current one. In normal mode
            ' it goes 160, 100, 50, then 0. In separate-window mode it goes 150, 100, 50, then 0.
            CharCount = 175
            If bForSeparateWindow = 1 Then
                CharCount = 200
            End If

            For k = 1 To 4
                If k = 1 Then
                    ix = 15
                    If bForSeparateWindow = 1 Then
                        ix = 50
                    End If
                ElseIf k = 2 Then
                    ix = 60
                    If bForSeparateWindow = 1 Then
                        ix = 50
                    End If
                ElseIf k = 3 Then
                    ix = 50
                    If bForSeparateWindow = 1 Then
                        ix = 50
                    End If
                ElseIf k = 4 Then
                    ix = 50
                    If bForSeparateWindow = 1 Then
                        ix = 50
                    End If
                End If
                CharCount = CharCount - ix
                strTmp = ""
                strLoc = ""
                ' For the fourth field the budget reaches zero, so at most ix characters are taken
                ' and any text beyond them is dropped.
                If CharCount = 0 Then
                    strLoc = Mid(chk, 1, ix)
                Else
                    If InStr(1, chk, "`") > 0 Then
                        strRest = chk
                        ' Segments are added up to and including each backtick. The first prefix
                        ' that is no longer than ix and leaves a remainder within CharCount is
                        ' used. Example: with 120 characters left, ix 60 and CharCount 100, the
                        ' prefix must be 20 to 60 characters long.
                        Do While InStr(1, strRest, "`") > 0
                            strTmp = strTmp & Mid$(strRest, 1, InStr(1, strRest, "`"))
                            strRest = Mid$(strRest, InStr(1, strRest, "`") + 1)
                            If Len(chk) - Len(strTmp) <= CharCount And Len(strTmp) <= ix Then
                                strLoc = strTmp
                                Exit Do
                            End If
                        Loop
                        ' If no separator boundary fits, the text is cut at ix characters. The cut
                        ' moves back to the last space, but only if the longer remainder still
                        ' fits the budget. A piece shorter than ix also enters this back-off,
                        ' because Mid returns an empty string at position ix.
                        If strLoc = "" Then
                            strLoc = LTrim(Mid(chk, 1, ix))
                            If Mid(strLoc, ix, 1) <> " " Then
                                If InStr(1, strLoc, " ") > 0 Then
                                    strTmp = Mid(strLoc, 1, InStrRev(strLoc, " "))
                                    If (Len(chk) - Len(strTmp)) <= CharCount Then
                                        strLoc = strTmp
                                    End If
                                End If
                            End If
                        End If
                    ElseIf InStr(1, chk, ",") > 0 Then
                        strRest = chk
                        Do While InStr(1, strRest, ",") > 0
                            strTmp = strTmp & Mid$(strRest, 1, InStr(1, strRest, ","))
                            strRest = Mid$(strRest, InStr(1, strRest, ",") + 1)
                            If Len(chk) - Len(strTmp) <= CharCount And Len(strTmp) <= ix Then
                                strLoc = strTmp
                                Exit Do
                            End If
                        Loop
                        If strLoc = "" Then
                            strLoc = LTrim(Mid(chk, 1, ix))
                            If Mid(strLoc, ix, 1) <> " " Then
                                If InStr(1, strLoc, " ") > 0 Then
                                    strTmp = Mid(strLoc, 1, InStrRev(strLoc, " "))
                                    If (Len(chk) - Len(strTmp)) <= CharCount Then
                                        strLoc = strTmp
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' With no separators, the text gets a hard cut with the same back-off to a
                        ' space. Text of ix characters or fewer is taken whole.
                        If Len(chk) > ix Then
                            strLoc = LTrim(Mid(chk, 1, ix))
                            If Mid(strLoc, ix, 1) <> " " Then
                                If InStr(1, strLoc, " ") > 0 Then
                                    strTmp = Mid(strLoc, 1, InStrRev(strLoc, " "))
                                    If (Len(chk) - Len(strTmp)) <= CharCount Then
                                        strLoc = strTmp
                                    End If
                                End If
                            End If
                        Else
                            strLoc = chk
                        End If
                    End If
                End If

                ' The consumed length is measured before markers and commas are stripped, so the
                ' separator that ended the field is removed from the remaining text as well.
                chk = LTrim(Mid(chk, Len(strLoc) + 1))
                strLoc = Replace(strLoc, "`", "")
                ' Only one trailing comma is removed, and the field is then trimmed.
                If InStr(1, strLoc, ",") > 0 Then
                    If Mid(strLoc, Len(strLoc)) = "," Then
                        strLoc = Mid(strLoc, 1, Len(strLoc) - 1)
                    End If
                End If
                strLoc = Trim(strLoc)

                If k = 1 Then
                    sFlatDoor = strLoc
                ElseIf k = 2 Then
                    sBuliding = strLoc
                ElseIf k = 3 Then
                    sRoadStreet = strLoc
                ElseIf k = 4 Then
                    sAreaLocality = strLoc
                End If
            Next k
            ' In normal mode only, an empty locality takes the street, or failing that the
            ' building. Exactly one field is moved, and its old slot is left empty.
            If bForSeparateWindow = 0 Then
                If sAreaLocality = "" Then
                    If sRoadStreet <> "" Then
                        sAreaLocality = sRoadStreet
                        sRoadStreet = ""
                    ElseIf sBuliding <> "" Then
                        sAreaLocality = sBuliding
                        sBuliding = ""
                    End If
                End If
            End If
            Exit Function
errHandler:
            ' After an error the ByRef fields keep whatever values were assigned before the
            ' failure.
            Call msglog(Err.Description & Space(10) & "Newusr_AddressSplit_Upto2324", False, True)
            Exit Function

        End Function

End Module
