' Exports the trial balance grid to a new Excel workbook through late-bound COM calls. The grid's
' visible cells are copied into a string array, which is written to the first worksheet in one
' call. Header, heading, subtotal and total rows are then formatted. Row heights and column widths
' in the grid decide what is exported, and hidden columns and skipped rows leave no gaps in the
' sheet. Any error jumps to one handler that logs the message through msglog.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two passes over the grid. The first pass counts exported columns and visible rows
    ''' to size the array. The second fills the array and collects formatting ranges, and everything
    ''' is written to Excel at the end. Only columns wider than 50 and rows with a height above zero
    ''' are considered.
    ''' </summary>
    Public Sub ExportTrialBalGridToExcel(ByRef g1 As AxwingridCAERPV1.Axwingrid, Optional ByRef ShowprintView As Boolean = False)
        'This function Export Trial Balance to Excel file
        On Error GoTo Err_GridTransfer
        Dim lngColCount, lngXlCol9, lngXlCol8, ExpColWidth As Integer
        Dim strGrid(,) As String
        Dim blnSeconFillreq As Boolean
        Dim kntRow, lngXlCol10 As Integer
        'For Format the Specified Columns of Excel Sreadsheet
        Dim oFrmTitRng1 As Object
        Dim oFrmtRngLgr As Object = Nothing
        Dim oFrmtRngSum As Object = Nothing
        oFrmTitRng1 = Nothing
        Dim lngXlCol6, lngXlCol2 As Integer
        Dim lngXlCol1 As Integer
        Dim lngRowCount As Integer
        Dim custComp As String
        ' lngActualRowCnt counts exported columns and lngActualColCnt counts rows. Each lngXlCol
        ' variable holds the 1-based Excel column of its grid column, or stays 0 if that column is
        ' not exported.
        Dim lngExpColCnt, lngActualRowCnt, lngActualColCnt As Integer
        Dim lngTotalRow As Integer
        Dim xlBook, xlWorkBook, xlSheet As Object
        Dim strMsg As String
        lngXlCol1 = 0
        lngXlCol2 = 0
        lngXlCol8 = 0
        lngXlCol9 = 0
        lngXlCol6 = 0
        lngXlCol10 = 0
        ' ExpColWidth holds a grid column index to leave out, not a width. -1 matches no column,
        ' so nothing is excluded unless the form's MSFgTrialBal grid shows its column 1, in which
        ' case grid column 10 is dropped.
        ExpColWidth = -1
        If MSFgTrialBal.ColWidth(1) > 0 Then
            ExpColWidth = 10
        End If

        ' CreateExcelappObject fills xlBook by reference. Workbooks and Union are then called on
        ' it, and all output goes to the new workbook's first sheet.
        CreateExcelappObject(xlBook)
        xlBook.Workbooks.add()
        xlWorkBook = xlBook.Workbooks(1)
        xlSheet = xlWorkBook.Worksheets(1)
        xlSheet.Name = "Trial Balance"

        blnSeconFillreq = True
        lngActualRowCnt = 0 : lngExpColCnt = 0 : lngActualColCnt = 0

        ' Column pass: each qualifying grid column gets the next Excel column number. For example,
        ' if grid columns 0, 1, 2 and 6 qualify, grid column 6 lands in Excel column 4 and
        ' lngXlCol6 becomes 4.
        For lngColCount = 0 To g1.Cols - 1
            If g1.ColWidth(lngColCount) > 50 And lngColCount <> ExpColWidth Then
                lngActualRowCnt = lngActualRowCnt + 1 : lngExpColCnt = lngExpColCnt + 1
                Select Case lngColCount
                    Case 1
                        lngXlCol1 = lngExpColCnt
                    Case 2
                        lngXlCol2 = lngExpColCnt
                    Case 8
                        lngXlCol8 = lngExpColCnt
                    Case 9
                        lngXlCol9 = lngExpColCnt
                    Case 6
                        lngXlCol6 = lngExpColCnt
                    Case 10
                        lngXlCol10 = lngExpColCnt
                End Select

                xlSheet.Cells(, lngActualRowCnt).columnwidth = 10
            End If
        Next lngColCount

        ' Row pass: counts rows with a height above zero, reusing lngActualColCnt as the row
        ' total.
        For lngRowCount = 0 To g1.Rows - 1
            If g1.RowHeight(lngRowCount) > 0 Then
                lngActualColCnt = lngActualColCnt + 1
            End If
        Next lngRowCount

        ' The upper bounds equal the counts, so the array has one spare row and one spare column
        ' of empty strings. Rows skipped below leave empty rows at the bottom, not gaps.
        ReDim strGrid(lngActualColCnt, lngActualRowCnt)

        ' From here on, lngActualColCnt counts rows actually written. After each written row, it
        ' is that row's 1-based Excel row number.
        lngActualColCnt = 0
        For lngRowCount = 0 To g1.Rows - 1
            If g1.RowHeight(lngRowCount) > 0 Then
                lngActualRowCnt = 0

                ' Rows whose column 21 yields YES for the BLNKGRPLDGR argument are skipped
                ' entirely and do not advance the output row.
                If ModProcessFormula.getArgColVal("BLNKGRPLDGR", g1.TextMatrix(lngRowCount, 21)) = "YES" Then

                Else
                    For lngColCount = 0 To g1.Cols - 1
                        If g1.ColWidth(lngColCount) > 50 And lngColCount <> ExpColWidth Then
                            ' Grid column 6 is taken as-is only for the first written row. Every
                            ' later row shows column 4 text in that position instead, indented by
                            ' the number of dots in column 11. For example, a column 11 value of
                            ' 1.2.3 has two dots and gives an indent of 2, and a value without
                            ' dots gives no indent.
                            If lngColCount = 6 Then
                                If blnSeconFillreq = True Then
                                    strGrid(lngActualColCnt, lngActualRowCnt) = g1.TextMatrix(lngRowCount, lngColCount)
                                Else
                                    kntRow = Len(g1.TextMatrix(lngRowCount, 11)) - Len(Replace(g1.TextMatrix(lngRowCount, 11), ".", ""))
                                    strGrid(lngActualColCnt, lngActualRowCnt) = g1.TextMatrix(lngRowCount, 4)
                                    If kntRow > 0 Then
                                        ' Array indexes are 0-based and cells are 1-based, hence
                                        ' the +1. The indent is set on the cell now, and its value
                                        ' arrives later with the whole array.
                                        xlSheet.Cells(lngActualColCnt + 1, lngActualRowCnt + 1).InsertIndent(kntRow)
                                    End If
                                End If
                            Else
                                strGrid(lngActualColCnt, lngActualRowCnt) = g1.TextMatrix(lngRowCount, lngColCount)
                            End If
                            lngActualRowCnt = lngActualRowCnt + 1
                        End If
                    Next lngColCount


                    ' Only on the first written row: Excel row 1 is made bold and size 12 across
                    ' all exported columns.
                    If blnSeconFillreq = True Then
                        'Format the Header of Excel Sreadsheet
                        With xlSheet
                            .Range(.Cells(1, 1), .Cells(1, lngExpColCnt)).Font.Bold = True
                            .Range(.Cells(1, 1), .Cells(1, lngExpColCnt)).Font.Size = 12
                        End With
                    End If
                    ' Advancing the counter before collecting ranges makes it the Excel row of the
                    ' row just filled.
                    lngActualColCnt = lngActualColCnt + 1
                    blnSeconFillreq = False

                    ' Column 18 equal to H marks a heading row. The first such row starts the
                    ' range, and later ones are joined to it with Union. The result is set bold
                    ' and size 11 after the data is written.
                    If g1.TextMatrix(lngRowCount, 18) = "H" Then
                        If oFrmtRngLgr Is Nothing Then
                            With xlSheet
                                oFrmtRngLgr = .Range(.Cells(lngActualColCnt, 1), .Cells(lngActualColCnt, lngExpColCnt))
                            End With
                        Else
                            With xlSheet
                                oFrmtRngLgr = xlBook.Union(oFrmtRngLgr, .Range(.Cells(lngActualColCnt, 1), .Cells(lngActualColCnt, lngExpColCnt)))
                            End With
                        End If
                    Else
                        ' A column 11 value of exactly 8 marks the total row, and only the last
                        ' such row is kept. Once it is found, no further subtotal rows are
                        ' collected.
                        If g1.TextMatrix(lngRowCount, 11) = CStr(8) Then
                            lngTotalRow = lngActualColCnt
                        Else
                            ' Rows whose column 11 has exactly one dot, such as 1.2, are gathered
                            ' to be made bold, but only while no total row has been seen.
                            If Len(g1.TextMatrix(lngRowCount, 11)) - Len(Replace(g1.TextMatrix(lngRowCount, 11), ".", "")) = 1 Then
                                If lngTotalRow = 0 Then
                                    If oFrmtRngSum Is Nothing Then
                                        With xlSheet
                                            oFrmtRngSum = .Range(.Cells(lngActualColCnt, 1), .Cells(lngActualColCnt, lngExpColCnt))
                                        End With
                                    Else
                                        With xlSheet
                                            oFrmtRngSum = xlBook.Union(oFrmtRngSum, .Range(.Cells(lngActualColCnt, 1), .Cells(lngActualColCnt, lngExpColCnt)))
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next lngRowCount

        With xlSheet
            ' One assignment writes the whole array starting at A1. The target range is the
            ' array's upper bounds plus one in each direction, so it covers the spare row and
            ' column. The array is released afterwards.
            .Range(.Cells(1, 1), .Cells(1 + UBound(strGrid, 1), 1 + UBound(strGrid, 2))).FormulaArray = VB6.CopyArray(strGrid)
            strGrid = Nothing
        End With

        ' ExcelBordering receives the exported column count and the number of written rows.
        ExcelBordering(xlSheet, lngExpColCnt, lngActualColCnt)
        ' The total row gets bold size 12 text and thin borders on its outer edges and between its
        ' cells, with diagonals cleared.
        If lngTotalRow > 0 Then
            'Format the Total row
            With xlSheet
                .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Font.Bold = True
                .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Font.Size = 12

                'Borderline of the Total row
                .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlDiagonalDown).lineStyle = xlNone
                .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlDiagonalUp).lineStyle = xlNone
                With .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlEdgeLeft)
                    .lineStyle = xlContinuous
                    .weight = xlThin
                    .ColorIndex = xlAutomatic
                End With
                With .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlEdgeTop)
                    .lineStyle = xlContinuous
                    .weight = xlThin
                    .ColorIndex = xlAutomatic
                End With
                With .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlEdgeBottom)
                    .lineStyle = xlContinuous
                    .weight = xlThin
                    .ColorIndex = xlAutomatic
                End With
                With .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlEdgeRight)
                    .lineStyle = xlContinuous
                    .weight = xlThin
                    .ColorIndex = xlAutomatic
                End With
                With .Range(.Cells(lngTotalRow, 1), .Cells(lngTotalRow, lngExpColCnt)).Borders(xlInsideVertical)
                    .lineStyle = xlContinuous
                    .weight = xlThin
                    .ColorIndex = xlAutomatic
                End With
                ' Diagonal lines are cleared again on columns 2 and 3 of the total row.
                .Range(.Cells(lngTotalRow, 2), .Cells(lngTotalRow, 3)).Borders(xlDiagonalDown).lineStyle = xlNone
                .Range(.Cells(lngTotalRow, 2), .Cells(lngTotalRow, 3)).Borders(xlDiagonalUp).lineStyle = xlNone
            End With
        End If

        With xlSheet
            ' Every written row is set to height 18.
            .Range(.Cells(1, 1), .Cells(lngActualColCnt, lngExpColCnt)).rowheight = 18
            .Cells(lngColCount).HorizontalAlignment = xlRight
        End With

        'NumberFormat and Alignment
        If lngXlCol1 > 0 Then
            With xlSheet
                .Range(.Cells(1, lngXlCol1), .Cells(lngActualColCnt, lngXlCol1)).HorizontalAlignment = xlRight
                If RoundOffToRs = True Then
                    .Range(.Cells(1, lngXlCol1), .Cells(lngActualColCnt, lngXlCol1)).NumberFormat = "#,##0"
                Else
                    .Range(.Cells(1, lngXlCol1), .Cells(lngActualColCnt, lngXlCol1)).NumberFormat = "#,##0.00"
                End If
            End With
        End If

        If lngXlCol2 > 0 Then
            With xlSheet
                .Range(.Cells(1, lngXlCol2), .Cells(lngActualColCnt, lngXlCol2)).HorizontalAlignment = xlRight
                If RoundOffToRs = True Then
                    .Range(.Cells(1, lngXlCol2), .Cells(lngActualColCnt, lngXlCol2)).NumberFormat = "#,##0"
                Else
                    .Range(.Cells(1, lngXlCol2), .Cells(lngActualColCnt, lngXlCol2)).NumberFormat = "#,##0.00"
                End If
            End With
        End If

        If lngXlCol8 > 0 Then
            With xlSheet
                .Range(.Cells(1, lngXlCol8), .Cells(lngActualColCnt, lngXlCol8)).HorizontalAlignment = xlRight
                If RoundOffToRs = True Then
                    .Range(.Cells(1, lngXlCol8), .Cells(lngActualColCnt, lngXlCol8)).NumberFormat = "#,##0"
                Else
                    .Range(.Cells(1, lngXlCol8), .Cells(lngActualColCnt, lngXlCol8)).NumberFormat = "#,##0.00"
                End If
            End With
        End If

        If lngXlCol9 > 0 Then
            With xlSheet
                .Range(.Cells(1, lngXlCol9), .Cells(lngActualColCnt, lngXlCol9)).HorizontalAlignment = xlRight
                If RoundOffToRs = True Then
                    .Range(.Cells(1, lngXlCol9), .Cells(lngActualColCnt, lngXlCol9)).NumberFormat = "#,##0"
                Else
                    .Range(.Cells(1, lngXlCol9), .Cells(lngActualColCnt, lngXlCol9)).NumberFormat = "#,##0.00"
                End If
            End With
        End If

        'column width AutoFit
        lngActualRowCnt = 0
        ' This pass counts every grid column wider than 50, without the ExpColWidth exclusion, and
        ' joins the matching sheet columns into one range for AutoFit.
        For lngColCount = 0 To g1.Cols - 1
            If g1.ColWidth(lngColCount) > 50 Then
                lngActualRowCnt = lngActualRowCnt + 1
                If oFrmTitRng1 Is Nothing Then
                    With xlSheet
                        oFrmTitRng1 = .columns(lngActualRowCnt)
                    End With
                Else
                    With xlSheet
                        oFrmTitRng1 = xlBook.Union(oFrmTitRng1, .columns(lngActualRowCnt))
                    End With
                End If
                custComp = ""
            End If
        Next lngColCount
        ' Heading and subtotal fonts are applied only now, after the array write has filled the
        ' cells.
        If Not oFrmtRngLgr Is Nothing Then
            With oFrmtRngLgr
                .Font.Bold = True
                .Font.Size = 11
            End With
        End If

        If Not oFrmtRngSum Is Nothing Then
            With oFrmtRngSum
                .Font.Bold = True
            End With
        End If

        ' AutoFit runs after the font changes, so column widths are measured against the final
        ' text sizes.
        If Not oFrmTitRng1 Is Nothing Then
            oFrmTitRng1.EntireColumn.AutoFit()
        End If

        ' Excel is made visible only after all writing and formatting. The sheet is then selected
        ' and its automatic page breaks are shown.
        xlBook.Visible = True
        xlSheet.Select()
        xlSheet.DisplayAutomaticPageBreaks = True
        Exit Sub
Err_GridTransfer:
        ' On any error, the message and method name are logged through msglog and the method ends.
        ' An Excel instance created before the error is not made visible here.
        strMsg = Err.Description & Space(10) & "ExportTrialBalGridToExcel"
        Call msglog(strMsg, False, True)
    End Sub
End Class
