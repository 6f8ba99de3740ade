' Applies one named formatting rule to an Excel worksheet that mirrors a grid, dispatching on the
' keyword at the front of SpecialFormat. Most rules walk the grid's visible rows in order, keeping
' a running sheet-row counter so that each counted grid row lines up with one worksheet row.
' Per-row markers read from an argument column through getArgColVal decide which rows get
' formatted. Target columns come from ExcelOrderStr through GetXlColNumFromOrderStr, or straight
' from colVal, and the actual styling is delegated to ApplyFormatOn. Other rules work on the sheet
' directly: column widths, row heights, column insertion and page setup.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Type Declarations"
#End Region
    ''' <summary>
    ''' Parses SpecialFormat as KEYWORD or KEYWORD(args), for example "SELECT(3,20)" gives the
    ''' keyword "SELECT" and the args "3,20". It then picks the grid columns to read from the first
    ''' letter of typestr and runs the matching Select Case branch. ExcelOrderStr is ByRef because
    ''' INSERTCOL rewrites it for the caller. xlRw, XLColCount and XLRowCount are used only by some
    ''' branches.
    ''' </summary>
    Function SearchTargetCell(ByRef xlSH As Object, ByVal xlRw As Integer, ByVal xlcol As Integer, ByRef FormatStr As String, ByRef colVal As String, ByRef g1 As AxwingridCAERPV1.Axwingrid, ByRef SpecialFormat As String, ByRef typestr As String, ByRef XLColCount As Integer, ByRef XLRowCount As Integer, Optional ByRef ExcelOrderStr As String = "", Optional ByRef HeadingString As String = "") As Boolean
        Dim mint As Object = Nothing
        ' Any runtime failure, such as CShort on a non-numeric colVal or an Excel call on a bad
        ' range, jumps to SearchErr, which logs the message and leaves the function.
        On Error GoTo SearchErr
        Dim mainCol, chartcol, chartcol2, varPos As Integer
        Dim pos, intCol1, intRow, j, Ubounds, InstrCorrect As Integer
        Dim varval, i, insCol As Object
        Dim arrcol() As Integer
        Dim arrval() As String
        Dim chartcolstr, chartSheetName, tempstr2, disp, xlCellStr As String
        Dim skip As Boolean
        ' Kstr holds the text between the parentheses of SpecialFormat and stays empty when there
        ' are none; every branch after this gives it its own meaning.
        Dim Kstr As String = ""
        Dim strRow As String = ""
        Dim strCol2 As String = ""
        ' rowcount is the number of worksheet rows already passed; the current grid row's sheet
        ' row is usually rowcount + 1.
        Dim rowcount As Integer
        ' A heading occupies the first sheet row, so starting the counter at 1 shifts all data
        ' rows down by one. With a heading, the first visible grid row maps to sheet row 2.
        If HeadingString <> "" Then
            rowcount += 1
        End If
        If InStr(1, SpecialFormat, "(") > 0 Then
            ' The text before "(" becomes the keyword. For "ROWHEIGHT(ALL)" this is "ROWHEIGHT".
            tempstr2 = Mid(SpecialFormat, 1, InStr(1, SpecialFormat, "(") - 1)
            ' The length is the distance between "(" and ")" minus one, so "ROWHEIGHT(ALL)" yields
            ' "ALL". The code assumes a ")" follows the "(".
            Kstr = Mid(SpecialFormat, InStr(1, SpecialFormat, "(") + 1, InStr(1, SpecialFormat, ")") - InStr(1, SpecialFormat, "(") - 1)
        Else
            tempstr2 = SpecialFormat
        End If
        ' A typestr starting with "P" or "B" selects the amount and argument column indexes for
        ' that statement kind. A Kstr of exactly "2" switches to the second column set, and any
        ' other value, empty included, uses the first set.
        If Mid(typestr, 1, 1) = "P" Then
            If Kstr <> "2" Then
                mainCol = PLAmtCol1
                varPos = PLMainamtCol1
                chartcol = PLArgCol1
                chartcol2 = PLDespCol1
            Else
                mainCol = PLAmtCol2
                varPos = PLMainamtCol2
                chartcol = PLArgCol2
                chartcol2 = PLDespCol2
            End If
        ElseIf Mid(typestr, 1, 1) = "B" Then
            If Kstr <> "2" Then
                mainCol = BSAmtCol1
                varPos = BSMainamtCol1
                chartcol = BSArgCol1
                chartcol2 = BSDespCol1
            Else
                mainCol = BSAmtCol2
                varPos = BSMainamtCol2
                chartcol = BSArgCol2
                chartcol2 = BSDespCol2
            End If
        ElseIf Mid(typestr, 1, 1) = "S" Then
            chartcol = SchOrgNumCol
            chartcol2 = SchDespCol
        End If
        Select Case UCase(tempstr2)
            ' GRPEND formats total rows. For P and B, a non-merged row whose two amount columns
            ' are both non-zero gets colVal and the column after it formatted. Otherwise a row
            ' whose TOTAL argument is "GRP" gets the column(s) named by its TOTALCOLUMN argument
            ' formatted.
            Case "GRPEND"
                For intRow = 0 To g1.Rows - 1
                    ' Rows with zero height are hidden in the grid. They never reach the sheet, so
                    ' they neither get formatted nor advance rowcount.
                    If g1.RowHeight(intRow) > 0 Then
                        g1.Row = intRow
                        If Mid(typestr, 1, 1) = "S" Then
                            ' For schedules, ChkSchSkip decides from the second letter of typestr
                            ' whether this row is left out of the sheet. The previous skip value
                            ' is passed in, so the decision can carry from one row to the next.
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        If skip = False Then
                            ' Merged rows are not formatted, but they are still counted below, so
                            ' the rows after them stay aligned.
                            If Not g1.MergeRow(intRow) Then
                                ' Val turns blank or non-numeric cell text into 0, so a row only
                                ' counts as having amounts when both columns parse to a non-zero
                                ' number.
                                If Val(Trim(g1.TextMatrix(intRow, mainCol))) <> 0 And Val(Trim(g1.TextMatrix(intRow, varPos))) <> 0 Then
                                    If Mid(typestr, 1, 1) = "P" Or Mid(typestr, 1, 1) = "B" Then
                                        ' colVal must hold a single column number here; CShort on
                                        ' a value such as "3,4" raises an error and ends in the
                                        ' handler.
                                        ApplyFormatOn(xlSH, rowcount + 1, CShort(colVal), FormatStr, "", 0, 0)
                                        ApplyFormatOn(xlSH, rowcount + 1, CShort(colVal) + 1, FormatStr, "", 0, 0)
                                    End If
                                Else
                                    ' A TOTALCOLUMN value holds either one column key or two keys
                                    ' separated by a comma. Each key is turned into a sheet column
                                    ' through the order string, and a result of 0 or less means
                                    ' the key was not found and is ignored.
                                    If getArgColVal("TOTAL", g1.TextMatrix(intRow, chartcol)) = "GRP" Then
                                        disp = getArgColVal("TOTALCOLUMN", g1.TextMatrix(intRow, chartcol))
                                        If disp <> "" Then
                                            pos = InStr(disp, ",")
                                            If pos > 0 Then
                                                intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, 1, pos - 1))
                                                If intCol1 > 0 Then
                                                    ' Only non-blank cells are styled; both the found
                                                    ' column and the one to its right depend on the
                                                    ' found cell having content.
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                                If intCol1 > 0 Then
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                                ' Mid with no length takes everything after the
                                                ' comma. For "4,7" the second key is "7".
                                                intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, pos + 1))
                                                If intCol1 > 0 Then
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                                If intCol1 > 0 Then
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                            Else
                                                intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, disp)
                                                If intCol1 > 0 Then
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                                If intCol1 > 0 Then
                                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' INLINE formatting is checked for every non-merged, non-skipped
                                ' row, whatever the amount test above found. It styles the found
                                ' column and the next one only when the found cell is non-blank.
                                disp = getArgColVal("INLINE", g1.TextMatrix(intRow, chartcol))
                                If disp <> "" Then
                                    pos = InStr(disp, ",")
                                    If pos > 0 Then
                                        intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, 1, pos - 1))
                                        If intCol1 > 0 Then
                                            If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                            End If
                                        End If
                                        intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, pos + 1))
                                        If intCol1 > 0 Then
                                            If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                            End If
                                        End If
                                    Else
                                        intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, disp)
                                        If intCol1 > 0 Then
                                            If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' The counter advances once per visible, non-skipped row, merged or
                            ' not, keeping rowcount + 1 on the next grid row's sheet line.
                            rowcount += 1
                        End If
                    End If
                Next intRow
            ' ENDROW formats rows whose TOTAL argument equals NarrationOptionGrpEnd. P and B use
            ' colVal and colVal + 1, while schedules resolve the target through TOTALCOLUMN and
            ' the order string.
            Case "ENDROW"
                For intRow = 0 To g1.Rows - 1
                    If g1.RowHeight(intRow) > 0 Then
                        g1.Row = intRow
                        ' xlcol is ByVal, so resetting it has no effect outside this call.
                        xlcol = 0
                        If Mid(typestr, 1, 1) = "S" Then
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        If skip = False Then
                            If Mid(typestr, 1, 1) = "P" Or Mid(typestr, 1, 1) = "B" Then
                                If getArgColVal("TOTAL", g1.TextMatrix(intRow, chartcol)) = NarrationOptionGrpEnd Then
                                    ' Both checks test the colVal cell itself; the neighbour at
                                    ' colVal + 1 is styled only when the colVal cell is non-blank.
                                    If Trim(xlSH.Cells(rowcount + 1, CShort(colVal)).value) <> "" Then
                                        ApplyFormatOn(xlSH, rowcount + 1, CShort(colVal), FormatStr, "", 0, 0)
                                    End If

                                    If Trim(xlSH.Cells(rowcount + 1, CShort(colVal)).value) <> "" Then
                                        ApplyFormatOn(xlSH, rowcount + 1, CShort(colVal) + 1, FormatStr, "", 0, 0)
                                    End If
                                End If
                            Else
                                If getArgColVal("TOTAL", g1.TextMatrix(intRow, chartcol)) = NarrationOptionGrpEnd Then
                                    disp = getArgColVal("TOTALCOLUMN", g1.TextMatrix(intRow, chartcol))
                                    If disp <> "" Then
                                        pos = InStr(disp, ",")
                                        If pos > 0 Then
                                            intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, 1, pos - 1))
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                End If
                                            End If
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                End If
                                            End If
                                            intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, Mid(disp, pos + 1))
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                End If
                                            End If
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                End If
                                            End If


                                        Else
                                            intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, disp)
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                                End If
                                            End If
                                            If intCol1 > 0 Then
                                                If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                                    ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                            rowcount += 1
                        End If
                    End If
                Next intRow
            ' PYGRPENDROW matches rows marked TOTAL "GRP", as GRPEND does. Here colVal gives
            ' literal sheet column numbers, one or two separated by a comma, instead of keys
            ' looked up in ExcelOrderStr.
            Case "PYGRPENDROW"
                For intRow = 0 To g1.Rows - 1
                    If g1.RowHeight(intRow) > 0 Then
                        g1.Row = intRow
                        xlcol = 0
                        If Mid(typestr, 1, 1) = "S" Then
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        If skip = False Then
                            If getArgColVal("TOTAL", g1.TextMatrix(intRow, chartcol)) = "GRP" Then
                                pos = InStr(colVal, (","))
                                If pos > 0 Then
                                    ' Val reads the leading number, so "5,9" yields 5 here and 9
                                    ' below. A non-numeric part gives 0, which the > 0 test skips.
                                    intCol1 = Val(Mid(colVal, 1, pos - 1))
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    intCol1 = Val(Mid(colVal, pos + 1))
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                Else
                                    intCol1 = Val(colVal)
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If


                                End If
                            End If
                            rowcount += 1
                        End If
                    End If
                Next intRow
            ' PYENDROW is the NarrationOptionGrpEnd counterpart of PYGRPENDROW and reads literal
            ' column numbers from colVal.
            Case "PYENDROW"
                For intRow = 0 To g1.Rows - 1
                    If g1.RowHeight(intRow) > 0 Then
                        g1.Row = intRow
                        xlcol = 0
                        If Mid(typestr, 1, 1) = "S" Then
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        ' The progress bar moves once per visible row, before the skip test, so
                        ' skipped schedule rows still advance it.
                        IncrmtProgressBar(pb1, 1, Nothing)
                        If skip = False Then
                            If getArgColVal("TOTAL", g1.TextMatrix(intRow, chartcol)) = NarrationOptionGrpEnd Then
                                pos = InStr(colVal, (","))
                                If pos > 0 Then
                                    intCol1 = Val(Mid(colVal, 1, pos - 1))
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    intCol1 = Val(Mid(colVal, pos + 1))
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                Else
                                    intCol1 = Val(colVal)
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                    If intCol1 > 0 Then
                                        If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                            ApplyFormatOn(xlSH, rowcount + 1, intCol1 + 1, FormatStr, "", 0, 0)
                                        End If
                                    End If
                                End If
                            End If
                            rowcount += 1
                        End If
                    End If
                Next intRow

            ' SELECT styles one rectangular range. Kstr is "startRow[,endRow]" and colVal is
            ' "startCol[,endCol]"; the first part of Kstr is joined directly after the start
            ' column text to build the address.
            Case "SELECT"
                If InStr(1, Kstr, ",") > 0 Then
                    chartSheetName = Mid(Kstr, 1, InStr(1, Kstr, ",") - 1)
                    strRow = Mid(Kstr, InStr(1, Kstr, ",") + 1)
                Else
                    chartSheetName = Kstr
                End If
                If InStr(1, colVal, ",") > 0 Then
                    chartcolstr = Mid(colVal, 1, InStr(1, colVal, ",") - 1)
                    strCol2 = Mid(colVal, InStr(1, colVal, ",") + 1)
                Else
                    chartcolstr = colVal
                End If
                ' Without an explicit end row, XLRowCount is used when non-zero. Otherwise the
                ' visible, non-skipped grid rows are counted, plus one for a heading, so the range
                ' ends at the last data row.
                If strRow = "" Then
                    If XLRowCount = 0 Then
                        For intRow = 0 To g1.Rows - 1
                            If g1.RowHeight(intRow) > 0 Then
                                If Mid(typestr, 1, 1) = "S" Then
                                    skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                                End If
                                If skip = False Then
                                    rowcount = rowcount + 1
                                End If
                            End If
                        Next intRow
                        strRow = rowcount
                    Else
                        strRow = XLRowCount
                    End If
                End If
                ' Without an explicit end column, XLColCount is used.
                If strCol2 = "" Then
                    strCol2 = XLColCount
                End If
                ' An end row equal to NarrationOptionGrpEnd is replaced by the last row Excel
                ' reaches from A1 with End(-4121), which is the xlDown direction.
                If strRow = NarrationOptionGrpEnd Then
                    strRow = xlSH.Range("A1").End(-4121).row
                    ' Example: Kstr "3,20" with colVal "2,6" gives the text excelcol returns for
                    ' 2, then "3:", then the text for 6, then "20". ApplyFormatOn receives this
                    ' address.
                    xlCellStr = excelcol(CShort(chartcolstr)) & chartSheetName & ":" & excelcol(CShort(strCol2)) & strRow
                    ApplyFormatOn(xlSH, rowcount, CShort(colVal), FormatStr, xlCellStr, 0, 0)
                ElseIf chartSheetName = "ALL" Then
                    ' A start row of "ALL" drops the row numbers and produces a whole-column
                    ' address such as "B:F".
                    xlCellStr = excelcol(CShort(chartcolstr)) & ":" & excelcol(CShort(strCol2))
                    ApplyFormatOn(xlSH, rowcount, CShort(colVal), FormatStr, xlCellStr, 0, 0)
                Else
                    xlCellStr = excelcol(CShort(chartcolstr)) & chartSheetName & ":" & excelcol(CShort(strCol2)) & strRow
                    ApplyFormatOn(xlSH, rowcount, CShort(colVal), FormatStr, xlCellStr, 0, 0)
                End If
            ' COLWIDTH: Kstr is a range address and FormatStr is the width as a number. Val gives
            ' 0 for non-numeric text.
            Case "COLWIDTH"
                xlSH.Range(Kstr).columnwidth = Val(FormatStr)
            ' ROWHEIGHT enforces FormatStr as a minimum height on every sheet row that maps to a
            ' visible, non-skipped grid row. Here rowcount is advanced before use, so it is the
            ' current row itself.
            Case "ROWHEIGHT"
                For intRow = 0 To g1.Rows - 1
                    If g1.RowHeight(intRow) > 0 Then
                        If Mid(typestr, 1, 1) = "S" Then
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        If skip = False Then
                            rowcount = rowcount + 1
                            xlcol = 0
                            If xlSH.rows(rowcount).rowheight < Val(FormatStr) Then
                                xlSH.rows(rowcount).rowheight = Val(FormatStr)
                            Else
                                xlSH.rows(rowcount).AutoFit()
                                If xlSH.rows(rowcount).rowheight < Val(FormatStr) Then
                                    xlSH.rows(rowcount).rowheight = Val(FormatStr)
                                End If
                            End If
                        End If
                    End If
                Next intRow
                ' With "ALL", the minimum is also applied from the last data row up to the row
                ' number TextUsedRangeRowCol returns for the sheet.
                If Kstr = "ALL" Then
                    For intRow = rowcount To TextUsedRangeRowCol(xlSH, False, False, True, False)
                        If xlSH.rows(intRow).rowheight < Val(FormatStr) Then
                            xlSH.rows(intRow).rowheight = Val(FormatStr)
                        End If
                    Next
                End If
            ' INSERTCOL: Kstr lists column positions and FormatStr lists one width per position.
            ' Each list item pairs with the FormatStr item at the same index.
            Case "INSERTCOL"
                If Kstr <> "" Then
                    varval = Split(Kstr, ",")
                    If Kstr = "" Then
                        j = -1
                    Else
                        j = UBound(varval)
                    End If
                    Dim arrformat As Object
                    Dim d As Integer
                    arrformat = Split(FormatStr, ",")
                    If FormatStr = "" Then
                        d = -1
                    Else
                        d = UBound(arrformat)
                    End If
                    ' mint counts the columns inserted so far and starts at Nothing, which
                    ' late-bound addition treats as zero. Each later position is shifted right by
                    ' the earlier inserts. With Kstr "3,5", columns are inserted at 3 and then at
                    ' 6.
                    For i = 0 To j
                        insCol = Val(varval(i)) + mint
                        ' The Shift value -4161 is the Excel constant for shifting existing cells
                        ' to the right.
                        xlSH.columns(insCol).Insert(Shift:=-4161)
                        ' The ByRef ExcelOrderStr is updated for every insert, so later
                        ' order-string lookups by the caller see the new layout.
                        ExcelOrderStr = InsertColOrder(ExcelOrderStr, "D", insCol)
                        ' A width beginning with "*" copies the width of another column. For "*4"
                        ' on the first insert, column 4 + 0 + 1 = 5 is read. A plain number is
                        ' used directly as the width.
                        If Mid(arrformat(i), 1, 1) = "*" Then
                            xlSH.columns(insCol).columnwidth = xlSH.columns(Val(Mid(arrformat(i), 2)) + mint + 1).columnwidth
                        Else
                            xlSH.columns(insCol).columnwidth = Val(arrformat(i))
                        End If
                        mint = mint + 1
                    Next i
                End If
            ' GRPNAME styles the description cell, found through chartcol2 in the order string, on
            ' every row whose ISGRP argument is "YES". It only does so when that cell is
            ' non-blank.
            Case "GRPNAME"
                For intRow = 0 To g1.Rows - 1
                    If g1.RowHeight(intRow) > 0 Then
                        g1.Row = intRow
                        If Mid(typestr, 1, 1) = "S" Then
                            skip = ChkSchSkip(g1, intRow, Mid(typestr, 2, 1), skip, False)
                        End If
                        If skip = False Then
                            If getArgColVal("ISGRP", g1.TextMatrix(intRow, chartcol)) = "YES" Then
                                intCol1 = GetXlColNumFromOrderStr(ExcelOrderStr, CStr(chartcol2))
                                If intCol1 > 0 Then
                                    If Trim(xlSH.Cells(rowcount + 1, intCol1).value) <> "" Then
                                        ApplyFormatOn(xlSH, rowcount + 1, intCol1, FormatStr, "", 0, 0)
                                    End If
                                End If
                            End If
                            rowcount += 1
                        End If
                    End If
                Next intRow
            ' SEARCHINARG asks SearchInArgGetRow for the sheet rows whose argument column matches
            ' Kstr. It then styles columns chartcolstr through strCol2 on each of them.
            Case "SEARCHINARG"
                If InStr(1, colVal, ",") > 0 Then
                    chartcolstr = Mid(colVal, 1, InStr(1, colVal, ",") - 1)
                    strCol2 = Mid(colVal, InStr(1, colVal, ",") + 1)
                Else
                    chartcolstr = colVal
                End If
                arrcol = SearchInArgGetRow(g1, chartcol, Kstr, rowcount, typestr)
                ' Rows are read from index 0 through UBound - 1 of the returned array.
                For intRow = 0 To UBound(arrcol) - 1
                    xlCellStr = excelcol(CShort(chartcolstr)) & arrcol(intRow) & ":" & excelcol(CShort(strCol2)) & arrcol(intRow)
                    ApplyFormatOn(xlSH, arrcol(intRow), CShort(colVal), FormatStr, xlCellStr, 0, 0)
                Next intRow
            ' SEARCHCHAR reads Kstr as five comma-separated fields: a row number or search text, a
            ' sheet column, text to find, a start offset and a length.
            Case "SEARCHCHAR"
                arrval = Split(Kstr, ",")
                If Kstr = "" Then
                    Ubounds = -1
                Else
                    Ubounds = UBound(arrval)
                End If
                ' A numeric first field is a fixed sheet row. ReDim to index 1 leaves two slots,
                ' so the loop below (0 to UBound - 1) visits only that row.
                If IsNumeric(arrval(0)) Then
                    ReDim Preserve arrcol(1)
                    arrcol(0) = CShort(arrval(0))
                Else
                    arrcol = SearchInArgGetRow(g1, chartcol, arrval(0), rowcount, typestr)
                End If
                For intRow = 0 To UBound(arrcol) - 1
                    If arrval(2) <> "" Then
                        ' The search text is matched case-insensitively within the cell. For
                        ' "12,3,Total,0,5", finding "Total" at position 4 passes 4 + 0 and 5 to
                        ' ApplyFormatOn.
                        InstrCorrect = InStr(1, xlSH.Cells(arrcol(intRow), CShort(arrval(1))).value, arrval(2), CompareMethod.Text)
                    Else
                        ' With empty search text, position 1 is used, so the start is 1 plus the
                        ' offset field.
                        InstrCorrect = 1
                    End If
                    ' InStr returns 0 when the text is absent, and such rows are left unformatted.
                    If InstrCorrect > 0 Then
                        ApplyFormatOn(xlSH, arrcol(intRow), CShort(arrval(1)), FormatStr, "", InstrCorrect + CShort(arrval(3)), CShort(arrval(4)))
                    End If
                Next intRow
            ' PAGESETUP maps Kstr onto the Excel PageSetup values: 2 is landscape, 1 is portrait
            ' and 5 is legal paper. Any other value changes nothing.
            Case "PAGESETUP"
                If Kstr = "LANDSCAPE" Then
                    xlSH.PageSetup.Orientation = CByte(2)
                ElseIf Kstr = "PAPERLEGAL" Then
                    xlSH.PageSetup.papersize = CByte(5)
                ElseIf Kstr = "POTRAIT" Then
                    xlSH.PageSetup.Orientation = CByte(1)
                End If
        End Select
        ' The arrays are released on the normal path only; the error path leaves through the
        ' handler below.
        arrcol = Nothing
        arrval = Nothing
        Exit Function
SearchErr:
        ' The error text is logged together with the procedure name, and the function then returns
        ' without rethrowing. The caller receives the default Boolean result.
        msglog(Err.Description & Space(10) & "SearchTargetCell", False, True)
    End Function

End Class
