' Fills the rows of an XML grid (and, when json is 1, a parallel JSON text column) for a repeating
' group whose values come from several columns of one label row on a forms grid.
' XMLCreateMultipleSource finds the group's closing row and reads how many value columns the label
' has. For each value column it first copies the still-unfilled row block below itself, then fills
' the current block. It fills ~label~ placeholders from the forms grid, fills inline nodes from
' column 8, and hands nested formula labels to CreteFlexibleGroups. Xml_FormV_bakup keeps a list
' of paths in a backup file with no duplicates, and Get_Nillablestr builds the nil attribute text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ModXML
    Public Last_EreturnData As String
    Public cmbResSelectedIndex_val As String
    Public DDEstring_var As String
    Public cmbResVal As String
    Public oRsGlob As New ADODB.Recordset

    ''' <summary>
    ''' Appends xml_path to the file found for others.bkp unless a line already matches it ignoring
    ''' case. A missing file counts as empty, and Append mode then creates it. nOpenFile records the
    ''' open file number so the error handler can close it.
    ''' </summary>
    Private Sub Xml_FormV_bakup(ByRef xml_path As String)
        Dim Nfilenumber As Integer
        Dim nOpenFile As Integer
        Dim sline As String
        Dim filename As String
        Dim isExistinFile As Boolean = False
        On Error GoTo ErrorHandler
        Dim fso As New Scripting.FileSystemObject
        filename = modProcessFormula.GetFileOriginalPath("others.bkp", False)
        If CBool(fso.FileExists(filename)) = True Then
            Nfilenumber = FreeFile()
            FileOpen(Nfilenumber, filename, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            nOpenFile = Nfilenumber
            ' The scan stops at the first matching line.
            Do While Not EOF(Nfilenumber)
                sline = LineInput(Nfilenumber)
                If UCase(sline) = UCase(xml_path) Then
                    isExistinFile = True
                    Exit Do
                End If
            Loop
            FileClose(Nfilenumber)
            nOpenFile = 0
        End If
        If isExistinFile = False Then
            Nfilenumber = FreeFile()
            FileOpen(Nfilenumber, filename, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
            nOpenFile = Nfilenumber
            PrintLine(Nfilenumber, xml_path)
            FileClose(Nfilenumber)
            nOpenFile = 0
        End If
        fso = Nothing
        Exit Sub
' Logs the error, then closes the file if the failure happened while it was open, since nOpenFile
' is reset to 0 after each close.
ErrorHandler:
        filename = Err.Description & Space(10) & "Xml_FormV_bakup"
        msglog(filename, False, True)
        If nOpenFile <> 0 Then
            FileClose(nOpenFile)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a row failed validation or a nested group reported an error. Before
    ''' returning it overwrites iGroupStartRow with the offset from the original start row to the
    ''' last block's closing row. Lbl_SearchStartRow is updated in place so the caller can keep
    ''' searching the forms grid from where this call stopped.
    ''' </summary>
    Private Function XMLCreateMultipleSource(ByRef iGroupStartRow As Integer, ByVal Lable As String, ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByVal form1flag As Byte, ByRef Lbl_SearchStartRow As Integer, ByVal IslabelSorted As Byte, Optional ByRef json As Byte = 0, Optional ByRef error_desc As String = "") As Boolean
        Dim i As Integer, k As Integer, j As Integer
        Dim isreturn As Boolean
        Dim cnt As Integer
        Dim noRows As Integer
        Dim msg As String
        Dim val As String
        Dim vbcr As Integer
        Dim strLable1 As String = ""
        Dim strRowValue As String
        Dim NvalTemp As String = ""
        Dim TmpMsgText As String
        Dim blnError As Boolean
        Dim Nname As String
        Dim LblParentRow As Integer
        Dim tNode As String
        Dim cnt4 As Integer
        Dim LblSearchRow As Integer
        Dim cntLbl As Integer
        Dim tValue As String
        Dim s_NodeName As String
        Dim i_RowGrpCount As Integer
        Dim str As String
        Dim ErrStrFormula As String
        Dim tEndNode As String
        Dim tnodename As String
        Dim IsNameSpaceDefined As Boolean
        Dim tstrerr As String
        Dim a_endNode As String
        Dim XMLNonProcessString As String, XMLProcessString As String, XMLProcessStringJson As String
        Dim fldnum As Integer
        Dim Nodeval_xml As String
        Dim tmp_count As Integer
        Dim iLblStartRow As Integer
        Dim iSpaceCnt As Integer
        'strLable1 - reference label
        On Error GoTo LocalError
        LblParentRow = iGroupStartRow            'for storing the parent lable row

        ' Column 7 holds the indented node text. Dropping the leading "<" builds the closing tag,
        ' e.g. "<Item>" gives "</Item>".
        Nname = Trim(msfgxml.get_TextMatrix(LblParentRow, 7))

        TmpMsgText = "</" & Mid(Nname, InStr(Nname, "<") + 1)
        'find the row of the closing node of the group
        If filemodule.GST_Software = 0 And json = 1 Then
            tmp_count = 1
            For LblSearchRow = LblParentRow + 1 To msfgxml.Rows - 1
                If Trim(msfgxml.get_TextMatrix(LblSearchRow, 7)) = Nname Then
                    tmp_count += 1
                End If
                If Trim(msfgxml.get_TextMatrix(LblSearchRow, 7)) = TmpMsgText Then
                    tmp_count -= 1
                    If tmp_count < 1 Then
                        noRows = LblSearchRow
                        Exit For
                    End If
                End If
            Next
        Else
            For LblSearchRow = LblParentRow + 1 To msfgxml.Rows - 1
                If Trim(msfgxml.get_TextMatrix(LblSearchRow, 7)) = TmpMsgText Then
                    noRows = LblSearchRow
                    Exit For
                End If
            Next
        End If

        ' The block spans cntLbl + 1 rows, from the opening row through the closing row.
        cntLbl = noRows - LblParentRow      'how many row are used in each iteration of a lable group.

        ' Unsorted labels are looked up from forms row 1. Column 6 minus 7 gives cnt4, and the
        ' loop below runs cnt4 + 1 times, reading forms columns 7, 8, … through the column-6
        ' value. If column 6 is 9, cnt4 is 2 and three blocks are written from columns 7, 8 and 9.
        ' With no matching row cnt4 stays 0 and one block is written.
        If IslabelSorted = 0 Then
            Lbl_SearchStartRow = 1
            For k = 1 To MSFGforms.Rows - 1
                If InStr(1, MSFGforms.get_TextMatrix(k, 1), Lable) > 0 Then
                    cnt4 = MSFGforms.get_TextMatrix(k, 6) - 7 'to find  number of times each individual lable is present on form.
                    Exit For
                End If
            Next
        Else
            ' With sorted labels the caller already points Lbl_SearchStartRow at this label's
            ' forms row. iLblStartRow remembers it so every iteration restarts the search from
            ' there.
            cnt4 = CInt(MSFGforms.get_TextMatrix(Lbl_SearchStartRow, 6) - 7)
            iLblStartRow = Lbl_SearchStartRow
        End If

        '***************************    xml    grouping starts here   **************************************************
        Dim cntxml As Integer = 7

        For i_RowGrpCount = 0 To cnt4
            Lbl_SearchStartRow = iLblStartRow

            ' The block is copied below itself before its placeholders are replaced, so the copy
            ' still holds the ~label~ text needed by the next iteration. The last iteration makes
            ' no copy.
            If i_RowGrpCount <> cnt4 Then
                DuplicateGridRows(msfgxml, LblParentRow, LblParentRow + cntLbl, noRows + 1, json, error_desc)
            End If

            '********************   to assign values to xml grid getting value from form grid starts here ********************
            j = LblParentRow + 1
            Do Until j > noRows  'j is current row
                ' Stores the 1-based occurrence number of this block in column Cols-4.
                msfgxml.set_TextMatrix(j, msfgxml.Cols - 4, CStr(i_RowGrpCount + 1))
                tValue = msfgxml.get_TextMatrix(j, 7) '< forms data1 >
                If json = 1 Then
                    tEndNode = Trim(msfgxml.get_TextMatrix(j, 24))    '<\forms data1 >
                End If

                ' Counts the indent before the first "<" so it can be restored when the cell is
                ' rewritten after trimming.
                iSpaceCnt = InStr(1, tValue, "<") - 1
                tValue = Trim(tValue)
                Lable = ""

                'Check if there is lable
                If InStr(1, tValue, "~") <> 0 Then
                    ' Takes the text from the first "~" through the next "~", e.g.
                    ' "<Amt>~R12~</Amt>" gives "~R12~".
                    Lable = Mid(tValue, InStr(1, tValue, "~"))
                    Lable = Mid(Lable, 1, InStr(InStr(1, Lable, "~") + 1, Lable, "~"))
                    IsNameSpaceDefined = False
                    If InStr(1, Lable, "R") <> 0 Then
                        If InStr(1, Lable, "RE") <= 0 Then       'there is lable type formula
                            ' Column 4 flags control nested handling. "S" marks the row as handled
                            ' with no nested call, and "Z" followed by a digit chooses how many
                            ' path levels to strip.
                            tNode = msfgxml.get_TextMatrix(j, 4)    'stats being checking the lable type formula
                            If InStr(1, tNode, "S") <= 0 Then
                                i = 0
                                tnodename = ""
                                val = msfgxml.get_TextMatrix(j, 1)           'forms xml path
                                If InStr(1, tNode, "Z") <= 0 Then
                                    ' Strips the last "\" segment of the column-1 path. With "Z2",
                                    ' "A\B\C\D" becomes "A\B", and each higher digit strips one
                                    ' more segment, up to 4.
                                    tnodename = Mid(val, 1, InStrRev(val, "\") - 1)
                                Else
                                    'handling of only one multiple source which is root to the group nodes
                                    i = VB.Val(Mid(tNode, InStr(1, tNode, "Z") + 1, 1))
                                    If i <= 1 Then
                                        tnodename = Mid(val, 1, InStrRev(val, "\") - 1)
                                    ElseIf i = 2 Then
                                        tnodename = Mid(val, 1, InStrRev(val, "\", InStrRev(val, "\") - 1) - 1)
                                    ElseIf i = 3 Then
                                        tnodename = Mid(val, 1, InStrRev(val, "\", InStrRev(val, "\", InStrRev(val, "\") - 1) - 1) - 1)
                                    ElseIf i = 4 Then
                                        tnodename = Mid(val, 1, InStrRev(val, "\", InStrRev(val, "\", InStrRev(val, "\", InStrRev(val, "\") - 1) - 1) - 1) - 1)
                                    End If
                                End If
                                ' Walks j back to the row whose path equals the stripped one, i.e.
                                ' the start row of the nested group.
                                While tnodename <> msfgxml.get_TextMatrix(j, 1)
                                    j = j - 1
                                End While
                                vbcr = j
                                ' The row count before and after the nested call gives the rows it
                                ' inserted. They are added to noRows so the block end stays on its
                                ' closing row.
                                cnt = msfgxml.Rows
                                isreturn = CreteFlexibleGroups(vbcr, Lable, msfgxml, MSFGforms, Lbl_SearchStartRow, IslabelSorted, "^", form1flag, cntxml, 0, "xsi:nil=""true""", json, i_RowGrpCount + 1, "")
                                If isreturn = True Then
                                    blnError = True
                                End If
                                cnt = msfgxml.Rows - cnt
                                j = vbcr + j
                                noRows = noRows + cnt
                                IsNameSpaceDefined = True
                            Else
                                IsNameSpaceDefined = True
                            End If
                        End If
                    End If
                    ' For a plain label, the next forms row containing it is found from
                    ' Lbl_SearchStartRow, and its value is read from this iteration's column
                    ' cntxml. The search start then moves past that row, so the same label
                    ' repeated in the block takes successive forms rows.
                    If IsNameSpaceDefined = False Then
                        If IslabelSorted = 0 Then
                            Lbl_SearchStartRow = 1 'need to search of lable starting form 1 st row because the label is behind in form1 s.p
                        End If
                        strLable1 = ""
                        For k = Lbl_SearchStartRow To MSFGforms.Rows - 1
                            If InStr(1, MSFGforms.get_TextMatrix(k, 1), Lable) > 0 Then
                                strLable1 = Trim(MSFGforms.get_TextMatrix(k, cntxml))
                                Lbl_SearchStartRow = k + 1
                                Exit For
                            End If
                        Next k
                        ' When no row matched, k is set to 0 before it is passed to XMLReplace.
                        If k > MSFGforms.Rows - 1 Then k = 0

                        'check if Multiple label is present or not
                        If InStr(strLable1, "^") <> 0 Then
                            Nodeval_xml = Trim(Mid(strLable1, 1, InStr(strLable1, "^") - 1)) 'the value in the forms field is taken
                        Else
                            Nodeval_xml = strLable1
                        End If
                        ' Column 10 is handed to XMLConFormula and XMLReplace together with the
                        ' value.
                        msg = msfgxml.get_TextMatrix(j, 10)
                        Nodeval_xml = XMLConFormula(msfgxml, Nodeval_xml, msg, "")
                        XMLReplace(msfgxml, Nodeval_xml, j, k, 0, False, json, "", msg)
                        ErrStrFormula = XMLValidateData(msfgxml, j, Nodeval_xml, 0, False, json, "")
                        'put the node value in the flex grid in the hidden column
                        msfgxml.set_TextMatrix(j, msfgxml.Cols - 2, Nodeval_xml)

                        If ErrStrFormula <> "" Then
                            ' The last character of the validation text is dropped before it is
                            ' stored in column Cols-3.
                            ErrStrFormula = Mid(ErrStrFormula, 1, Len(ErrStrFormula) - 1)
                            'put the error description in the grid in the hidden column
                            msfgxml.set_TextMatrix(j, msfgxml.Cols - 3, ErrStrFormula)
                            blnError = True
                        End If
                        If json = 1 Then
                            ' Backslashes are doubled before quotes are escaped, so the backslash
                            ' added before a quote is not doubled again. For example, a"b becomes
                            ' a\"b.
                            NvalTemp = Replace(Replace(Nodeval_xml, "\", "\\"), """", "\""")
                        End If

                        ' "&" is replaced first so the "&" in "&gt;" and "&lt;" is not escaped a
                        ' second time.
                        Nodeval_xml = Replace(Replace(Replace(Nodeval_xml, "&", "&amp;"), ">", "&gt;"), "<", "&lt;") 'replace special charactors
                        ' The placeholder is replaced inside the trimmed node text, and the indent
                        ' is added back when the cell is written.
                        s_NodeName = Replace(tValue, Lable, Nodeval_xml)
                        If json = 1 Then
                            tEndNode = Replace(tEndNode, Lable, NvalTemp)
                            msfgxml.set_TextMatrix(j, 24, Space(iSpaceCnt) & tEndNode)
                        End If
                        'replace the node value in current cell
                        msfgxml.set_TextMatrix(j, 7, Space(iSpaceCnt) & s_NodeName)
                    End If
                Else
                    ' For rows without a label, the node name is the text between the first "<"
                    ' and ">". Only rows holding both the opening and the closing tag, such as
                    ' "<Qty>5</Qty>", are filled; rows with only an opening or only a closing tag
                    ' are left unchanged.
                    str = Mid(tValue, 2, InStr(1, tValue, ">") - 2)                   'getting text in between <> this is the node name
                    If InStr(1, tValue, "<" & str & ">") > 0 And InStr(1, tValue, "</" & str & ">") > 0 Then
                        '********************************  reading the node and putting it into the corresponding column of XML  *****************************
                        strLable1 = ""
                        ' Column 8 supplies the value; "-" or an empty cell gives an empty value.
                        strRowValue = msfgxml.get_TextMatrix(j, 8)
                        If (strRowValue <> "-") And (strRowValue <> "") Then
                            strLable1 = strRowValue
                        End If
                        If InStr(strLable1, "^") <> 0 Then
                            Nodeval_xml = Trim(Mid(strLable1, 1, InStr(strLable1, "^") - 1))
                        Else
                            Nodeval_xml = strLable1
                        End If
                        XMLReplace(msfgxml, Nodeval_xml, j, 0, 0, False, json, "", "")
                        ErrStrFormula = XMLValidateData(msfgxml, j, Nodeval_xml, 0, False, json, "")

                        ' Column 7 is read again after XMLReplace and XMLValidateData. It is split
                        ' into the opening tag (through the first ">") and the closing part (from
                        ' "</").
                        tNode = msfgxml.get_TextMatrix(j, 7)
                        s_NodeName = Mid(tNode, 1, InStr(1, tNode, ">"))
                        a_endNode = Mid(tNode, InStr(1, tNode, "</"))
                        If json = 1 Then
                            ' Column 12's data type decides how the JSON template in column 24 is
                            ' split. For INTEGER, NUMBER or BOOLEAN the split is at the first ":",
                            ' so "qty":, gives the prefix "qty": and the suffix , with no quotes.
                            ' For other types "name":"", gives the prefix "name":" and the suffix
                            ' ", taken from the last quote.
                            NvalTemp = msfgxml.get_TextMatrix(j, 12)   'getting the datatype of the  node01 field
                            XMLNonProcessString = Trim(msfgxml.get_TextMatrix(j, 24))
                            If UCase(NvalTemp) = "INTEGER" Or UCase(NvalTemp) = "NUMBER" Then
                                fldnum = 1
                            ElseIf UCase(NvalTemp) = "BOOLEAN" Then
                                fldnum = 1
                            Else
                                fldnum = 0
                            End If
                            If fldnum <> 0 Then
                                XMLProcessString = Mid(XMLNonProcessString, 1, InStr(1, XMLNonProcessString, ":"))
                                XMLProcessStringJson = Mid(XMLNonProcessString, InStr(1, XMLNonProcessString, ":") + 1)
                            Else
                                XMLProcessString = Mid(XMLNonProcessString, 1, InStr(1, XMLNonProcessString, ":" & Chr(34)) + 1)
                                XMLProcessStringJson = Mid(XMLNonProcessString, InStrRev(XMLNonProcessString, Chr(34)))
                            End If
                        End If

                        msfgxml.set_TextMatrix(j, msfgxml.Cols - 2, Nodeval_xml)

                        If ErrStrFormula <> "" Then
                            ErrStrFormula = Mid(ErrStrFormula, 1, Len(ErrStrFormula) - 1)
                            msfgxml.set_TextMatrix(j, msfgxml.Cols - 3, ErrStrFormula)
                            blnError = True
                        End If
                        'Replace special characters in replacing the lable value in cell

                        If json = 1 Then
                            NvalTemp = Replace(Replace(Nodeval_xml, "\", "\\"), """", "\""")
                        End If
                        Nodeval_xml = Replace(Replace(Replace(Nodeval_xml, "&", "&amp;"), ">", "&gt;"), "<", "&lt;")
                        If Lable <> "" Then
                            s_NodeName = Replace(tValue, Lable, Nodeval_xml)
                            If json = 1 Then
                                tEndNode = Replace(tEndNode, Lable, NvalTemp)
                            End If
                        Else ' flexible no lable
                            ' Places the escaped value between the opening tag and the closing
                            ' tag. In JSON mode the value sits between the prefix and suffix split
                            ' from the template.
                            s_NodeName = Trim(s_NodeName & Nodeval_xml & a_endNode)
                            If json = 1 Then
                                tEndNode = Trim(XMLProcessString & NvalTemp & XMLProcessStringJson)
                            End If
                        End If
                        'replace the node value in current cell
                        If json = 1 Then
                            msfgxml.set_TextMatrix(j, 24, Space(iSpaceCnt) & tEndNode)
                        End If
                        msfgxml.set_TextMatrix(j, 7, Space(iSpaceCnt) & s_NodeName)
                    End If
                End If
                j = j + 1
            Loop
            ' The next block starts right after this block's closing row, including any rows added
            ' by nested calls, and cntxml moves to the next forms column.
            LblParentRow = noRows + 1
            noRows = LblParentRow + cntLbl
            cntxml = cntxml + 1
        Next i_RowGrpCount
        '********************   to assign values to xml grid getting value from form grid end here ********************

        XMLCreateMultipleSource = blnError
        ' Example: start row 10 with closing row 14 and cnt4 = 1 gives blocks 10–14 and 15–19.
        ' LblParentRow ends at 20, so iGroupStartRow becomes 20 - 10 - 1 = 9, the offset of row
        ' 19.
        iGroupStartRow = LblParentRow - iGroupStartRow - 1
        Exit Function
LocalError:
        ' On error the message is appended to error_desc and logged. The function then returns
        ' False and leaves iGroupStartRow unchanged.
        error_desc = error_desc & " ," & Err.Description & Space(10) & "XMLCreateMultipleSource"
        tstrerr = Err.Description & Space(10) & "XMLCreateMultipleSource"
        msglog(tstrerr, False, True)
    End Function

    ''' <summary>
    ''' Returns xsi:nil="true". The xmlns:xsi namespace declaration is put in front when the XML
    ''' form's Tag is listed in the comma-separated NillableExtraAttribute_Xml constant.
    ''' </summary>
    Public Function Get_Nillablestr()
        Dim val As String
        On Error GoTo LocalError
        Get_Nillablestr = "xsi:nil=" & Chr(34) & "true" & Chr(34)
        val = GetGlobalConstantValue("NillableExtraAttribute_Xml", "")
        ' Both the list and the tag are wrapped in commas so only whole entries match, ignoring
        ' case. For example, tag "B" finds ",B," nowhere in ",A1,B2,".
        If InStr(1, "," & val & ",", "," & My.Forms.frmmain.FrmXML.Tag & ",", CompareMethod.Text) > 0 Then
            Get_Nillablestr = "xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & " " & Get_Nillablestr
        End If
        Exit Function
LocalError:
        msglog(Err.Description & Space(10) & "Get_Nillablestr", False, True)
    End Function

    Private Sub XMLMinOccDeletedRows(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef row As Integer, Optional ByRef Export As Boolean = False)
        On Error GoTo LocalError
        Exit Sub
LocalError:
        msglog(Err.Description & Space(10) & "XMLMinOccDeletedRows", False, True)
    End Sub

End Module
