' Prepares grid data for XML output. One helper finds the largest entry count among the income
' heads ticked on the main form. Another evaluates formula cells of an XML grid against the main
' form's grid. A third expands challan blocks of an XML grid into one copy per matching row of a
' challan sheet grid, whose name comes from the STMoreChallansSheetName constant. That expansion
' makes two passes over the same grid: the first writes all matching values into a block's formula
' cells as a caret-joined list, and the second inserts copies of the block and gives each copy one
' value from that list. Every routine logs errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports VB = Microsoft.VisualBasic

Partial Module modFunction2

    ''' <summary>
    ''' Returns the largest entry count among the ticked heads, minus one, so it can serve as a
    ''' zero-based upper index. If no ticked head has entries, or an error occurs, it returns 0.
    ''' </summary>
    Private Function max_employee_head() As Integer
        On Error GoTo ErrPart
        Dim max_cnt As Integer, curr_cnt As Integer

        If frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Checked Then 'Salary
            If cntSalarycombo > max_cnt Then
                max_cnt = cntSalarycombo
            End If
        End If

        ' From assessment year 2020 onward, self-occupied property has its own entry count; before
        ' that it counts as a single entry.
        If ay_First_part >= 2020 Then
            If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                curr_cnt = cntSelfOccupiedcombo
            End If
        Else
            If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                curr_cnt = 1
            End If
        End If

        ' Let-out entries add to the self-occupied count, so house property is measured as one
        ' combined head. For example, 1 self-occupied plus 2 let-out gives 3, which beats a salary
        ' count of 2, and the function returns 2.
        If frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Checked Then
            'Let out
            curr_cnt = curr_cnt + cntLetoutcombo
        End If

        If curr_cnt > max_cnt Then 'Self Occupied & Let out
            max_cnt = curr_cnt
        End If

        ' The count is reset here so the house property total does not carry into the business
        ' comparison.
        curr_cnt = 0
        If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked Then
            curr_cnt = cntBusinesscombo
        End If

        If curr_cnt > max_cnt Then ' Buisness
            max_cnt = curr_cnt
        End If

        If frmmain.ChkArray(6).CheckState = System.Windows.Forms.CheckState.Checked Then 'LTCG
            If cntLongtermcombo > max_cnt Then
                max_cnt = cntLongtermcombo
            End If
        End If

        If frmmain.ChkArray(7).CheckState = System.Windows.Forms.CheckState.Checked Then  ' STCG
            If cntShorttermcombo > max_cnt Then
                max_cnt = cntShorttermcombo
            End If
        End If

        If max_cnt > 0 Then
            max_employee_head = max_cnt - 1
        End If

        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "max_employee_head", False, True)

    End Function

    ''' <summary>
    ''' Sets the result to 1 whatever filename is passed.
    ''' </summary>
    Private Function check_forms_medium(ByRef filename As String) As Byte
        On Error GoTo ErrPart

        check_forms_medium = 1

        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "check_forms_medium", False, True)

    End Function

    ''' <summary>
    ''' Replaces each column 4 cell that starts with "[" or "S#" (after left trimming) with the
    ''' value of its formula, evaluated against frmmain.msfg1. Rows whose text matches neither
    ''' prefix are left unchanged.
    ''' </summary>
    Private Sub EvaluateMsfgXmlGridFormula(ByRef msfgxml As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrPart
        Dim SearchString As String
        Dim i As Integer
        Dim col As String
        SearchString = ""
        col = ""

        With msfgxml
            For i = 0 To .Rows - 1
                SearchString = .get_TextMatrix(i, 4)
                If Left(LTrim(SearchString), 1) = "[" Or Left(LTrim(SearchString), 2) = "S#" Then
                    ' When GST_Software is 1, formulas containing %RI% are also left unevaluated,
                    ' in addition to those containing $%CURXMLVAL$%. Both checks ignore case.
                    If GST_Software = 1 Then

                        If (InStr(1, SearchString, "%RI%", vbTextCompare) = 0) And (InStr(1, SearchString, "$%CURXMLVAL$%", vbTextCompare) = 0) Then
                            .set_TextMatrix(i, 4, get_result_from_formula(frmmain.msfg1, SearchString))
                        End If
                    Else
                        If (InStr(1, SearchString, "$%CURXMLVAL$%", vbTextCompare) = 0) Then
                            .set_TextMatrix(i, 4, get_result_from_formula(frmmain.msfg1, SearchString))
                        End If
                    End If
                End If
            Next i
        End With
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "EvaluateMsfgXmlGridFormula", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only if both passes finish. After an error it logs and returns False, and the
    ''' grid may be left partly filled or expanded.
    ''' </summary>
    Private Function Fill_STMoreChallansValues_InXmlGrid(ByRef grdXMl As AxwingridCAERPV1.Axwingrid) As Boolean
        Dim lineno As Integer
        On Error GoTo ErrPart
        Dim j As Integer, chk As Byte, colnum As Integer, strnewcell As String, clickedrow As Integer, lmt As Integer, stmorechallancnt As Integer, cntval As Integer
        Dim challan_frm_ttype As String, _TGrid As AxwingridCAERPV1.Axwingrid, strtag As String, str_val As String, k As Integer, schargecol As Integer

        Dim retval As String
        retval = ServiceTax_CurFY

        _TGrid = frmReport.Controls(Trim(GetGlobalConstantValue("STMoreChallansSheetName", "")))
        challan_frm_ttype = "2"
        ' Finds the column headed "2" in the sheet, which holds the value that each XML block is
        ' matched on. Row 1, column 0 of the sheet holds the 1-based first data row, turned here
        ' into a zero-based index.
        schargecol = getcolnum(challan_frm_ttype, _TGrid, 0, "", False)

        clickedrow = Val(_TGrid.get_TextMatrix(1, 0)) - 1

        With _TGrid
            ' Sorts the data rows numerically by the match column, so rows that share a value sit
            ' next to each other. The lookup loop below relies on this when it stops after a run
            ' of matches ends.
            If .Rows > clickedrow + 1 Then
                .Row = clickedrow
                .Col = schargecol
                .RowSel = .Rows - 1
                .ColSel = schargecol
                .Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
            End If
        End With

        With grdXMl
            j = 0
            Do Until j > .Rows - 1
                If InStr(1, .get_TextMatrix(j, 4), "/FL/", vbTextCompare) > 0 Then

                    ' A "/FL/" row opens a block, and its closing tag is built from column 7 by
                    ' taking the text after the first "<". For example, "<Challan>" gives
                    ' "</Challan>". The loop then runs from the opening row until column 7 matches
                    ' that tag, ignoring case.
                    strtag = "</" & Mid(Trim(.get_TextMatrix(j, 7)), InStr(Trim(.get_TextMatrix(j, 7)), "<") + 1)
                    stmorechallancnt = 0
                    lmt = j


                    Do
                        If Left(LTrim(.get_TextMatrix(j, 3)), 1) = "[" Or Left(LTrim(.get_TextMatrix(j, 3)), 2) = "S#" Then
                            strnewcell = ""

                            If _TGrid.Rows > clickedrow Then ' if more tds service provider in the first sheet

                                str_val = Trim(.get_TextMatrix(j, 28))
                                ' Column 28 picks which sheet rows match. The text after the first
                                ' "-" is used, so "Sec-3" selects rows whose match column is 3. An
                                ' empty value, a bare "-", or text without a "-" falls back to 1.
                                If str_val <> "" And str_val <> "-" And InStr(1, str_val, "-") > 0 Then
                                    str_val = Mid(str_val, InStr(1, str_val, "-") + 1)
                                Else
                                    str_val = "1"
                                End If
                                chk = 0

                                For cntval = clickedrow To _TGrid.Rows - 1
                                    If Val(_TGrid.get_TextMatrix(cntval, schargecol)) = Val(str_val) Then

                                        ' [CURROW()] is replaced by the sheet row index before the
                                        ' formula is evaluated. Any result equal to the %%`EX`%%
                                        ' marker is left out of the list.
                                        retval = get_result_from_formula(_TGrid, Replace(.get_TextMatrix(j, 3), "[CURROW()]", cntval))
                                        If retval <> "%%`EX`%%" Then
                                            strnewcell = strnewcell & "^" & retval
                                        End If
                                        chk = 1
                                    ElseIf chk = 1 Then ' If Sec deduction filter count is exceeded
                                        Exit For
                                    End If
                                Next cntval
                                chk = 0

                            End If

                            ' Every value is prefixed with "^", so element 0 of a split is always
                            ' empty. UBound therefore equals the number of values: for example,
                            ' "^10^20" gives 2. An empty cell records -1.
                            .set_TextMatrix(j, 3, strnewcell)
                            If stmorechallancnt = 0 Then stmorechallancnt = IIf(strnewcell = "", -1, UBound(Split(strnewcell, "^")))
                        End If
                        j = j + 1
                    Loop Until UCase(Trim(.get_TextMatrix(j, 7))) = UCase(strtag)

                    If stmorechallancnt > 1 Then ' more than 1 loop for placing multi values in any perticular lines by adding new lines
                        lineno = lineno + ((stmorechallancnt - 1) * ((j - lmt) + 1))
                    End If
                End If
                j = j + 1
            Loop

            ' Second pass. For each block, the value count is taken from the first column 3 cell
            ' that contains "^".
            If _TGrid.Rows > clickedrow Then 'If theier is no tds provider in the first sheet no need to check

                j = 0
                Do Until j > .Rows - 1
                    If InStr(1, .get_TextMatrix(j, 4), "/FL/", vbTextCompare) > 0 Then

                        stmorechallancnt = 0
                        cntval = j
                        k = cntval

                        strtag = "</" & Mid(Trim(.get_TextMatrix(cntval, 7)), InStr(Trim(.get_TextMatrix(cntval, 7)), "<") + 1)
                        Do
                            If stmorechallancnt = 0 Then
                                If InStr(1, .get_TextMatrix(k, 3), "^") > 0 Then
                                    stmorechallancnt = IIf(.get_TextMatrix(k, 3) = "", -1, UBound(Split(.get_TextMatrix(k, 3), "^")))
                                End If
                            End If
                            k = k + 1
                        Loop Until Trim(.get_TextMatrix(k, 7)) = strtag
                        lineno = stmorechallancnt
                        j = k + 1

                        ' Each round inserts a copy of the block just after the closing row and
                        ' puts value number lineno into its caret cells. Rows are copied from last
                        ' to first, all at the same index j, so each copy keeps the block's
                        ' original row order. Each later, lower-numbered copy is inserted above
                        ' the earlier ones, so the copies end up holding values 2, 3, …, n in
                        ' order.
                        Do While lineno > 1  ' more than 1 loop for placing multi values in any perticular lines by adding new lines
                            For lmt = k To cntval Step -1
                                .AddItem("", j)

                                For colnum = 0 To .Cols - 1
                                    .set_TextMatrix(j, colnum, .get_TextMatrix(lmt, colnum))
                                Next colnum

                                If InStr(1, .get_TextMatrix(j, 3), "^") > 0 Then
                                    .set_TextMatrix(j, 3, Split(.get_TextMatrix(j, 3), "^")(lineno))
                                End If
                            Next lmt
                            lineno = lineno - 1
                        Loop

                        ' The original block keeps value 1. A count of 0 or -1 leaves the block
                        ' unchanged.
                        If lineno = 1 Then

                            For j = cntval To k
                                If InStr(1, .get_TextMatrix(j, 3), "^") > 0 Then
                                    .set_TextMatrix(j, 3, Split(.get_TextMatrix(j, 3), "^")(1))
                                End If
                            Next j
                        End If
                        ' Skips past the inserted copies. For example, a block in rows 5–7 with 3
                        ' values gets copies in rows 8–13; j becomes 7 + 3×2 = 13, and the loop
                        ' increment resumes at row 14.
                        If stmorechallancnt > 1 Then
                            j = k + ((k - cntval + 1) * (stmorechallancnt - 1))
                        Else
                            j = k
                        End If

                    End If
                    j = j + 1
                Loop
            End If
        End With


        Fill_STMoreChallansValues_InXmlGrid = True

        _TGrid = Nothing

        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "Fill_STMoreChallansValues_InXmlGrid", False, True)


    End Function

End Module
