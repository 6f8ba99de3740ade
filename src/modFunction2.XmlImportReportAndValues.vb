' Builds a spreadsheet report of XML import outcomes and copies imported XML values into the main
' grid. The report routine walks the XML file list grid from its last row upward. It groups rows
' by the status in column 3, each under a heading that is printed once. The import routine reads a
' value grid and resolves bracketed formula cells against frmmain.msfg1. It writes "0."-prefixed
' MAIN rows straight into msfg1 and buffers the other MAIN rows in a hidden grid, which is passed
' to ImportComputationData, while filemodule.frow is saved and restored around the work.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	
	''' <summary>
	''' Opens a new workbook through late-bound Excel and lists the XML files by import outcome; any
	''' error is logged together with the routine name.
	''' </summary>
	Private Sub getXmlImportReportInXl()
		
		' Each flag becomes 1 once its section heading is written, so each heading appears at most
		' once.
		Dim Existformat As Byte
		Dim NewFileformat As Byte
		Dim Notimport As Byte
		Dim xlApp As Object
		Dim xlbook As Object
		Dim xlsheet As Object
		Dim lng As Integer
		Dim lngRow As Integer
		On Error GoTo errHandler
		
		'создание excel object
		modFunction2.CreateExcelappObject(xlApp)
		xlApp.Workbooks.add
		xlbook = xlApp.Workbooks(1)
		xlsheet = xlbook.Worksheets(1)
		
		' Text format on every cell keeps file names and reasons from being reinterpreted as
		' numbers or dates.
		xlsheet.Cells.NumberFormat = "@"
		xlsheet.Cells.Font.Name = "Times New Roman"
		xlsheet.Cells.Font.Size = 12
		
		xlsheet.Cells(, 1).columnwidth = 40
		xlsheet.Cells(, 2).columnwidth = 40
		xlsheet.Cells(, 3).columnwidth = 40
		
		lngRow = 1
		' The loop runs from the last grid row upward and stops at the first row whose status is
		' 0, which includes a blank status since Val("") is 0. Only the trailing block of
		' processed rows is reported, in bottom-to-top order.
		For lng = (frmmain.MsfgInter(filemodule.grdXMLFileList).Rows - 1) To 0 Step -1
			
			If Val(frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 3)) = 0 Then
				' No process..
				Exit For
			Else
				
				If Val(frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 3)) = 1 Then
					
					If Existformat = 0 Then
						Existformat = 1
						
						' A blank row separates a new section from earlier output; the first
						' section starts at row 1 with no gap.
						If lngRow > 1 Then
							lngRow = lngRow + 1
						End If
						
						xlsheet.Cells(lngRow, 1) = "List of xml files from which data is imported to a new CA-ERP file, even when file with same PAN exist."
						xlsheet.Cells(lngRow, 1).Font.color = 128
						lngRow = lngRow + 1
						
						xlsheet.rows(lngRow).Font.Bold = True
						xlsheet.Cells(lngRow, 1) = "XML File Name"
						xlsheet.Cells(lngRow, 2) = "Existing CA-ERP File"
						xlsheet.Cells(lngRow, 3) = "Reason"
						lngRow = lngRow + 1
						
					End If
					
					' Columns 0, 1 and 2 of the list grid supply the file name, the existing file
					' and the reason; a later row of a status already headed goes at the next free
					' row.
					xlsheet.Cells(lngRow, 1) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 0)
					xlsheet.Cells(lngRow, 2) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 1)
					xlsheet.Cells(lngRow, 3) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 2)
					lngRow = lngRow + 1
					
				ElseIf Val(frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 3)) = 3 Then
					
					If NewFileformat = 0 Then
						NewFileformat = 1
						
						If lngRow > 1 Then
							lngRow = lngRow + 1
						End If
						
						xlsheet.Cells(lngRow, 1) = "List of xml files from which data could not be imported to Welrezo CA-ERP."
						xlsheet.Cells(lngRow, 1).Font.color = 128
						lngRow = lngRow + 1
						
						xlsheet.rows(lngRow).Font.Bold = True
						xlsheet.Cells(lngRow, 1) = "XML File Name"
						xlsheet.Cells(lngRow, 2) = "Reason"
						lngRow = lngRow + 1
					End If
					
					' Status 3 rows skip grid column 1, so this section has only two report
					' columns.
					xlsheet.Cells(lngRow, 1) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 0)
					xlsheet.Cells(lngRow, 2) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 2)
					lngRow = lngRow + 1
					
				ElseIf Val(frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 3)) = 2 Then
					
					If Notimport = 0 Then
						Notimport = 1
						
						If lngRow > 1 Then
							lngRow = lngRow + 1
						End If
						
						xlsheet.Cells(lngRow, 1) = "List of xml files from which data could not be imported, when file with same PAN already exist."
						xlsheet.Cells(lngRow, 1).Font.color = 128
						lngRow = lngRow + 1
						
						xlsheet.rows(lngRow).Font.Bold = True
						xlsheet.Cells(lngRow, 1) = "XML File Name"
						xlsheet.Cells(lngRow, 2) = "Existing CA-ERP File"
						xlsheet.Cells(lngRow, 3) = "Reason"
						lngRow = lngRow + 1
						
					End If
					
					xlsheet.Cells(lngRow, 1) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 0)
					xlsheet.Cells(lngRow, 2) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 1)
					xlsheet.Cells(lngRow, 3) = frmmain.MsfgInter(filemodule.grdXMLFileList).get_TextMatrix(lng, 2)
					lngRow = lngRow + 1
					
				End If
				
			End If
		Next
		
		' Excel is shown only after all rows are written; the workbook is not saved here.
		xlApp.Visible = True
		
		Exit Sub
		
errHandler:
		modFunction.msglog(Err.Description + Space(10) + "getXmlImportReportInXl", False, True)
	End Sub
	''' <summary>
	''' Copies values from column valuecol of msfgxmlValue into frmmain.msfg1 or into a buffer grid
	''' for computation import, then refreshes the form from msfg1.
	''' </summary>
	Private Sub ImportXmlValuesToFile(ByRef IsNewFile As Byte, ByRef msfgxmlValue As AxwingridCAERPV1.Axwingrid, ByRef valuecol As Integer, ByVal Statusstr As String, ByRef pgBar As System.Windows.Forms.ProgressBar)
		
		Dim i As Integer
		Dim j As Integer
		Dim ArrFWSHandled As String
		Dim res1 As String
		On Error GoTo errHandler
		Dim lf_IndxCurrExprtFleMain As Int32
		
		ArrFWSHandled = ""
		res1 = ""
		Dim rowcnt As Integer
		' A new file first runs formtogrid on msfg1 and stamps cell (5,22) with "/N " and the
		' batch number.
		If IsNewFile = 1 Then
			formtogrid(frmmain, frmmain.msfg1, -1, -1)
			frmmain.msfg1.set_TextMatrix(5, 22, "/N " & filemodule.batchno)
		End If
		' The flag is raised only while the hidden grid is constructed; the error handler also
		' resets it to 0.
		Avoidformloadforvarref = 1
		frmblankforms.MsfgComputationDet = New winhidegrid
		Avoidformloadforvarref = 0
		frmblankforms.MsfgComputationDet.Rows = 0
		frmblankforms.MsfgComputationDet.Cols = msfgxmlValue.Cols
		rowcnt = -1
		' The buffer starts at 10000 rows and grows by 10000 whenever rowcnt reaches its last row;
		' rowcnt of -1 means nothing is buffered.
		frmblankforms.MsfgComputationDet.Rows = 10000
		Dim rowCrntRws As Integer
		rowCrntRws = frmblankforms.MsfgComputationDet.Rows
		Dim frow As Integer
		' The caller's frow is saved here and restored at the end, because each imported row sets
		' it to 0.
		frow = filemodule.frow
		For i = 0 To msfgxmlValue.Rows - 1
			' Rows failing IsFormulaRowApplicable on column 4, or whose value is blank or [EMPTY]
			' in any case, are skipped but still advance the progress bar.
			If (IsFormulaRowApplicable(msfgxmlValue.get_TextMatrix(i, 4))) Then
				' Exclude Empty formulae rows...
				If msfgxmlValue.get_TextMatrix(i, valuecol) <> "" And UCase(Trim(msfgxmlValue.get_TextMatrix(i, valuecol))) <> "[EMPTY]" Then
					filemodule.frow = 0
					Dim lf_xmlValuecol1 As String
					Dim val2 As String
					Dim val3 As String
					' Column 2 is the key looked up in msfg1, column 3 the target column and
					' column 1 the tag compared with MAIN.
					lf_xmlValuecol1 = msfgxmlValue.get_TextMatrix(i, 2)
					val2 = msfgxmlValue.get_TextMatrix(i, 3)
					val3 = msfgxmlValue.get_TextMatrix(i, 1)
					' Only when importall is 13 is a bracketed key resolved and written back into
					' msfgxmlValue, so the buffered copy carries the resolved key.
					If importall = 13 Then
						If InStr(1, lf_xmlValuecol1, "[") > 0 Then
							lf_xmlValuecol1 = get_result_from_formula(frmmain.msfg1, lf_xmlValuecol1)
							msfgxmlValue.set_TextMatrix(i, 2, lf_xmlValuecol1)
						End If
					End If
					If InStr(1, val2, "[") > 0 Then
						val2 = get_result_from_formula(frmmain.msfg1, val2)
					End If
					If InStr(1, val3, "[") > 0 Then
						val3 = get_result_from_formula(frmmain.msfg1, val3)
					End If
					' A MAIN row whose column number is positive and whose key starts "0." goes
					' directly into msfg1. For an existing file it is written only into a blank
					' cell; for a new file it overwrites. Example: key "0.5", column "3" and a
					' blank cell, so the value is written.
					If lf_xmlValuecol1 <> "" And val2 <> "" Then
						If UCase(val3) = "MAIN" Then
							If Val(val2) > 0 Then
								If Mid(lf_xmlValuecol1, 1, 2) = "0." Then
									lf_IndxCurrExprtFleMain = modFunction.searchforindex(frmmain.msfg1, lf_xmlValuecol1, 0, 0, False, 0, "")
									If IsNewFile <> 1 Then
										If Trim(frmmain.msfg1.get_TextMatrix(lf_IndxCurrExprtFleMain, Val(val2))) = "" Then
											frmmain.msfg1.set_TextMatrix(lf_IndxCurrExprtFleMain, Val(val2), msfgxmlValue.get_TextMatrix(i, valuecol))
										End If
									Else
										frmmain.msfg1.set_TextMatrix(lf_IndxCurrExprtFleMain, Val(val2), msfgxmlValue.get_TextMatrix(i, valuecol))
									End If
								Else
									' importall = 13 then used when .caic file should not be created on Subsequent xml import
									If filemodule.importall <> 13 Then
										' Wrapping both sides in pipes makes the case-insensitive
										' match whole keys only. With "A|B|" stored, key "A" is
										' found in "|A|B|", so clear_CreateHead runs once per key.
										If InStr(1, "|" & ArrFWSHandled, "|" & lf_xmlValuecol1 & "|", VB.CompareMethod.Text) = 0 Then
											clear_CreateHead(lf_xmlValuecol1, IsNewFile, res1, 0)
											ArrFWSHandled = ArrFWSHandled & lf_xmlValuecol1 & "|"
										End If
									End If
									' Every other MAIN row is copied whole into the buffer
									' whatever importall is.
									rowcnt = rowcnt + 1
									For j = 0 To msfgxmlValue.Cols - 1
										frmblankforms.MsfgComputationDet.set_TextMatrix(rowcnt, j, msfgxmlValue.get_TextMatrix(i, j))
									Next
								End If
							End If
						Else
							If UCase(val3) = "FRM1" Then
							End If
						End If
					End If
				End If
			End If
			Call IncrmtProgressBar(pgBar, 1, Nothing)
			If rowCrntRws - 1 <= rowcnt Then
				frmblankforms.MsfgComputationDet.Rows = frmblankforms.MsfgComputationDet.Rows + 10000
				rowCrntRws = frmblankforms.MsfgComputationDet.Rows
			End If
		Next
		' Trims the buffer to the rows actually used.
		frmblankforms.MsfgComputationDet.Rows = rowcnt + 1
		filemodule.frow = frow
		' Unless importall is 13, the form is refreshed from msfg1, and the gender option is set
		' from the KEY_NOTIFY cell with fResStatus held True during the change.
		If importall <> 13 Then
			modFunction.gridtoform(frmmain, frmmain.msfg1)
			frmmain.msfg1.set_TextMatrix(0, 6, modTB.get_chkSenior_val_forsave(frmmain))
			If UCase(Trim(frmmain.msfg1.get_TextMatrix(0, KEY_NOTIFY))) = "FEMALE" Then
				fResStatus = True
				frmmain.optfemale.Checked = True
				fResStatus = False
			ElseIf UCase(Trim(frmmain.msfg1.get_TextMatrix(0, KEY_NOTIFY))) = "MALE" Then
				fResStatus = True
				frmmain.optmale.Checked = True
				fResStatus = False
			End If
		End If
		' Rows equals rowcnt+1, so computation import runs only when at least one row was
		' buffered.
		If frmblankforms.MsfgComputationDet.Rows > 0 Then
			If importall <> 13 Then
				fullmode = False
				frmmain.modechange()
			End If
			proc_stack = proc_stack & ">fh"
			Call ImportComputationData(frmblankforms.MsfgComputationDet, IsNewFile, valuecol, pgBar, msfgxmlValue)
		End If
		frmblankforms.MsfgComputationDet = Nothing
		' frow is restored again after ImportComputationData returns.
		filemodule.frow = frow
		
		Exit Sub
errHandler:
		modFunction.msglog(Err.Description + Space(10) + "ImportXmlValuesToFile", False, True)
		Avoidformloadforvarref = 0
	End Sub
End Module
