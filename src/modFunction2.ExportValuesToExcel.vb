Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2

    ''' <summary>
    ''' Copies the grid's visible rows into mysheet, one Excel row per grid row taller than 15,
    ''' starting at A1. The column layout comes from column 31 of grid rows 1 and 2. pb advances
    ''' once per grid row read, whether or not that row is exported.
    ''' </summary>
    Public Sub exporttoxlvalues(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef pb As System.Windows.Forms.ProgressBar, ByRef mysheet As Object)
        On Error GoTo errHand
        'this sub is used to exoport data to excel (if on pb is progress bar
        Dim count1, r, c, ctt As Integer
        Dim colno As Integer
        Dim format_cols() As Integer
        Dim t As String
        Dim vischk As Boolean
        t = ""
        pb.Visible = True
        pb.Value = 0
        pb.Maximum = msfgMain.Rows
        r = 1
        c = 1
        ' The grid's visibility is saved and the grid is hidden while the loop moves Row and Col.
        ' It is restored only on success; the error handler always leaves it visible.
        vischk = msfgMain.Visible
        msfgMain.Visible = False

        ' The column count is the text in row 1, column 31, before its first backslash, so "5\..."
        ' gives 5. Text with no backslash makes Mid get length -1 and jumps to errHand.
        colno = CInt(Val(Trim(Mid(Trim(msfgMain.TextMatrix(r, 31)), 1, InStr(1, Trim(msfgMain.TextMatrix(r, 31)), "\") - 1))))
        Call set_print_cols(format_cols, Trim(msfgMain.TextMatrix(r + 1, 31)), colno)
        ' set_print_cols fills format_cols from row 2, column 31. The loops then run from index 1
        ' to its upper bound, leaving index 0 unused.
        colno = UBound(format_cols)
        For count1 = 1 To msfgMain.Rows - 1
            ' Rows 15 high or less are skipped and do not advance r, so the sheet has no blank
            ' gaps for them.
            If msfgMain.RowHeight(count1) > 15 Then
                c = 1
                If ThisColHasControl(Trim(msfgMain.TextMatrix(count1, 10)), "C", 0, t, True) Then
                    For ctt = 1 To colno
                        ' Wrapping both sides in commas makes the match exact, so column 3 matches
                        ' ",3," and not ",13,".
                        If InStr(1, "," & t & ",", "," & format_cols(ctt) & ",") > 0 Then
                            ' Checkbox cells export as Yes only when GetOrPutStr returns "Y" for
                            ' the key CHECKBOX,column,row. Any other value exports as No.
                            mysheet.Range(ExcelCol(c) & r).value = IIf(GetOrPutStr(msfgMain, "CHECKBOX," & format_cols(ctt) & "," & count1, False, False) = "Y", "Yes", "No")
                        Else
                            mysheet.Range(ExcelCol(c) & r).value = msfgMain.TextMatrix(count1, format_cols(ctt))
                        End If
                        ' The width is set again on every exported row, but it always comes from
                        ' the same grid column.
                        mysheet.Range(ExcelCol(c) & r).columnwidth = msfgMain.ColWidth(format_cols(ctt)) / 112
                        ' CellFontBold reads the current cell, so Row and Col must be moved first.
                        ' no_rwcl_chg is 1 only during that move.
                        no_rwcl_chg = 1
                        msfgMain.Row = count1
                        msfgMain.Col = format_cols(ctt)
                        no_rwcl_chg = 0
                        If msfgMain.CellFontBold Then
                            mysheet.Range(ExcelCol(c) & r).Font.Bold = True
                        End If
                        c = c + 1
                    Next ctt
                Else
                    For ctt = 1 To colno
                        mysheet.Range(ExcelCol(c) & r).value = msfgMain.TextMatrix(count1, format_cols(ctt))
                        mysheet.Range(ExcelCol(c) & r).columnwidth = msfgMain.ColWidth(format_cols(ctt)) / 112
                        no_rwcl_chg = 1
                        msfgMain.Row = count1
                        msfgMain.Col = format_cols(ctt)
                        no_rwcl_chg = 0
                        If msfgMain.CellFontBold Then
                            mysheet.Range(ExcelCol(c) & r).Font.Bold = True
                        End If
                        c = c + 1
                    Next ctt
                End If
                r = r + 1
            End If
            ' The guard keeps Value from passing Maximum.
            If pb.Value < pb.Maximum Then
                pb.Value = pb.Value + 1
            End If
        Next count1
        msfgMain.Visible = vischk
        Exit Sub
errHand:
        ' On failure the grid is shown and the bar hidden, then the error is logged with this
        ' routine's name.
        msfgMain.Visible = True
        pb.Visible = False
        modFunction.msglog(Err.Description & Space(10) & "exporttoxlvalues", False, True)
    End Sub

    ''' <summary>
    ''' Sorts one grid cell (r, c) into format groups for Excel cell (xlrow, xlcol). With mysheet
    ''' given, the cell is unioned into the matching ByRef range. Without it, set_UnionRange records
    ''' it under a code (FB, OC, IOC, RA, CA, LA) using the two address strings.
    ''' </summary>
    Private Sub GetXlCellFormat_DataEntryExport(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef r As Integer, _
                                                        ByRef c As Integer, ByRef xlrow As Integer, ByRef xlcol As Integer, _
                                                        Optional ByRef mysheet As Object = Nothing, Optional ByRef xlRangeBold As Object = Nothing, _
                                                        Optional ByRef xlRangeOP As Object = Nothing, Optional ByRef xlRangeIO As Object = Nothing, _
                                                        Optional ByRef xlRangeRightAlign As Object = Nothing, Optional ByRef xlRangeCenterAlign As Object = Nothing, _
                                                        Optional ByRef xlRangeLeftAlign As Object = Nothing, _
                                                        Optional ByRef unionCol_FirstCell As String = "", Optional ByRef unionCol_otherCell As String = "")
        On Error GoTo errHand

        no_rwcl_chg = 1
        msfgMain.Row = r
        msfgMain.Col = c
        no_rwcl_chg = 0
        If msfgMain.CellFontBold Then
            If mysheet Is Nothing Then
                set_UnionRange("FB", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
            Else
                xlRangeBold = mysheet.Application.Union(xlRangeBold, mysheet.Cells(xlrow, xlcol))
            End If
        End If
        ' Both back-colour tests compare the same OLE colour, so a cell joins both groups only if
        ' gridbkcolor equals subwindowcreatdedindication.
        If System.Drawing.ColorTranslator.ToOle(msfgMain.CellBackColor) = gridbkcolor Then
            If mysheet Is Nothing Then
                set_UnionRange("OC", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
            Else
                xlRangeOP = mysheet.Application.Union(xlRangeOP, mysheet.Cells(xlrow, xlcol))
            End If
        End If
        If System.Drawing.ColorTranslator.ToOle(msfgMain.CellBackColor) = subwindowcreatdedindication Then
            If mysheet Is Nothing Then
                set_UnionRange("IOC", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
            Else
                xlRangeIO = mysheet.Application.Union(xlRangeIO, mysheet.Cells(xlrow, xlcol))
            End If
        End If
        If msfgMain.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter Then
            If mysheet Is Nothing Then
                set_UnionRange("RA", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
            Else
                xlRangeRightAlign = mysheet.Application.Union(xlRangeRightAlign, mysheet.Cells(xlrow, xlcol))
            End If
        End If
        If msfgMain.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter Then
            If mysheet Is Nothing Then
                set_UnionRange("CA", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
            Else
                xlRangeCenterAlign = mysheet.Application.Union(xlRangeCenterAlign, mysheet.Cells(xlrow, xlcol))
            End If
        End If
        ' Left alignment is recorded only for numeric text, because Excel's General format
        ' right-aligns numbers while text is already left.
        If IsNumeric(msfgMain.TextMatrix(r, c)) Then
            If msfgMain.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter Then
                If mysheet Is Nothing Then
                    set_UnionRange("LA", xlrow, xlcol, unionCol_FirstCell, unionCol_otherCell)
                Else
                    xlRangeLeftAlign = mysheet.Application.Union(xlRangeLeftAlign, mysheet.Cells(xlrow, xlcol))
                End If
            End If
        End If
        Exit Sub
' An error skips the remaining checks for this cell only, and the caller carries on.
errHand:
        modFunction.msglog(Err.Description & Space(10) & "GetXlCellFormat_DataEntryExport", False, True)
    End Sub

End Module
