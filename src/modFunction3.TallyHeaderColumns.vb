' Reads the first worksheet of an Excel export to recognise a sales or purchase register, find its
' header row and list its captions. findHeaderRow looks for a register title and then a row
' holding both DATE and GROSS TOTAL. validatexln_rtnheader wraps it with file, extension and input
' checks and reports each failure through a message code. getTallyCols loads a new grid on the
' main form and fills it with the captions of a given row. The routines that open a workbook close
' it, and quit Excel when no workbooks remain, only if the workbook was not already open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.PowerPacks
Partial Module modFunction3

	''' <summary>
	''' Returns the 1-based header row, or 0 when none is found. sales_flag is only ever set to
	''' True, so a caller passing True skips the title requirement.
	''' </summary>
	Public Function findHeaderRow(ByVal xlpath As String, Optional ByRef sales_flag As Boolean = False, Optional ByRef xlversionOld As Boolean = False, Optional ByVal importType As Byte = 0) As Integer
		Dim alreadyOpen As Boolean
		On Error GoTo ErrHandler
		Dim dateFound, totalFound As Boolean
		Dim rw, col, maxRow As Integer
		Dim xlApp As Object = Nothing
		Dim xlSheet As Object
		Dim xlBook As Object = Nothing

		If Not ModFilter.detect_excel(xlpath, xlApp, xlBook, alreadyOpen, True) Then
			modTB.MsgWelrezo("1515", "", "", "")
			Exit Function
		End If

		' Excel versions below TokenSessionId are refused: the result stays 0 and xlversionOld
		' tells the caller why.
		If xlApp.version < TokenSessionId Then
			If Not alreadyOpen Then
				ModFilter.ExcelWorkBookClose(xlBook, False)
				If xlApp.Workbooks.count = 0 Then
					xlApp.Quit()
				End If
			End If
			xlBook = Nothing
			xlApp = Nothing
			xlversionOld = True
			Exit Function
		End If

		If filemodule.ay_First_part >= 2023 Then
			maxRow = TokenSandBoxInert
		Else
			maxRow = TokenStatistics
		End If

		xlSheet = xlBook.Worksheets(1)

		' Exit For leaves only the column loop, so the remaining rows are still scanned.
		' importType 1 matches sales titles and any other value matches purchase titles.
		For rw = 1 To maxRow
			For col = 1 To TokenStatistics
				If importType = 1 Then
					If rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "SALES REGISTER" Or rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "SALE REGISTER" Or rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "LIST OF ALL SALES VOUCHERS" Then
						sales_flag = True
						Exit For
					End If
				Else
					If rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "PURCHASE REGISTER" Or rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "PURCHASES REGISTER" Or rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "LIST OF ALL PURCHASE VOUCHERS" Then
						sales_flag = True
						Exit For
					End If
				End If
			Next
		Next

		If sales_flag Then
			' Each row starts with fresh flags, so DATE and GROSS TOTAL must share one row. For
			' example, DATE in A5 and GROSS TOTAL in I5 gives 5. Rows without both leave the
			' result at 0.
			For rw = 1 To maxRow
				dateFound = False
				totalFound = False
				For col = 1 To xlSheet.UsedRange.columns.count
					If rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "DATE" Then
						dateFound = True
					End If
					If rmv_newlinechars(UCase(Trim(xlSheet.Cells(rw, col).value))) = "GROSS TOTAL" Then
						totalFound = True
					End If
					If dateFound And totalFound Then
						Exit For
					End If
				Next
				If dateFound And totalFound Then
					findHeaderRow = rw
					Exit For
				End If
				findHeaderRow = 0
			Next
		End If

		If Not alreadyOpen Then
			ModFilter.ExcelWorkBookClose(xlBook, False)
			If xlApp.Workbooks.count = 0 Then
				xlApp.Quit()
			End If
		End If
		xlSheet = Nothing
		xlBook = Nothing
		xlApp = Nothing
		Exit Function
' Returns 0 and logs the error. Resume Next then keeps a failing close from raising again.
ErrHandler:
		findHeaderRow = 0
		modFunction.msglog(Err.Description & Space(TokenStatistics) & "findHeaderRow", False, True)
		On Error GoTo -1
		On Error Resume Next
		If Not alreadyOpen AndAlso xlBook IsNot Nothing AndAlso xlApp IsNot Nothing Then
			ModFilter.ExcelWorkBookClose(xlBook, False)
			If xlApp.Workbooks.count = 0 Then
				xlApp.Quit()
			End If
		End If
		xlSheet = Nothing
		xlBook = Nothing
		xlApp = Nothing
	End Function

	''' <summary>
	''' header_Rw is read as a 1-based worksheet row and is not range-checked here.
	''' </summary>
	Public Sub getTallyCols(ByVal header_Rw As Integer, ByVal xlpath As String)
		Dim alreadyOpen As Boolean
		On Error GoTo ErrHandler
		Dim gridIdx, col As Integer
		Dim xlApp As Object = Nothing
		Dim xlSheet As Object
		Dim xlBook As Object = Nothing

		If Not ModFilter.detect_excel(xlpath, xlApp, xlBook, alreadyOpen, True) Then
			modTB.MsgWelrezo("1515", "", "", "")
			Exit Sub
		End If

		xlSheet = xlBook.Worksheets(1)

		' The new control-array element takes the next index after UBound. It starts with no rows
		' and one column, so each caption becomes one row.
		gridIdx = My.Forms.frmmain.MsfgInter.UBound() + 1
		My.Forms.frmmain.MsfgInter.Load(gridIdx)
		My.Forms.frmmain.MsfgInter(gridIdx).Name = getArrayGridname(My.Forms.frmmain.MsfgInter(gridIdx).Name, gridIdx)
		My.Forms.frmmain.MsfgInter(gridIdx).Rows = 0
		My.Forms.frmmain.MsfgInter(gridIdx).Cols = 1

		For col = 1 To xlSheet.UsedRange.columns.count
			' Blank cells are skipped, so captions "Date", "", "Particulars" give two grid rows.
			If Trim(xlSheet.Cells(header_Rw, col).value) <> "" Then
				My.Forms.frmmain.MsfgInter(gridIdx).Rows = My.Forms.frmmain.MsfgInter(gridIdx).Rows + 1
				My.Forms.frmmain.MsfgInter(gridIdx).TextMatrix(My.Forms.frmmain.MsfgInter(gridIdx).Rows - 1, 0) = xlSheet.Cells(header_Rw, col).value
			End If
		Next

		If Not alreadyOpen Then
			ModFilter.ExcelWorkBookClose(xlBook, False)
			If xlApp.Workbooks.count = 0 Then
				xlApp.Quit()
			End If
		End If
		xlSheet = Nothing
		xlBook = Nothing
		xlApp = Nothing
		Exit Sub
ErrHandler:
		modFunction.msglog(Err.Description & Space(TokenStatistics) & "getTallyCols", False, True)
		On Error GoTo -1
		On Error Resume Next
		If Not alreadyOpen AndAlso xlBook IsNot Nothing AndAlso xlApp IsNot Nothing Then
			ModFilter.ExcelWorkBookClose(xlBook, False)
			If xlApp.Workbooks.count = 0 Then
				xlApp.Quit()
			End If
		End If
		xlSheet = Nothing
		xlBook = Nothing
		xlApp = Nothing
	End Sub

	''' <summary>
	''' Returns the header row as text, or "" when none is known. proceed_flag is cleared on every
	''' failure it reports.
	''' </summary>
	Public Function validatexln_rtnheader(ByVal filePath As String, Optional ByRef proceed_flag As Boolean = False, Optional ByVal rowindx As String = "", Optional ByVal monthstr As String = "", Optional ByVal importType As Byte = 0) As String
		Dim isOldVersion As Boolean
		On Error GoTo ErrHandler
		Dim ext As String
		Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
		Dim headerFound As Boolean
		Dim headerRow As Integer
		validatexln_rtnheader = ""
		headerFound = False

		' An empty path skips the file checks and goes straight to the proceed_flag checks.
		If Trim(filePath) <> "" Then
			If fso.FileExists(filePath) Then
				ext = fso.GetExtensionName(filePath)
				If UCase(ext) Like "XLS*" Then
					' A positive rowindx, for example "7", is taken as the header row and the
					' worksheet scan is skipped.
					If Val(rowindx) > 0 Then
						headerRow = CInt(Val(rowindx))
						headerFound = True
						isOldVersion = False
					Else
						headerRow = findHeaderRow(filePath, headerFound, isOldVersion, importType)
					End If
					If headerRow = 0 Then
						validatexln_rtnheader = ""
					Else
						validatexln_rtnheader = CStr(headerRow)
					End If
					' The version check comes first because a refused workbook also leaves
					' headerFound False, and it must show its own message.
					If isOldVersion Then
						modTB.MsgWelrezo("1976", "", "", "")
						proceed_flag = False
						fso = Nothing
						Exit Function
					End If
					If Not headerFound Then
						modTB.MsgWelrezo("1978", "importType", IIf(importType = 1, "Sales", "Purchase"), "")
						proceed_flag = False
						fso = Nothing
						Exit Function
					End If
					If Val(validatexln_rtnheader) = 0 Then
						modTB.MsgWelrezo("1978", "importType", IIf(importType = 1, "Sales", "Purchase"), "")
						proceed_flag = False
					End If
				Else
					modTB.MsgWelrezo("1965", "importType", IIf(importType = 1, "Sales", "Purchase"), "")
					proceed_flag = False
					fso = Nothing
					Exit Function
				End If
			Else
				modTB.MsgWelrezo("1964", "importType", IIf(importType = 1, "Sales", "Purchase"), "")
				proceed_flag = False
				fso = Nothing
				Exit Function
			End If
		End If

		' These checks run only if the caller passed proceed_flag as True. impcon 48 and 51 do not
		' need a month.
		If proceed_flag Then
			If filemodule.impcon <> 48 And filemodule.impcon <> 51 Then
				If Trim(monthstr) = "" Then
					modTB.MsgWelrezo("1962", "", "", "")
					proceed_flag = False
					fso = Nothing
					Exit Function
				End If
			End If
			If Trim(filePath) = "" Then
				modTB.MsgWelrezo("1965", "importType", IIf(importType = 1, "Sales", "Purchase"), "")
				proceed_flag = False
				fso = Nothing
				Exit Function
			End If
			' An explicit rowindx is required here; a row found by the scan does not satisfy it.
			If Val(rowindx) = 0 Then
				modTB.MsgWelrezo("1966", "", "", "")
				proceed_flag = False
			End If
		End If

		fso = Nothing
		Exit Function
' On error the function returns whatever result was already assigned.
ErrHandler:
		fso = Nothing
		modFunction.msglog(Err.Description & Space(TokenStatistics) & "validatexln_rtnheader", False, True)
	End Function

	''' <summary>
	''' Returns the trimmed text after the first plus sign, so "A + 3" gives "3". Input without a
	''' plus gives "".
	''' </summary>
	Public Function getsubindex(ByVal ValueStr As String) As String
		On Error GoTo ErrHandler
		getsubindex = ""
		Dim pos As Integer = InStr(1, ValueStr, "+")
		If pos > 0 Then
			getsubindex = Trim(Mid(ValueStr, Val(CStr(pos)) + 1))
		End If
		Exit Function
ErrHandler:
		modFunction.msglog(Err.Description & Space(TokenStatistics) & "getsubindex", False, True)
	End Function
	End Module
