' Copies one block of rows from a source grid into a report grid, one report line per printable
' source row. It first reads the column layout from column 31 of StartRow and StartRow+1, writes a
' header line carrying the caption and the column count, and then walks rows StartRow to EndRow.
' For each row it evaluates the hide/unhide formulas of column 30 into column 32 and decides
' whether the row prints. It then builds the cell texts from column mappings and column 28
' formulas and writes them, with style, mark and underline data, into report columns 1 to 5 and 9
' onward. Rownum and rpt_grd_rw are ByRef counters advanced per added line and handed back to the
' caller, and any runtime error is logged through msglog and ends the call.
Partial Module modFunction2
    Public Sub subWindowtoReportGrid(ByRef MsfgSub As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, ByRef scheduleno As Integer, ByRef rpt_grd_rw As Integer, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef frmcaption As String, ByRef StartRow As Integer, ByRef EndRow As Integer, Optional ByRef fbtchildprn As Boolean = False)
        On Error GoTo L8
        Dim dec_cols() As Integer = Nothing,
        cols As Integer,
        c As Integer,
        i As Integer,
        itemarray() As String,
        bflg As String,
        tempst As String,
        j As Integer,
        mark_line As String = "",
        k As String = ""

        Dim chart As String,
        formstr As String,
        formula As String,
        ret As String,
        tmphide As Integer,
        pos1 As Integer,
        pos2 As Integer,
        npos As Integer,
        bbal1 As String,
        bremove As Boolean,
        bvalues As Boolean


        ' The count is the text before the first backslash in column 31 of StartRow. Without a
        ' backslash, Mid gets length -1 and raises an error, which jumps to L8.
        cols = Val(Trim(Mid(Trim(MsfgSub.get_TextMatrix(StartRow, 31)), 1, InStr(1, Trim(MsfgSub.get_TextMatrix(StartRow, 31)), "\") - 1)))

        Call set_print_cols(dec_cols, Trim(MsfgSub.get_TextMatrix(StartRow + 1, 31)), cols)

        ' From here cols is the upper bound of dec_cols, not the parsed count, and itemarray is
        ' sized so that indexes 1..cols are usable.
        cols = UBound(dec_cols)
        ReDim itemarray(cols)

        ' Item j is written to report column 9+j-1, so the highest column written is cols+8, which
        ' needs at least cols+9 columns.
        If MSFG_report.Cols < cols + 9 Then
            MSFG_report.Cols = cols + 9
        End If


        If Trim(MsfgSub.get_TextMatrix(StartRow, 19)) = "Q" Then
            mark_line = "Q"
        End If

        ' In a normal print the column count, followed by "¡", is stored on the preceding report
        ' row. A child print instead flags row 0 with CHILD_WINDOW_PRINT.
        If fbtchildprn = False Then
            MSFG_report.set_TextMatrix(rpt_grd_rw - 1, 8, cols & "¡")

            MSFG_report.set_TextMatrix(rpt_grd_rw, 8, cols)
        Else
            MSFG_report.set_TextMatrix(0, 1, "CHILD_WINDOW_PRINT")
        End If
        MSFG_report.Rows = MSFG_report.Rows + 1
        Rownum = Rownum + 1
        rpt_grd_rw = rpt_grd_rw + 1

        MSFG_report.set_TextMatrix(rpt_grd_rw, 9, Trim(frmcaption))

        If fbtchildprn = False Then
            MSFG_report.set_TextMatrix(rpt_grd_rw, 2, "0")
        Else
            MSFG_report.set_TextMatrix(rpt_grd_rw, 2, "S")
        End If

        ' CByte overflows when cols exceeds 255, and the error sends control to L8.
        MSFG_report.set_TextMatrix(rpt_grd_rw, 8, CStr(CByte(cols)))
        MSFG_report.set_TextMatrix(rpt_grd_rw, 3, "B,,11,")
        MSFG_report.set_TextMatrix(rpt_grd_rw, 5, "H11")
        MSFG_report.set_TextMatrix(rpt_grd_rw, 4, "-")
        MSFG_report.set_TextMatrix(rpt_grd_rw, 6, Rownum)
        MSFG_report.set_TextMatrix(rpt_grd_rw, 1, mark_line)
        tmphide = 0
        For i = StartRow To EndRow
            For j = 1 To cols
                itemarray(j) = ""
            Next j
            ' Column 32 is rebuilt on every pass, so results from an earlier call never carry
            ' over.
            MsfgSub.set_TextMatrix(i, 32, "")
            '****************Code for hide/unhide
            tempst = Trim(MsfgSub.get_TextMatrix(i, 30)) + "\"
            pos1 = InStr(1, tempst, "\")

            ' A backslash was appended to the column 30 text so that the last segment is also
            ' handled. Each non-empty segment is a formula: HIDE marks the row and stops, UNHIDE
            ' clears what was gathered, and any other result is appended. For example, results "2"
            ' and "3" give "\2\3".
            While pos1 > 0

                formula = Trim(Mid(tempst, 1, pos1 - 1))
                formstr = ""
                If formula = "" Or formula = "-" Then
                Else
                    ' frow is assigned the current row just before each formula evaluation in this
                    ' routine.
                    frow = i
                    formstr = get_result_from_formula(MsfgSub, formula)
                    If Trim(formstr) = "-" Then
                        formstr = "" 'to remove'-'in hide/unhide struct
                    End If
                    Select Case UCase(formstr)
                        Case "HIDE"
                            MsfgSub.set_TextMatrix(i, 32, "HIDE")
                            Exit While
                        Case "UNHIDE"
                            MsfgSub.set_TextMatrix(i, 32, "")
                        Case Else
                            MsfgSub.set_TextMatrix(i, 32, MsfgSub.get_TextMatrix(i, 32) + "\" + formstr)
                    End Select
                End If
                tempst = Mid(tempst, pos1 + 1)
                pos1 = InStr(1, tempst, "\")
            End While
            '***************************************************
            bbal1 = "0" 'r42ak28 commition adj not printing on report
            bflg = False
            ret = 0
            ' A column 23 text longer than five characters makes column 12's numeric value decide,
            ' further down, whether only the description prints.
            If Len(Trim(MsfgSub.get_TextMatrix(i, 23))) > 5 Then
                ret = Val(Trim(MsfgSub.get_TextMatrix(i, 12)))
            End If

            tempst = Trim(MsfgSub.get_TextMatrix(i, 11))
            formula = Trim(MsfgSub.get_TextMatrix(i, 12))

            ' A blank, "-" or "1" in column 11, combined with one of the listed column 12 codes,
            ' prints the row unconditionally. Any other row prints only if rowwithvalues says so.
            If (tempst = "" Or tempst = "-" Or tempst = "1") And (formula = "6" Or formula = "7" Or formula = "6,7" Or formula = "2,6,7" Or formula = "2,6" Or formula = "2,7" Or formula = "-" Or formula = "") Then
                bflg = True
            Else
                bflg = rowwithvalues(MsfgSub, i)
            End If

            If InStr(1, UCase(MsfgSub.get_TextMatrix(i, 32)), "HIDE") > 0 Then
                bflg = False
            End If
            If bflg = True Then
                ' The first three characters of column 10 select the font/format string. An
                ' unmatched code leaves k as the previous row's value, or "" for the first row.
                tempst = Trim(Mid(Trim(MsfgSub.get_TextMatrix(i, 10)), 1, 3))
                Select Case tempst
                    Case "H11", "H21", "H17", "H22", "H23"
                        k = "B,,11,*"
                    Case "H12", "H19"
                        k = "B,,10,"
                    Case "H13"
                        k = ",,10,"
                    Case "H14", "H41", "H15", "H16"
                        k = ",,9,"
                    Case "H18", "H20"
                        k = "B,,11,*"
                End Select

                Rownum = Rownum + 1

                ' Rownum is numbered per added line and stays advanced even if the line is removed
                ' later.
                MSFG_report.AddItem("")
                rpt_grd_rw = rpt_grd_rw + 1
                MSFG_report.set_TextMatrix(rpt_grd_rw, 6, Rownum)
                '----Create Array of contents for Columns----
                If ret > 0 Then
                    ' Only the description from column 1 prints, and all value cells stay blank.
                    itemarray(1) = Trim(MsfgSub.get_TextMatrix(i, 1))
                    For j = 2 To cols
                        itemarray(j) = ""
                    Next


                Else
                    ' A comma in column 25 means a formula that yields a comma list of source
                    ' column numbers. For example, "3,5" maps item 1 to column 3 and item 2 to
                    ' column 5.
                    If InStr(1, MsfgSub.get_TextMatrix(i, 25), ",") > 0 Then
                        ' When ay_First_part is 2023 or later, every "@L" is turned into "@",
                        ' ignoring case, before evaluation.
                        If ay_First_part >= 2023 Then
                            chart = Trim(get_result_from_formula(MsfgSub, Replace(Trim(MsfgSub.get_TextMatrix(i, 25)), "@L", "@", , , vbTextCompare)))
                        Else
                            chart = Trim(get_result_from_formula(MsfgSub, Trim(MsfgSub.get_TextMatrix(i, 25))))
                        End If
                        chart = chart & ","
                        pos2 = 0
                        For j = 1 To cols
                            npos = pos2 + 1
                            pos2 = InStr(npos, chart, ",")

                            c = Val(Trim(Mid(chart, npos, pos2 - 1)))
                            itemarray(j) = Trim(MsfgSub.get_TextMatrix(i, c))
                        Next
                    Else
                        ' Without a mapping formula, the columns come from dec_cols in order.
                        For j = 1 To cols
                            itemarray(j) = Trim(MsfgSub.get_TextMatrix(i, dec_cols(j)))
                        Next
                    End If
                End If
                '------------------
                If InStr(1, MsfgSub.get_TextMatrix(i, 26), "+") > 0 And InStr(1, MsfgSub.get_TextMatrix(i, 19), "X") = 0 Then
                    ' When column 26 has "+" and column 19 has no "X", a numeric cell whose
                    ' absolute value equals its right neighbour's is blanked. For example, "500"
                    ' next to "-500" leaves column 2 empty.
                    For j = 2 To cols - 1
                        If IsNumeric(itemarray(j)) And IsNumeric(itemarray(j + 1)) Then
                            If Math.Abs(val_clear_coma(itemarray(j))) = Math.Abs(val_clear_coma(itemarray(j + 1))) Then
                                itemarray(j) = ""
                            End If
                        End If
                    Next
                End If
                '******************amt- minus bal
                tempst = Trim(MsfgSub.get_TextMatrix(i, 28))
                'on the end of formula there may be a DESCRIPTION
                formula = InStr(tempst, "ß")
                If formula > 0 Then
                    tempst = Mid(tempst, 1, CShort(formula) - 1)
                End If

                'For the currently on entering data on the line,
                'there will be a "%%", so need to remove
                formula = InStr(tempst, "%%")
                If formula > 0 Then
                    tempst = Mid(tempst, 1, CShort(formula) - 1)
                End If
                '-----------
                If tempst = "" Or tempst = "-" Then
                Else
                    frow = i
                    ' Backslash-separated formulas fill items 1, 2, 3… in order, and an empty
                    ' segment leaves that item unchanged. More segments than cols would index past
                    ' itemarray and end in the error handler.
                    If InStr(tempst, "\") > 0 Then
                        tempst = tempst & "\"
                        j = 0
                        Do
                            j = j + 1
                            formula = Mid(tempst, 1, InStr(1, tempst, "\") - 1)
                            If formula <> "" Then
                                itemarray(j) = Trim(get_result_from_formula(MsfgSub, formula))
                            End If
                            tempst = Mid(tempst, InStr(1, tempst, "\") + 1)
                        Loop While InStr(tempst, "\") > 0
                    Else
                        itemarray(1) = Trim(get_result_from_formula(MsfgSub, tempst))
                    End If
                End If

                'R42AK74 WAN
                bremove = False
                ' A description whose only colon is its last character loses the colon. If every
                ' other item is empty too, the line is removed instead of printed.
                If InStr(1, itemarray(1), ":") > 0 Then
                    If InStr(1, itemarray(1), ":") = Len(itemarray(1)) Then
                        itemarray(1) = Trim(Mid(itemarray(1), 1, InStr(1, itemarray(1), ":") - 1))
                        bvalues = False
                        For j = 2 To cols
                            If itemarray(j) <> "" Then
                                bvalues = True
                            End If
                        Next
                        If bvalues = False Then
                            bremove = True
                        End If
                    End If
                End If
                If bremove = False Then
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 9, itemarray(1))
                    tempst = MsfgSub.get_TextMatrix(i, 32)
                    ' Each column number found as a substring of column 32 is blanked. For
                    ' example, "\2\3" blanks columns 2 and 3.
                    For j = 1 To cols
                        If InStr(1, tempst, CStr(j)) > 0 Then
                            itemarray(j) = ""
                        End If
                    Next
                    ' A "±D±" flag in column 20 passes every cell through
                    ' RemoveSpecifiedRightMostChar with "*^" before writing.
                    If InStr(1, MsfgSub.get_TextMatrix(i, 20), "±D±") > 0 Then
                        For j = 1 To cols
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 9 + j - 1, RemoveSpecifiedRightMostChar(itemarray(j), "*^"))
                        Next
                    Else
                        For j = 1 To cols
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 9 + j - 1, itemarray(j))
                        Next
                    End If
                    tempst = Trim(MsfgSub.get_TextMatrix(i, 26))

                    ' Column 2 receives "0" or "0," plus underline data. Underline data comes from
                    ' setunderline_for_report unless column 9 has "*"; with "*", it comes from
                    ' evaluating the column 26 formula.
                    If tempst <> "-" And tempst <> "" Then
                        If InStr(1, Trim(MsfgSub.get_TextMatrix(i, 9)), "*") = 0 Then
                            bbal1 = "0," + setunderline_for_report(MsfgSub, i, "")
                        Else
                            If ay_First_part >= 2023 Then
                                bbal1 = "0," + Trim(get_result_from_formula(MsfgSub, Replace(tempst, "@L", "@", , , vbTextCompare)))
                            Else
                                bbal1 = "0," + Trim(get_result_from_formula(MsfgSub, tempst))
                            End If
                        End If
                    Else
                        bbal1 = "0"
                    End If
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 2, bbal1)

                    MSFG_report.set_TextMatrix(rpt_grd_rw, 1, Trim(MsfgSub.get_TextMatrix(i, 19)))
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 3, k)
                    ' Only the text before "$%" in column 27 goes to report column 4.
                    If InStr(1, MsfgSub.get_TextMatrix(i, 27), "$%") > 0 Then
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 4, Trim(Mid(MsfgSub.get_TextMatrix(i, 27), 1, InStr(1, MsfgSub.get_TextMatrix(i, 27), "$%") - 1)))
                    Else
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 4, Trim(MsfgSub.get_TextMatrix(i, 27)))
                    End If
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 5, Trim(MsfgSub.get_TextMatrix(i, 10)))
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 8, CStr(CByte(cols)))
                Else
                    ' Removing the line and stepping rpt_grd_rw back keeps the next line in the
                    ' same position.
                    MSFG_report.RemoveItem(rpt_grd_rw)
                    rpt_grd_rw = rpt_grd_rw - 1
                End If
            End If
        Next i
        Exit Sub
L8:
        ' Rows already added stay in the report, and the ByRef counters keep the values they had
        ' reached when the error occurred.
        Call msglog(Err.Description & Space(10) & "subWindowtoReportGrid", False, True)
    End Sub
End Module
