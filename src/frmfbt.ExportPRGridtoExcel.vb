' Copies the header rows above a category row of a wingrid into an intermediate grid on the main
' form. It then writes that grid to a named worksheet of an open Excel workbook, bolds the copied
' rows and freezes panes below them. For a saved-grid import, hidden, skipped and first columns
' are dropped, all cells go out in one array write, and widths come from a backslash-separated
' list in the grid. Otherwise the data-entry export routine fills the sheet. HeaderRows returns
' the number of rows copied, and errors go to the message log.
Imports TelvaNix.ModFilter

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

#Region "'            Output Messages XL'"

    Private Sub ExportPRGridtoExcel(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal PRGridIndex As Integer, ByVal xlapp As Object, ByVal xlWB As Object, ByVal xlSheetName As String, Optional ByVal iShIndx As Integer = 0, Optional ByRef HeaderRows As Integer = 0, Optional ByVal XlImportSavedGrid As Boolean = False, Optional ByVal catrow As Integer = -1)
        On Error GoTo L0
        Dim ProcessFurtherFormula As Boolean
        Dim iHideVAL As Integer
        Dim lblText As String = ""
        Dim columncnt As Integer
        Dim row As Integer
        Dim col As Integer
        Dim SelID As Integer
        Dim VarValue() As String = Nothing
        Dim ColIndex As Integer = 0
        Dim ar(,) As String
        Dim sheetData
        Dim chkSkipvalues As String = ""
        Dim ColWidthArray() As String = Nothing

        '-------------------- below code is added to copy the column width -----
        If GST_Software = 1 Then
            ' rowsel is saved, zeroed for the processformula call and then restored, so the shared
            ' selection ends up unchanged.
            SelID = rowsel
            rowsel = 0
            processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)
            rowsel = SelID
            ' Row 1, column 31 holds the backslash-separated width list; an empty value gives
            ' columncnt -1.
            lblText = msfg.TextMatrix(1, 31)
            VarValue = Split(lblText, "\")
            If lblText = "" Then
                columncnt = -1
            Else
                columncnt = UBound(VarValue)
            End If
            ' iHideVAL takes the numeric text before the first backslash, so "12\5000" gives 12.
            If InStr(1, Trim(msfg.TextMatrix(1, 31)), "\") > 0 Then iHideVAL = Val(Trim(Mid(Trim(msfg.TextMatrix(1, 31)), 1, InStr(1, Trim(msfg.TextMatrix(1, 31)), "\") - 1)))
        End If
        '-------------------- end added to copy the column width -----

        HeaderRows = 0
        ' A catrow of -1 means the caller left the start row to be found by searching the grid.
        If catrow = -1 Then
            catrow = searchforcategory(msfg, frmmain.MsfgInter(PRGridIndex).TextMatrix(0, 14), 0, 0, "")
        End If
        ' Scans upward from catrow to the first row whose column 20 holds the marker, then copies
        ' forward from there once.
        For row = catrow To 0 Step -1
            If InStr(1, msfg.TextMatrix(row, 20), "±X±", CompareMethod.Text) > 0 Then
                If XlImportSavedGrid Then
                    'Fetch the columns to be skipped in PR grid from the TextMatrix of the Grid
                    chkSkipvalues = getSpaceColSpecialStringValues(msfg.TextMatrix(row, 27), "SKIPCOLEXPOTGRID", 0)
                End If
                ' Rows are copied until column 9 reads "0"; zero-height rows are stepped over
                ' without being copied.
                Do While msfg.TextMatrix(row, 9) <> "0"
                    'get data from each rows
                    If msfg.RowHeight(row) > 0 Then
                        frmmain.MsfgInter(PRGridIndex).Rows = frmmain.MsfgInter(PRGridIndex).Rows + 1
                        For col = 0 To msfg.Cols - 1
                            frmmain.MsfgInter(PRGridIndex).TextMatrix(frmmain.MsfgInter(PRGridIndex).Rows - 1, col) = msfg.TextMatrix(row, col)
                            ' Widths are collected only while the first visible row is copied,
                            ' because ProcessFurtherFormula is then set, giving one width per kept
                            ' column.
                            If XlImportSavedGrid And Not ProcessFurtherFormula Then
                                If Not ((msfg.ColWidth(col) = 0) Or (InStr(1, "," & chkSkipvalues & ",", "," & col & ",") > 0) Or col = 0) Then
                                    ReDim Preserve ColWidthArray(ColIndex)
                                    ' Columns below 30 read entry col-1 and the rest col-31; for
                                    ' example, col 5 with a value of 3000 yields 28.43.
                                    ColWidthArray(ColIndex) = (Val(VarValue((IIf(col >= 30, col - 31, col - 1)))) * 28.43 / 3000)
                                    ColIndex = ColIndex + 1
                                End If
                            End If
                        Next col
                        ProcessFurtherFormula = True
                        ' Moving each appended row to position HeaderRows keeps the copied rows in
                        ' order at the top of the grid.
                        frmmain.MsfgInter(PRGridIndex).RowPosition(frmmain.MsfgInter(PRGridIndex).Rows - 1) = HeaderRows 'row
                        HeaderRows = HeaderRows + 1
                    End If
                    row = row + 1
                Loop
                Exit For
            End If
        Next row

        If Not XlImportSavedGrid Then SetColWidth(frmmain.MsfgInter(PRGridIndex), 0, lblText, False)

        'Add new worksheet
        iShIndx = iShIndx + 1
        If iShIndx > xlWB.Worksheets.count Then
            sheetData = xlWB.Worksheets.add(After:=xlWB.Worksheets(xlWB.Worksheets.count))
        Else
            sheetData = xlWB.Worksheets(iShIndx)
        End If
        sheetData.Name = xlSheetName

        If XlImportSavedGrid Then
            With frmmain.MsfgInter(PRGridIndex)
                If .Cols < msfg.Cols Then
                    .Cols = msfg.Cols
                End If
                'Delete the remaining Hide Columns
                For col = msfg.Cols - 1 To 0 Step -1
                    ' Going right to left, each dropped column is moved to the end and cut off, so
                    ' indices not yet visited stay valid.
                    If (msfg.ColWidth(col) = 0) Or (InStr(1, "," & chkSkipvalues & ",", "," & col & ",") > 0) Or col = 0 Then
                        .ColPosition(col) = .Cols - 1
                        .Cols = .Cols - 1
                    End If
                Next col

                'Avoid further processing agains for loop
                ReDim ar(.Rows - 1, .Cols - 1)
                For row = 0 To .Rows - 1
                    For col = 0 To .Cols - 1
                        ar(row, col) = .TextMatrix(row, col)
                    Next col
                Next row

                sheetData.Range(sheetData.Cells(1, 1), sheetData.Cells(1 + UBound(ar, 1), 1 + UBound(ar, 2))).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(ar)

                ' Widths were gathered left to right for the same kept columns, so entry n maps to
                ' sheet column n+1.
                For ColIndex = 0 To UBound(ColWidthArray)
                    sheetData.columns(ColIndex + 1).columnwidth = ColWidthArray(ColIndex)
                Next
            End With
        Else
            Call ExportDataEntryValuesToExcel(frmmain.MsfgInter(PRGridIndex), sheetData, False, pb1, False, lblText, iHideVAL, "", "", False, False, "", "", "", "", False, False, 0, "")
        End If
        'Formatted header text as bold
        sheetData.Range(sheetData.rows(1), sheetData.rows(HeaderRows)).Font.Bold = True
        ' Selecting the first cell below the header before FreezePanes keeps the header rows
        ' visible while scrolling.
        sheetData.Cells(HeaderRows + 1, 1).Select()
        xlapp.Application.ActiveWindow.FreezePanes = True
        Exit Sub
' On any error, the description and procedure name are logged and the sub ends.
L0:
        msglog(Err.Description & Space(10) & "ExportPRGridtoExcel", False, True)
    End Sub

#End Region

End Class
