' Builds an Excel report of an import run from three sources: the Invalidfiles table read through
' impc, the msfgImported grid and the msfgNotImport grid. It writes into the workbook held in
' xlWorkBookObj when IsMassXMLdownload is 1 and that workbook is set, and otherwise into a new
' three-sheet workbook. With isimportall the sheets are Imported, Not Imported (invalid file names
' listed below the rows with a reason) and Warnings. Without it only Not Imported and Warnings are
' filled, and outside mass download the method returns early when both sources are empty. Each
' block goes to Excel in one FormulaArray assignment from a string array; text of 255 or more
' characters or starting with @ is first blanked there and kept in a side list, then written back
' cell by cell. The workbook is saved under a fixed report name and Excel is shown, and
' ExcelReportShown is set only on that path.
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

#Region "import fuction"
    Public Sub ExpNotImpDetailsFrmGridtoExcel(ByVal isimportall As Boolean)
        On Error GoTo err_handler
        Dim XLApp As Object = Nothing
        Dim XLworkBook As Object
        Dim rc As ADODB.Recordset
        Dim invalidxml As Scripting.FileSystemObject
        Dim i As Integer
        Dim row As Integer
        Dim invcells As Integer
        Dim idr As Integer
        Dim NewSheet As Object
        Dim checkrow As Integer
        Dim checkrow1 As Integer
        Dim checkrow2 As Integer
        Dim xlarr As String
        Dim xferrarr As String(,)
        Dim xferrarr1 As String(,)
        Dim arr1 As String(,)
        Dim incarr As String(,)
        incarr = Nothing
        Dim iCurrentAction As Integer
        Dim errarr As String(,)
        errarr = Nothing
        Dim irow As Integer
        Dim invcell2 As Integer
        Dim errarr1 As String(,)

        rc = New ADODB.Recordset
        rc.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rc.Open("select * from Invalidfiles", impc, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' The client-side static cursor is what lets RecordCount give the real row count here.
        ' invcells then sizes xferrarr and decides whether the invalid-file block is written at
        ' all.
        invcells = rc.RecordCount
        Call GetBlockedXMLDetails()

        ' The early exit applies only to a normal import outside mass download. An import-all run
        ' always builds at least the Imported and Not Imported sheets, even when every source is
        ' empty.
        If isimportall = False And IsMassXMLdownload <> 1 Then
            If invcells = 0 And msfgNotImport.Rows = 0 Then
                rc.Close()
                rc = Nothing
                Exit Sub
            End If
        End If

        ' Row 0 holds the header, so there are invcells + 1 rows. Array row idr ends up one sheet
        ' row below its index, because the block starts at sheet row 1.
        ReDim xferrarr(invcells, 0)
        xferrarr(0, 0) = "Invalid XML Files"
        idr = 1
        ' -1 means nothing has been taken out yet. Later loops that write values back check for
        ' this so they never read an empty errarr or incarr.
        invcell2 = -1
        irow = -1
        Do While Not rc.EOF
            If Not IsDBNull(rc.Fields("FileNames").Value) Then
                xferrarr(idr, 0) = CStr(rc.Fields("Filenames").Value)
            End If
            ' A null FileNames leaves the slot Nothing, which has length 0 and passes through
            ' unchanged. Matching names are stored with their sheet row (idr + 1) and column 1,
            ' and are blanked so the bulk write carries only short values.
            If Len(xferrarr(idr, 0)) >= 255 Or (Strings.Left(xferrarr(idr, 0), 1) = "@") Then
                invcell2 = invcell2 + 1
                ReDim Preserve errarr(2, invcell2)
                errarr(0, invcell2) = CStr(idr + 1)
                errarr(1, invcell2) = 1
                errarr(2, invcell2) = xferrarr(idr, 0)
                xferrarr(idr, 0) = ""
            End If

            rc.MoveNext()
            idr = idr + 1
        Loop
        rc.Close()

        If IsMassXMLdownload = 1 And xlWorkBookObj IsNot Nothing Then
            XLworkBook = xlWorkBookObj
            XLApp = XLworkBook.Application
            If isimportall = True Then
                If msfgNotImport.Rows > 0 Then
                    ' Sheets are added before the current last sheet of the reused workbook, one
                    ' per report sheet this run will fill.
                    XLworkBook.Sheets.add(Before:=XLworkBook.Sheets(XLworkBook.Sheets.count), count:=3)
                Else
                    XLworkBook.Sheets.add(Before:=XLworkBook.Sheets(XLworkBook.Sheets.count), count:=2)
                End If
            Else
                If msfgNotImport.Rows > 0 Then
                    XLworkBook.Sheets.add(Before:=XLworkBook.Sheets(XLworkBook.Sheets.count), count:=IIf(invcells > 0, 2, 1))
                Else
                    If invcells > 0 Then
                        XLworkBook.Sheets.add(Before:=XLworkBook.Sheets(XLworkBook.Sheets.count), count:=1)
                    End If
                End If
            End If
        Else
            ' Clears the shared flag once this method has opened its own workbook, so that flag no
            ' longer reports a mass download.
            IsMassXMLdownload = 0
            CreateExcelappObject(XLApp)
            XLApp.SheetsInNewWorkbook = 3
            XLworkBook = XLApp.Workbooks.add
        End If
        XLApp.ScreenUpdating = False
        If isimportall = True Then
            msfgImported.Col = 3
            ' A descending case-insensitive sort on the reason column puts rows with a reason
            ' first and blank-reason rows last. That lets the loop below split the grid at the
            ' first blank reason.
            msfgImported.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseDescending
            For i = 0 To msfgImported.Rows - 1
                If Trim(msfgImported.TextMatrix(i, 3)) = "" Then
                    checkrow = i
                    ' Example: with 5 rows and the first blank reason at index 3, checkrow1 = 2
                    ' imported rows and checkrow2 = 3 not-imported rows. If no reason is blank,
                    ' checkrow1 stays 0 and every row counts as not imported.
                    checkrow1 = msfgImported.Rows - i
                    Exit For
                End If
            Next
            checkrow2 = msfgImported.Rows - checkrow1
            If checkrow1 > 0 Then
                ' The bounds leave one spare empty row and column beyond the data. The
                ' FormulaArray range below is sized from UBound, so it covers them too.
                ReDim arr1(checkrow1 + 1, 3)
                arr1(0, 0) = "Name"
                arr1(0, 1) = "PAN"
                arr1(0, 2) = "A.Y. of JSON/XML file"
                row = 1
                For i = checkrow To msfgImported.Rows - 1
                    arr1(row, 0) = msfgImported.TextMatrix(i, 0)
                    arr1(row, 1) = msfgImported.TextMatrix(i, 1)
                    arr1(row, 2) = msfgImported.TextMatrix(i, 2)
                    row = row + 1
                Next
            Else
                ReDim arr1(1, 3)
                arr1(0, 0) = "Name"
                arr1(0, 1) = "PAN"
                arr1(0, 2) = "A.Y. of XML file"
            End If
            NewSheet = XLworkBook.Sheets(1)
            NewSheet.Name = "Imported"

            ' Row 1 of the Imported sheet holds links to the other sheets, so the data block
            ' starts at row 2. The Warnings link is added only when that sheet will be filled.
            NewSheet.Hyperlinks.add(Anchor:=NewSheet.Cells(1, 1), address:="", SubAddress:="'Not Imported'!A2", TextToDisplay:="View 'Not Imported Files'")
            If msfgNotImport.Rows > 0 Then
                NewSheet.Hyperlinks.add(Anchor:=NewSheet.Cells(1, 2), address:="", SubAddress:="'Warnings'!A2", TextToDisplay:="View 'Warnings'")
            End If

            NewSheet.Cells.Font.Name = "Arial"
            NewSheet.Cells.Font.Size = 10

            NewSheet.columns(1).columnwidth = 35
            NewSheet.columns(2).columnwidth = 15
            NewSheet.columns(3).columnwidth = 15
            NewSheet.Range(NewSheet.Cells(2, 1), NewSheet.Cells(2 + UBound(arr1, 1), 1 + UBound(arr1, 2))).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(arr1)
            NewSheet.Range(NewSheet.Cells(2, 1), NewSheet.Cells(2, 1 + UBound(arr1, 2))).Font.Bold = True
            ' -4108 is Excel's center alignment constant.
            NewSheet.Range(NewSheet.Cells(2, 1), NewSheet.Cells(2, 1 + UBound(arr1, 2))).HorizontalAlignment = -4108

            Erase arr1
            If checkrow2 > 0 Then
                ReDim xferrarr1(checkrow2 + 1, 4)
                xferrarr1(0, 0) = "Name"
                xferrarr1(0, 1) = "PAN"
                xferrarr1(0, 2) = "A.Y. of JSON/XML file"
                xferrarr1(0, 3) = "Reason"

                row = 1
                For i = 0 To checkrow2 - 1
                    xferrarr1(row, 0) = msfgImported.TextMatrix(i, 0)
                    xferrarr1(row, 1) = msfgImported.TextMatrix(i, 1)
                    xferrarr1(row, 2) = msfgImported.TextMatrix(i, 2)
                    xferrarr1(row, 3) = msfgImported.TextMatrix(i, 3)
                    If Len(xferrarr1(row, 3)) >= 255 Or (Strings.Left(xferrarr1(row, 3), 1) = "@") Then
                        irow = irow + 1
                        ReDim Preserve incarr(2, irow)
                        ' The sheet row is row + 1 because this block starts at row 1. Column 4 is
                        ' the Reason column.
                        incarr(0, irow) = CStr(row + 1)
                        incarr(1, irow) = 4
                        incarr(2, irow) = xferrarr1(row, 3)
                        xferrarr1(row, 3) = ""
                    End If
                    row = row + 1
                Next
            Else
                ReDim xferrarr1(1, 4)
                xferrarr1(0, 0) = "Name"
                xferrarr1(0, 1) = "PAN"
                xferrarr1(0, 2) = "A.Y. of JSON/XML file"
                xferrarr1(0, 3) = "Reason"
            End If
            NewSheet = XLworkBook.Sheets(2)
            NewSheet.Name = "Not Imported"

            NewSheet.columns(1).columnwidth = 35
            NewSheet.columns(2).columnwidth = 15
            NewSheet.columns(3).columnwidth = 15
            NewSheet.Cells.Font.Name = "Arial"
            NewSheet.Cells.Font.Size = 10
            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1 + UBound(xferrarr1, 1), 1 + UBound(xferrarr1, 2))).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(xferrarr1)
            If irow <> -1 Then
                For irow = LBound(incarr, 2) To UBound(incarr, 2)
                    NewSheet.Cells(Val((incarr(0, irow))), Val((incarr(1, irow)))).value = incarr(2, irow)
                Next
            End If
            Erase incarr

            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1, 1 + UBound(xferrarr1, 2))).Font.Bold = True
            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1, 1 + UBound(xferrarr1, 2))).HorizontalAlignment = -4108

            If invcells > 0 Then
                ' The invalid-file block starts two rows below the end of the not-imported block,
                ' which leaves one empty row. Example: checkrow2 = 3 gives UBound(xferrarr1, 1) =
                ' 4, data in rows 1 to 5, and the "Invalid XML Files" header at row 7.
                NewSheet.Range(NewSheet.Cells(1 + UBound(xferrarr1, 1) + 2, 1), NewSheet.Cells(1 + UBound(xferrarr1, 1) + 2 + UBound(xferrarr, 1), 1)).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(xferrarr)
                If invcell2 <> -1 Then
                    For invcell2 = LBound(errarr, 2) To UBound(errarr, 2)
                        ' Adds the same offset to each stored row (idr + 1). Array row idr lands
                        ' on sheet row UBound(xferrarr1, 1) + 3 + idr, matching the block start
                        ' above.
                        NewSheet.Cells(UBound(xferrarr1, 1) + 2 + Val((errarr(0, invcell2))), Val((errarr(1, invcell2)))).value = errarr(2, invcell2)
                    Next
                End If
                Erase errarr
                NewSheet.Range(NewSheet.Cells(1 + UBound(xferrarr1, 1) + 2, 1), NewSheet.Cells(1 + UBound(xferrarr1, 1) + 2, 1)).Font.Bold = True
            End If

            Erase xferrarr1
            Erase xferrarr

            ' In an import-all run, Warnings takes the third sheet.
            NewSheet = XLworkBook.Sheets(3)
        Else
            If invcells > 0 Then
                ' In a normal run, Not Imported is the first sheet when there are no warnings;
                ' otherwise it is the second sheet, after Warnings.
                If msfgNotImport.Rows = 0 Then
                    NewSheet = XLworkBook.Sheets(1)
                Else
                    NewSheet = XLworkBook.Sheets(2)
                End If

                NewSheet.Name = "Not Imported"
                NewSheet.columns(1).columnwidth = 35
                NewSheet.Cells.Font.Name = "Arial"
                NewSheet.Cells.Font.Size = 10

                NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1 + UBound(xferrarr, 1), 1 + UBound(xferrarr, 2))).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(xferrarr)

                If invcell2 <> -1 Then
                    For invcell2 = LBound(errarr, 2) To UBound(errarr, 2)
                        NewSheet.Cells(Val((errarr(0, invcell2))), Val((errarr(1, invcell2)))).value = errarr(2, invcell2)
                    Next
                End If
                Erase errarr

                NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1, 1 + UBound(xferrarr, 2))).Font.Bold = True

                Erase xferrarr
            End If
            NewSheet = XLworkBook.Sheets(1)
        End If

        If msfgNotImport.Rows > 0 Then

            ' The bounds give row 0 for headers plus one row per grid row. Only the first six or
            ' three header columns get titles, depending on Is_3cdjsonImport.
            ReDim errarr1(msfgNotImport.Rows, msfgNotImport.Cols)
            If Is_3cdjsonImport = 0 Then
                errarr1(0, 0) = "File Name"
                errarr1(0, 1) = "Name"
                errarr1(0, 2) = "PAN"
                errarr1(0, 3) = "Item"
                errarr1(0, 4) = "Value"
                errarr1(0, 5) = "Reason"
            Else
                errarr1(0, 0) = "Item"
                errarr1(0, 1) = "Value"
                errarr1(0, 2) = "Reason"
            End If
            ' incarr was erased after the Not Imported sheet, so the counter restarts for the
            ' ReDim Preserve below.
            irow = -1
            For i = 0 To msfgNotImport.Rows - 1
                For iCurrentAction = 0 To msfgNotImport.Cols - 1
                    errarr1(i + 1, iCurrentAction) = msfgNotImport.TextMatrix(i, iCurrentAction)
                    If (Len(errarr1(i + 1, iCurrentAction)) >= 255 Or (Strings.Left(errarr1(i + 1, iCurrentAction), 1) = "@")) Then
                        irow = irow + 1
                        ReDim Preserve incarr(2, irow)
                        ' Grid row i is array row i + 1 and sheet row i + 2, because the header
                        ' occupies sheet row 1.
                        incarr(0, irow) = CStr(i + 2)
                        incarr(1, irow) = CStr(iCurrentAction + 1)
                        incarr(2, irow) = errarr1(i + 1, iCurrentAction)
                        errarr1(i + 1, iCurrentAction) = ""
                    End If
                Next
            Next

            NewSheet.Name = "Warnings"
            NewSheet.Cells.Font.Name = "Arial"
            NewSheet.Cells.Font.Size = 10

            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1 + UBound(errarr1, 1), 1 + UBound(errarr1, 2))).FormulaArray = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(errarr1)

            If irow <> -1 Then
                For irow = LBound(incarr, 2) To UBound(incarr, 2)
                    NewSheet.Cells(Val((incarr(0, irow))), Val((incarr(1, irow)))).value = incarr(2, irow)
                Next
            End If
            Erase incarr

            NewSheet.Cells(, 1).columnwidth = 20.57
            NewSheet.Cells(, 2).columnwidth = 17.71
            NewSheet.Cells(, 3).columnwidth = 16
            NewSheet.Cells(, 4).columnwidth = 16
            NewSheet.Cells(, 5).columnwidth = 16
            NewSheet.Cells(, 6).columnwidth = 31.71
            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1, 1 + UBound(errarr1, 2))).Font.Bold = True
            NewSheet.Range(NewSheet.Cells(1, 1), NewSheet.Cells(1, 1 + UBound(errarr1, 2))).HorizontalAlignment = -4108
            Erase errarr1
        End If
        XLworkBook.Activate()
        ' Activates the first sheet when its two get_TextUsedRangeRowCol results differ by more
        ' than 1, or when there is only one worksheet. Otherwise it activates the second sheet if
        ' its difference exceeds 0.
        If get_TextUsedRangeRowCol(XLworkBook.Worksheets(1), 0, 0, 1, 0) - get_TextUsedRangeRowCol(XLworkBook.Worksheets(1), 2, 0, 0, 0) + 1 > 2 Or XLApp.Worksheets.count = 1 Then
            XLworkBook.Worksheets(1).Activate()
        ElseIf get_TextUsedRangeRowCol(XLworkBook.Worksheets(2), 0, 0, 1, 0) - get_TextUsedRangeRowCol(XLworkBook.Worksheets(2), 2, 0, 0, 0) + 1 > 1 Then
            XLworkBook.Worksheets(2).Activate()
        End If
        invalidxml = New Scripting.FileSystemObject

        xlarr = fGetSpecialFolder(0, Me) & "\" & "JSON_XML Import Process Report" & IIf(XLApp.version >= 12, ".xlsx", ".xls")
        If invalidxml.FileExists(xlarr) Then
            ' When the report file already exists, a timestamp is appended rather than overwriting
            ' it. Hyphens stand in for the time separators because Windows file names cannot
            ' contain colons.
            xlarr = Replace(xlarr, "JSON_XML Import Process Report", "JSON_XML Import Process Report_" & Format(Now, "ddMMMyyyy HH-mm-ss"))
        End If
        ' Excel 12 and later save as xlsx (format 51); older versions save as legacy xls (-4143),
        ' matching the extension chosen above.
        XLworkBook.SaveAs(xlarr, IIf(XLApp.version >= 12, 51, -4143))
        XLApp.ScreenUpdating = True
        XLApp.EnableEvents = True
        XLApp.Visible = True
        ' -4137 is Excel's maximized window state. AppActivate then finds the window by its
        ' caption.
        XLApp.WindowState = -4137

        AppActivate(XLApp.Caption)
        NewSheet = Nothing
        XLworkBook = Nothing
        XLApp = Nothing
        rc = Nothing
        invalidxml = Nothing
        Erase arr1
        Erase xferrarr1
        Erase xferrarr

        ' Set only after a successful save and display; the error path leaves it unchanged.
        ExcelReportShown = True
        Exit Sub

err_handler:
        NewSheet = Nothing
        XLworkBook = Nothing
        invalidxml = Nothing
        Erase arr1
        Erase xferrarr1
        Erase xferrarr
        ' Errors are logged with the method name rather than passed to the caller. The recordset
        ' is closed through the shared helper, because the failure may have happened while it was
        ' still open.
        msglog(Err.Description & Space(10) & "ExpNotImpDetailsFrmGridtoExcel", False, True)
        close_recordsetcommon(rc, 0, 0, False)
        rc = Nothing
        ' Excel is shown again as on the normal way out. An Excel that fails here is not raised to
        ' the caller.
        On Error GoTo -1
        On Error Resume Next
        If XLApp IsNot Nothing Then
            XLApp.ScreenUpdating = True
            XLApp.EnableEvents = True
            XLApp.Visible = True
        End If
        XLApp = Nothing
    End Sub

#End Region

End Class
