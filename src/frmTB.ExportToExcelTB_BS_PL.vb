' Copies the visible rows and wide columns of a grid into an Excel worksheet for a balance sheet
' or profit and loss export, then formats it from text settings files. A first formatting pass
' runs before any cell is written, the row loop fills cells while icnt tracks the last written
' Excel row and j the Excel column, and s1 collects the grid-to-Excel column order. Later passes
' apply the main format and the sign details. Optional scale-factor and identifier rows are then
' inserted near the top, and a page break is set for the sign block.
Option Strict Off
Option Explicit On

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    Function ExportToExcelTB_BS_PL(ByRef g1 As AxwingridCAERPV1.Axwingrid,
                            ByRef xlapp As Object,
                            ByRef xlWB As Object,
                            ByRef xlSH As Object,
                                Optional ByVal typestr As String = "",
                                Optional ByRef HeadingString As String = "",
                                Optional ByRef is_sch As Boolean = False) As Integer

        '*BS***************************************************************
        '
        '  Function to EXPORT PROFIT&LOSS & BALSANCE SHEET to Excel
        '
        '******************************************************************

        Dim X, Tn, RowNo As Integer
        Dim Ct, CtChk As Byte
        Dim i, j, k As Integer
        Dim vs As String
        Dim icnt As Integer
        Dim intColFactor As Integer
        Dim L_bool As Boolean
        Dim intRowHead As Integer
        Dim g_mrg As Boolean
        Dim StrColName, strColNameEnd As String
        Dim strFirstRowVal, intScndMaxRow As String

        ' Any runtime error jumps to L0, which logs it, so the sheet is left as far as it got.
        On Error GoTo L0
        Dim s1 As String = ""
        Dim ColExcel As Integer = 1
        Dim s_ay_str As String = ""

        ' The formula result is computed up front and placed in row 2 near the end, but only when
        ' it is not empty.
        If ay_First_part >= 2017 Then
            s_ay_str = get_result_from_formula(My.Forms.frmmain.msfg1, "S#$X={[MSGETVALF(SignDetails,@1.02.03.00.00.00IN5)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>=2020)?[IF($X=)?:[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[CONCATSTR(CIN:,!!,$X)]:[IF([GETVALF(@0.01.00.00.00.00IN20)]=LLP)?[CONCATSTR(LLPIN:,!!,$X)]:]]]:[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[IF($X=)?:[CONCATSTR(CIN:,!!,$X)]]:]]")
        End If

        ' Divisor from grid column width to Excel column width; for example a grid width of 1350
        ' gives 10. Schedules use 130 instead.
        intColFactor = 135
        ' The heading goes in row 1, centred, and icnt becomes 1 so grid rows start at row 2.
        If HeadingString <> "" Then
            xlSH.Cells(icnt + 1, 1).value = HeadingString
            xlSH.Cells(icnt + 1, 1).HorizontalAlignment = -4108
            icnt = icnt + 1
        End If


        If is_sch = True Then
            RowNo = 0
        End If
        ' vs is passed with a "(Bfr)" prefix to the pre-pass and as typestr to the later passes.
        vs = CreateApplicableStr_BSPL(typestr, is_sch)


        FormatXlUsingSettingsTxt(xlSH, 0, 0, "(Bfr)" & vs, curdir1 & "\TrialBal\TBxlFormat.txt", g1, 0, icnt, s1, "")

        '* to name sign star on page break
        If (IsTBvertical()) And (ay_First_part >= "2022") And (UCase(filemodule.select_status) = "DOMESTIC COMPANY") Then

            ' intRowHead is the row just above the "header" row; when the loop reaches it, nothing
            ' is written and one blank Excel row is left.
            intRowHead = getrownum("header", 0, g1, 1) - 1

        End If
        ' Rows with zero height are hidden and skipped; icnt advances only for rows actually
        ' written.
        For i = RowNo To g1.Rows - 1 Step 1
            If g1.RowHeight(i) > 0 Then

                g1.Row = i
                j = 0
                L_bool = False
                IncrmtProgressBar(pb1, 1, Nothing)

                If is_sch = True Then
                    intColFactor = 130
                    ' ChkSchSkip decides whether this schedule row is skipped and may set L_bool
                    ' to turn off wrapping for it.
                    g_mrg = ChkSchSkip(g1, i, Mid(typestr, 1, 1), g_mrg, L_bool)
                Else
                    g_mrg = False

                    If i = intRowHead And intRowHead > 0 Then
                        g_mrg = True
                        icnt = icnt + 1
                    End If

                End If

                If (g_mrg = False) Then

                    ''******* code to remove extra header in sub sheet **********

                    If L_bool = True Then
                        xlSH.rows(CStr(icnt + 1)).WrapText = False
                    End If

                    For k = 0 To g1.Cols - 1 Step 1
                        ' Only grid columns wider than 50 are exported; k walks grid columns while
                        ' j counts exported Excel columns.
                        If g1.ColWidth(k) > 50 Then
                            g1.Col = k
                            strFirstRowVal = g1.TextMatrix(i, k)

                            ' Ct counts leading spaces, and every two become one Excel indent
                            ' level: 5 spaces give Int(2.5) = 2.
                            Ct = Len(g1.TextMatrix(i, k)) - Len(LTrim(g1.TextMatrix(i, k)))


                            If Trim(g1.TextMatrix(i, k)) <> "" Then
                                xlSH.Cells(icnt + 1, j + 1).value = Trim(g1.TextMatrix(i, k))
                            End If

                            ' Column order is recorded only until the first non-merged row has
                            ' filled s1; CtChk is then set.
                            If CtChk = 0 And g1.MergeRow(i) = False Then
                                s1 = InsertColOrder(s1, CStr(k), j + 1)

                            End If

                            If Ct >= 2 Then
                                xlSH.Cells(icnt + 1, j + 1).InsertIndent(Int(Ct / 2))

                            End If

                            If g1.CellFontBold Then xlSH.Cells(icnt + 1, j + 1).Font.Bold = True


                            If g1.CellAlignment() = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter Then

                                xlSH.Cells(icnt + 1, j + 1).HorizontalAlignment = -4108
                            End If

                            If strFirstRowVal <> "" Then

                                ' For a merged row, the following columns with the same text are
                                ' absorbed. If grid columns 2 to 4 match and column 5 differs, all
                                ' wide, j goes from 1 to 3 and k becomes 4, so cells B to D are
                                ' merged and the outer loop resumes at column 5.
                                If g1.MergeRow(i) = True Then

                                    StrColName = excelcol(j + 1) & icnt + 1

                                    For Tn = k + 1 To g1.Cols - 1

                                        If g1.TextMatrix(i, Tn) <> strFirstRowVal Then

                                            Exit For
                                        Else
                                            If g1.ColWidth(Tn) > 50 Then
                                                j = j + 1
                                            End If
                                        End If
                                    Next


                                    k = Tn - 1
                                    strColNameEnd = excelcol(j + 1) & icnt + 1

                                    xlSH.Range(StrColName, strColNameEnd).WrapText = False

                                    ExcelCellMerge(xlSH.application, xlSH.Range(StrColName, strColNameEnd))


                                End If
                            End If


                            ' The width comes from grid column k, which after a merge is the last
                            ' absorbed column.
                            xlSH.Cells(icnt + 1, j + 1).columnwidth = g1.ColWidth(k) / intColFactor

                            j = j + 1


                        End If


                    Next


                    If CtChk = 0 And g1.MergeRow(i) = False And s1 <> "" Then
                        CtChk = 1
                    End If

                    icnt = icnt + 1

                End If
            End If

            IncrmtProgressBar(pb1, 1, Nothing)
        Next
        typestr = vs
        IncrmtProgressBar(pb1, 1, Nothing)

        ' The main format pass runs after all rows are written, with the final row count and the
        ' recorded column order.
        FormatXlUsingSettingsTxt(xlSH, 0, 0, typestr, curdir1 & "\TrialBal\TBxlFormat.txt", g1, 0, icnt, s1, HeadingString)

        '* to describe sign details in last like date and all

        intScndMaxRow = icnt

        ' The sign details from TBsign.txt are placed after row icnt, using j from the last
        ' written row as the column count.
        FormatXlUsingSettingsTxt(xlSH, icnt, j, typestr, curdir1 & "\TrialBal\TBsign.txt", g1, 0, 0, "", HeadingString)

        xlSH.rows(intScndMaxRow & ":" & TextUsedRangeRowCol(xlSH, False, False, True, False) - TextUsedRangeRowCol(xlSH, True, False, False, False) + 1).WrapText = False

        ' For a vertical trial balance of a domestic company from 2022 on, a scale-factor label
        ' goes in row 3. Schedules insert a new row 3 and use column 1; other exports write into
        ' the existing row 3 at column 2. The merge width follows row 1's merge area, plus one
        ' when starting at column 2.
        If (IsTBvertical()) And (ay_First_part >= "2022") And (UCase(filemodule.select_status) = "DOMESTIC COMPANY") Then
            If is_sch = True Then

                xlSH.rows(3).Insert(Shift:=-4121)

            End If
            If is_sch = False Then
                ColExcel = ColExcel + 1
            End If
            xlSH.Cells(3, ColExcel).value = "(" & getScaleFactorString() & ")"

            xlSH.Cells(3, ColExcel).Font.Bold = True
            xlSH.Cells(3, ColExcel).HorizontalAlignment = -4152

            If is_sch = True Then

                ExcelCellMerge(xlSH.application, xlSH.Range(xlSH.Cells(3, ColExcel), xlSH.Cells(3, xlSH.Cells(1, ColExcel).MergeArea.columns.count)))
            Else

                ExcelCellMerge(xlSH.application, xlSH.Range(xlSH.Cells(3, ColExcel), xlSH.Cells(3, xlSH.Cells(1, ColExcel).MergeArea.columns.count + 1)))
            End If
            If (is_sch = False) Then
                ColExcel = ColExcel - 1

            End If

        End If

        If ay_First_part >= 2017 Then
            If s_ay_str <> "" Then
                ' Inserting at row 2 shifts every later row down, including any scale-factor row
                ' just placed in row 3.
                xlSH.rows(2).Insert(Shift:=-4121)

                If (is_sch = False) Then
                    ColExcel = ColExcel + 1
                End If


                xlSH.Cells(2, ColExcel).value = s_ay_str


                xlSH.Cells(2, ColExcel).Font.Bold = True
                xlSH.Cells(2, ColExcel).HorizontalAlignment = -4108

                If is_sch = True Then
                    ExcelCellMerge(xlSH.application, xlSH.Range(xlSH.Cells(2, ColExcel), xlSH.Cells(2, xlSH.Cells(1, ColExcel).MergeArea.columns.count)))

                Else
                    ExcelCellMerge(xlSH.application, xlSH.Range(xlSH.Cells(2, ColExcel), xlSH.Cells(2, xlSH.Cells(1, ColExcel).MergeArea.columns.count + 1)))

                End If

                If is_sch = False Then
                    ColExcel = ColExcel - 1
                End If
            End If
        End If

        '* go to last adjusting or something if there is in tb by default.
        If s1 = "" Then
            X = -1
        Else
            X = UBound(Split(s1, "|", , vbBinaryCompare))

        End If

        SetPageBreakForSignDet(xlSH, icnt, X + 1)

        Exit Function
L0: '
        ' The error text is logged with the function name.
        msglog(Err.Description & Space(10) & "ExportToExcelTB_BS_PL", False, True)
    End Function

End Class
