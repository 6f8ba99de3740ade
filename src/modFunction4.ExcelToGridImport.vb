' Moves worksheet data between Excel workbooks and a grid control through late-bound Excel
' automation. ExcelToGrid opens a workbook, copies a sheet's used range as text and pastes it into
' the grid, then closes the workbook without keeping edits. SaveImportedExcel writes a block of
' grid rows into a named sheet of a per-year workbook, keeps that file renamed with a ".bkp"
' suffix between runs, and records its path in the argument string held in frmfbt grid cell (1,7).
' Both routines quit Excel only when no workbooks remain open.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
	Public Sub ExcelToGrid(ByVal ExcelPath As String, ByVal xlSheetName As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal ReadAll As Boolean = False)
		On Error GoTo ErrHandle
		Dim sRange As String
		Dim xlBook As Object
		Dim RowFrom As Integer
		Dim xlBook1 As Object
		Dim xlApp As Object
		xlBook1 = Nothing
		sRange = ""
		' The path is wrapped in ±XLPATH± markers for SetXlObjects; on failure nothing further is
		' opened or closed here.
		If SetXlObjects("±XLPATH±" & ExcelPath & "±XLPATH±", xlApp, xlBook, False, False) = False Then
			Exit Sub
		End If
		If ReadAll Then
			If XlSheetExists(xlBook1, xlBook, xlSheetName, True) Then
				With xlBook1
					' The range runs from A1 to the last used column letter and row number that
					' get_TextUsedRangeRowCol computes for the sheet.
					ExcelRangeCopy(.Range("A1", excelcol(get_TextUsedRangeRowCol(xlBook1, False, False, False, True)) & get_TextUsedRangeRowCol(xlBook1, False, False, True, False)), sRange)
				End With
				CopyFrmClipboardToGrd(sRange, msfg, xlBook1, -1, 1, 1, True)
			End If
		Else
			If FindNSetXlSheet(xlSheetName, xlBook, xlBook1, 1, 2, False) Then
				' Without ReadAll, copying starts at the row number stored as text in cell C1 of
				' the found sheet.
				RowFrom = Val(Trim(xlBook1.Cells(1, 3).value))
				With xlBook1
					ExcelRangeCopy(.Range("A" & RowFrom, excelcol(get_TextUsedRangeRowCol(xlBook1, False, False, False, True)) & get_TextUsedRangeRowCol(xlBook1, False, False, True, False)), sRange)
				End With
				CopyFrmClipboardToGrd(sRange, msfg, xlBook1, -1, 1, 1, True)
			End If
		End If
		' Setting Saved to True tells Excel there are no pending changes before the workbook is
		' closed.
		xlBook.Saved = True
		ExcelWorkBookClose(xlBook, False)
		' Quitting only when no workbook remains leaves an Excel instance running that has other
		' workbooks open.
		If xlApp.Workbooks.count = 0 Then
			xlApp.Quit()
		End If
		Exit Sub
ErrHandle: 
		msglog(VB.Err.Description & VB.Space(10) & "ExcelToGrid", False, True)
		' GoTo -1 clears the active error so that Resume Next governs the cleanup steps.
		On Error GoTo -1
		On Error Resume Next
		xlBook.Saved = True
		ExcelWorkBookClose(xlBook, False)
		If xlApp.Workbooks.count = 0 Then
			xlApp.Quit()
		End If
	End Sub
	
	Public Sub SaveImportedExcel(ByRef MSFGsw As AxwingridCAERPV1.Axwingrid, ByVal ImportStartRow As Integer, ByVal xlSheetName As String, ByVal SwIndex As String)
		On Error GoTo ErrHandle
		Dim rowfirstnot, rowlastnot As Integer
		Dim xlapp, xlBook1, xlSheet1 As Object
		Dim excelP As String
		Dim arr(,) As String
		Dim pName As String
		Dim argKey As String
		Dim col As Integer
		Dim fso As New Scripting.FileSystemObject
		Dim sfilepath As String
		Dim i, j As Integer
		Dim FNy As Integer
		Dim rowCount As Integer
		xlSheet1 = Nothing
		pName = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
		argKey = xlSheetName & ":" & SwIndex

		' When the argument string already holds an entry for this "sheet:index" key, nothing is
		' written.
		If getArgColVal(argKey, Trim(frmfbt.msfg1.TextMatrix(1, 7))) <> "" Then
			Exit Sub
		End If
		checkForEmptyRows(MSFGsw, False)
		CreateExcelappObject(xlapp)
		sfilepath = fso.BuildPath(GSTdata_folder_path, AssYear)
		If Not fso.FolderExists(sfilepath) Then
			fso.CreateFolder(sfilepath)
		End If

		excelP = GetXlFileName(frmmain.txtname(xlFilterNoFill).Text, Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(rowselsub, 27)), "PARENTGRPID", 0)) & "_" & pName, False) & ".xls"
		excelP = findall_and_replace(excelP, "/\:?*" & Chr(34) & "<>|", "")

		If fso.FileExists(sfilepath & "\" & excelP & ".bkp") Then
			Rename(sfilepath & "\" & excelP & ".bkp", sfilepath & "\" & excelP)
			xlBook1 = xlapp.Workbooks.open(sfilepath & "\" & excelP)
			If Not XlSheetExists(xlSheet1, xlBook1, xlSheetName, True) Then
				xlSheet1 = xlBook1.Worksheets.add(After:=xlBook1.Worksheets(xlBook1.Worksheets.count))
				xlSheet1.Name = xlSheetName
			End If
		Else
			' The user's SheetsInNewWorkbook setting is saved and restored so that the new
			' workbook has exactly one sheet.
			rowCount = xlapp.SheetsInNewWorkbook
			xlapp.SheetsInNewWorkbook = 1
			xlBook1 = xlapp.Workbooks.add()
			xlapp.SheetsInNewWorkbook = rowCount
			xlSheet1 = xlBook1.Worksheets(1)
			xlSheet1.Name = xlSheetName
			' On Excel versions above 11, format 56 saves in the 97-2003 .xls format; older
			' versions use xlNormal.
			xlBook1.SaveAs(filename:=sfilepath & "\" & excelP, FileFormat:=IIf(xlapp.version > 11, 56, xlNormal))
		End If


		' Finds the end of the first run of equal column-14 values. For example, if rows 3 to 6
		' hold A, A, A, B and ImportStartRow is 3, the loop exits at row 5.
		For rowfirstnot = ImportStartRow To MSFGsw.Rows - 2
			rowlastnot = rowfirstnot
			If MSFGsw.TextMatrix(rowfirstnot, 14) <> MSFGsw.TextMatrix(rowfirstnot + 1, 14) Then
				Exit For
			End If
		Next
		If rowlastnot > ImportStartRow Then
			If Not Flex_row_hasInput(MSFGsw, rowlastnot, False) Then
				rowlastnot = rowlastnot - 1
			End If
		End If
		' Only grid columns 1 to 5 and 36 onward are copied, so the array's trailing cells stay
		' empty.
		ReDim arr(rowlastnot - ImportStartRow, MSFGsw.Cols - 1)
		For j = ImportStartRow To rowlastnot
			col = 0
			For i = 1 To MSFGsw.Cols - 1
				If i < 6 Or i > 35 Then
					arr(FNy, col) = MSFGsw.TextMatrix(j, i)
					col = col + 1
				End If
			Next 
			FNy = FNy + 1
		Next 
		xlSheet1.Cells.Clear()
		' Row 1 holds a header of "GST", the assessment year, the file version and the batch
		' number, and is hidden by a zero height. Data starts at row 2.
		xlSheet1.Cells(1, 1).value = "GST"
		xlSheet1.Cells(1, 2).value = AssYear

		xlSheet1.Cells(1, 4).value = Fileversion_Info
		xlSheet1.Cells(1, 5).value = batchno
		xlSheet1.Cells(1, 1).rowheight = 0
		xlSheet1.Cells.NumberFormat = "@"
		' The target is sized from the array bounds. With 3 rows and 40 columns, it spans A2
		' through row 4, column 40.
		xlSheet1.Range(xlSheet1.Cells(2, 1), xlSheet1.Cells(2 + UBound(arr), 1 + UBound(arr, 2))).Value = VB6.CopyArray(arr)


		xlBook1.save()
		ExcelWorkBookClose(xlBook1, True)

		If xlapp.Workbooks.count = 0 Then
			xlapp.Quit()
		End If
		Rename(sfilepath & "\" & excelP, sfilepath & "\" & excelP & ".bkp")

		If fso.FileExists(sfilepath & "\" & excelP & ".bkp") Then
			sfilepath = Replace(sfilepath, GSTdata_folder_path, "$DataPath$", 1, -1, CompareMethod.Text)
			' The stored path replaces the data folder with "$DataPath$" and is keyed as
			' "#sheet:index$".
			frmfbt.msfg1.TextMatrix(1, 7) = GetOrSetArgValue(frmfbt.msfg1.TextMatrix(1, 7), "#" & argKey & "$", "|", "", True, sfilepath & "\" & excelP)
		End If

		fso = Nothing
		Exit Sub
ErrHandle: 
		msglog(VB.Err.Description & VB.Space(10) & "SaveImportedExcel", False, True)
		On Error GoTo -1
		On Error Resume Next
		xlBook1.Saved = True
		If Not xlBook1 Is Nothing Then ExcelWorkBookClose(xlBook1, False)
		If xlapp.Workbooks.count = 0 Then
			xlapp.Quit()
		End If
		' If an error left the file under its .xls name, it is renamed back to .bkp.
		If fso.FileExists(sfilepath & "\" & excelP) And Not fso.FileExists(sfilepath & "\" & excelP & ".bkp") Then
			Rename(sfilepath & "\" & excelP, sfilepath & "\" & excelP & ".bkp")
		End If
		fso = Nothing
	End Sub
End Module
