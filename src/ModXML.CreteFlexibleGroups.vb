' Fills a block of XML template rows in the msfgxml grid with values looked up in the MSFGforms
' grid, repeating the block once per separator when a label's value holds several delimited
' occurrences. It first finds where the block ends from its opening tag, then looks up the block
' label in MSFGforms to choose between the repeating path and a single pass. For each row, the
' tilde-delimited label is replaced by a value taken from MSFGforms; the value is first converted,
' validated, optionally recorded against a CSV attachment row, and escaped for XML and JSON.
' Unlabelled leaf elements take their value from column 8. Nested repeating blocks are filled by
' recursive calls, and the ByRef iGroupStartRow returns the number of rows the call spanned so the
' caller can step past them. Lookups are destructive: each one cuts the used part off the
' MSFGforms cell, so the order of calls decides which occurrence a row receives.
Imports System.IO
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Windows.Forms
Imports TelvaNix.modFunction
Imports TelvaNix.ModuleConstants

Partial Module ModXML

    ''' <summary>
    ''' Returns True when any filled row got a validation message or a nested call returned True. It
    ''' returns False when a CSV attachment error ends it early, because the result is assigned only
    ''' after all rows are done. iGroupStartRow goes in as the block's first row and comes out as
    ''' the row span the call consumed. Lbl_SearchStartRow goes in as the row where the label search
    ''' starts and comes out advanced past the last matched label. error_desc collects messages and
    ''' is never cleared here.
    ''' </summary>
    Private Function CreteFlexibleGroups(ByRef iGroupStartRow As Integer,
                                        ByVal Lable As String, ByRef msfgxml As AxwingridCAERPV1.Axwingrid,
                                         ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef Lbl_SearchStartRow As Integer, ByVal IslabelSorted As Byte, ByVal strseperator As String, Optional ByRef form1flag As Byte = 1, Optional ByRef iCol As Integer = -1, Optional ByRef Specialxmlflag As Byte = 0,
                                         Optional ByVal xml_Nillablestr As String = "xsi:nil=""true""", Optional ByRef json As Byte = 0, Optional ByVal iSrcNum As Integer = 0,
                                          Optional ByRef error_desc As String = "") As Boolean
        On Error GoTo Err_CreteFlexibleGroups

        Dim FreeElcase_flag As Boolean, EleArray() As String = Nothing
        Dim ConValue As String = "", i As Integer, Data As String = "", ConData As String = "", strTemp As String, x As Integer
        Dim Endg As Integer, SkipLines As Integer, testcol As Integer, duplicateLines As Integer, TotalAddNow As String
        Dim Error_msg As String, Rc As Integer, z As Integer, iChildStart As Integer, strCSVValue As String
        Dim iGroupEndRow As Integer, y As Integer, Endrow As Integer, strLbl As String, Locked_row As Integer, Long_row As Integer
        Dim strrow As String, MatchingPosition As Integer, strStart As String, strEnd As String, Start_ConData As Integer
        Dim strQ As String, strAxis As String, Start_Convalue As Integer, strCSVXMLValue As String, strprogxml As String, strprog As String, strTemp1 As String, p2a As Integer
        Dim cbraces As Integer, Q As String, Newfstg As String, flexRegHead_flag As Boolean
        Dim strQReplaced As String, lRow As Long, firstrow As Integer, strline As String
        Dim xmlElementStep As Integer
        Dim iChkingIndexCol As Integer
        Dim StrTemp_iskipfill As String
        Dim StrAppFirstValue As String, strAppVal As String, bln_IndexSearchFALSE As Boolean
        Dim iCSVFlag As Byte, iskipfill As Byte, Sub_pos_of_Z As Integer, Spaceover As Integer
        Dim Save_LblRow As Integer, Prev_GroupStart As Integer
        Dim strErrMsg As String, strMsg As String, strAttr As String, strDataType As String
        Dim strprogjson As String, strProgNewjson As String, strprojson As String, strProgNewjsonStart As String, strProgNewjsonEnt As String
        Erase EleArray
        Newfstg = ""
        strQ = ""
        strQReplaced = ""
        strAxis = ""
        strprogxml = ""
        strCSVValue = ""
        strCSVXMLValue = ""
        strprog = ""
        strLbl = ""
        strTemp = ""
        lRow = -1
        ' Chooses the MSFGforms column that holds the delimited values: with form1flag = 1 it is
        ' iCol when given, otherwise 7; any other form1flag gives 6.
        iChkingIndexCol = IIf(form1flag = 1, IIf(iCol <> -1, iCol, 7), 6)

        StrTemp_iskipfill = ""
        StrAppFirstValue = ""
        bln_IndexSearchFALSE = False
        StrAppFirstValue = ""
        strAppVal = ""
        ' A row whose axis text in column 4 contains "/ER/" is treated as a one-row block: Endrow
        ' stays at the start row, no closing-tag search is done, and later filling starts on the
        ' start row itself rather than the row after it.
        If Specialxmlflag = 3 Or Specialxmlflag = 4 Or Specialxmlflag = 0 Then
            ' ONLY FOR E-FILE
            If InStr(1, msfgxml.get_TextMatrix(iGroupStartRow, 4), "/ER/", vbTextCompare) > 0 Then '02012012
                Endrow = iGroupStartRow
                FreeElcase_flag = True
            End If
        End If
        ' The CSV attachment path is used only when dic_csvatchmt exists; otherwise lRow is forced
        ' to -1 before filling, and every per-row CSV write is skipped.
        If dic_csvatchmt IsNot Nothing Then
            iCSVFlag = 1 ' 0 -without csv, 1 Original 2- new
        End If
        Start_ConData = iGroupStartRow
        If FreeElcase_flag = False Then
            ' Builds the closing tag from the opening line after removing the column 6 value and
            ' the nil attribute, so "<Item xsi:nil="true">" becomes "<Item>" and strEnd becomes
            ' "</Item>". A "/" is inserted after the first "<"; any other attribute left on the
            ' line would stay in strEnd, and such a line would not match a plain closing tag.
            strLine = Trim(msfgxml.get_TextMatrix(Start_ConData, 7))
            strAppVal = msfgxml.get_TextMatrix(Start_ConData, 6)
            If Trim(strAppVal) <> "" And Trim(strAppVal) <> "-" Then
                strLine = Replace(strLine, " " & Trim(strAppVal), "", 1, -1, vbTextCompare)
            End If
            If InStr(1, strLine, xml_Nillablestr, vbTextCompare) > 0 Then
                strLine = Replace(strLine, " " & xml_Nillablestr, "", 1, -1, vbTextCompare)
            End If
            strEnd = "</" & Mid(strLine, InStr(strLine, "<") + 1)
            ' Nesting-aware search: the counter starts at 1, each identical opening line adds 1
            ' and each matching closing line subtracts 1. For rows <A>, <A>, </A>, </A> below the
            ' start, the counter goes 2, 1, 0, so Endrow is the second </A>. If no row drops it
            ' below 1, Endrow keeps its earlier value.
            If GST_Software = 1 Or json = 1 Then
                ' ONLY FOR E-TDS New PROGRAM.
                iChildStart = 1
                For x = Start_ConData + 1 To msfgxml.Rows - 1
                    If Trim(msfgxml.get_TextMatrix(x, 7)) = strLine Then
                        iChildStart = iChildStart + 1
                    End If

                    If Trim(msfgxml.get_TextMatrix(x, 7)) = strEnd Then
                        iChildStart = iChildStart - 1

                        If iChildStart < 1 Then
                            Endrow = x
                            Exit For
                        End If
                    End If
                Next x
            Else
                ' Plain search: the first matching closing line ends the block, so an inner
                ' element with the same name would cut the block short on this path.
                For x = Start_ConData + 1 To msfgxml.Rows - 1
                    If Trim(msfgxml.get_TextMatrix(x, 7)) = strEnd Then
                        Endrow = x
                        Exit For
                    End If
                Next x
            End If
        End If

        ' An unsorted label list is always searched from row 1. A sorted one resumes where the
        ' caller's last match left off. InStr with binary compare makes this a case-sensitive
        ' substring match, and the first row containing the label wins.
        If IslabelSorted = 0 Then Lbl_SearchStartRow = 1
        For x = Lbl_SearchStartRow To MSFGforms.Rows - 1
            If InStr(1, MSFGforms.get_TextMatrix(x, 1), Lable, vbBinaryCompare) Then
                ConData = MSFGforms.get_TextMatrix(x, iChkingIndexCol) '14072020
                ' With the "|" separator, a cell such as "a|b|^c" is cut before the "^" to give
                ' ConData "a|b|", and iskipfill is set to 1. The part after "^" is left in the
                ' cell, to be stripped on the last pass.
                If InStr(1, ConData, "|", vbBinaryCompare) > 0 And strseperator = "|" Then
                    If InStr(1, ConData, "^", vbBinaryCompare) > 0 Then '17072019
                        ConData = Mid(ConData, 1, InStr(1, ConData, "^", vbBinaryCompare) - 1)
                        iskipfill = 1
                    End If
                End If
                If GST_Software = 1 Or json = 1 Then
                    ' With the "`" separator, the cell is cut before its first "|" and iskipfill
                    ' is set to 2, so only the "`"-delimited head drives the repeat count.
                    If InStr(1, ConData, "`", vbBinaryCompare) > 0 And strseperator = "`" Then
                        If InStr(1, ConData, "|", vbBinaryCompare) > 0 Then
                            ConData = Mid(ConData, 1, InStr(1, ConData, "|", vbBinaryCompare) - 1)
                            iskipfill = 2
                        End If
                    End If

                End If
                Exit For
            End If

        Next

        ' Counts separator occurrences by comparing lengths before and after removing them. For
        ' "10|20|" with "|", Endg is 6 - 4 = 2, so the block is filled twice.
        Endg = Len(ConData) - Len(Replace(ConData, strseperator, ""))


        ' Keeps the search start so that each repeated pass looks labels up from the same row
        ' again.
        Start_Convalue = Lbl_SearchStartRow

        ' The IndexSearch argument is read from column 3 of the row at the current search start,
        ' not from the row where the label matched. Together with ay_First_part >= 2023, a YES
        ' there enables the column 0 handling below.
        If InStr(MSFGforms.get_TextMatrix(Lbl_SearchStartRow, 3), "#") > 0 Then

            strAppVal = "IndexSearch"

            If UCase(Trim(ModProcessFormula.getArgColVal(strAppVal, MSFGforms.get_TextMatrix(Lbl_SearchStartRow, 3)))) = "YES" Then
                bln_IndexSearchFALSE = True
            End If
        End If


        ' A nonzero InStr means ConData holds at least one separator, which selects the repeating
        ' path.
        If InStr(ConData, strseperator) Then
            ''''================= E-Tds.
            If GST_Software = 1 Or json = 1 Then
                ' testcol holds the end row of the previous pass, so the next pass's end can be
                ' shifted from it.
                testcol = Endrow
            End If
            For z = 1 To Endg

                Lbl_SearchStartRow = Start_Convalue
                ''''================= E-Tds.

                If z <> Endg Then  ' for checking duplicate occurence in last group.
                    ' Before filling every pass except the last, DuplicateGridRows is called with
                    ' this block's rows and Endrow + 1. Its return value accumulates in SkipLines,
                    ' which becomes part of the row count returned through iGroupStartRow.
                    SkipLines = SkipLines + DuplicateGridRows(msfgxml, iGroupStartRow, Endrow, Endrow + 1, json, error_desc)
                End If

                If iCSVFlag = 1 Then
                    ' ONLY FOR E-FILE
                    strErrMsg = ""
                    ' lRow is passed in and later used as the target for each row's CSV value. On
                    ' error the message is appended and the function exits with False.
                    ProcessCSVAtachmentRow(msfgxml, lRow, iGroupStartRow, Endg, , , strErrMsg)
                    If strErrMsg <> "" Then
                        error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                        Exit Function
                    End If
                Else
                    lRow = -1
                End If

                firstrow = iGroupStartRow + 1
                If FreeElcase_flag Then firstrow = iGroupStartRow '02092013
                y = firstrow
                ' A Do loop is used instead of For because nested calls move y and grow Endrow
                ' while the loop runs.
                Do Until y > Endrow
                    ' Tags each row with its pass number in the fourth-from-last column; with a
                    ' nonzero iSrcNum under the year condition, the tag becomes, for example,
                    ' "3#2" for source 3, pass 2.
                    If GST_Software = 0 And ay_First_part > 2020 And iSrcNum <> 0 Then
                        ' ONLY FOR E-FILE
                        msfgxml.set_TextMatrix(y, msfgxml.Cols - 4, iSrcNum & "#" & z)
                    Else
                        msfgxml.set_TextMatrix(y, msfgxml.Cols - 4, z)
                    End If
                    strline = msfgxml.get_TextMatrix(y, 7)
                    If json = 1 Then strprogxml = Trim(msfgxml.get_TextMatrix(y, 24))
                    ' MatchingPosition is the number of characters before the first "<". For "
                    ' <Name>~N~</Name>" it is 4, and Space(MatchingPosition) restores that
                    ' indentation when the trimmed line is written back.
                    MatchingPosition = InStr(1, strline, "<") - 1
                    strline = Trim(strline)
                    Lable = ""
                    ' Extracts the label including both tildes: from "<Name>~N1~</Name>" the first
                    ' Mid gives "~N1~</Name>", and cutting at the next "~" (position 4) leaves
                    ' "~N1~".
                    If InStr(1, strline, "~") Then ' The Xml Lable will be starting and ending with tilde(~) symbol
                        Lable = Mid(strline, InStr(1, strline, "~"))
                        Lable = Mid(Lable, 1, InStr(InStr(1, Lable, "~") + 1, Lable, "~"))


                        strAxis = msfgxml.get_TextMatrix(y, 4)
                        ' ONLY FOR E-TDS New Progam
                        If (((InStr(1, strAxis, "/RRR/") > 0 And GST_Software = 1) Or InStr(1, strAxis, "/RR/") > 0)) And iskipfill = 0 Then '14072020
                            strline = Trim(msfgxml.get_TextMatrix(y, 1))
                            ' The parent path is column 1 minus its last "\" segment, so
                            ' "Root\Group\Item" gives "Root\Group". y then walks upward until a
                            ' row's column 1 equals that path exactly, and that row becomes the
                            ' start of the sub-block.
                            Newfstg = Mid(strline, 1, InStrRev(strline, "\") - 1)

                            Do Until Newfstg = msfgxml.get_TextMatrix(y, 1)
                                y = y - 1
                            Loop

                            ' The recursive call takes Locked_row and Lbl_SearchStartRow ByRef, so
                            ' the outer search position is saved and restored around it. Long_row
                            ' records the row count so that rows inserted by the sub-block can be
                            ' measured.
                            iGroupEndRow = iGroupStartRow
                            Save_LblRow = Lbl_SearchStartRow
                            Lbl_SearchStartRow = 1
                            Locked_row = y
                            Long_row = msfgxml.Rows

                            ' The nested block is always split on "|" and searched from row 1. A
                            ' True result from it carries up into this call's result.
                            If CreteFlexibleGroups(Locked_row, Lable, msfgxml, MSFGforms, Lbl_SearchStartRow, IslabelSorted, "|", form1flag, , Specialxmlflag, xml_Nillablestr, json, iSrcNum) Then flexRegHead_flag = True
                            iGroupStartRow = iGroupEndRow
                            Lbl_SearchStartRow = Save_LblRow
                            ' On return, Locked_row holds the row span of the nested block, so
                            ' adding it to the sub-block start row moves y to that block's last
                            ' row; the loop's y + 1 then continues after it.
                            y = Locked_row + y
                            ' Rows inserted by the nested call push the current block's end down
                            ' by the same amount.
                            Endrow = Endrow + (msfgxml.Rows - Long_row) '13032013
                        Else
                            ' ONLY FOR E-TDS New Progam
                            If GST_Software = 1 And InStr(1, strAxis, "/RRR/") > 0 And iskipfill = 1 Then '14072020
                                strline = Trim(msfgxml.get_TextMatrix(y, 1))
                                Newfstg = Mid(strline, 1, InStrRev(strline, "\") - 1)

                                If GST_Software = 1 Then
                                    If Not InStr(1, strAxis, "Z") > 0 Then
                                        Newfstg = Mid(strline, 1, InStrRev(strline, "\") - 1)
                                    Else
                                        Sub_pos_of_Z = Val(Mid(strAxis, InStr(1, strAxis, "Z") + 1, 1))
                                        If Sub_pos_of_Z <= 1 Then
                                            Newfstg = Mid(strline, 1, InStrRev(strline, "\") - 1)
                                        ElseIf Sub_pos_of_Z = 2 Then
                                            Newfstg = Mid(strline, 1, InStrRev(strline, "\", InStrRev(strline, "\") - 1) - 1)
                                        ElseIf Sub_pos_of_Z = 3 Then
                                            Newfstg = Mid(strline, 1, InStrRev(strline, "\", InStrRev(strline, "\", InStrRev(strline, "\") - 1) - 1) - 1)
                                        ElseIf Sub_pos_of_Z = 4 Then
                                            Newfstg = Mid(strline, 1, InStrRev(strline, "\", InStrRev(strline, "\", InStrRev(strline, "\", InStrRev(strline, "\") - 1) - 1) - 1) - 1)
                                        End If
                                    End If
                                End If

                                Do Until Newfstg = msfgxml.get_TextMatrix(y, 1)
                                    y = y - 1
                                Loop

                                iGroupEndRow = iGroupStartRow
                                Save_LblRow = Lbl_SearchStartRow
                                Lbl_SearchStartRow = 1
                                Locked_row = y
                                Long_row = msfgxml.Rows
                                ' This nested call splits on "`" and passes 0 for iSrcNum, so its
                                ' rows get a plain pass number as the tag.
                                If CreteFlexibleGroups(Locked_row, Lable, msfgxml, MSFGforms, Lbl_SearchStartRow, IslabelSorted, "`", form1flag, , Specialxmlflag, xml_Nillablestr, json, 0) Then flexRegHead_flag = True
                                iGroupStartRow = iGroupEndRow
                                Lbl_SearchStartRow = Save_LblRow
                                y = Locked_row + y
                                Endrow = Endrow + (msfgxml.Rows - Long_row) '13032013
                            Else
                                If IslabelSorted = 0 Then Lbl_SearchStartRow = 1
                                StrTemp_iskipfill = ""
                                ' Reads this label's cell and writes back everything after the
                                ' first separator, so "10|20|" becomes "20|" and the next pass
                                ' gets 20. A cell with no separator is written back unchanged,
                                ' because InStr returns 0 and Mid then starts at 1.
                                For x = Lbl_SearchStartRow To MSFGforms.Rows - 1
                                    If InStr(1, MSFGforms.get_TextMatrix(x, 1), Lable, vbBinaryCompare) Then
                                        StrTemp_iskipfill = Trim(MSFGforms.get_TextMatrix(x, iChkingIndexCol)) '14072020
                                        MSFGforms.set_TextMatrix(x, iChkingIndexCol, Mid(StrTemp_iskipfill, InStr(StrTemp_iskipfill, strseperator) + 1)) '07072015  Delete Index
                                        ' Column 0 is consumed in the same way when the
                                        ' GST_Software or IndexSearch condition holds, and its
                                        ' head is kept in StrAppFirstValue.
                                        If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                            StrAppFirstValue = ""
                                            strAppVal = MSFGforms.get_TextMatrix(x, 0)
                                            If Trim(strAppVal) <> "" Then
                                                StrAppFirstValue = Trim(strAppVal)
                                                MSFGforms.set_TextMatrix(x, 0, Mid(StrAppFirstValue, InStr(StrAppFirstValue, strseperator) + 1)) 'Ony Fo efile
                                            End If
                                        End If

                                        ' On the last pass the "^" remainder saved earlier is
                                        ' exposed by cutting the cell through the first "^";
                                        ' column 0 is treated the same way.
                                        If iskipfill = 1 And z = Endg Then 'E-tds.
                                            Data = MSFGforms.get_TextMatrix(x, iChkingIndexCol) '14072020
                                            MSFGforms.set_TextMatrix(x, iChkingIndexCol, Mid(Data, InStr(Data, "^") + 1))
                                            If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                                strAppVal = MSFGforms.get_TextMatrix(x, 0)
                                                If Trim(strAppVal) <> "" Then MSFGforms.set_TextMatrix(x, 0, Mid(strAppVal, InStr(strAppVal, "^") + 1))
                                            End If
                                        ElseIf (GST_Software = 1 Or json = 1) And iskipfill = 2 And z = Endg Then
                                            Data = MSFGforms.get_TextMatrix(x, iChkingIndexCol) '14072020
                                            Data = Mid(Data, InStr(Data, "|") + 1)
                                            MSFGforms.set_TextMatrix(x, iChkingIndexCol, Data)
                                            If Trim(Mid(Data, 1, 1)) = "^" Then
                                                MSFGforms.set_TextMatrix(x, iChkingIndexCol, Mid(Data, InStr(Data, "^") + 1))
                                            End If

                                            If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                                strAppVal = MSFGforms.get_TextMatrix(x, 0)
                                                If Trim(strAppVal) <> "" Then
                                                    strAppVal = Mid(strAppVal, InStr(strAppVal, "|") + 1)
                                                    MSFGforms.set_TextMatrix(x, 0, strAppVal)
                                                    If Trim(Mid(strAppVal, 1, 1)) = "^" Then
                                                        MSFGforms.set_TextMatrix(x, 0, Mid(strAppVal, InStr(strAppVal, "^") + 1))
                                                    End If
                                                End If
                                            End If

                                        End If
                                        ' Resumes the next label search on the row after this
                                        ' match, which matters only when labels are sorted.
                                        Lbl_SearchStartRow = x + 1
                                        Exit For
                                    End If
                                Next
                                ' When no label matched, the For loop leaves x at Rows; it is set
                                ' to 0 before it is passed to XMLReplace.
                                If x > MSFGforms.Rows - 1 Then x = 0
                                ' The row's value is the text before the first separator, so
                                ' "10|20|" gives "10". Without a separator, the whole cell text is
                                ' used.
                                If InStr(StrTemp_iskipfill, strseperator) Then
                                    ConValue = Trim(Mid(StrTemp_iskipfill, 1, InStr(StrTemp_iskipfill, strseperator) - 1))
                                Else
                                    ConValue = StrTemp_iskipfill
                                End If
                                ' ONLY FOR E-FILE
                                If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                    If InStr(StrAppFirstValue, strseperator) Then
                                        StrAppFirstValue = Trim(Mid(StrAppFirstValue, 1, InStr(StrAppFirstValue, strseperator) - 1))
                                    End If
                                    If Trim(StrAppFirstValue) <> "" Then
                                        msfgxml.set_TextMatrix(y, 33, StrAppFirstValue)
                                        msfgxml.set_TextMatrix(y, msfgxml.Cols - 4, "")
                                    End If
                                    If GST_Software = 1 Then
                                        strAxis = msfgxml.get_TextMatrix(y, 4)
                                        ' A "%RI%" marker in the axis text is resolved with
                                        ' ReplaceCategoryToIndex_RM using the column 0 value.
                                        If InStr(1, Trim(strAxis), "%RI%", vbTextCompare) > 0 Then
                                            msfgxml.set_TextMatrix(y, 4, ReplaceCategoryToIndex_RM(strAxis, StrAppFirstValue))
                                        End If
                                    End If
                                End If

                                strAxis = msfgxml.get_TextMatrix(y, 4)
                                ' A "$%CURXMLVAL$%" placeholder in the axis text is replaced with
                                ' the raw value, evaluated as a formula against frmmain.msfg1, and
                                ' stored back in column 4.
                                If InStr(1, Trim(strAxis), "$%CURXMLVAL$%", vbTextCompare) > 0 Then
                                    msfgxml.set_TextMatrix(y, 4, get_result_from_formula(frmmain.msfg1, Replace(Trim(strAxis), "$%CURXMLVAL$%", ConValue)))
                                End If

                                strAttr = msfgxml.get_TextMatrix(y, 10)

                                ' For a row marked "$%NOCONV$%" in column 0, the CSV gets the
                                ' value before conversion; otherwise it is left empty here and
                                ' filled with the converted value after XMLConFormula.
                                If lRow <> -1 Then
                                    If msfgxml.get_TextMatrix(y, 0) = "$%NOCONV$%" Then
                                        strCSVXMLValue = ConValue
                                    Else
                                        strCSVXMLValue = "" ''There is no value insaid CSVCell then strCSVXMLValue will be blank after Call XMLConFormula
                                    End If
                                End If

                                ' Conversion runs before XMLReplace and validation, so both of
                                ' those see the converted value; the raw value survives only for
                                ' the CSV case above.
                                ConValue = XMLConFormula(msfgxml, ConValue, strAttr)
                                XMLReplace(msfgxml, ConValue, y, x, Specialxmlflag, , json, , strAttr)

                                'Below validation is done using XSD file during EXTRACTION
                                strMsg = XMLValidateData(msfgxml, y, ConValue, Specialxmlflag, , json)

                                ' The second-to-last column keeps the unescaped value, so it is
                                ' stored before the XML and JSON escaping below.
                                msfgxml.set_TextMatrix(y, msfgxml.Cols - 2, ConValue)
                                If lRow <> -1 Then
                                    If strCSVXMLValue = "" Then strCSVXMLValue = ConValue
                                    strErrMsg = ""
                                    ProcessCSVAtachmentRow(msfgxml, lRow, y, , True, strCSVXMLValue, strErrMsg)
                                    If strErrMsg <> "" Then
                                        error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                                        Exit Function
                                    End If
                                End If
                                ' The last character of the validation message is dropped before
                                ' it is stored in the third-from-last column. Setting the flag
                                ' makes this call return True.
                                If strMsg <> "" Then ' If there is validation error in XML not filled the value in the fields.
                                    strMsg = Mid(strMsg, 1, Len(strMsg) - 1)
                                    msfgxml.set_TextMatrix(y, msfgxml.Cols - 3, strMsg)
                                    flexRegHead_flag = True ' 08102012
                                End If

                                ' Backslashes are doubled before quotes are escaped, so that the
                                ' backslash added in front of a quote is not doubled again: a"b\
                                ' becomes a\"b\\.
                                If json = 1 Then strprogjson = Replace(Replace(ConValue, "\", "\\"), """", "\""")

                                ' "&" is escaped first so the "&" inside "&gt;" and "&lt;" is not
                                ' escaped again: "a<b&c" becomes "a&lt;b&amp;c". JSON escaping has
                                ' already run on the value above, so the JSON line carries no XML
                                ' entities.
                                ConValue = Replace(Replace(Replace(ConValue, "&", "&amp;"), ">", "&gt;"), "<", "&lt;")
                                ' Replace substitutes every occurrence of the label in the line,
                                ' not only the first.
                                strprog = Replace(strline, Lable, ConValue)

                                If json = 1 Then
                                    strProgNewjson = Replace(strprogxml, Lable, strprogjson)
                                    msfgxml.set_TextMatrix(y, 24, Space(MatchingPosition) & strProgNewjson)
                                End If

                                msfgxml.set_TextMatrix(y, 7, Space(MatchingPosition) & strprog)

                            End If

                        End If
                    Else
                        ' Takes the tag name between "<" and the first ">": "<Amt>0</Amt>" gives
                        ' "Amt". Only lines carrying both "<Amt>" and "</Amt>" are filled, so an
                        ' opening tag with attributes does not qualify.
                        strTemp = Mid(strline, 2, InStr(1, strline, ">") - 2)
                        If InStr(1, strline, "<" & strTemp & ">") > 0 And InStr(1, strline, "</" & strTemp & ">") > 0 Then
                            ' We have to fill the value in non labled element. 
                            StrTemp_iskipfill = ""

                            ' Column 8 supplies the value, and "-" or an empty cell means no
                            ' value.
                            TotalAddNow = msfgxml.get_TextMatrix(y, 8) '23072015
                            If TotalAddNow <> "-" And TotalAddNow <> "" Then StrTemp_iskipfill = TotalAddNow

                            XMLReplace(msfgxml, StrTemp_iskipfill, y, , Specialxmlflag, , json)
                            'Below validation is done using XSD file during EXTRACTION
                            strMsg = XMLValidateData(msfgxml, y, StrTemp_iskipfill, Specialxmlflag, , json)


                            ' The line is read again after XMLReplace has run, so the rebuild
                            ' starts from the grid's current text.
                            strprog = msfgxml.get_TextMatrix(y, 7)
                            ' strTemp1 is the opening tag through its first ">"; the new value is
                            ' inserted after it.
                            strTemp1 = Mid(strprog, 1, InStr(1, strprog, ">"))
                            If json = 1 Then
                                strprogxml = Trim(msfgxml.get_TextMatrix(y, 24))

                                strDataType = msfgxml.get_TextMatrix(y, 12) '17062022
                                ' Number, integer and boolean types keep the JSON line up to the
                                ' colon, so the value is written unquoted. Other types keep up to
                                ' and including the opening quote, so "amt":"0" gives the start
                                ' "amt":".
                                If UCase(strDataType) = "INTEGER" Or UCase(strDataType) = "NUMBER" Or
                                UCase(strDataType) = "BOOLEAN" Then
                                    strProgNewjsonStart = Mid(strprogxml, 1, InStr(1, strprogxml, ":"))
                                Else
                                    strProgNewjsonStart = Mid(strprogxml, 1, InStr(1, strprogxml, ":""") + 1)
                                End If
                            End If

                            If Trim(StrTemp_iskipfill) = "" Then
                                ' ONLY FOR E-FILE
                                If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                                    If Trim(UCase(msfgxml.get_TextMatrix(y, 35))) = "TRUE" Then  ' This code is for element flag Y, Update Special Flag also
                                        strTemp1 = Mid(strTemp1, 1, Len(strTemp1) - 1) & " " & xml_Nillablestr & Mid(strTemp1, Len(strTemp1))
                                    End If
                                End If

                            End If

                            ' strTemp is everything from the first "</", that is, the closing tag
                            ' and anything after it.
                            strTemp = Mid(strprog, InStr(1, strprog, "</"))

                            If json = 1 Then

                                strDataType = msfgxml.get_TextMatrix(y, 12) '17062022
                                If UCase(strDataType) = "INTEGER" Or UCase(strDataType) = "NUMBER" Or
                                UCase(strDataType) = "BOOLEAN" Then
                                    strProgNewjsonEnt = Mid(strprogxml, InStr(1, strprogxml, ":") + 1)
                                Else
                                    ' For quoted types, the JSON tail starts at the last quote, so
                                    ' "amt":"0" gives the tail ", which closes the new string
                                    ' value.
                                    strProgNewjsonEnt = Mid(strprogxml, InStrRev(strprogxml, """"))
                                End If
                            End If


                            msfgxml.set_TextMatrix(y, msfgxml.Cols - 2, StrTemp_iskipfill)


                            If lRow <> -1 Then
                                strErrMsg = ""
                                ProcessCSVAtachmentRow(msfgxml, lRow, y, , True, StrTemp_iskipfill, strErrMsg)
                                If strErrMsg <> "" Then
                                    error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                                    Exit Function
                                End If
                            End If
                            If strMsg <> "" Then
                                ' If there is validation error in XML not filled the value in the fields.
                                strMsg = Mid(strMsg, 1, Len(strMsg) - 1)
                                msfgxml.set_TextMatrix(y, msfgxml.Cols - 3, strMsg)
                                flexRegHead_flag = True
                            End If

                            If json = 1 Then strProgNewjson = Replace(Replace(StrTemp_iskipfill, "\", "\\"), """", "\""")

                            StrTemp_iskipfill = Replace(Replace(Replace(StrTemp_iskipfill, "&", "&amp;"), ">", "&gt;"), "<", "&lt;")
                            If Lable <> "" Then
                                Newfstg = Replace(strline, Lable, StrTemp_iskipfill)
                                If json = 1 Then strprojson = Replace(strprogxml, Lable, strProgNewjson)
                            Else
                                ' The element is rebuilt as opening tag, escaped value and closing
                                ' tag, which drops whatever text sat between the tags before.
                                Newfstg = Trim(strTemp1 & StrTemp_iskipfill & strTemp)
                                If json = 1 Then strprojson = Trim(strProgNewjsonStart & strProgNewjson & strProgNewjsonEnt)
                            End If
                            If json = 1 Then
                                msfgxml.set_TextMatrix(y, 24, Space(MatchingPosition) & strprojson)
                            End If
                            msfgxml.set_TextMatrix(y, 7, Space(MatchingPosition) & Newfstg)
                        End If
                    End If

                    y = y + 1
                Loop
                ' duplicateLines is the span of the block just filled, which is the distance the
                ' next pass's end must lie from its start.
                duplicateLines = Endrow - iGroupStartRow
                ' Long_row is set only by a nested call. Rows added since its snapshot are counted
                ' into Rc for the return value and subtracted from the span, so the span reflects
                ' the block without those insertions.
                If Long_row > 0 Then
                    Rc = Rc + (msfgxml.Rows - Long_row)  '13032013  Last Group Make sure
                    duplicateLines = duplicateLines - (msfgxml.Rows - Long_row)
                End If

                If GST_Software = 1 Or json = 1 Then Prev_GroupStart = iGroupStartRow '02092013
                ' The next pass begins on the row right after this block, which is where
                ' DuplicateGridRows was given Endrow + 1.
                iGroupStartRow = Endrow + 1
                ''''================= E-Tds.
                If GST_Software = 1 Or json = 1 Then

                    ' The previous end is shifted by the distance the start moved. With testcol
                    ' 15, a previous start of 10 and a new start of 16, Endrow becomes 21, and
                    ' Spaceover grows by 5 + 16 - 21 = 0 when no rows were inserted.
                    Endrow = testcol + (iGroupStartRow - Prev_GroupStart)
                    testcol = Endrow
                    Spaceover = Spaceover + (duplicateLines + iGroupStartRow - testcol)
                Else
                    ' Without nesting adjustments the span is reused: a block on rows 10 to 15
                    ' gives span 5, and the next pass runs from 16 to 21.
                    Endrow = duplicateLines + iGroupStartRow
                End If
                ' The progress bar advances once every 10 passes and wraps to 0 when it reaches
                ' its maximum.
                If z Mod 10 = 0 Then
                    If frmReport.pbar_frm1(2).Value >= frmReport.pbar_frm1(2).Maximum Then frmReport.pbar_frm1(2).Value = 0
                    frmReport.pbar_frm1(2).Value += 1
                End If
            Next
        Else
            ' Single-pass path: the label value has no separator, so the block's rows are filled
            ' once, each with a whole cell value.
            If iCSVFlag = 1 Then
                ' ONLY FOR E-FILE
                strErrMsg = ""
                ProcessCSVAtachmentRow(msfgxml, lRow, iGroupStartRow, Endg, , , strErrMsg)
                If strErrMsg <> "" Then
                    error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                    Exit Function
                End If
            Else
                lRow = -1
            End If
            firstrow = iGroupStartRow + 1
            If FreeElcase_flag Then firstrow = iGroupStartRow '02092013
            ' A For loop is enough here because this path makes no nested calls and inserts no
            ' rows, so Endrow stays fixed.
            For y = firstrow To Endrow
                strline = msfgxml.get_TextMatrix(y, 7)
                MatchingPosition = InStr(1, strline, "<") - 1
                strline = Trim(strline)
                If json = 1 Then strprogxml = Trim(msfgxml.get_TextMatrix(y, 24))
                Lable = ""
                If InStr(1, strline, "~") Then ' The Xml Lable will be starting and ending with tilde(~) symbol
                    Lable = Mid(strline, InStr(1, strline, "~"))
                    Lable = Mid(Lable, 1, InStr(InStr(1, Lable, "~") + 1, Lable, "~"))
                    If IslabelSorted = 0 Then Lbl_SearchStartRow = 1
                    ConData = ""
                    For x = Lbl_SearchStartRow To MSFGforms.Rows - 1

                        If InStr(1, MSFGforms.get_TextMatrix(x, 1), Lable, vbBinaryCompare) Then

                            StrTemp_iskipfill = MSFGforms.get_TextMatrix(x, iChkingIndexCol) '14072020
                            ' A cell made only of "^" characters (with "|"), or any cell in "^"
                            ' state, is cut through the first "^" and yields an empty value for
                            ' this row.
                            If iskipfill = 1 Or (Trim(StrTemp_iskipfill) <> "" And Trim(Replace(StrTemp_iskipfill, "^", "")) = "" And strseperator = "|") Then
                                MSFGforms.set_TextMatrix(x, iChkingIndexCol, Mid(StrTemp_iskipfill, InStr(StrTemp_iskipfill, "^") + 1))

                                ConData = "" '09022015

                                If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                    StrAppFirstValue = ""
                                    strAppVal = MSFGforms.get_TextMatrix(x, 0)
                                    If Trim(strAppVal) <> "" Then
                                        MSFGforms.set_TextMatrix(x, 0, Mid(strAppVal, InStr(strAppVal, "^") + 1))
                                    End If
                                End If
                            ElseIf ((GST_Software = 1 Or json = 1) And iskipfill = 2) Or (Trim(StrTemp_iskipfill) <> "" And Trim(Replace(StrTemp_iskipfill, "|", "")) = "" And strseperator = "`") Then
                                StrTemp_iskipfill = Mid(StrTemp_iskipfill, InStr(StrTemp_iskipfill, "|") + 1)

                                MSFGforms.set_TextMatrix(x, iChkingIndexCol, StrTemp_iskipfill)
                                If Trim(Mid(StrTemp_iskipfill, 1, 1)) = "^" Then
                                    MSFGforms.set_TextMatrix(x, iChkingIndexCol, Mid(StrTemp_iskipfill, InStr(StrTemp_iskipfill, "^") + 1))
                                End If

                                ConData = "" '12022015
                                If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                                    StrAppFirstValue = MSFGforms.get_TextMatrix(x, 0)
                                    If Trim(StrAppFirstValue) <> "" Then
                                        StrAppFirstValue = Mid(StrAppFirstValue, InStr(StrAppFirstValue, "|") + 1)
                                        MSFGforms.set_TextMatrix(x, 0, StrAppFirstValue)
                                        If Trim(Mid(StrAppFirstValue, 1, 1)) = "^" Then
                                            MSFGforms.set_TextMatrix(x, 0, Mid(StrAppFirstValue, InStr(StrAppFirstValue, "^") + 1))
                                        End If
                                    End If
                                    StrAppFirstValue = ""
                                End If
                            Else
                                ' Unlike the repeating path, the whole trimmed cell is used as the
                                ' value, and the cell is left unchanged.
                                ConData = Trim(MSFGforms.get_TextMatrix(x, iChkingIndexCol)) '14072020

                                If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then StrAppFirstValue = Trim(MSFGforms.get_TextMatrix(x, 0)) '25072015
                            End If
                            Lbl_SearchStartRow = x + 1
                            Exit For
                        End If

                    Next
                    ' A label that matched no row leaves x at Rows; it is reset to 0 for
                    ' XMLReplace.
                    If x > MSFGforms.Rows - 1 Then x = 0
                    If GST_Software = 1 Or (ay_First_part >= 2023 And bln_IndexSearchFALSE) Then '25072015
                        If Trim(StrAppFirstValue) <> "" Then msfgxml.set_TextMatrix(y, 33, StrAppFirstValue)
                        If GST_Software = 1 Then
                            strAxis = msfgxml.get_TextMatrix(y, 4)
                            If InStr(1, Trim(strAxis), "%RI%", vbTextCompare) > 0 Then
                                msfgxml.set_TextMatrix(y, 4, ReplaceCategoryToIndex_RM(strAxis, StrAppFirstValue))
                            End If
                        End If
                    End If

                    strAxis = msfgxml.get_TextMatrix(y, 4)
                    If InStr(1, Trim(strAxis), "$%CURXMLVAL$%", vbTextCompare) > 0 Then
                        ' The placeholder is filled with the raw value before conversion, as in
                        ' the repeating path.
                        msfgxml.set_TextMatrix(y, 4, get_result_from_formula(frmmain.msfg1, Replace(Trim(strAxis), "$%CURXMLVAL$%", ConData)))
                    End If

                    strAttr = msfgxml.get_TextMatrix(y, 10)

                    If lRow <> -1 Then
                        If msfgxml.get_TextMatrix(y, 0) = "$%NOCONV$%" Then
                            strCSVXMLValue = ConData
                        Else
                            strCSVXMLValue = "" ''There is no value insaid CSVCell then strCSVXMLValue will be blank after Call XMLConFormula
                        End If
                    End If

                    ' From here each labelled row follows the same convert, replace, validate,
                    ' store, CSV, escape and rewrite sequence as in the repeating path, using
                    ' ConData.
                    ConData = XMLConFormula(msfgxml, ConData, strAttr)
                    XMLReplace(msfgxml, ConData, y, x, Specialxmlflag, , json, , strAttr)
                    'Below validation is done using XSD file during EXTRACTION
                    strMsg = XMLValidateData(msfgxml, y, ConData, Specialxmlflag, , json)

                    msfgxml.set_TextMatrix(y, msfgxml.Cols - 2, ConData)

                    If lRow <> -1 Then
                        If strCSVXMLValue = "" Then strCSVXMLValue = ConData
                        strErrMsg = ""
                        ProcessCSVAtachmentRow(msfgxml, lRow, y, , True, strCSVXMLValue, strErrMsg)
                        If strErrMsg <> "" Then
                            error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                            Exit Function
                        End If
                    End If
                    If strMsg <> "" Then ' If there is validation error in XML not filled the value in the fields.
                        strMsg = Mid(strMsg, 1, Len(strMsg) - 1)
                        msfgxml.set_TextMatrix(y, msfgxml.Cols - 3, strMsg)
                        flexRegHead_flag = True
                    End If

                    If json = 1 Then strprogjson = Replace(Replace(ConData, "\", "\\"), """", "\""")

                    ConData = Replace(Replace(Replace(ConData, "&", "&amp;"), ">", "&gt;"), "<", "&lt;")

                    strprog = Replace(strline, Lable, ConData)
                    If json = 1 Then
                        strprojson = Replace(strprogxml, Lable, strprogjson)
                        msfgxml.set_TextMatrix(y, 24, Space(MatchingPosition) & strprojson)
                    End If
                    msfgxml.set_TextMatrix(y, 7, Space(MatchingPosition) & strprog)
                Else
                    ' Unlabelled leaf elements are rebuilt from the column 8 default just as in
                    ' the repeating path.
                    strTemp = Mid(strline, 2, InStr(1, strline, ">") - 2)
                    If InStr(1, strline, "<" & strTemp & ">") > 0 And InStr(1, strline, "</" & strTemp & ">") > 0 Then
                        ' We have to fill the value in non labled element
                        ConData = ""
                        TotalAddNow = msfgxml.get_TextMatrix(y, 8)
                        If TotalAddNow <> "-" And TotalAddNow <> "" Then ConData = TotalAddNow
                        XMLReplace(msfgxml, ConData, y, , Specialxmlflag, , json)
                        'Below validation is done using XSD file during EXTRACTION
                        strMsg = XMLValidateData(msfgxml, y, ConData, Specialxmlflag, , json)

                        strprog = msfgxml.get_TextMatrix(y, 7)
                        strTemp1 = Mid(strprog, 1, InStr(1, strprog, ">"))
                        If json = 1 Then
                            strprogxml = Trim(msfgxml.get_TextMatrix(y, 24))
                            strDataType = msfgxml.get_TextMatrix(y, 12) '17062022
                            If UCase(strDataType) = "INTEGER" Or UCase(strDataType) = "NUMBER" Or
                            UCase(strDataType) = "BOOLEAN" Then
                                strProgNewjsonStart = Mid(strprogxml, 1, InStr(1, strprogxml, ":"))
                            Else
                                strProgNewjsonStart = Mid(strprogxml, 1, InStr(1, strprogxml, ":""") + 1)
                            End If
                        End If

                        If Trim(ConData) = "" Then
                            ' ONLY FOR E-FILE
                            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                                If Trim(UCase(msfgxml.get_TextMatrix(y, 35))) = "TRUE" Then  ' This code is for element flag Y, Update Special Flag also
                                    strTemp1 = Mid(strTemp1, 1, Len(strTemp1) - 1) & " " & xml_Nillablestr & Mid(strTemp1, Len(strTemp1))
                                End If
                            End If

                        End If

                        strTemp = Mid(strprog, InStr(1, strprog, "</"))

                        If json = 1 Then
                            strDataType = msfgxml.get_TextMatrix(y, 12) '17062022
                            If UCase(strDataType) = "INTEGER" Or UCase(strDataType) = "NUMBER" Or
                            UCase(strDataType) = "BOOLEAN" Then
                                strProgNewjsonEnt = Mid(strprogxml, InStr(1, strprogxml, ":") + 1)
                            Else
                                strProgNewjsonEnt = Mid(strprogxml, InStrRev(strprogxml, """"))
                            End If
                        End If

                        msfgxml.set_TextMatrix(y, msfgxml.Cols - 2, ConData)

                        If lRow <> -1 Then
                            strErrMsg = ""
                            ProcessCSVAtachmentRow(msfgxml, lRow, y, , True, ConData, strErrMsg)
                            If strErrMsg <> "" Then
                                error_desc = error_desc & " ," & strErrMsg & "(CreteFlexibleGroups)"
                                Exit Function
                            End If
                        End If
                        If strMsg <> "" Then
                            ' If there is validation error in XML not filled the value in the fields.
                            strMsg = Mid(strMsg, 1, Len(strMsg) - 1)
                            msfgxml.set_TextMatrix(y, msfgxml.Cols - 3, strMsg)
                            flexRegHead_flag = True
                        End If

                        If json = 1 Then strProgNewjson = Replace(Replace(ConData, "\", "\\"), """", "\""")
                        ConData = Replace(Replace(Replace(ConData, "&", "&amp;"), ">", "&gt;"), "<", "&lt;")
                        If Lable <> "" Then
                            Newfstg = Replace(strline, Lable, ConData)
                            If json = 1 Then strprojson = Replace(strprogxml, Lable, strProgNewjson)

                        Else
                            Newfstg = Trim(strTemp1 & ConData & strTemp)
                            If json = 1 Then strprojson = Trim(strProgNewjsonStart & strProgNewjson & strProgNewjsonEnt)
                        End If
                        msfgxml.set_TextMatrix(y, 7, Space(MatchingPosition) & Newfstg)
                        If json = 1 Then msfgxml.set_TextMatrix(y, 24, Space(MatchingPosition) & strprojson)
                    End If
                End If

                ' The progress counter steps on every tenth grid row here, not every tenth pass.
                If y Mod 10 = 0 Then
                    If frmReport.pbar_frm1(2).Value >= frmReport.pbar_frm1(2).Maximum Then frmReport.pbar_frm1(2).Value = 0
                    frmReport.pbar_frm1(2).Value += 1
                End If
            Next
        End If

        CreteFlexibleGroups = flexRegHead_flag ' For Register Headings in XML.

        ' The ByRef start row returns a row count, not a row: a single-pass block from 10 to 15
        ' with no duplicates returns 5. Callers add it to the block start row to reach the block's
        ' last row. After repeating passes, Endrow - iGroupStartRow is the span of the would-be
        ' next pass, and SkipLines, Rc and Spaceover add the rows that were inserted.
        iGroupStartRow = SkipLines + (Endrow - iGroupStartRow) + Rc
        ''''================= E-Tds.
        If GST_Software = 1 Or json = 1 Then iGroupStartRow = iGroupStartRow + Spaceover


        Exit Function
' Any runtime error lands here: the description is appended to error_desc and written to the error
' log only, with the progress display left as it is.
Err_CreteFlexibleGroups:
        error_desc = error_desc & " ," & Err.Description & Space(10) & "CreteFlexibleGroups"
        Dim Errmsg As String = Err.Description & Space(10) & "CreteFlexibleGroups"
        Dim hideprogress As Boolean = False
        Dim boolwriteerrlogonly As Boolean = True

        msglog(Errmsg, hideprogress, boolwriteerrlogonly)

    End Function
End Module
