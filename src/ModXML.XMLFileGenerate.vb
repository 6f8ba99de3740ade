' Fills a grid of XML or JSON template lines with values from a form grid, checks each value, and
' then either saves the file or shows the rows that carry errors. XMLFileGenerate walks msfgxml
' row by row. Tokens between two "~" marks in column 7 are looked up in MSFGforms. Group rows go
' to CreteFlexibleGroups or XMLCreateMultipleSource, and single-line elements take their value
' from column 8. Each value passes through XMLConFormula, XMLReplace and XMLValidateData, and any
' error text lands in the third-from-last column. After the pass, rows are removed by the
' minimum-occurrence routines, occurrence limits are checked, and the error column decides between
' the final XMLSave and the error view.
Option Strict Off
Option Explicit On

Imports AxwingridCAERPV1
Imports Scripting

Partial Module ModXML

    ''' <summary>
    ''' Returns Nothing on every path; the work shows up in msfgxml, the forms and the saved file.
    ''' sFile is ByRef and comes back as the full path under curdir1\docs. The incoming
    ''' IslabelSorted value is overwritten, so the caller's value is ignored. Lbl_SearchStartRow is
    ''' moved forward as form rows are matched. When json is 1, JSON text in column 24 is built
    ''' alongside the XML text in column 7.
    ''' </summary>
    Function XMLFileGenerate(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef sFile As String, ByRef Prg As ProgressBar, Optional ByRef form1flag As Byte = 1, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef IslabelSorted As Byte = 0, Optional ByRef Lbl_SearchStartRow As Integer = 0, Optional ByRef ErrorAlreadyExist As Boolean = False, Optional ByRef json As Byte = 0)
        ' Any runtime error jumps to Err1, which logs the message under this function's name and
        ' leaves the grid as far as it got.
        On Error GoTo Err1
        Dim r As Integer
        Dim k As Integer
        Dim Rw As Integer, l_Source As String
        Dim previous_Rcount As Integer
        Dim grouprow As Integer
        Dim strOccurName As String
        Dim Dirty As Boolean
        Dim newline As String
        Dim l_QUES As String
        Dim IsArraydone As Boolean
        Dim Xml_data As String
        Dim Formula_Expr As String
        Dim strValue As String
        Dim l_str As String
        Dim Errmsg As String
        Dim oVar As Scripting.FileSystemObject
        Dim FlexyExt As String
        Dim searchValue As String
        Dim XmlVariableName As String
        Dim CreateGroup As Boolean
        Dim PreviousRowCount As Integer
        Dim lspace As Integer
        Dim xmlvartype As String
        Dim json_datatype As String
        Dim Replace_string As String
        Dim json_var_name As String
        Dim json_line As String
        Dim json_open_close_brak As String
        Dim str_json_replace As String
        Dim json_str As String
        Dim str_Escape As String
        Dim Ispnb_Group As Boolean
        Dim ismulitple_Group_Tag As Boolean
        Dim MaxRow As Integer
        Dim curr_rule_val As String
        Dim Showera As Integer
        Dim Chk_last_Tag As String
        Dim Max_Limit As Integer
        Dim Is_Min_Limit As Boolean
        Dim COl_Val As String
        Dim Mixed_Tag As String
        XMLFileGenerate = Nothing
        l_QUES = vbNullString
        newline = vbNullString
        ' oVar is used only to delete the temp1 file below.
        oVar = New Scripting.FileSystemObject
        json_str = vbNullString
        json_open_close_brak = vbNullString
        str_json_replace = vbNullString
        str_Escape = vbNullString
        json_var_name = vbNullString
        strOccurName = vbNullString
        xml_err_view = 0
        ' Specialxmlflag 4 keeps whatever FrmXML.Tag already holds; every other mode writes the
        ' current form name there, and the dictionary test below reads it.
        If Specialxmlflag <> 4 Then frmmain.FrmXML.Tag = frmforms_form_name

        ' dic_csvatchmt is cleared on every run. It is rebuilt as an empty dictionary only for
        ' JSON output when ay_First_part is at least 2023, GST_Software is 0, and the tag, with
        ' "FORM" removed in any case and trimmed, is exactly 10B. A tag of "Form10B" becomes
        ' ",10B," and is found in the list; "Form10BB" gives ",10BB," and is not.
        dic_csvatchmt = Nothing
        If ay_First_part >= 2023 Then
            If GST_Software = 0 Then
                If json = 1 Then
                    If InStr(1, ",10B,", "," & Trim(Replace(frmmain.FrmXML.Tag, "FORM", "", , , vbTextCompare)) & ",", vbTextCompare) > 0 Then
                        dic_csvatchmt = New Dictionary(Of String, filemodule.csv_attachment_info)
                    End If
                End If
            End If
        End If

        ' COl_Val is the attribute text inserted into the opening tag of empty elements that must
        ' still be written.
        COl_Val = Get_Nillablestr()
        Dirty = False

        frmmain.lblPages.Visible = False
        ' The inner progress bar gets one step per 22 template rows, plus one; 100 rows gives
        ' Int(100 / 22) + 1 = 5.
        PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        frmReport.pbar_frm1(1).Maximum = Int(PreviousRowCount / 22) + 1
        frmReport.pbar_frm1(1).Value = 0

        If json = 1 Then
            FlexyExt = ".json"
        Else
            FlexyExt = ".xml"
        End If

        If oVar.FileExists(CurUserAPPpath & "\" & "temp1" & FlexyExt) Then
            oVar.DeleteFile(CurUserAPPpath & "\" & "temp1" & FlexyExt)
        End If
        XMLSave(msfgxml, False, False, True, True, False, Specialxmlflag, False, json, False)


        ' Label sorting is on in every mode except Specialxmlflag 1, whatever the caller passed.
        IslabelSorted = 1
        If Specialxmlflag = 1 Then IslabelSorted = 0
        ' Form rows from row 1 down are sorted numerically on column 5. The search start is set to
        ' the first row whose column 5 value is 1. If no row has 1, the caller's
        ' Lbl_SearchStartRow is kept.
        If IslabelSorted = 1 Then
            MSFGforms.Row = 1
            MSFGforms.RowSel = MSFGforms.Rows - 1
            MSFGforms.Col = 5
            MSFGforms.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
            For Rw = 0 To MSFGforms.Rows - 1
                If Val(MSFGforms.TextMatrix(Rw, 5)) = "1" Then
                    Lbl_SearchStartRow = Rw
                    Exit For
                End If
            Next Rw
        End If

        Dim RowCntShowAll As Integer
        ' The row count is read again after the save. RowCntShowAll is the loop bound and is
        ' refreshed after every group call, because those calls can change the grid.
        PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        RowCntShowAll = PreviousRowCount

        Cursor.Current = Cursors.WaitCursor
        previous_Rcount = 1
        ' previous_Rcount is the cursor into msfgxml. Group handling moves it back to a header row
        ' and then forward past the group, so it is not a plain counter, and the Do While re-tests
        ' the current bound on each pass.
        Do While previous_Rcount <= RowCntShowAll
            CreateGroup = False
            ' Column 0 values {**} and {*1} are blanked before the row is read. Rows marked $DEL$
            ' in the same column are handled after the loop.
            Chk_last_Tag = msfgxml.TextMatrix(previous_Rcount, 0)
            If Chk_last_Tag = "{**}" Or Chk_last_Tag = "{*1}" Then
                msfgxml.TextMatrix(previous_Rcount, 0) = ""

            End If

            ' Column 7 holds the indented XML line and column 24 its JSON counterpart; both are
            ' rewritten for each processed row.
            xmlvartype = msfgxml.TextMatrix(previous_Rcount, 7)
            If json = 1 Then
                json_var_name = Trim(msfgxml.TextMatrix(previous_Rcount, 24))
            End If

            ' lspace is the number of characters before the first "<", which is the line's
            ' indentation. For "    <A>" it is 4. The line is trimmed next, so Space(lspace) is
            ' put back in front whenever the line is written.
            lspace = (InStr(1, xmlvartype, "<") - 1)
            xmlvartype = Trim(xmlvartype)
            Replace_string = vbNullString
            ' Rows with a ~ token take the value path. Rows without a token, and not marked S in
            ' column 4, take the fixed-value or group-start path in the ElseIf.
            If InStr(1, xmlvartype, "~") Then

                ' Replace_string runs from the first "~" to the next one, both included, so
                ' "<Name>~R12~</Name>" gives "~R12~".
                Replace_string = Mid(xmlvartype, InStr(1, xmlvartype, "~"))
                Replace_string = Mid(Replace_string, 1, InStr(InStr(1, Replace_string, "~") + 1, Replace_string, "~"))
                ismulitple_Group_Tag = False
                Ispnb_Group = False

                ' A token that contains R but not RE marks a repeating group. Unless column 4
                ' contains S, the whole group is built by CreteFlexibleGroups instead of filling
                ' this row alone.
                If InStr(1, Replace_string, "R") Then
                    If Not InStr(1, Replace_string, "RE") > 0 Then
                        Mixed_Tag = msfgxml.TextMatrix(previous_Rcount, 4)
                        If Not InStr(1, Mixed_Tag, "S") > 0 Then
                            Is_Min_Limit = False

                            ' With /ER/ in column 4 and Specialxmlflag 0, 3 or 4, the cursor is
                            ' not moved back, and the current row is taken as the group row.
                            If InStr(1, Mixed_Tag, "/ER/", vbTextCompare) > 0 Then
                                If Specialxmlflag = 3 Or Specialxmlflag = 4 Or Specialxmlflag = 0 Then
                                    Is_Min_Limit = True
                                End If
                            End If
                            If Is_Min_Limit = False Then
                                strValue = msfgxml.TextMatrix(previous_Rcount, 1)
                                ' strOccurName is the header path taken from column 1. It is one
                                ' level up by default, or as many levels as the single digit after
                                ' the first Z in column 4. For "A\B\C\D", no Z gives "A\B\C" and
                                ' Z2 gives "A\B". A digit above 4 matches no case, so the earlier
                                ' strOccurName is kept.
                                If Not InStr(1, Mixed_Tag, "Z") > 0 Then
                                    strOccurName = Mid(strValue, 1, InStrRev(strValue, "\") - 1)
                                Else
                                    Max_Limit = Val(Mid(Mixed_Tag, InStr(1, Mixed_Tag, "Z") + 1, 1))
                                    Select Case Max_Limit
                                        Case Is <= 1
                                            strOccurName = Mid(strValue, 1, InStrRev(strValue, "\") - 1)
                                        Case 2
                                            strOccurName = Mid(strValue, 1, InStrRev(strValue, "\", InStrRev(strValue, "\") - 1) - 1)
                                        Case 3
                                            strOccurName = Mid(strValue, 1, InStrRev(strValue, "\", InStrRev(strValue, "\", InStrRev(strValue, "\") - 1) - 1) - 1)
                                        Case 4
                                            strOccurName = Mid(strValue, 1, InStrRev(strValue, "\", InStrRev(strValue, "\", InStrRev(strValue, "\", InStrRev(strValue, "\") - 1) - 1) - 1) - 1)
                                    End Select
                                End If



                                ' The cursor walks back until column 1 equals that path, so such a
                                ' header row must exist above the current row.
                                Do Until strOccurName = msfgxml.TextMatrix(previous_Rcount, 1)
                                    previous_Rcount = previous_Rcount - 1
                                Loop
                            End If


                            grouprow = previous_Rcount
                            l_str = vbNullString
                            ' CreteFlexibleGroups receives grouprow together with both grids.
                            ' Dirty is set when it returns True. Afterwards the cursor becomes the
                            ' value left in grouprow plus the header row index.
                            If CreteFlexibleGroups(grouprow, Replace_string, msfgxml, MSFGforms, Lbl_SearchStartRow, IslabelSorted, "^", form1flag, True, Specialxmlflag, COl_Val, json, 0, l_str) = True Then Dirty = True

                            If exit_required(l_str, "CreteFlexibleGroups", Prg) Then Exit Function
                            previous_Rcount = grouprow + previous_Rcount
                            Ispnb_Group = True
                            PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                            RowCntShowAll = PreviousRowCount
                        Else
                            ' Rows marked S in column 4 skip both the group call and the form
                            ' lookup below.
                            Ispnb_Group = True
                        End If
                    End If
                End If


                ' Plain tokens are looked up in column 1 of MSFGforms. Without label sorting the
                ' search starts at row 0 every time; with it, the search resumes after the last
                ' matched form row.
                If Ispnb_Group = False Then
                    If IslabelSorted = 0 Then
                        Lbl_SearchStartRow = 0
                    End If
                    For r = Lbl_SearchStartRow To MSFGforms.Rows - 1
                        l_QUES = ""
                        IsArraydone = False

                        ' With form1flag 0, any row containing the token matches. Otherwise the
                        ' row also needs a column 6 number of 7 or less, unless the token contains
                        ' RE.
                        If form1flag = 0 Then
                            If InStr(1, MSFGforms.TextMatrix(r, 1), Replace_string) <> 0 Then
                                IsArraydone = True

                            End If

                        ElseIf InStr(1, MSFGforms.TextMatrix(r, 1), Replace_string) <> 0 And (Val(MSFGforms.TextMatrix(r, 6)) <= 7 Or InStr(1, Replace_string, "RE") > 0) Then
                            IsArraydone = True


                        End If
                        If IsArraydone = True Then

                            ' The value comes from column 6 when form1flag is 0. For RE tokens,
                            ' column 6 holds the index of the column to read, so a row with 9
                            ' there reads column 9. In all other cases column 7 is read.
                            If form1flag = 0 Then
                                l_QUES = Trim(MSFGforms.TextMatrix(r, 6))
                            Else
                                If InStr(1, Replace_string, "RE") > 0 Then
                                    l_QUES = Trim(MSFGforms.TextMatrix(r, Val(MSFGforms.TextMatrix(r, 6))))
                                Else
                                    l_QUES = Trim(MSFGforms.TextMatrix(r, 7))
                                End If

                            End If
                            l_str = vbNullString
                            Formula_Expr = msfgxml.TextMatrix(previous_Rcount, 10)
                            ' XMLConFormula applies the formula text from column 10 of the
                            ' template row to the value.
                            l_QUES = XMLConFormula(msfgxml, l_QUES, Formula_Expr, l_str)
                            If exit_required(l_str, "XMLConFormula", Prg) Then Exit Function
                            ' In modes 3 and 4, an empty value still gives an element when column
                            ' 35 is TRUE and column 4 contains /EM/. CreateGroup then adds COl_Val
                            ' to the opening tag and forces the tag-rebuild path instead of token
                            ' replacement.
                            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                                If Trim(l_QUES) = "" Then
                                    If Trim(UCase(msfgxml.TextMatrix(previous_Rcount, 35))) = "TRUE" Then
                                        If InStr(1, msfgxml.TextMatrix(previous_Rcount, 4), "/EM/", vbTextCompare) > 0 Then
                                            CreateGroup = True
                                        End If
                                    End If

                                End If
                            End If
                            l_str = vbNullString
                            XMLReplace(msfgxml, l_QUES, previous_Rcount, r, Specialxmlflag, CreateGroup, json, l_str, Formula_Expr)
                            If exit_required(l_str, "XMLReplace", Prg) Then Exit Function
                            l_str = vbNullString
                            ' XMLValidateData returns the row's error text. Its last character is
                            ' dropped before it is stored in the third-from-last column, while the
                            ' value itself goes to the second-from-last column.
                            l_Source = XMLValidateData(msfgxml, previous_Rcount, l_QUES, Specialxmlflag, CreateGroup, json, l_str)
                            If exit_required(l_str, "XMLValidateData", Prg) Then Exit Function
                            newline = Trim(msfgxml.TextMatrix(previous_Rcount, 7))
                            ' searchValue is the opening tag up to the first ">", and Xml_data is
                            ' the text from the first "</". For "<Amt>~R3~</Amt>" they are "<Amt>"
                            ' and "</Amt>".
                            searchValue = Mid(newline, 1, InStr(1, newline, ">"))
                            Xml_data = Mid(newline, InStr(1, newline, "</"))
                            If json = 1 Then
                                json_datatype = msfgxml.TextMatrix(previous_Rcount, 12)
                                json_line = Trim(msfgxml.TextMatrix(previous_Rcount, 24))

                                ' For INTEGER, NUMBER and BOOLEAN the JSON line is split at the
                                ' first colon, since the value is unquoted. For other types the
                                ' prefix runs through the quote after the colon and the suffix
                                ' starts at the last quote, so "n":"~R1~", splits into "n":" and
                                ' ",.
                                If UCase(json_datatype) = "INTEGER" OrElse UCase(json_datatype) = "NUMBER" OrElse UCase(json_datatype) = "BOOLEAN" Then
                                    json_open_close_brak = Mid(json_line, 1, InStr(1, json_line, ":"))
                                    json_str = Mid(json_line, InStr(1, json_line, ":") + 1)
                                Else
                                    json_open_close_brak = Mid(json_line, 1, InStr(1, json_line, ":" & Chr(34)) + 1)
                                    json_str = Mid(json_line, InStrRev(json_line, Chr(34)))
                                End If

                            End If
                            XmlVariableName = msfgxml.TextMatrix(previous_Rcount, 6)
                            ' Column 6 text that is not blank or "-" is inserted before the ">" of
                            ' the opening tag, so "<Amt>" with x="1" becomes "<Amt x="1">".
                            If Not Trim(XmlVariableName) = "" And Not Trim(XmlVariableName) = "-" Then
                                searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & Trim(XmlVariableName) & Mid(searchValue, Len(searchValue))
                            End If


                            If CreateGroup = True Then
                                searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & COl_Val & Mid(searchValue, Len(searchValue))

                            End If


                            msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 2) = l_QUES
                            If Not l_Source = "" Then
                                l_Source = Mid(l_Source, 1, Len(l_Source) - 1)
                                msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 3) = l_Source
                                Dirty = True
                            End If

                            If json = 1 Then
                                ' JSON escaping doubles backslashes before escaping quotes. In the
                                ' other order, the backslash added before each quote would be
                                ' doubled too. The value a"b\ becomes a\"b\\.
                                str_Escape = Replace(Replace(l_QUES, "\", "\\", 1), Chr(34), "\" & Chr(34), 1)
                            End If
                            ' "&" is escaped first. Done later, it would turn the "&" of "&gt;"
                            ' and "&lt;" into "&amp;". "a<b&c" gives "a&lt;b&amp;c".
                            l_QUES = Replace(l_QUES, "&", "&amp;")
                            l_QUES = Replace(l_QUES, ">", "&gt;")
                            l_QUES = Replace(l_QUES, "<", "&lt;")

                            ' The token itself is replaced in the trimmed line unless CreateGroup
                            ' is set. In that case the line is rebuilt from the opening tag, the
                            ' escaped value and the closing text, and the JSON line is rebuilt the
                            ' same way from its prefix and suffix.
                            If Not Replace_string = "" And Not CreateGroup Then

                                newline = Replace(xmlvartype, Replace_string, l_QUES)

                                If json = 1 Then str_json_replace = Replace(json_var_name, Replace_string, str_Escape)

                            Else
                                newline = Trim(searchValue & l_QUES & Xml_data)

                                If json = 1 Then
                                    str_json_replace = Trim(json_open_close_brak & str_Escape & json_str)
                                End If

                            End If

                            Ispnb_Group = True
                            ' The next lookup starts after this form row; when labels are not
                            ' sorted, that start is reset to 0 again.
                            Lbl_SearchStartRow = r + 1
                            Exit For

                        Else

                            ' A form row holding the token with a column 6 number above 7 means
                            ' several sources feed this element. The cursor moves back to the path
                            ' one level up, and XMLCreateMultipleSource works from there. The
                            ' cursor then skips forward and the bound is re-read, as in the group
                            ' case.
                            If form1flag = 1 Then
                                If InStr(1, MSFGforms.TextMatrix(r, 1), Replace_string) > 0 And Val(MSFGforms.TextMatrix(r, 6)) > 7 Then

                                    If InStr(1, msfgxml.TextMatrix(previous_Rcount, 4), "S") <= 0 Then
                                        strValue = msfgxml.TextMatrix(previous_Rcount, 1)
                                        strOccurName = Mid(strValue, 1, InStrRev(strValue, "\") - 1)

                                        Do Until strOccurName = msfgxml.TextMatrix(previous_Rcount, 1)
                                            previous_Rcount = previous_Rcount - 1
                                        Loop

                                        grouprow = previous_Rcount
                                        l_str = vbNullString
                                        If XMLCreateMultipleSource(grouprow, Replace_string, msfgxml, MSFGforms, form1flag, Lbl_SearchStartRow, IslabelSorted, json, l_str) = True Then Dirty = True
                                        If exit_required(l_str, "XMLCreateMultipleSource", Prg) Then Exit Function
                                        previous_Rcount = grouprow + previous_Rcount
                                        Ispnb_Group = True
                                        PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                                        RowCntShowAll = PreviousRowCount
                                        ismulitple_Group_Tag = True
                                        Exit For
                                    End If
                                End If
                            End If


                        End If


                    Next r

                    ' A match writes the rebuilt line back with its indentation. After a
                    ' multiple-source call nothing is written here.
                    If Ispnb_Group = True And ismulitple_Group_Tag = False Then
                        msfgxml.TextMatrix(previous_Rcount, 7) = Space(lspace) & newline
                        If json = 1 Then
                            msfgxml.TextMatrix(previous_Rcount, 24) = Space(lspace) & str_json_replace
                        End If
                        Ispnb_Group = False
                    Else
                        ' When no form row matched, the token is still replaced and validated,
                        ' using an empty value.
                        If ismulitple_Group_Tag = False And InStr(1, msfgxml.TextMatrix(previous_Rcount, 4), "S") <= 0 Then
                            l_QUES = ""
                            l_str = vbNullString
                            ' Form row 0 and an empty formula are passed, because no form row
                            ' supplied the value.
                            XMLReplace(msfgxml, l_QUES, previous_Rcount, 0, Specialxmlflag, False, json, l_str, "")
                            If exit_required(l_str, "XMLReplace", Prg) Then Exit Function
                            l_str = vbNullString
                            l_Source = XMLValidateData(msfgxml, previous_Rcount, l_QUES, Specialxmlflag, False, json, l_str)
                            If exit_required(l_str, "XMLValidateData", Prg) Then Exit Function

                            msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 2) = l_QUES
                            If Not l_Source = "" Then
                                l_Source = Mid(l_Source, 1, Len(l_Source) - 1)
                                msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 3) = l_Source
                                Dirty = True
                            End If

                            If json = 1 Then
                                str_Escape = Replace(Replace(l_QUES, "\", "\\", 1), Chr(34), "\" & Chr(34), 1)
                            End If

                            l_QUES = Replace(l_QUES, "&", "&amp;")
                            l_QUES = Replace(l_QUES, ">", "&gt;")
                            l_QUES = Replace(l_QUES, "<", "&lt;")
                            ' The token is replaced by the escaped value, and both lines are
                            ' written back with their indentation.
                            newline = Replace(xmlvartype, Replace_string, l_QUES)
                            If json = 1 Then
                                str_json_replace = Replace(json_var_name, Replace_string, str_Escape)
                                msfgxml.TextMatrix(previous_Rcount, 24) = Space(lspace) & str_json_replace
                            End If
                            msfgxml.TextMatrix(previous_Rcount, 7) = Space(lspace) & newline


                        End If
                    End If
                Else
                    ' Reaching here means the row was handled as a group or skipped for S; the
                    ' flag is reset for the next row.
                    Ispnb_Group = False
                End If
            ElseIf Not InStr(1, msfgxml.TextMatrix(previous_Rcount, 4), "S") > 0 Then

                ' Without a token, strOccurName is the tag name between the first "<" and ">", so
                ' "<PAN>ABC</PAN>" gives "PAN". When both the opening and the closing tag are on
                ' the line, it is a leaf element filled from column 8.
                strOccurName = Mid(xmlvartype, 2, InStr(1, xmlvartype, ">") - 2)
                If InStr(1, xmlvartype, "<" & strOccurName & ">") > 0 And InStr(1, xmlvartype, "</" & strOccurName & ">") > 0 Then
                    l_QUES = ""
                    curr_rule_val = msfgxml.TextMatrix(previous_Rcount, 8)
                    ' A rule value of "-" or blank leaves the element empty.
                    If Not curr_rule_val = "-" And Not curr_rule_val = "" Then
                        l_QUES = curr_rule_val
                    End If

                    l_str = vbNullString
                    XMLReplace(msfgxml, l_QUES, previous_Rcount, 0, Specialxmlflag, False, json, l_str, "")

                    If exit_required(l_str, "XMLReplace", Prg) Then Exit Function
                    l_str = vbNullString
                    l_Source = XMLValidateData(msfgxml, previous_Rcount, l_QUES, Specialxmlflag, False, json, l_str)
                    If exit_required(l_str, "XMLValidateData", Prg) Then Exit Function
                    newline = msfgxml.TextMatrix(previous_Rcount, 7)
                    searchValue = Mid(newline, 1, InStr(1, newline, ">"))
                    Xml_data = Mid(newline, InStr(1, newline, "</"))
                    If json = 1 Then
                        json_line = Trim(msfgxml.TextMatrix(previous_Rcount, 24))
                        json_datatype = msfgxml.TextMatrix(previous_Rcount, 12)
                        If UCase(json_datatype) = "INTEGER" OrElse UCase(json_datatype) = "NUMBER" OrElse UCase(json_datatype) = "BOOLEAN" Then
                            json_open_close_brak = Mid(json_line, 1, InStr(1, json_line, ":"))
                            json_str = Mid(json_line, InStr(1, json_line, ":") + 1)
                        Else
                            json_open_close_brak = Mid(json_line, 1, InStr(1, json_line, ":" & Chr(34)) + 1)
                            json_str = Mid(json_line, InStrRev(json_line, Chr(34)))
                        End If

                    End If
                    XmlVariableName = msfgxml.TextMatrix(previous_Rcount, 6)
                    If Not Trim(XmlVariableName) = "" And Not Trim(XmlVariableName) = "-" Then
                        searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & Trim(XmlVariableName) & Mid(searchValue, Len(searchValue))

                    End If


                    ' In modes 3 and 4, an empty leaf with column 35 TRUE keeps its element and
                    ' gets COl_Val in its opening tag.
                    If Trim(l_QUES) = "" Then
                        If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                            If Trim(UCase(msfgxml.TextMatrix(previous_Rcount, 35))) = "TRUE" Then


                                searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & COl_Val & Mid(searchValue, Len(searchValue))
                            End If

                        End If

                    End If
                    msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 2) = l_QUES
                    If Not l_Source = "" Then
                        l_Source = Mid(l_Source, 1, Len(l_Source) - 1)
                        msfgxml.TextMatrix(previous_Rcount, msfgxml.Cols - 3) = l_Source
                        Dirty = True
                    End If

                    If json = 1 Then
                        str_Escape = Replace(Replace(l_QUES, "\", "\\", 1), Chr(34), "\" & Chr(34), 1)
                    End If
                    l_QUES = Replace(l_QUES, "&", "&amp;")
                    l_QUES = Replace(l_QUES, ">", "&gt;")
                    l_QUES = Replace(l_QUES, "<", "&lt;")
                    If Not Replace_string = "" Then
                        newline = Replace(xmlvartype, Replace_string, l_QUES)
                        If json = 1 Then str_json_replace = Replace(json_var_name, Replace_string, str_Escape)
                    Else
                        newline = Trim(searchValue & l_QUES & Xml_data)
                        If json = 1 Then str_json_replace = Trim(json_open_close_brak & str_Escape & json_str)
                    End If
                    msfgxml.TextMatrix(previous_Rcount, 7) = Space(lspace) & newline
                    If json = 1 Then
                        msfgxml.TextMatrix(previous_Rcount, 24) = Space(lspace) & str_json_replace
                    End If
                Else
                    ' A line with only an opening tag starts a group, so it gets attributes only.
                    ' The column 6 text goes before the last character of the whole line, and in
                    ' JSON mode the same XML text is copied to column 24.
                    XmlVariableName = msfgxml.TextMatrix(previous_Rcount, 6)
                    If Not Trim(XmlVariableName) = "" And Not Trim(XmlVariableName) = "-" Then

                        searchValue = msfgxml.TextMatrix(previous_Rcount, 7)
                        searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & Trim(XmlVariableName) & Mid(searchValue, Len(searchValue))
                        msfgxml.TextMatrix(previous_Rcount, 7) = searchValue
                        If json = 1 Then
                            msfgxml.TextMatrix(previous_Rcount, 24) = searchValue
                        End If
                    End If

                    ' Group openings in modes 3 and 4 with column 35 TRUE also receive COl_Val.
                    If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                        If Trim(UCase(msfgxml.TextMatrix(previous_Rcount, 35))) = "TRUE" Then
                            searchValue = msfgxml.TextMatrix(previous_Rcount, 7)
                            searchValue = Mid(searchValue, 1, Len(searchValue) - 1) & " " & COl_Val & Mid(searchValue, Len(searchValue))
                            msfgxml.TextMatrix(previous_Rcount, 7) = searchValue

                        End If

                    End If
                End If
            End If
            ' Every tenth cursor position steps the inner bar. When the inner bar is full, it
            ' restarts at 0 and Prg gains one step unless it is within 3 of its maximum. The label
            ' shows Prg.Value times 4, so a value of 25 reads 100%.
            If previous_Rcount Mod 10 = 0 Then

                If frmReport.pbar_frm1(1).Value < frmReport.pbar_frm1(1).Maximum Then
                    frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Value + 1
                Else
                    frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Maximum
                    frmReport.pbar_frm1(1).Value = 0
                    If Prg.Value + 3 < Prg.Maximum Then Prg.Value = Prg.Value + 1
                    frmReport.lblpercent.Text = Prg.Value * 4 & "%"
                    frmReport.lblpercent.Refresh()
                End If

            End If

            previous_Rcount = previous_Rcount + 1

        Loop


        ' The second bar is made visible here and is hidden again once the outcome is known.
        frmReport.pbar_frm1(2).Visible = True
        frmReport.pbar_frm1(2).Maximum = 1000
        frmReport.pbar_frm1(2).Value = 0

        ' Group-level minimum-occurrence removal runs only for XML output when GST_Software is not
        ' 1. Row-level removal runs in all modes.
        If ((GST_Software <> 1) And (json = 0)) Then
            l_str = vbNullString
            XMLDeleteGroupMinOcc(msfgxml, Specialxmlflag, l_str)
            If exit_required(l_str, "XMLDeleteGroupMinOcc", Prg) Then Exit Function
        End If
        l_str = vbNullString
        XMLDeleteMinOcc(msfgxml, Specialxmlflag, json, l_str)
        If exit_required(l_str, "XMLDeleteMinOcc", Prg) Then Exit Function
        ' For GST_Software 1 or JSON output, rows marked $DEL$ in column 0 are removed from the
        ' grid. The scan runs from the bottom, so moving a row to the end only shifts rows already
        ' checked. With rows 0 to 5 and row 2 marked, rows 3 to 5 move up to 2 to 4 and the marked
        ' row lands at 5.
        If GST_Software = 1 Or json = 1 Then

            MaxRow = msfgxml.Rows - 1
            For Rw = MaxRow To 0 Step -1
                If msfgxml.TextMatrix(Rw, 0) = "$DEL$" Then
                    'if any row  starts with $DEL$ set the RowPosition of that row to the Maximum row
                    msfgxml.RowPosition(Rw) = MaxRow
                End If
            Next Rw

            For Rw = MaxRow To 0 Step -1
                If msfgxml.TextMatrix(Rw, 0) <> "$DEL$" Then
                    msfgxml.Rows = Rw + 1    'Finally remove all the rows which starts with $DEL$
                    Exit For
                End If
            Next Rw

        End If
        l_str = vbNullString
        ' The occurrence-limit check runs after the deletions, so it sees the final set of rows.
        Xml_MaxOcuurlimit_ErrChek(msfgxml, Specialxmlflag, False, json, l_str)
        If exit_required(l_str, "Xml_MaxOcuurlimit_ErrChek", Prg) Then Exit Function

        If Prg.Value + 2 < Prg.Maximum Then Prg.Value = Prg.Value + 1
        frmReport.lblpercent.Text = Prg.Value * 4 & "%"
        frmReport.lblpercent.Refresh()

        ' Because sFile is ByRef, the caller gets back this full path; the grid's Tag keeps the
        ' same path.
        sFile = curdir1 & "\docs\" & sFile

        msfgxml.Tag = sFile

        ' Dirty may have been set for rows that were later deleted. It is therefore confirmed by
        ' finding an error column that is still non-blank once "-" characters are removed.
        If Dirty = True Then
            Dirty = False
            PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
            RowCntShowAll = PreviousRowCount
            For Rw = 1 To RowCntShowAll
                If Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                    Dirty = True
                    Exit For
                End If
            Next Rw
        End If


        ' Modes 0, 3 and 4 stop at the error view when errors remain: the report window is hidden
        ' and the function exits without the final XMLSave. Mode 1 clears Dirty, so the file is
        ' saved even with errors. Other modes keep Dirty and reach the second error view below.
        If Specialxmlflag = 0 Or Specialxmlflag = 3 Or Specialxmlflag = 4 Then 'Trace insertion  'EnType Changes
            If Dirty = True Then
                Cursor.Current = Cursors.Arrow
                frmReport.Visible = False
                MDIItax.Select()
                frmReport.fraform1.Visible = False

                PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                RowCntShowAll = PreviousRowCount
                ' Rows are hidden with height 0 and shown at rowheight + 110. With Show All
                ' unchecked, only rows with error text are shown; with it checked, rows with
                ' column 2 text are shown too. k keeps the first shown row, or 0 if none.
                ' RowHeight(-1) sets every row, so the header height is saved and restored.
                If ay_First_part >= 2022 Then

                    Dim hdrRowHeight As Int32
                    hdrRowHeight = msfgxml.RowHeight(0)
                    msfgxml.RowHeight(-1) = 0
                    msfgxml.RowHeight(0) = hdrRowHeight
                    Showera = frmmain.chkShowAll(0).CheckState
                    For Rw = 1 To RowCntShowAll
                        If Showera = 0 Then
                            If Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            End If

                        Else
                            If Not Trim(Replace(msfgxml.TextMatrix(Rw, 2), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            ElseIf Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            End If
                        End If

                        ' SplCharErrlinkFormula is applied only to rows left visible.
                        If msfgxml.RowHeight(Rw) > 0 Then SplCharErrlinkFormula(msfgxml, Rw)

                    Next Rw
                Else
                    ' For earlier ay_First_part values, each row is hidden one at a time before
                    ' the same visibility test.
                    For Rw = 1 To RowCntShowAll
                        msfgxml.RowHeight(Rw) = 0
                        If frmmain.chkShowAll(0).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                            If Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            End If
                        Else
                            If Not Trim(Replace(msfgxml.TextMatrix(Rw, 2), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            ElseIf Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                                If k = 0 Then k = Rw
                                msfgxml.RowHeight(Rw) = rowheight + 110
                            End If
                        End If

                        If msfgxml.RowHeight(Rw) > 0 Then SplCharErrlinkFormula(msfgxml, Rw)
                    Next Rw
                End If
                frmmain.FrmXML.Visible = True

                l_str = vbNullString
                showErrorWarnings(l_str)
                If exit_required(l_str, "showErrorWarnings", Prg) Then Exit Function


                frmmain.FrmXML.BringToFront()
                frmmain.FrmXML.Refresh()
                ' A visible main grid is hidden and shown again after the error list is filled.
                If frmmain.msfgxml.Visible = True Then
                    frmmain.msfgxml.Visible = False
                    frmmain.msfgxml.Visible = True
                End If

                ' The error grid's row heights are set from the third-from-last column before
                ' leaving without a save.
                SET_Error_WarningGridRowheight(msfgxml, msfgxml.Cols - 3)
                Exit Function
            End If
        Else
            If Specialxmlflag = 1 Then Dirty = False
        End If


        ' With no errors left, the bars are filled. In modes 0, 3 and 4, showWarningsOnly can
        ' still end the run before the file is saved.
        If Dirty = False Then
            Prg.Value = Prg.Maximum
            frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Maximum

            frmReport.lblpercent.Text = Prg.Value * 4 & "%"
            frmReport.lblpercent.Refresh()
            frmReport.pbar_frm1(2).Visible = False

            If Specialxmlflag = 0 Or Specialxmlflag = 3 Or Specialxmlflag = 4 Then 'Trace insertion
                If showWarningsOnly() Then Exit Function

            End If

            Cursor.Current = Cursors.Arrow
            ' XMLSave receives Dirty as False here, together with ErrorAlreadyExist and the mode
            ' and JSON flags.
            XMLSave(msfgxml, Dirty, True, True, False, ErrorAlreadyExist, Specialxmlflag, False, json, False)
        End If

        Prg.Value = Prg.Maximum
        frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Maximum

        frmReport.lblpercent.Text = Prg.Value * 4 & "%"
        frmReport.lblpercent.Refresh()
        frmReport.pbar_frm1(2).Visible = False
        ' This second error view is reached only in modes other than 0, 1, 3 and 4, since those
        ' either exit above or have Dirty cleared.
        If Dirty = True Then
            Cursor.Current = Cursors.Arrow
            PreviousRowCount = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
            RowCntShowAll = PreviousRowCount
            If ay_First_part >= 2022 Then
                Dim hdrRowHeight As Int32
                hdrRowHeight = msfgxml.RowHeight(0)
                msfgxml.RowHeight(-1) = 0
                msfgxml.RowHeight(0) = hdrRowHeight
                Showera = frmmain.chkShowAll(0).CheckState
                For Rw = 1 To RowCntShowAll
                    If Showera = 0 Then
                        If Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                            If k = 0 Then k = Rw
                            msfgxml.RowHeight(Rw) = rowheight + 110
                        End If
                    Else
                        If Not Trim(Replace(msfgxml.TextMatrix(Rw, 2), "-", "")) = "" Then
                            msfgxml.RowHeight(Rw) = rowheight + 110

                            If k = 0 Then k = Rw
                        ElseIf Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                            msfgxml.RowHeight(Rw) = rowheight + 110
                            If k = 0 Then k = Rw
                        End If
                    End If
                    If msfgxml.RowHeight(Rw) > 0 Then SplCharErrlinkFormula(msfgxml, Rw)

                Next Rw
            Else
                For Rw = 1 To RowCntShowAll
                    msfgxml.RowHeight(Rw) = 0
                    If frmmain.chkShowAll(0).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        If Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                            If k = 0 Then k = Rw
                            msfgxml.RowHeight(Rw) = rowheight + 110
                        End If
                    Else
                        If Not Trim(Replace(msfgxml.TextMatrix(Rw, 2), "-", "")) = "" Then

                            msfgxml.RowHeight(Rw) = rowheight + 110
                            If k = 0 Then k = Rw
                        ElseIf Not Trim(Replace(msfgxml.TextMatrix(Rw, msfgxml.Cols - 3), "-", "")) = "" Then
                            msfgxml.RowHeight(Rw) = rowheight + 110

                            If k = 0 Then k = Rw
                        End If
                    End If
                    If msfgxml.RowHeight(Rw) > 0 Then SplCharErrlinkFormula(msfgxml, Rw)
                Next Rw
            End If
            frmmain.FrmXML.Visible = True
            frmReport.Visible = False
            MDIItax.Select()

            ' Redraw is suspended while the first shown error row k is selected in column 1 and
            ' focused, then restored to its earlier setting.
            Dim tmpgridlock As Boolean
            tmpgridlock = msfgxml.Redraw
            msfgxml.Redraw = False
            frmmain.msfgxml.Row = k
            frmmain.msfgxml.Col = 1
            frmmain.msfgxml.Focus()
            msfgxml.Redraw = tmpgridlock
            l_str = vbNullString
            showErrorWarnings(l_str)
            If exit_required(l_str, "showErrorWarnings", Prg) Then Exit Function
        End If
        Exit Function

Err1:
        ' The logged message pads the description with ten spaces before the function name.
        Errmsg = Err.Description & Space(10) & "XMLFileGenerate"
        msglog(Errmsg, False, True)

    End Function
End Module
