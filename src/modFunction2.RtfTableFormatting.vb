' Chooses a table template from a grid of template rows and fills its marker text from one row of
' a report grid, building up string fragments passed by reference. DecideWhichTable finds the
' first template whose column count covers the report's column count and sets the table heading,
' the body template and the column count. format_table_str replaces each marker in a template with
' the text from column 5 or column 6 of a format row, depending on report values. ClearRemLbl and
' Sort_Str are string helpers. Each routine logs errors through modFunction.msglog instead of
' raising them.
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2


    ''' <summary>
    ''' Scans template rows from KtsRw - 1 and stops at the first row that qualifies. On a match,
    ''' tblstr is first flushed into PrintStr and then rebuilt. input_fil_str becomes the next row's
    ''' template and NumOfCols takes the template's column count. If no row qualifies, every ByRef
    ''' argument keeps its value.
    ''' </summary>
    Private Sub DecideWhichTable(ByRef msfg_kts As AxwingridCAERPV1.Axwingrid, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef cur_rw As Integer, ByRef TotalColStr As String, ByRef KtsRw As Integer, ByRef PrintStr As String, ByRef tblstr As String, ByRef input_fil_str As String, ByRef NumOfCols As Integer, ByRef Child_Window As Boolean, ByRef SpecialChar As String)
        On Error GoTo PROC_ERR
        Dim SchTable As Boolean
        Dim ColNo As Integer
        Dim i As Integer
        Dim SchNo As Integer
        For i = KtsRw - 1 To msfg_kts.Rows - 1
            If msfg_kts.TextMatrix(i, 1) <> "" Then
                ' A template row counts only when its column 1 text ends with SpecialChar; Val
                ' then reads that text's leading number as the template's column count.
                If Mid(msfg_kts.TextMatrix(i, 1), Len(msfg_kts.TextMatrix(i, 1)), 1) = SpecialChar Then
                    SchTable = False
                    SchNo = 0
                    ' Templates narrower than the report's column count are skipped. For example,
                    ' with TotalColStr "3", templates counting 3 or more columns qualify.
                    If Val(TotalColStr) <= Val(msfg_kts.TextMatrix(i, 1)) Then
                        ' A report row marked "F" accepts only templates whose column 1 contains
                        ' "F", and reads its schedule label from column 10 instead of column 9.
                        If MSFG_report.TextMatrix(cur_rw, 1) = "F" Then
                            If VB.InStr(1, msfg_kts.TextMatrix(i, 1), "F") > 0 Then SchTable = True
                            ColNo = 10
                        Else
                            SchTable = True
                            ColNo = 9
                        End If
                        If SchTable = True Then
                            If VB.InStr(1, msfg_kts.TextMatrix(i, 0), SpecialChar) > 0 Then
                                PrintStr = PrintStr + tblstr
                                tblstr = ""
                                ' The heading comes from the row above the matched template, so
                                ' the match is expected to lie below at least one row.
                                tblstr = tblstr + msfg_kts.TextMatrix(i - 1, 0)
                                input_fil_str = msfg_kts.TextMatrix(i, 0)
                                ' The case-insensitive check accepts any "SCHEDULE" prefix, but
                                ' Replace removes only the exact "Schedule" spelling before
                                ' CShort. The report cell is cleared once its number is used, so
                                ' it is not inserted again.
                                If UCase(Mid(Trim(MSFG_report.TextMatrix(cur_rw, ColNo)), 1, 8)) = "SCHEDULE" Then
                                    SchNo = CShort(Trim(VB.Replace(MSFG_report.TextMatrix(cur_rw, ColNo), "Schedule", "")))
                                    tblstr = tblstr + VB.Replace(input_fil_str, SpecialChar + msfg_kts.TextMatrix(i, 1), CStr(SchNo))
                                    MSFG_report.TextMatrix(cur_rw, ColNo) = ""
                                Else
                                    ' Without a schedule label, both the SpecialChar marker and
                                    ' any "Sch." text are removed from the heading.
                                    input_fil_str = VB.Replace(input_fil_str, SpecialChar + msfg_kts.TextMatrix(i, 1), "")
                                    input_fil_str = VB.Replace(input_fil_str, "Sch.", "")
                                    tblstr = tblstr + input_fil_str
                                End If
                                ' The body template is the row after the match, with "~n~" labels
                                ' above the report's column count removed.
                                input_fil_str = msfg_kts.TextMatrix(i + 1, 0)
                                input_fil_str = ClearRemLbl(input_fil_str, TotalColStr, CInt(Val(msfg_kts.TextMatrix(i, 1))))
                                NumOfCols = CInt(Val(msfg_kts.TextMatrix(i, 1)))
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
        Next i
        Exit Sub
PROC_ERR:
        modFunction.msglog(Err.Description & "DecideWhichTable", False, True)
    End Sub


    Private Function format_table_str(ByRef msfg_format As AxwingridCAERPV1.Axwingrid, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef input_fil_str As String, ByRef rw As Integer, ByRef TotalCols As Integer) As String
        On Error GoTo PROC_ERR
        Dim RcdExists, RowIndex As Integer
        Dim fld_str As String
        Dim ls As String
        Dim pos As Integer
        Dim intXX, intYY, j, k As Integer
        Dim tmpstr, tmp_str2 As String
        Dim Schstr As String
        Dim Chk_Str As String = ""
        For RowIndex = 0 To msfg_format.Rows - 1
            tmpstr = Chk_Str
            Chk_Str = msfg_format.TextMatrix(RowIndex, 0)

            ' When the marker text in column 0 changes, every leftover copy of the previous marker
            ' takes the previous row's column 6 text.
            If Chk_Str <> tmpstr And RowIndex <> 0 Then
                input_fil_str = VB.Replace(input_fil_str, tmpstr, msfg_format.TextMatrix(RowIndex - 1, 6))
            End If

            If msfg_format.TextMatrix(RowIndex, 8) = "Y" Then
                fld_str = MSFG_report.TextMatrix(rw, msfg_format.TextMatrix(RowIndex, msfg_format.Cols - 1)) & ","
                ' Because a comma is always appended, fld_str is never empty. Lists other than
                ' "0," and "S," have their "0," entries dropped, are sorted in descending order
                ' and get "0," put back at the front.
                If fld_str <> "" And fld_str <> "0," And fld_str <> "S," Then
                    Schstr = VB.Replace(fld_str, "0,", "") ' Sch. text inclusion Change
                    Schstr = Sort_Str(Schstr)
                    fld_str = "0," & Schstr
                    Schstr = ""
                End If
                ' fld_str from Gridreport grid is the real value to be checked
                pos = VB.InStr(1, fld_str, msfg_format.TextMatrix(RowIndex, 2))
                Do While pos > 0
                    RcdExists = Len(input_fil_str)
                    ' Cuts out the comma-delimited entry that contains the match, and Val reads
                    ' that entry's leading number.
                    Schstr = VB.Mid(fld_str, InStrRev(fld_str, ",", pos) + 1, (InStr(pos, fld_str, ",") - (InStrRev(fld_str, ",", pos))) - 1)
                    intXX = CInt(VB.Val(Schstr))
                    intYY = 0
                    j = 0
                    If intXX <> 1 Then
                        ' Finds the (intXX + TotalCols + 2)th copy of the marker in the template.
                        For j = 1 To intXX + TotalCols + 2
                            intYY = VB.InStr(intYY + 1, input_fil_str, Chk_Str)
                        Next
                        ' Replace with a start position returns only the tail from intYY, so the
                        ' unchanged prefix is glued back on. For example, with "ab~X~cd~X~", intYY
                        ' 8 and replacement "Y", the tail is "Y", k is 3, and the result is
                        ' "ab~X~cd" + "Y".
                        tmp_str2 = VB.Replace(input_fil_str, Chk_Str, msfg_format.TextMatrix(RowIndex, 5), intYY, 1)
                        k = Len(tmp_str2) + Len(Chk_Str) - Len(msfg_format.TextMatrix(RowIndex, 5))
                        input_fil_str = Mid(input_fil_str, 1, RcdExists - k) + tmp_str2
                    End If
                    ' Removing the handled entry lets the loop move on to the next match.
                    fld_str = VB.Replace(fld_str, Schstr, "", , 1)
                    pos = VB.InStr(1, fld_str, msfg_format.TextMatrix(RowIndex, 2))
                Loop
                ' On the last format row, any markers still unfilled take the column 6 text.
                If pos = 0 And RowIndex = msfg_format.Rows - 1 Then input_fil_str = VB.Replace(input_fil_str, Chk_Str, msfg_format.TextMatrix(RowIndex, 6))
            Else
                ls = msfg_format.TextMatrix(RowIndex, 2) & ","
                Do While ls <> ""
                    ' Each comma-separated value in column 2 found in the report cell fills the
                    ' next copy of the marker in order.
                    If VB.InStr(1, MSFG_report.TextMatrix(rw, msfg_format.TextMatrix(RowIndex, msfg_format.Cols - 1)), VB.Mid(ls, 1, VB.InStr(1, ls, ",") - 1)) > 0 Then
                        input_fil_str = VB.Replace(input_fil_str, Chk_Str, msfg_format.TextMatrix(RowIndex, 5), , 1)
                    End If
                    ls = VB.Mid(ls, VB.InStr(1, ls, ",") + 1)
                Loop
                If ls = "" And RowIndex = msfg_format.Rows - 1 Then input_fil_str = VB.Replace(input_fil_str, Chk_Str, msfg_format.TextMatrix(RowIndex, 6))
            End If
        Next
        Return input_fil_str
PROC_ERR:
        modFunction.msglog(Err.Description & Space(10) & "format_table_str", False, True)
    End Function


    ''' <summary>
    ''' Deletes the "~n~" labels for n from totalcolumns + 1 to NumOfCols. For example, "3" and 5
    ''' remove "~4~" and "~5~".
    ''' </summary>
    Private Function ClearRemLbl(ByRef input_fil_str As String, ByRef totalcolumns As String, ByRef NumOfCols As Integer) As String
        On Error GoTo PROC_Err
        Dim i As Integer
        If Val(totalcolumns) < NumOfCols Then
            For i = VB.Val(totalcolumns) + 1 To NumOfCols
                input_fil_str = VB.Replace(input_fil_str, "~" & i & "~", "")
            Next i
        End If
        Return input_fil_str
PROC_Err:
        modFunction.msglog(Err.Description & "ClearRemLbl", False, True)
    End Function


    ''' <summary>
    ''' Orders comma-terminated entries by their leading number, highest first, by taking the
    ''' largest entry in each pass. For example, "2a,5b,3c," becomes "5b,3c,2a,".
    ''' </summary>
    Private Function Sort_Str(ByRef str1 As String) As String
        Sort_Str = ""
        On Error GoTo PROC_ERR
        Dim ch As String
        Dim str2 As String
        Dim str As String
        Dim str3 As String
        Dim str4 As String
        str = ""
        str3 = ""
        str4 = str1
        Do While InStr(1, str1, ",") > 0
            ch = Mid(str1, 1, InStr(1, str1, ",") - 1)
            str2 = ""
            Do While Len(ch) > 0
                If IsNumeric(Mid(ch, 1, 1)) Then
                    str2 = str2 & Mid(ch, 1, 1)
                    ch = Mid(ch, 2)
                Else
                    Exit Do
                End If
            Loop
            'sorting
            If Val(str2) > Val(str) Then
                str = str2
                str3 = str & ch & ","
            End If
            str2 = str2 & ch & ","
            'end sorting
            str1 = VB.Replace(str1, str2, "")
            ' At the end of a pass, the largest entry is appended and removed from the saved list,
            ' which starts the next pass.
            If Not InStr(1, str1, ",") > 0 Then
                Sort_Str = Sort_Str & str3
                str1 = VB.Replace(str4, str3, "")
                str4 = str1
                str = 0
                str3 = ""
            End If
        Loop
        Exit Function
PROC_ERR:
        modFunction.msglog(Err.Description & Space(10) & "Sort_Str", False, True)
    End Function
End Module
