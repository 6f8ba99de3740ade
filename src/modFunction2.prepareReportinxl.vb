' Builds an Excel report from the rows of an Axwingrid, with an assessee header read from the
' assesseeinfo table through conRpt. Grid rows with 11 or fewer value columns go to a portrait
' first sheet that ends with a date, place and signature footer. Wider rows go to a landscape
' schedule sheet. Each grid row's layout comes from its own cells: column 8 gives the value count,
' columns 9 onward the values, and columns 1 to 5 carry flags for placement, borders, marker,
' indent and heading style. The progress bar is advanced throughout, and the finished workbook is
' left open and visible in Excel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module modFunction2
	''' <summary>
	''' A "CHILD_WINDOW_PRINT" marker in grid cell (0,1) switches to child mode, which has a
	''' one-line header and the schedule only when needed. The marker is cleared once read, so a
	''' later call on the same grid runs in normal mode unless the marker is set again.
	''' </summary>
	Public Sub prepareReportinxl(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef pBar As System.Windows.Forms.ProgressBar)
		On Error GoTo messagehandler
		Dim rchild As Boolean
		Dim noinfo As Boolean

		Dim xlApp As Object
		Dim cellrow, colval, icolno, colno, J, hcellrow, colpos As Integer
		Dim xlWbook As Object
		Dim xlwsheet As Object
		Dim Rset As ADODB.Recordset
		Dim address, temps As String
		Dim spListAdrs As String
		Dim Ri, iSpAdrs As Integer
		Dim rownum As Integer
		Dim rowlen As Integer
		Dim iC As Integer

		Dim I As Integer
		' chdstatus becomes True once any row with 11 or fewer columns is written to the portrait
		' sheet. noinfo becomes True once any row has more than 11 columns; together they decide
		' whether the footer and the schedule are built.
		Dim chdstatus As Boolean
		Dim sheets_count As Integer
		If msfg.get_TextMatrix(0, 1) = "CHILD_WINDOW_PRINT" Then
			rchild = True
			msfg.set_TextMatrix(0, 1, "")
		End If
		' xlApp is then used as the Excel application for every later call.
		CreateExcelappObject(xlApp)
		' The user's SheetsInNewWorkbook value is saved here and restored right after
		' Workbooks.add, so only this workbook gets the 1 or 2 sheets chosen below.
		sheets_count = xlApp.SheetsInNewWorkbook
		' A child print under GST_Software = 1 gets a single sheet. A second sheet is added later
		' only if the schedule needs one.
		If GST_Software = 1 And rchild Then
			xlApp.SheetsInNewWorkbook = 1
		Else
			xlApp.SheetsInNewWorkbook = 2
		End If
		xlWbook = xlApp.Workbooks.add
		xlApp.SheetsInNewWorkbook = sheets_count
		xlwsheet = xlWbook.Worksheets(1)
		' A grid with only its header row has nothing to print, so the workbook is closed without
		' saving and Excel is quit.
		If msfg.Rows <= 1 Then
			Rset = Nothing
			ExcelWorkBookClose(xlWbook, False)
			xlApp.Quit()
			Exit Sub
		End If
		pBar.Maximum = msfg.Rows + 10 + 10
		pBar.Value = 0
		xlwsheet.Cells.Font.Name = "Times New Roman"
		xlwsheet.Cells.Font.Size = 11
		xlwsheet.Cells.WrapText = True
		xlwsheet.Cells(, 1).columnwidth = 2.57
		xlwsheet.Cells(, 2).columnwidth = 42.14
		xlwsheet.columns("A:A").Font.Size = 10
		colval = 1
		xlwsheet.Cells.HorizontalAlignment = xlLeft
		xlwsheet.Cells.VerticalAlignment = xlTop
		Rset = New ADODB.Recordset
		' The table is opened read-only, and only its first record is used for every header and
		' footer field. An empty table aborts the report the same way an empty grid does.
		Rset.Open("assesseeinfo", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdTable)
		If Rset.EOF Or Rset.BOF Then
			Rset.Close()
			Rset = Nothing
			ExcelWorkBookClose(xlWbook, False)
			xlApp.Quit()
			Exit Sub
		End If
		pBar.Value = pBar.Value + 1
		Rset.MoveFirst()

		If Not rchild Then
			cellrow = 1
			xlwsheet.Cells(cellrow).HorizontalAlignment = xlCenter

			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("A1", "F1"))
			xlwsheet.Cells(1) = "A.Y. " & Trim(Rset.Fields("Asstyear").Value.ToString())
			xlwsheet.Cells(1).Font.Size = 13
			xlwsheet.Cells(1).Font.Bold = True
			xlwsheet.columns("A:A").Font.Size = 10

			pBar.Value = pBar.Value + 1
			cellrow = cellrow + 1
			xlwsheet.Cells(cellrow, 2) = "Name :                " & Trim(Rset.Fields("Name").Value.ToString())
			' Only the label is bolded, from character 1 through one character past the colon. For
			' "Name :" the colon is at 6, so the first 7 characters "Name : " are bolded.
			xlwsheet.Cells(cellrow, 2).characters(1, InStr(1, xlwsheet.Cells(cellrow, 2).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			pBar.Value = pBar.Value + 1
			'Code to add father's name
			If UCase(Trim(select_status)) = "INDIVIDUAL" And ay_First_part < 2050 Then
				xlwsheet.Cells(cellrow + 1, 2) = "Father's Name : " & Trim(Rset.Fields("fname").Value.ToString())
				xlwsheet.Cells(cellrow + 1, 2).characters(1, InStr(1, xlwsheet.Cells(cellrow + 1, 2).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			Else
				xlwsheet.Cells(cellrow + 1, 2) = ""
			End If
			pBar.Value = pBar.Value + 1
			xlwsheet.Cells(cellrow + 2, 2) = "Address : "
			'' code for address written below name on next line
			address = Trim(Rset.Fields("address").Value.ToString())
			rownum = 1
			rowlen = Len(address)
			Ri = 1
			iC = 0
			If rowlen = 0 Then
				iC = 1
			End If
			For Ri = rownum To rowlen
				iSpAdrs = InStr(rownum, address, Chr(10))
				If iSpAdrs <= 0 Then
					spListAdrs = Mid(address, rownum, rowlen + 1 - rownum)
					If iC = 0 Then
						xlwsheet.Cells(cellrow + 2 + iC, 2) = xlwsheet.Cells(cellrow + 2 + iC, 2).value & spListAdrs
					Else
						xlwsheet.Cells(cellrow + 2 + iC, 2) = spListAdrs
					End If
					iC = iC + 1
					Exit For
				End If
				' The piece length is iSpAdrs - (rownum + 1), which leaves out both the line feed
				' and the character just before it. For "AB" & vbCrLf & "CD" the line feed is at
				' 4, so "AB" is taken, the CR is dropped, and the scan resumes at 5 to pick up
				' "CD".
				spListAdrs = Mid(address, rownum, iSpAdrs - (rownum + 1))
				If iC = 0 Then
					xlwsheet.Cells(cellrow + 2 + iC, 2) = xlwsheet.Cells(cellrow + 2 + iC, 2).value & spListAdrs
				Else
					xlwsheet.Cells(cellrow + 2 + iC, 2) = spListAdrs
				End If
				iC = iC + 1
				rownum = iSpAdrs + 1
				' Ri is moved along with rownum, so the For bound ends the loop once the scan
				' passes the end of the text. The usual exit is the Exit For on the last piece.
				Ri = rownum
				System.Windows.Forms.Application.DoEvents()
			Next

			xlwsheet.Cells(cellrow + 2, 2).characters(1, InStr(1, xlwsheet.Cells(cellrow + 2, 2).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			pBar.Value = pBar.Value + 1

			' The right-hand block is built from merged D:F cells, one per row: previous year,
			' PAN, ward, status and the date row.
			xlwsheet.Cells(cellrow, 4).HorizontalAlignment = xlLeft
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("d" & cellrow, "f" & cellrow))
			xlwsheet.Cells(cellrow, 4) = "Previous Year : " & Trim(Rset.Fields("prevyear").Value.ToString())
			xlwsheet.Cells(cellrow, 4).characters(1, InStr(1, xlwsheet.Cells(cellrow, 4).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			pBar.Value = pBar.Value + 1

			xlwsheet.Cells(cellrow + 1, 4).HorizontalAlignment = xlLeft
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("d" & cellrow + 1, "f" & cellrow + 1))
			xlwsheet.Cells(cellrow + 1, 4) = "PAN :                " & Trim(Rset.Fields("PAN").Value.ToString())
			xlwsheet.Cells(cellrow + 1, 4).characters(1, InStr(1, xlwsheet.Cells(cellrow + 1, 4).value, ":") + 1).Font.Bold = True ' for selecting colon location of name

			pBar.Value = pBar.Value + 1
			' Ward/Circle is written only when ay_First_part is below 2019. Otherwise its row
			' stays blank and Status keeps its fixed place at cellrow + 3.
			If ay_First_part < 2019 Then

				xlwsheet.Cells(cellrow + 2, 4).HorizontalAlignment = xlLeft
				ExcelCellMerge(xlwsheet.application, xlwsheet.Range("d" & cellrow + 2, "f" & cellrow + 2))
				xlwsheet.Cells(cellrow + 2, 4) = "Ward/Circle :    " & Trim(Rset.Fields("ward").Value.ToString())
				xlwsheet.Cells(cellrow + 2, 4).characters(1, InStr(1, xlwsheet.Cells(cellrow + 2, 4).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
				pBar.Value = pBar.Value + 1
			End If
			xlwsheet.Cells(cellrow + 3, 4).HorizontalAlignment = xlLeft
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("d" & cellrow + 3, "f" & cellrow + 3))
			xlwsheet.Cells(cellrow + 3, 4) = "Status :              " & Trim(Rset.Fields("Status").Value.ToString())
			xlwsheet.Cells(cellrow + 3, 4).characters(1, InStr(1, xlwsheet.Cells(cellrow + 3, 4).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			pBar.Value = pBar.Value + 1
			xlwsheet.Cells(cellrow + 4, 4).HorizontalAlignment = xlLeft
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("d" & cellrow + 4, "f" & cellrow + 4))
			' The date label depends on select_status. Any status other than DOMESTIC COMPANY or
			' INDIVIDUAL, including HUF, gets the "D. O. F." label.
			If UCase(Trim(select_status)) = "DOMESTIC COMPANY" Then
				xlwsheet.Cells(cellrow + 4, 4) = "D. O. I. :   " & Rset.Fields("DOB").Value.ToString()
			ElseIf UCase(Trim(select_status)) = "INDIVIDUAL" Then
				xlwsheet.Cells(cellrow + 4, 4) = "Date of Birth :   " & Rset.Fields("DOB").Value.ToString()
			ElseIf UCase(Trim(select_status)) = "HUF" Then
				xlwsheet.Cells(cellrow + 4, 4) = "D. O. F. :   " & Rset.Fields("DOB").Value.ToString()
			Else
				xlwsheet.Cells(cellrow + 4, 4) = "D. O. F. :   " & Rset.Fields("DOB").Value.ToString()
			End If
			xlwsheet.Cells(cellrow + 4, 4).characters(1, InStr(1, xlwsheet.Cells(cellrow + 4, 4).value, ":") + 1).Font.Bold = True ' for selecting colon location of name
			pBar.Value = pBar.Value + 1
			' cellrow is 2 here, so the report title lands on row 9 and the "Rs." row on row 10.
			cellrow = cellrow + 7

			If Not rchild Then
				ExcelCellMerge(xlwsheet.application, xlwsheet.Range("B" & cellrow, "f" & cellrow))
				xlwsheet.Cells(cellrow, 2).Font.Bold = True
				xlwsheet.Cells(cellrow, 2).Font.Size = 13

				' Title text is written only when specialFBT_flag is 1, and only then is the sheet
				' renamed. Otherwise the merged, bordered title cell stays empty.
				If specialFBT_flag = 1 Then
					If special_sw_name = "WTX" Then
						xlwsheet.Cells(cellrow, 2) = "Statement of Net Wealth"
					ElseIf special_sw_name = "92E" Then
						xlwsheet.Cells(cellrow, 2) = "Statement Form 3CEB"
					Else
						xlwsheet.Cells(cellrow, 2) = "Statement of Fringe benefits"
					End If
					xlwsheet.Name = "Statement & sch."
				End If

				xlwsheet.Cells(cellrow, 2).HorizontalAlignment = 3
				xlwsheet.Range("B" & cellrow, "F" & cellrow).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlContinuous
				xlwsheet.Range("B" & cellrow, "F" & cellrow).Borders(xlEdgeTop).lineStyle = XlLineStyle.xlContinuous
				xlwsheet.Range("B" & cellrow, "F" & cellrow).Borders(xlEdgeLeft).lineStyle = XlLineStyle.xlContinuous
				xlwsheet.Range("B" & cellrow, "F" & cellrow).Borders(xlEdgeRight).lineStyle = XlLineStyle.xlContinuous
			End If
			cellrow = cellrow + 1
			xlwsheet.Cells(cellrow, 3).HorizontalAlignment = XlHAlign.xlHAlignCenter
			xlwsheet.Cells(cellrow, 3) = "Rs."
			xlwsheet.Cells(cellrow, 4).HorizontalAlignment = XlHAlign.xlHAlignCenter
			xlwsheet.Cells(cellrow, 4) = "Rs."
			xlwsheet.Cells(cellrow, 5).HorizontalAlignment = XlHAlign.xlHAlignCenter
			xlwsheet.Cells(cellrow, 5) = "Rs."
		Else
			cellrow = 1
			hcellrow = cellrow
			xlwsheet.Cells(hcellrow, 2).value = "Name: " & frmmain.txtname(0).Text & Space(15) & "A. Y. " & frmmain.txtname(2).Text
			xlwsheet.Cells(hcellrow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
			pBar.Value = pBar.Value + 1
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("B" & hcellrow, "F" & hcellrow))
			xlwsheet.Cells(hcellrow, 2).Font.Bold = True
		End If
		' The body starts two rows below the last header row. That is row 12 for a normal print
		' and row 3 for a child print.
		hcellrow = cellrow + 2

		For J = 1 To msfg.Rows - 1
			pBar.Value = pBar.Value + 1
			' Val of the count cell is the number of values this row carries in grid columns 9
			' onward. Rows above 11 are left for the landscape schedule and only flagged through
			' noinfo.
			colno = Val(msfg.get_TextMatrix(J, 8))
			If colno <= 11 Then
				chdstatus = True
				' colval stays 1, so every row with more than one value sets columns 3 through
				' colno + 1 to width 10.71. A row with 4 values sets columns C, D and E.
				If Not colno <= colval Then
					For I = colval + 1 To colno
						xlwsheet.Cells(, I + 1).columnwidth = 10.71
					Next
				End If
				For icolno = 0 To colno - 1
					If Not Trim(msfg.get_TextMatrix(J, icolno + 9)) = "" Then
						' If column 1 holds no F or N, the first value goes to column B, indented
						' by Val(column 4) spaces, and later values go to columns C onward. With F
						' or N, every value shifts one column left, so the first value lands in
						' column A.
						If icolno > 0 And InStr(1, msfg.get_TextMatrix(J, 1), "F") = 0 And InStr(1, msfg.get_TextMatrix(J, 1), "N") = 0 Then
							xlwsheet.Cells(hcellrow, icolno + 2).HorizontalAlignment = 4
							xlwsheet.Cells(hcellrow, icolno + 2).value = msfg.get_TextMatrix(J, icolno + 9)
							colpos = icolno + 2
						ElseIf InStr(1, msfg.get_TextMatrix(J, 1), "F") > 0 Or InStr(1, msfg.get_TextMatrix(J, 1), "N") > 0 Then
							xlwsheet.Cells(hcellrow, icolno + 1).value = msfg.get_TextMatrix(J, icolno + 9)
							colpos = icolno + 1
						Else
							xlwsheet.Cells(hcellrow, icolno + 2).value = Space(Val(msfg.get_TextMatrix(J, 4))) & msfg.get_TextMatrix(J, icolno + 9)
							colpos = icolno + 2
						End If
						If icolno > 0 Then
							' Column 2 lists border codes. A digit picks a value by its 1-based
							' position (icolno + 1), and the letters apply to every listed digit:
							' A gives a thin bottom border, B a thick one, C a double one, and T a
							' thin top border. For example "23B" puts thick bottom borders under
							' the second and third values; the first value is never bordered.
							temps = UCase(msfg.get_TextMatrix(J, 2))
							If InStr(1, temps, CStr(icolno + 1)) > 0 Then
								If InStr(1, temps, "A") > 0 Then
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlContinuous
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).weight = XlBorderWeight.xlThin
								End If
								If InStr(1, temps, "B") > 0 Then
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlContinuous
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).weight = XlBorderWeight.xlThick
								End If
								If InStr(1, temps, "C") > 0 Then
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlDouble
								End If
								If InStr(1, temps, "T") > 0 Then
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeTop).lineStyle = XlLineStyle.xlContinuous
									xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeTop).weight = XlBorderWeight.xlThin
								End If
							End If
						End If
					End If
				Next
				' Heading codes in column 5 are matched as substrings in this order, and only the
				' first match applies. Underlining uses Characters with a start position only, so
				' it runs from character Val(column 4) to the end of the text.
				temps = UCase(msfg.get_TextMatrix(J, 5))
				If InStr(1, temps, "H11") > 0 Or InStr(1, temps, "H23") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Bold = True
					xlwsheet.Cells(hcellrow, 2).Font.Size = 12
					xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
				ElseIf InStr(1, temps, "H21") > 0 Or InStr(1, temps, "H22") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Bold = True
					xlwsheet.Cells(hcellrow, 2).Font.Size = 12
				ElseIf InStr(1, temps, "H14") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Italic = True
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
				ElseIf InStr(1, temps, "H41") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Italic = True
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
				ElseIf InStr(1, temps, "H12") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Italic = True
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
				ElseIf InStr(1, temps, "H13") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
				ElseIf InStr(1, temps, "H15") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
				ElseIf InStr(1, temps, "H16") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
				ElseIf InStr(1, temps, "H19") > 0 Then
					xlwsheet.Cells(hcellrow, 2).Font.Size = 11
				End If
				' A "*" in column 3 puts the character "n" in the Wingdings font in column A, and
				' gives columns A and B the same font color.
				If InStr(1, msfg.get_TextMatrix(J, 3), "*") > 0 Then
					xlwsheet.Cells(hcellrow, 1).Font.Name = "Wingdings"
					xlwsheet.Cells(hcellrow, 1).Font.Size = 8
					xlwsheet.Cells(hcellrow, 1).Font.color = 8388608
					xlwsheet.Cells(hcellrow, 2).Font.color = 8388608
					xlwsheet.Cells(hcellrow, 1).HorizontalAlignment = xlRight
					xlwsheet.Cells(hcellrow, 1).value = "n"
				End If
				' hcellrow advances only for rows written here, so rows left for the schedule
				' leave no blank lines on the portrait sheet.
				hcellrow = hcellrow + 1
			Else
				noinfo = True
			End If
			System.Windows.Forms.Application.DoEvents()
		Next
		pBar.Value = pBar.Maximum - 10
		' put date at end of report

		If Not rchild Or chdstatus Then
			' Errors while right-aligning columns C to F over the body rows are ignored, so the
			' footer is still written.
			On Error Resume Next
			xlwsheet.Range("C" & cellrow + 2, "C" & hcellrow).HorizontalAlignment = XlHAlign.xlHAlignRight
			xlwsheet.Range("D" & cellrow + 2, "D" & hcellrow).HorizontalAlignment = XlHAlign.xlHAlignRight
			xlwsheet.Range("E" & cellrow + 2, "E" & hcellrow).HorizontalAlignment = XlHAlign.xlHAlignRight
			xlwsheet.Range("F" & cellrow + 2, "F" & hcellrow).HorizontalAlignment = XlHAlign.xlHAlignRight
			On Error GoTo messagehandler
			' The date goes three rows below the next free row. The non-individual "For" line then
			' takes the row just above the date.
			hcellrow = hcellrow + 3
			xlwsheet.rows(hcellrow).Font.Size = 12
			xlwsheet.rows(hcellrow + 1).Font.Size = 12
			pBar.Value = pBar.Value + 1
			xlwsheet.Cells(hcellrow, 2).value = "Date :  " & Rset.Fields("filingreturn").Value.ToString()
			xlwsheet.Cells(hcellrow + 1, 2).value = "Place : " & frmmain.txtname(5).Text
			xlwsheet.Cells(hcellrow + 1, 2).WrapText = False
			pBar.Value = pBar.Value + 1
			' For an individual, the upper-cased name in brackets goes beside Place. Other
			' statuses get "For <name>" above the date and "Authorised Signatory" beside Place.
			If UCase(Trim(select_status)) = "INDIVIDUAL" Then
				xlwsheet.Cells(hcellrow + 1, 3).value = "[ " & UCase(frmmain.txtname(0).Text) & " ]"
				xlwsheet.Cells(hcellrow + 1, 3).Font.Bold = True
				xlwsheet.Cells(hcellrow + 1, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft
				xlwsheet.Cells(hcellrow + 1, 3).WrapText = False
			Else
				xlwsheet.Cells(hcellrow - 1, 3).value = "For " & frmmain.txtname(0).Text
				xlwsheet.Cells(hcellrow - 1, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft
				xlwsheet.Cells(hcellrow - 1, 3).Font.Bold = True
				xlwsheet.Cells(hcellrow - 1, 3).WrapText = False
				xlwsheet.Cells(hcellrow + 1, 3).WrapText = False
				xlwsheet.Cells(hcellrow + 1, 3).value = "Authorised Signatory"
				xlwsheet.Cells(hcellrow + 1, 3).HorizontalAlignment = xlLeft
			End If
			pBar.Value = pBar.Value + 2

			' The break is set on the row after Place, so the footer ends the printed page.
			xlwsheet.rows(hcellrow + 2).PageBreak = XlPageBreak.xlPageBreakManual
			pBar.Value = pBar.Value + 2
			' close the recordset
			If Rset.State = ObjectStateEnum.adStateOpen Then Rset.Close()
			' Margins and orientation are set only when isview is set. Errors in this page setup
			' are ignored, and the bar is then filled.
			If isview Then
				On Error Resume Next
				xlwsheet.PageSetup.LeftMargin = xlwsheet.Application.InchesToPoints(0.65)
				pBar.Value = pBar.Value + 1
				xlwsheet.PageSetup.RightMargin = xlwsheet.Application.InchesToPoints(0.4)
				pBar.Value = pBar.Value + 2
				xlwsheet.PageSetup.Orientation = XlPageOrientation.xlPortrait
				pBar.Value = pBar.Maximum
				On Error GoTo messagehandler
			End If
		End If
		' The schedule is built always for a normal print, on worksheet 2. For a child print it is
		' built only when wide rows exist. It goes to worksheet 2 when the portrait sheet also holds
		' rows, and otherwise to the first worksheet starting at row 1.
		If Not rchild Or noinfo Then
			If Not rchild Or chdstatus Then
				' A sheet is added only when the workbook has a single sheet, which happens only
				' for a child print under GST_Software = 1.
				If xlWbook.Worksheets.Count < 2 Then xlWbook.Worksheets.Add(After:=xlWbook.Worksheets(1))
				xlwsheet = xlWbook.Worksheets(2)
				xlwsheet.Name = "Sch.(Landscape)"
			End If
			' The bar restarts for the second pass. The 4 setup steps, the grid rows and the final
			' step together stay within rows + 5.
			pBar.Maximum = msfg.Rows + 5
			pBar.Value = 0
			xlwsheet.Cells.Font.Name = "Times New Roman"
			xlwsheet.Cells.Font.Size = 11
			xlwsheet.Cells.WrapText = True
			xlwsheet.columns("A:A").Font.Size = 10
			pBar.Value = pBar.Value + 1
			xlwsheet.Cells.HorizontalAlignment = xlLeft
			xlwsheet.Cells.VerticalAlignment = xlTop
			pBar.Value = pBar.Value + 1
			xlwsheet.Cells(, 1).columnwidth = 2.5
			xlwsheet.Cells(, 2).columnwidth = 25
			' cellrow is reused as a column counter here, giving columns C through Z a width of
			' 9.5, and is then reset to 1 for the header.
			For cellrow = 3 To 26
				xlwsheet.Cells(, cellrow).columnwidth = 9.5
			Next
			pBar.Value = pBar.Value + 1
			cellrow = 1
			hcellrow = 1
			xlwsheet.Cells(hcellrow, 2).value = "Name: " & frmmain.txtname(0).Text & Space(15) & "A. Y. " & frmmain.txtname(2).Text
			xlwsheet.Cells(hcellrow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
			pBar.Value = pBar.Value + 1
			ExcelCellMerge(xlwsheet.application, xlwsheet.Range("B" & hcellrow, "F" & hcellrow))
			xlwsheet.Cells(hcellrow, 2).Font.Bold = True

			hcellrow = hcellrow + 2
			For J = 1 To msfg.Rows - 1
				pBar.Value = pBar.Value + 1
				colno = Val(msfg.get_TextMatrix(J, 8))
				' Only rows with more than 11 values are placed here, using the same column,
				' border, heading and marker rules as the portrait pass. For example, a 12-value
				' row fills columns B through M.
				If colno > 11 Then
					For icolno = 0 To colno - 1
						If Not Trim(msfg.get_TextMatrix(J, icolno + 9)) = "" Then

							If icolno > 0 And InStr(1, msfg.get_TextMatrix(J, 1), "F") = 0 And InStr(1, msfg.get_TextMatrix(J, 1), "N") = 0 Then
								xlwsheet.Cells(hcellrow, icolno + 2).HorizontalAlignment = 4
								xlwsheet.Cells(hcellrow, icolno + 2).value = msfg.get_TextMatrix(J, icolno + 9)
								colpos = icolno + 2
							ElseIf InStr(1, msfg.get_TextMatrix(J, 1), "F") > 0 Or InStr(1, msfg.get_TextMatrix(J, 1), "N") > 0 Then
								xlwsheet.Cells(hcellrow, icolno + 1).value = msfg.get_TextMatrix(J, icolno + 9)
								colpos = icolno + 1
							Else
								xlwsheet.Cells(hcellrow, icolno + 2).value = Space(Val(msfg.get_TextMatrix(J, 4))) & msfg.get_TextMatrix(J, icolno + 9)
								colpos = icolno + 2
							End If
							If icolno > 0 Then
								temps = UCase(msfg.get_TextMatrix(J, 2))
								If InStr(1, temps, CStr(icolno + 1)) > 0 Then
									If InStr(1, temps, "A") > 0 Then
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlContinuous
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).weight = XlBorderWeight.xlThin
									End If
									If InStr(1, temps, "B") > 0 Then
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlContinuous
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).weight = XlBorderWeight.xlThick
									End If
									If InStr(1, temps, "C") > 0 Then
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeBottom).lineStyle = XlLineStyle.xlDouble
									End If
									If InStr(1, temps, "T") > 0 Then
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeTop).lineStyle = XlLineStyle.xlContinuous
										xlwsheet.Cells(hcellrow, colpos).Borders(xlEdgeTop).weight = XlBorderWeight.xlThin
									End If
								End If
							End If
						End If
					Next
					temps = UCase(msfg.get_TextMatrix(J, 5))
					If InStr(1, temps, "H11") > 0 Or InStr(1, temps, "H23") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Bold = True
						xlwsheet.Cells(hcellrow, 2).Font.Size = 12
						xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
					ElseIf InStr(1, temps, "H21") > 0 Or InStr(1, temps, "H22") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Bold = True
						xlwsheet.Cells(hcellrow, 2).Font.Size = 12
					ElseIf InStr(1, temps, "H14") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Italic = True
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
						xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
					ElseIf InStr(1, temps, "H41") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Italic = True
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					ElseIf InStr(1, temps, "H12") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Italic = True
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					ElseIf InStr(1, temps, "H13") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
						xlwsheet.Cells(hcellrow, 2).characters(Val(msfg.get_TextMatrix(J, 4))).Font.underline = True
					ElseIf InStr(1, temps, "H15") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					ElseIf InStr(1, temps, "H16") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					ElseIf InStr(1, temps, "H19") > 0 Then
						xlwsheet.Cells(hcellrow, 2).Font.Size = 11
					End If
					If InStr(1, msfg.get_TextMatrix(J, 3), "*") > 0 Then
						xlwsheet.Cells(hcellrow, 1).Font.Name = "Wingdings"
						xlwsheet.Cells(hcellrow, 1).Font.Size = 8
						xlwsheet.Cells(hcellrow, 1).Font.color = 8388608
						xlwsheet.Cells(hcellrow, 2).Font.color = 8388608
						xlwsheet.Cells(hcellrow, 1).HorizontalAlignment = xlRight
						xlwsheet.Cells(hcellrow, 1).value = "n"
					End If
					hcellrow = hcellrow + 1
				End If
				System.Windows.Forms.Application.DoEvents()
			Next
			pBar.Value = pBar.Value + 1
			xlwsheet.PageSetup.Orientation = XlPageOrientation.xlLandscape
			xlwsheet.PageSetup.LeftMargin = xlwsheet.Application.InchesToPoints(0.4)
			xlwsheet.PageSetup.RightMargin = xlwsheet.Application.InchesToPoints(0.4)
		End If


		' The workbook is left open, unsaved and visible for the user; nothing here saves it.
		xlApp.Visible = True
		If Rset.State = ObjectStateEnum.adStateOpen Then Rset.Close()
		pBar.Value = pBar.Maximum
		Exit Sub
messagehandler:
		' Errors 429 (ActiveX component can't create object) and 91 (object variable not set) only
		' raise message 726. Any other error is logged with the method name, and then the workbook
		' is closed unsaved and Excel quit, ignoring errors in that cleanup. The recordset is
		' handed to close_recordsetcommon on both paths.
		If Err.Number = 429 Or Err.Number = 91 Then
			MsgWelrezo("726", "", "", "")
		Else
			msglog(Err.Description & Space(10) & "prepareReportinxl", False, True)
			On Error Resume Next
			ExcelWorkBookClose(xlWbook, False)
			xlApp.Quit()
			On Error GoTo 0
		End If
		close_recordsetcommon(Rset, 0, 0, False)
	End Sub
End Module
