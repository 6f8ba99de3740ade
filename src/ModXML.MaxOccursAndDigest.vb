' Checks repeated elements in an XML or JSON row grid against per-row maximum counts, and produces
' or writes keyed HMAC-SHA256 digests for output files. Xml_MaxOcuurlimit_ErrChek reads grid
' columns: a limit in column 18, a value in column 2, tag text in column 7, and a delete flag in
' column 4. For each limited group it either removes the excess rows or writes an error message
' into the row. generate_digest2 reads a file's bytes and passes them to Base64_HMACSHA256.
' ReplaceDigest can write a digest string into a copy of a file, or clear one from it. Every
' routine traps errors with On Error GoTo and logs them through msglog.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Xml.Schema.XmlSchema
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Security
Imports System.ServiceModel
Imports System.Drawing.Color
Imports System.Drawing.ColorTranslator

Partial Module ModXML

#Region "interface_HTtps_signing"

    '''<summary> (Max Occurrence Check)
    ''' </summary>   
    Public Sub Xml_MaxOcuurlimit_ErrChek(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef Specialxmlflag As Byte, Optional ByRef erroc As Boolean = False, Optional ByRef json As Byte = 0, Optional ByRef error_desc As String = "")
        ' Any runtime error ends the whole scan. The description goes into error_desc and is
        ' logged, and rows after the failing one are not checked.
        On Error GoTo ErrorHandler
        Dim Max_repetition_count As Integer
        Dim CheckingString As String
        Dim Current_checking_row_number As Integer
        Dim I As Integer
        Dim lst_Row As Integer
        ' Pipe-delimited list of row numbers already counted as one occurrence, such as "|3|4|5".
        ' The outer loop skips these rows, so each repeat group is counted only once, starting
        ' from its first row.
        Dim Str_max_checked_rownumber_lastrow As String = ""
        Dim Tot_remove_row_count As Integer
        Dim Error_Text As String
        Dim Max_rep As Integer
        Dim PAraentIsIndex As String = ""
        Dim lst_Row_max As Integer

        ' The upper bound is inclusive. It is decremented whenever a row is removed, so the Do
        ' While loop follows the grid as it shrinks.
        lst_Row_max = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        Do While lst_Row <= lst_Row_max
            ' Only rows whose column 18 is numeric carry a limit. Wrapping both sides in pipes
            ' stops row 1 from matching inside "|12|".
            If IsNumeric(msfgxml.TextMatrix(lst_Row, 18)) = True And InStr(1, "|" & Str_max_checked_rownumber_lastrow & "|", "|" & lst_Row & "|") = 0 Then
                Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|" & lst_Row
                ' The count includes the current row itself.
                Max_repetition_count = 1
                If Not (Trim(msfgxml.TextMatrix(lst_Row, 2)) = "" Or Trim(msfgxml.TextMatrix(lst_Row, 2)) = "-") Then
                    Current_checking_row_number = lst_Row
                    CheckingString = UCase(Trim(msfgxml.TextMatrix(lst_Row, 2)))
                    For I = lst_Row + 1 To lst_Row_max
                        If CheckingString = UCase(Trim(msfgxml.TextMatrix(I, 2))) Then
                            Max_repetition_count = Max_repetition_count + 1
                            Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|" & I
                        Else
                            Exit For
                        End If
                    Next
                Else
                    Current_checking_row_number = lst_Row
                    Dim end_tag As String
                    Dim cur_tag As String

                    ' JSON: the count starts at 0 because only child rows are counted, namely
                    ' those whose column 1 equals this row's column 1 plus "\<{>". The scan stays
                    ' inside rows whose column 1 starts with this row's column 1 or is "-". It
                    ' stops early when the next row's column 7 is this element's closing tag.
                    If json = 1 Then
                        Max_repetition_count = 0
                        PAraentIsIndex = (UCase(Trim(msfgxml.TextMatrix(lst_Row, 1)))) & "\<{>"
                        cur_tag = UCase(Trim(msfgxml.TextMatrix(lst_Row, 7)))
                        end_tag = "</" & Mid(cur_tag, 2)
                        For I = lst_Row + 1 To lst_Row_max
                            If InStr(1, msfgxml.TextMatrix(I, 1), msfgxml.TextMatrix(lst_Row, 1)) = 1 Or msfgxml.TextMatrix(I, 1) = "-" Then
                                If I + 1 < lst_Row_max AndAlso UCase(Trim(msfgxml.TextMatrix(I + 1, 7))) = end_tag Then
                                    Exit For
                                ElseIf PAraentIsIndex = UCase(Trim(msfgxml.TextMatrix(I, 1))) Then
                                    Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|" & I
                                    Max_repetition_count = Max_repetition_count + 1
                                End If
                            Else
                                Exit For
                            End If
                        Next
                    Else
                        ' XML: the closing tag is column 7 with the attribute text from column 6
                        ' (and its leading space) removed, then with "</" in place of the first
                        ' character. For example, "<ITEM KEY=1>" with column 6 "KEY=1" becomes
                        ' "</ITEM>".
                        cur_tag = UCase(Trim(msfgxml.TextMatrix(lst_Row, 7)))
                        end_tag = cur_tag
                        If Not (Trim(msfgxml.TextMatrix(lst_Row, 6)) = "" Or Trim(msfgxml.TextMatrix(lst_Row, 6)) = "-") Then
                            end_tag = Replace(end_tag, " " & Trim(msfgxml.TextMatrix(lst_Row, 6)), "", 1, , vbTextCompare)
                        End If
                        end_tag = "</" & Mid(end_tag, 2)
                        ' Each closing tag followed directly by the same opening tag counts as one
                        ' more repeat, and the opening row's number is recorded. A closing tag
                        ' followed by anything else ends the scan. Other rows are passed over.
                        For I = lst_Row + 1 To lst_Row_max
                            If end_tag = UCase(Trim(msfgxml.TextMatrix(I, 7))) Then
                                If I + 1 < lst_Row_max Then
                                    If UCase(Trim(msfgxml.TextMatrix(I + 1, 7))) = cur_tag Then
                                        Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|" & I + 1
                                        Max_repetition_count = Max_repetition_count + 1
                                    Else
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                If Max_repetition_count > Val(msfgxml.TextMatrix(lst_Row, 18)) Then
                    ' A "/DEL/" marker in column 4 means the excess is removed from the grid
                    ' instead of being reported as an error.
                    If InStr(1, msfgxml.TextMatrix(lst_Row, 4), "/DEL/", vbTextCompare) > 0 Then
                        ' For example, 5 occurrences against a limit of 3 means 2 rows, or 2
                        ' blocks, must be removed.
                        Tot_remove_row_count = Max_repetition_count - Val(msfgxml.TextMatrix(lst_Row, 18))
                        If Not (Trim(msfgxml.TextMatrix(lst_Row, 2)) = "" Or Trim(msfgxml.TextMatrix(lst_Row, 2)) = "-") Then
                            ' Removal walks backward from the row before I, so the last repeats of
                            ' the run are dropped. Appending "|", replacing "|n|" with "|" and
                            ' then trimming the last character lets the final entry in the
                            ' tracking list match the pattern too.
                            For Max_rep = I - 1 To 0 Step -1
                                If Tot_remove_row_count = 0 Then Exit For
                                msfgxml.RemoveItem(Max_rep)
                                lst_Row_max = lst_Row_max - 1
                                Tot_remove_row_count = Tot_remove_row_count - 1
                                Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|"
                                Str_max_checked_rownumber_lastrow = Replace(Str_max_checked_rownumber_lastrow, "|" & Max_rep & "|", "|")
                                Str_max_checked_rownumber_lastrow = Mid(Str_max_checked_rownumber_lastrow, 1, Len(Str_max_checked_rownumber_lastrow) - 1)
                            Next
                        Else
                            For Max_rep = I To 0 Step -1
                                If Tot_remove_row_count = 0 Then Exit For
                                If json = 1 Then
                                    If PAraentIsIndex = UCase(Trim(msfgxml.TextMatrix(Max_rep, 1))) Then
                                        Tot_remove_row_count = Tot_remove_row_count - 1
                                        Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|"
                                        Str_max_checked_rownumber_lastrow = Replace(Str_max_checked_rownumber_lastrow, "|" & Max_rep & "|", "|")
                                        Str_max_checked_rownumber_lastrow = Mid(Str_max_checked_rownumber_lastrow, 1, Len(Str_max_checked_rownumber_lastrow) - 1)
                                    End If
                                Else
                                    If UCase(Trim(msfgxml.TextMatrix(lst_Row, 7))) = UCase(Trim(msfgxml.TextMatrix(Max_rep, 7))) Then
                                        Tot_remove_row_count = Tot_remove_row_count - 1
                                        Str_max_checked_rownumber_lastrow = Str_max_checked_rownumber_lastrow & "|"
                                        Str_max_checked_rownumber_lastrow = Replace(Str_max_checked_rownumber_lastrow, "|" & Max_rep & "|", "|")
                                        Str_max_checked_rownumber_lastrow = Mid(Str_max_checked_rownumber_lastrow, 1, Len(Str_max_checked_rownumber_lastrow) - 1)
                                    End If
                                End If

                                msfgxml.RemoveItem(Max_rep)
                                lst_Row_max = lst_Row_max - 1
                            Next
                        End If

                    Else
                        ' The message is written on the group's first row. Any existing non-dash
                        ' text in column Cols-3 is kept in front, followed by ", ". Column 26
                        ' supplies a custom message; if it is empty, a default message quoting the
                        ' limit is used.
                        Error_Text = ""
                        If Trim(Replace(msfgxml.TextMatrix(Current_checking_row_number, (msfgxml.Cols - 3)), "-", "")) <> "" Then
                            Error_Text = msfgxml.TextMatrix(Current_checking_row_number, (msfgxml.Cols - 3)) & ", "
                        End If
                        If Not (msfgxml.TextMatrix(Current_checking_row_number, 26) = "" Or msfgxml.TextMatrix(Current_checking_row_number, 26) = "-") Then
                            Error_Text = Error_Text & msfgxml.TextMatrix(Current_checking_row_number, 26)
                        Else
                            Error_Text = Error_Text & "This value can be repeated maximum " & Val(msfgxml.TextMatrix(lst_Row, 18)) & " times"
                        End If
                        msfgxml.TextMatrix(Current_checking_row_number, (msfgxml.Cols - 3)) = Error_Text
                        ' erroc is only ever set to True here and never reset, so the caller
                        ' decides its starting value.
                        erroc = True
                    End If
                End If

            End If
            ' The loop always advances by one, even after removals. Rows already in the tracking
            ' list are then skipped by the check above.
            lst_Row = lst_Row + 1
        Loop

        Exit Sub
ErrorHandler:
        error_desc = Err.Description & Space(10) & "Xml_MaxOcuurlimit_ErrChek"
        msglog(Err.Description & Space(10) & "Xml_MaxOcuurlimit_ErrChek", False, True)
    End Sub

    ''' <summary>
    ''' Delegates to CommonObj.generate_digest_fromdotnet. On error it logs the failure and returns
    ''' Nothing.
    ''' </summary>
    Public Function generate_digest(ByVal File_Path As String, ByVal Secret_Key As String, ByVal iterations As Integer) As String
        On Error GoTo ErrorHandler
        Return CommonObj.generate_digest_fromdotnet(File_Path, Secret_Key, iterations)
ErrorHandler:
        msglog(Err.Description & Space(10) & "generate_digest", False, True)
    End Function


    ''' <summary>
    ''' Copies the source file line by line into OutPutFile_Path. On the way it either fills a "-"
    ''' digest placeholder with DigetsVal or, when NegativeCondition is set, empties an existing
    ''' digest value. It returns True only if a line was changed; it returns False otherwise,
    ''' including after an error.
    ''' </summary>
    Private Function ReplaceDigest(ByVal source_File_Path As String, ByVal OutPutFile_Path As String, ByVal DigetsVal As String, Optional ByVal NegativeCondition As Boolean = False, Optional ByRef json As Byte = 0, Optional ByRef ereturn_upload_cw As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim Digetsfy As String = ""
        ' Opening the output for Output and closing it at once creates or empties the file, so the
        ' later Append starts from nothing.
        Dim source_File_Nt As Integer = FreeFile()
        FileOpen(source_File_Nt, OutPutFile_Path, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        FileClose(source_File_Nt)

        source_File_Nt = FreeFile()
        FileOpen(source_File_Nt, source_File_Path, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        Dim InputFileNum As Integer = source_File_Nt

        Dim WriteFileNum As Integer = FreeFile()
        FileOpen(WriteFileNum, OutPutFile_Path, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        Dim Buff As Integer = WriteFileNum
        Dim TextLine As String
        Dim LineNum As Integer
        Dim Digeterpls As Boolean = False
        Dim DigetSourceVal As String
        Dim AllTextReturns As String
        Do While Not EOF(source_File_Nt)
            TextLine = LineInput(source_File_Nt)
            If LineNum < 2 Then
                If json = 0 Then
                    If filemodule.ay_First_part >= 2018 Then
                        Digetsfy = "<Digest>"
                        If InStr(1, TextLine, "xmlns:ITRForm=", vbTextCompare) > 0 Then
                            Digetsfy = "<ITRForm:Digest>"
                        End If
                    Else
                        Digetsfy = "<ITRForm:Digest>"
                    End If
                Else
                    Digetsfy = """Digest"":"""
                End If

            End If
            ' Once one line has been changed, later lines are copied untouched, so only the first
            ' digest occurrence is affected.
            If Digeterpls = False Then
                If NegativeCondition = False Then
                    If json = 0 Then
                        ' The placeholder is a single "-" as the element content. For example,
                        ' "<Digest>-</Digest>" becomes "<Digest>abc=</Digest>".
                        If InStr(1, TextLine, Digetsfy & "-</", vbTextCompare) > 0 Then
                            Digeterpls = True
                            TextLine = Replace(TextLine, Digetsfy & "-</", Digetsfy & DigetsVal & "</")
                        End If

                    Else
                        If InStr(1, TextLine, Digetsfy & "-""", vbTextCompare) > 0 Then
                            Digeterpls = True
                            TextLine = Replace(TextLine, Digetsfy & "-""", Digetsfy & DigetsVal & """")
                        End If
                    End If
                Else
                    ' Takes the text after the marker up to the first "</" (or the first quote for
                    ' JSON) and removes it. For example, "<Digest>abc=</Digest>" becomes
                    ' "<Digest></Digest>".
                    DigetSourceVal = ""
                    AllTextReturns = ""
                    If InStr(1, TextLine, Digetsfy, vbTextCompare) > 0 Then
                        DigetSourceVal = Digetsfy
                    End If
                    If Trim(DigetSourceVal) <> "" Then
                        AllTextReturns = Mid(TextLine, InStr(1, TextLine, DigetSourceVal, vbTextCompare) + Len(DigetSourceVal))
                        If json = 0 Then
                            If InStr(1, AllTextReturns, "</") > 0 Then
                                AllTextReturns = Mid(AllTextReturns, 1, InStr(1, AllTextReturns, "</") - 1)
                                If InStr(1, TextLine, DigetSourceVal & AllTextReturns & "</", vbTextCompare) > 0 Then
                                    TextLine = Replace(TextLine, DigetSourceVal & AllTextReturns & "</", DigetSourceVal & "</", 1, , vbTextCompare)
                                    If DigetSourceVal = Digetsfy Then
                                        Digeterpls = True
                                    End If
                                End If
                            End If
                        Else
                            If InStr(1, AllTextReturns, """") > 0 Then
                                AllTextReturns = Mid(AllTextReturns, 1, InStr(1, AllTextReturns, """") - 1)
                                If InStr(1, TextLine, DigetSourceVal & AllTextReturns & """", vbTextCompare) > 0 Then
                                    TextLine = Replace(TextLine, DigetSourceVal & AllTextReturns & """", DigetSourceVal & """", 1, , vbTextCompare)
                                    If DigetSourceVal = Digetsfy Then
                                        Digeterpls = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
            LineNum = LineNum + 1
            ' LineInput drops line terminators. JSON lines are written with Print, which adds
            ' none, so JSON output is joined into one line. XML uses PrintLine except on the last
            ' line, so the output gains no trailing newline.
            If json = 1 Then
                Print(WriteFileNum, TextLine)
            Else
                If EOF(source_File_Nt) Then
                    Print(WriteFileNum, TextLine)
                Else
                    PrintLine(WriteFileNum, TextLine)
                End If

            End If

        Loop

        FileClose(source_File_Nt)
        ' Zeroing the handle copies stops the error handler from closing the files a second time.
        InputFileNum = 0
        FileClose(WriteFileNum)
        Buff = 0
        If Digeterpls = True Then
            Return True
        End If
        ' Without a replacement, the function falls through and returns the default False.
        Exit Function

ErrorHandler:
        msglog(Err.Description & Space(10) & "ReplaceDigest", False, True)
        ' Closes any handle still open. InputFileNum is assigned only after the source file opens,
        ' and Buff only after the output is opened for Append.
        If Buff <> 0 Then
            FileClose(Buff)
        End If
        If InputFileNum <> 0 Then
            FileClose(InputFileNum)
        End If

    End Function
    ''' <summary>
    ''' Logs the call, reads the whole file into bytes, and hashes them with the given key and
    ''' iteration count. On error it returns Nothing.
    ''' </summary>
    Public Function generate_digest2(ByVal File_Path As String, ByVal Secret_Key As String, ByVal iterations As Integer) As String
        On Error GoTo ErrorHandler
        SpecialErrorMsgLog("generate_digest2 proc called for file " & File_Path, "generate_digest2", "File_Path=" & File_Path, Nothing, True, False, False, False, -1)
        Dim contents_digest As Byte() = FileBytesRead(File_Path, 0)
        Return Base64_HMACSHA256(iterations, contents_digest, Secret_Key)
ErrorHandler:
        msglog(Err.Description & Space(10) & "generate_digest2", False, True)
    End Function

    ''' <summary>
    ''' HMAC-SHA256 keyed with the UTF-8 bytes of the secret. The content is hashed once, then the
    ''' 32-byte result is rehashed iteration more times with the same key. For example, iteration 2
    ''' gives three HMAC computations, and zero or a negative value gives one. The result is the
    ''' 44-character Base64 form of the 32 bytes, returned as Object because the function has no As
    ''' clause.
    ''' </summary>
    Public Function Base64_HMACSHA256(ByVal iteration As Integer, ByRef TextToHash As Byte(), ByVal sSharedSecretKey As String)
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim sha As New HMACSHA256
        sha.Key = Encoding.UTF8.GetBytes(sSharedSecretKey)

        'Computed hash is a byte array that needs to be converted to Base64.
        Dim b As Byte()
        ' The first HMAC covers the full input bytes. Every later round hashes only the previous
        ' 32-byte digest.
        b = sha.ComputeHash(TextToHash)

        For i = 1 To iteration
            b = sha.ComputeHash(b)

        Next i

        Base64_HMACSHA256 = System.Convert.ToBase64String(b)

        sha = Nothing
        Exit Function
ErrorHandler:
        ' On error the failure is logged and the function returns Nothing instead of a Base64
        ' string.
        msglog(Err.Description & Space(10) & "Base64_HMACSHA256", False, True)
    End Function

#End Region

End Module
