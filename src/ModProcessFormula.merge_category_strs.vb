' Builds a ß-separated list of cell values from one category block of a grid, chosen by a formula
' code that holds a grid name, a category name and a keyword followed by column numbers. The code
' is uppercased and stripped of its `OGRID`, `NB` and `MV` flags, and then its grid name picks a
' grid. For MIS, values are read straight from a database table and returned at once. Otherwise
' the category and keyword tail are parsed, searchforcategory finds the first row of the block,
' and rows are walked while column 14 still holds the category. A UNIQUE tail drops repeated
' value/text pairs and widens repeated values with their text; without it every non-blank value is
' joined.
Imports ADODB
Partial Module ModProcessFormula
    ''' <summary>
    ''' code is ByRef and is rewritten in place, so the caller sees it uppercased and without its
    ''' flag markers. No return type is declared, so the result is an Object. Exits that never
    ''' assign it return Nothing, while a found grid with no matching category returns an empty
    ''' string.
    ''' </summary>
    Private Function merge_category_strs(ByRef code As String, ByRef msfgcur As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim cp As String = ""
        Dim grid As AxwingridCAERPV1.Axwingrid
        Dim extra_txt_searched As String
        Dim addstr, catstr, direction As String
        Dim rs As Recordset
        Dim chkrow As Boolean
        Dim colsfrom2, i, rw, sw, breakoncategory As Integer
        Dim val1,
        updatestr, pos, cs, txt_frmCode, onlycurentrowcol, tempstr, unioncode, onlycurentrowtxt As String
        Dim strfrom_arr(), strfrom2_arr() As String
        Dim ctr, indexrow, indexrow2 As Integer
        Dim addflg As Boolean
        Dim tempstr2 As String
        Dim m As Integer
        Dim str_temptxt As String
        Dim chkcustomstr As Boolean
        Dim tmpcstr As String
        Dim ocode As String
        Dim columnnamefromwhereitenterscode As String
        Dim oncode, isSearchForListOfBankNameInText As Boolean
        Dim gridcode, tempstr_col_txt, tempstr_col_num, gcatdatastr As String
        Dim posIN, posUP, posDN As Integer
        pos = ""
        grid = Nothing
        tempstr = ""
        tempstr_col_txt = ""
        extra_txt_searched = ""
        tempstr_col_num = ""
        addstr = ""
        code = UCase(code)
        ocode = ""
        columnnamefromwhereitenterscode = ""
        gcatdatastr = ""
        'if incategory no have form name its searched in the current grid else the selected define in incategory
        If InStr(1, code, "`OGRID`", vbTextCompare) > 0 Then
            code = Replace(code, "`OGRID`", "", 1, -1, vbTextCompare)
            ' `OGRID` only matters for @ grid names, where it stops the GST return grid from being
            ' chosen.
            oncode = True
        End If
        If InStr(1, code, "`NB`", vbTextCompare) > 0 Then
            code = Replace(code, "`NB`", "", 1, -1, vbTextCompare)
            ' `NB` makes the plain, non-UNIQUE row walk skip rows whose column 1 is blank, or
            ' column 3 for blocks marked F.
            isSearchForListOfBankNameInText = True
        End If
        If InStr(1, code, "`MV`", vbTextCompare) > 0 Then
            ' `MV`col,value`MV` sets a row filter: ocode becomes the column number before the
            ' comma and columnnamefromwhereitenterscode the text after it, and the whole marked
            ' segment is removed from code. Example: `MV`2,SALES`MV` keeps only rows whose column
            ' 2 reads SALES.
            ocode = Mid(code, InStr(1, code, "`MV`", vbTextCompare) + Len("`MV`"))
            ocode = Mid(ocode, 1, InStr(1, ocode, "`MV`", vbTextCompare) - 1)
            code = Replace(code, "`MV`" & ocode & "`MV`", "", 1, -1, vbTextCompare)
            columnnamefromwhereitenterscode = Mid(ocode, InStr(1, ocode, ",") + 1)
            ocode = Mid(ocode, 1, InStr(1, ocode, ",") - 1)
            chkcustomstr = True
        End If
        ' gridcode is the text between the first character and the first comma, so "(ME,..." gives
        ' ME. A code without a comma gives Mid a negative length and ends in ErrHandler.
        gridcode = Mid(code, 2, InStr(code, ",") - 2)
        'ORIGINAL CODE WAS NOT WORKING PROPERLY FOR COLUMN VALUE BUT WORKING FINE FOR TEXT VAL
        If InStr(1, code, ",") > 0 And GST_Software = 1 Then
            ' addstr is the text after the fifth comma up to the first ), and it is only set under
            ' GST_Software = 1. Each nested test stops if a comma is missing, which leaves addstr
            ' empty. Example: "(G,A,B,C,D,HEAD)" gives HEAD.
            catstr = Mid(code, InStr(1, code, ",") + 1)
            If InStr(1, catstr, ",") > 0 Then
                catstr = Mid(catstr, InStr(1, catstr, ",") + 1)
                If InStr(1, catstr, ",") > 0 Then
                    catstr = Mid(catstr, InStr(1, catstr, ",") + 1)
                    If InStr(1, catstr, ",") > 0 Then
                        catstr = Mid(catstr, InStr(1, catstr, ",") + 1)
                        If InStr(1, catstr, ",") > 0 Then
                            addstr = Mid(catstr, InStr(1, catstr, ",") + 1, InStr(1, catstr, ")") - InStr(1, catstr, ",") - 1)
                        End If
                    End If
                End If
            End If
        End If
        Select Case gridcode
            Case Is = "PINFO"
                grid = MDIItax.MSFG_Pinfo
            Case Is = "ME"
                grid = msfgcur
            Case Is = "PARENT"
                ' Only frmfbt is resolved here; a parent of any other form leaves grid as Nothing.
                val1 = UCase(msfgcur.FindForm.Name)
                If val1 = "FRMFBT" Then
                    grid = frmfbt.msfg1
                End If
            Case Is = "MIS"
                val1 = frmmain.txtname(2).Text
                ' The MIS table suffix is the 4th and the last character of frmmain.txtname(2), so
                ' the text ABCDEFG selects table MISDG.
                val1 = Mid(val1, 4, 1) & Mid(val1, Len(val1), 1)
                rs = New Recordset
                updatestr = Mid(code, InStr(code, ",") + 1)
                ' A ",," splits the rest of the code into a column name and a lookup name, and the
                ' closing character is dropped. Example: "(MIS,ADDRESS,,RAM)" gives updatestr
                ' ADDRESS and pos RAM.
                If InStr(1, updatestr, ",,") > 0 Then
                    pos = Mid(updatestr, InStr(updatestr, ",,") + 2)
                    updatestr = Mid(updatestr, 1, InStr(updatestr, ",,") - 1)
                    pos = Mid(pos, 1, Len(pos) - 1)
                Else
                    updatestr = Mid(updatestr, 1, Len(updatestr) - 1)
                End If
                Select Case updatestr
                    Case Is = "NAME"
                        ' NAME joins every non-blank trimmed Name with ß and then drops the last
                        ' separator.
                        rs.Open("Select Name from MIS" & val1, conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                        While Not rs.EOF
                            If Not IsDBNull(rs.Fields("Name").Value) Then
                                tmpcstr = Trim(rs.Fields("Name").Value)
                                If tmpcstr <> "" Then cp = cp & tmpcstr & "ß"
                            End If
                            rs.MoveNext()
                        End While
                        If Len(cp) > 0 Then cp = Mid(cp, 1, Len(cp) - 1)
                    Case Else
                        ' Any other column is read for the row whose name equals pos. The value is
                        ' kept only when exactly one row matches; a second row clears it to an
                        ' empty string.
                        rs.Open("Select " & updatestr & " from MIS" & val1 & " where name='" & Replace(pos, "'", "''") & "'", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                        If rs.EOF = False Then
                            If Not IsDBNull(rs.Fields(updatestr).Value) Then cp = rs.Fields(updatestr).Value
                            rs.MoveNext()
                            If rs.EOF = False Then cp = ""
                        End If
                End Select
                ' MIS returns here, before any grid work, and the recordset is closed after the
                ' result is set.
                merge_category_strs = cp
                rs.Close()
                rs = Nothing
                Exit Function
            Case Is = "ITRDATAENTRY"
                ' A blank Tag on the data-entry grid makes the function return Nothing.
                grid = MDIItax.MSFGFRM1(1)
                If Trim(MDIItax.MSFGFRM1(1).Tag) = "" Then
                    Exit Function
                End If
            Case Is = "3CDDATAENTRY"
                grid = MDIItax.MSFGFRM1(2)
                If Trim(MDIItax.MSFGFRM1(2).Tag) = "" Then
                    Exit Function
                End If
            Case Else
                'use for text or cw1 only(we use cw1 in 3CA report)
                sw = -1

                ' Column 17 of frmmain.msfg1 holds entries of the form name+index, and the number
                ' after + picks the MSFGsw grid. With @, the row is found through searchforindex
                ' by the name after @. Without @, every row is scanned for an exact,
                ' case-insensitive match on the part before +.
                If (Mid(gridcode, 1, 1) = "@") And GST_Software = 1 Then
                    gridcode = Mid(gridcode, 2)
                    indexrow = searchforindex(frmmain.msfg1, gridcode, 0, 0, chkrow)
                    tempstr = frmmain.msfg1.TextMatrix(indexrow, 17)
                    If InStr(1, tempstr, "+") > 0 Then
                        sw = Val(Mid(tempstr, InStr(1, tempstr, "+") + 1))

                        ' When the GST return grid is loaded it is used instead, unless `OGRID`
                        ' was given.
                        If GSTRreturnGridLoaded = 1 And Not oncode Then
                            grid = MDIItax.MSFG_GST
                        Else
                            grid = frmmain.MSFGsw(sw)
                        End If
                    End If
                    ' If no + entry is found, sw stays at -1 and the function returns Nothing.
                    If sw = -1 Then Exit Function
                Else
                    For i = 0 To frmmain.msfg1.Rows - 1
                        tempstr = frmmain.msfg1.TextMatrix(i, 17)
                        If InStr(1, tempstr, Trim(gridcode), vbTextCompare) > 0 Then
                            If InStr(1, tempstr, "+") > 0 Then
                                If UCase(Trim(Mid(tempstr, 1, InStr(1, tempstr, "+") - 1))) = UCase(Trim(gridcode)) Then
                                    sw = Val(Mid(tempstr, InStr(1, tempstr, "+") + 1))
                                    grid = frmmain.MSFGsw(sw)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If sw = -1 Then Exit Function
                End If
        End Select
        ' The keyword is found case-sensitively, which works because code was uppercased; IN is
        ' matched at its last occurrence, and of IN, UP and DN the one found last is used.
        ' Example: "XABC IN 4" gives pos "ABC" (the first character is skipped) and cp "4". cp is
        ' taken after the keyword itself.
        updatestr = Mid(code, InStr(code, ",") + 1)
        updatestr = Mid(updatestr, 1, Len(updatestr) - 1)
        posIN = InStrRev(updatestr, "IN")
        posUP = InStrRev(updatestr, "UP")
        posDN = InStrRev(updatestr, "DN")
        ' If none of IN, UP or DN is present, pos and cp keep their initial empty values, and
        ' searchforcategory is given an empty category.
        If posIN > posUP And posIN > posDN Then
            pos = Trim(Mid(updatestr, 2, posIN - 2))
            direction = "IN" : cp = Trim(Mid(updatestr, posIN + 2))
        Else
            If posUP > posDN Then
                pos = Trim(Mid(updatestr, 2, posUP - 2))
                direction = "UP" : cp = Trim(Mid(updatestr, posUP + 2))
            ElseIf posDN > 0 Then
                pos = Trim(Mid(updatestr, 2, posDN - 2))
                direction = "DOWN" : cp = Trim(Mid(updatestr, posDN + 2))
            End If
        End If
        ' With an addstr, the search starts inside a sub-block. The row whose column 8 equals
        ' addstr supplies a name in column 17, and when that name contains +, the category is
        ' searched from the next later row whose column 0 repeats that name. If nothing matches,
        ' colsfrom2 stays 0.
        If Trim(addstr) <> "" And GST_Software = 1 Then
            For i = 0 To grid.Rows - 1
                If UCase(Trim(grid.TextMatrix(i, 8))) = UCase(Trim(addstr)) Then
                    tempstr = grid.TextMatrix(i, 17)
                    If InStr(1, tempstr, "+") > 0 Then
                        For rw = i + 1 To grid.Rows - 1
                            cs = grid.TextMatrix(rw, 0)
                            If UCase(Trim(cs)) = UCase(Trim(tempstr)) Then
                                colsfrom2 = searchforcategory(grid, pos, rw, 0, cs)
                                Exit For
                            End If
                        Next
                    End If
                    Exit For
                End If
            Next
        Else
            colsfrom2 = searchforcategory(grid, pos, 0, 0, "")
        End If
        tempstr = ""
        tempstr2 = ""
        ' colsfrom2 is the first row of the category block; 0 counts as not found and gives an
        ' empty string.
        If colsfrom2 <> 0 Then
            ' A UNIQUE tail takes the value column, the text column and a separator from its first
            ' three comma fields. Example: cp "3,5,-,UNIQUE" gives value column 3, text column 5
            ' and separator "-". With fewer than three commas Mid fails and the function ends in
            ' ErrHandler.
            If InStr(1, cp, "UNIQUE") > 0 Then
                breakoncategory = InStr(1, cp, ",")
                txt_frmCode = Mid(cp, breakoncategory + 1, InStr(breakoncategory + 1, cp, ",") - breakoncategory - 1)
                updatestr = cp : cp = Mid(cp, 1, breakoncategory - 1)
                If (UCase(getGridname(grid)) = UCase("MSFG_Pinfo") Or UCase(grid.Name) = UCase("MSFGFRM1")) And UCase(grid.FindForm.Name) = "MDIITAX" Then
                    ' On MSFG_Pinfo or MSFGFRM1 in MDIItax, column numbers above 35 are moved down
                    ' by 14, so 40 reads column 26. Numbers of 35 and below are used as given.
                    If Val(cp) > 35 Then cp = Val(cp) - 14
                    If Val(txt_frmCode) > 35 Then txt_frmCode = Val(txt_frmCode) - 14
                End If
                ''UNIQUE COLUMN CODE
                breakoncategory = InStr(breakoncategory + 1, updatestr, ",")
                onlycurentrowcol = Mid(updatestr, breakoncategory + 1, InStr(breakoncategory + 1, updatestr, ",") - breakoncategory - 1)
                'END
                gcatdatastr = ""

                'For multiple bank name passing asper txt_ID, txt_BANKacno, txt_BANKADDRESS, txt_BANKIFSC
                If merge_category_strs_dictionary(grid, tempstr2, addflg, colsfrom2, chkcustomstr, ocode, columnnamefromwhereitenterscode, cp, onlycurentrowcol, txt_frmCode, pos) Then
                    tempstr = tempstr2
                Else
                    Do
                        chkrow = True
                        'No Need to grab the same category matching from same category with unique col data On same row
                        If addflg And colsfrom2 = rowsel Then chkrow = False
                        If chkcustomstr Then
                            ' The `MV` filter compares trimmed text case-insensitively against
                            ' column Val(ocode).
                            If UCase(Trim(grid.TextMatrix(colsfrom2, Val(ocode)))) <> UCase(Trim(columnnamefromwhereitenterscode)) Then
                                chkrow = False
                            End If
                        End If
                        'End
                        If chkrow Then
                            cs = Trim(grid.TextMatrix(colsfrom2, cp))
                            If cs <> "" Then
                                str_temptxt = Trim(grid.TextMatrix(colsfrom2, txt_frmCode))
                                ' unioncode joins value, separator and text, so a pair counts as a
                                ' repeat only when both the value and the text match.
                                unioncode = cs & onlycurentrowcol & str_temptxt

                                '' for unique bill in 3cc
                                chkrow = False
                                ' Compare mode 1 makes the repeat test case-insensitive for GST or
                                ' for years from 2018; otherwise it is case-sensitive. Wrapping
                                ' both sides in ß keeps one entry from matching inside a longer
                                ' one.
                                If GST_Software = 1 Or ay_First_part >= 2018 Then
                                    'JULY 2018 Change This changes done To resolve issue in IGST claimed does not appear full in the report
                                    ' for banlance in hand not added issue , issue is in these code matching and solved by same 2 line added code
                                    If (InStr(1, "ß" & tempstr_col_num, "ß" & unioncode & "ß", 1) = 0) Then chkrow = True
                                Else
                                    If (InStr(1, "ß" & tempstr_col_num, "ß" & unioncode & "ß") = 0) Then chkrow = True
                                End If

                                If chkrow Then
                                    ' A value already listed with a different text is noted in
                                    ' extra_txt_searched. tempstr and tempstr_col_txt grow in
                                    ' step, so their split arrays share indexes.
                                    If (InStr(1, "ß" & tempstr, "ß" & cs & "ß") > 0) Then
                                        extra_txt_searched = extra_txt_searched & cs & "ß"
                                    End If
                                    tempstr = tempstr & cs & "ß"
                                    tempstr_col_txt = tempstr_col_txt & str_temptxt & "ß"
                                    tempstr_col_num = tempstr_col_num & unioncode & "ß"
                                End If
                            End If
                        End If
                        colsfrom2 = colsfrom2 + 1
                    Loop While colsfrom2 < grid.Rows - 1 AndAlso grid.TextMatrix(colsfrom2, 14) = pos
                    ' Each value noted as repeated has every matching entry widened with the
                    ' separator and its own text. Example: rows (A,X), (A,Y), (B,Z) with separator
                    ' "-" give AßAßBß and extra Aß, and end as A - XßA - YßB. A widened entry no
                    ' longer equals the bare value, so later repeats of the same token change
                    ' nothing.
                    If Trim(extra_txt_searched) <> "" Then
                        strfrom_arr = Split(tempstr, "ß")
                        If tempstr = "" Then
                            indexrow = -1
                        Else
                            indexrow = UBound(strfrom_arr)
                        End If
                        strfrom2_arr = Split(tempstr_col_txt, "ß")
                        If tempstr_col_txt = "" Then
                            indexrow2 = -1
                        Else
                            indexrow2 = UBound(strfrom2_arr)
                        End If
                        Do Until Trim(extra_txt_searched) = ""
                            onlycurentrowtxt = Mid(extra_txt_searched, 1, InStr(1, extra_txt_searched, "ß") - 1)
                            If Trim(onlycurentrowtxt) <> "" Then
                                For ctr = LBound(strfrom_arr) To indexrow
                                    If Trim(onlycurentrowtxt) = Trim(strfrom_arr(ctr)) Then
                                        strfrom_arr(ctr) = strfrom_arr(ctr) & " " & onlycurentrowcol & " " & strfrom2_arr(ctr)
                                    End If
                                Next
                            End If
                            extra_txt_searched = Mid(extra_txt_searched, InStr(1, extra_txt_searched, "ß") + 1)
                        Loop
                        tempstr = ""
                        For ctr = LBound(strfrom_arr) To indexrow
                            ' Blank entries are dropped during the rebuild, including the empty
                            ' element that Split leaves after the final ß.
                            If Trim(strfrom_arr(ctr)) <> "" Then tempstr = tempstr & strfrom_arr(ctr) & "ß"
                        Next
                    End If
                End If

                If Len(tempstr) > 0 Then tempstr = Mid(tempstr, 1, Len(tempstr) - 1)
            Else
                cp = Val(cp) 'This condition handles the code for Empty C.Var
                If (UCase(getGridname(grid)) = UCase("MSFG_Pinfo") Or UCase(grid.Name) = UCase("MSFGFRM1")) And UCase(grid.FindForm.Name) = "MDIITAX" Then
                    If Val(cp) > 35 Then cp = Val(cp) - 14
                End If
                ' GST CHANGES START
                If InStr(1, grid.TextMatrix(colsfrom2, 19), "F") = 0 Then
                    m = 1
                Else
                    m = 3
                End If
                'GST CHANGE CODE END

                ''UNIQUE COLUMN CODE
                ''additional code of to reduce the text value concatenation speed 16 april 2020 reduces time from >2000ms or more to>500ms for mainframe table loop
                Do
                    'GST CHANGE CODE
                    If isSearchForListOfBankNameInText = False Or Trim(grid.TextMatrix(colsfrom2, m)) <> "" Then
                        'GST CHANGE CODE
                        cs = Trim(grid.TextMatrix(colsfrom2, (cp)))
                        ''additional code of to reduce the text value concatenation speed
                        If cs <> "" Then gcatdatastr = gcatdatastr & cs & "ß"
                        ''additional code of to reduce the text value concatenation speed
                        If Len(gcatdatastr) > 1000 Then
                            tempstr = tempstr & gcatdatastr : gcatdatastr = ""
                        End If
                        'gst change code
                    End If
                    colsfrom2 = colsfrom2 + 1
                Loop While colsfrom2 < grid.Rows - 1 AndAlso grid.TextMatrix(colsfrom2, 14) = pos
                If Len(gcatdatastr) > 0 Then
                    tempstr = tempstr & gcatdatastr : gcatdatastr = ""
                End If
                ' Unlike the UNIQUE path, repeated values are kept here; only blank cells are left
                ' out, and the final ß is removed.
                If Len(tempstr) > 0 Then tempstr = Mid(tempstr, 1, Len(tempstr) - 1)
            End If
        End If
        merge_category_strs = tempstr
        Exit Function
ErrHandler:
        ' Any runtime error is logged with the function name, such as a grid left as Nothing or a
        ' malformed code. The result is whatever was assigned before the error, which outside the
        ' MIS path is Nothing.
        msglog(Err.Description & Space(10) & "merge_category_strs", 0)
        close_recordsetcommon(rs, 0, 0)
    End Function
End Module
