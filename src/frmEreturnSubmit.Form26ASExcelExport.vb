' Exports Form 26AS data to Excel and rounds grid amounts to whole numbers. imgXlExport_Click
' turns on the TDS option in frmVbBrowserPopUp and, in some cases, the advance/self-assessment
' option, then starts Excel and hands it to cmdForm26ASimport_Click. That call reports success by
' putting "DataExported" into imgXlExport.Tag. Depending on the Excel version, the workbook is
' then saved as a macro workbook or simply shown, and each exit path puts the user's check states
' back. roundOffForm26AS rounds one grid column, then moves single rows by 1 so the sum of the
' rounded values matches the rounded actual total.
Imports System.Data.OleDb
Imports TelvaNix.modGlobal
Imports TelvaNix.modFunction
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports System.Runtime.Serialization.Json

Partial Friend Class frmEreturnSubmit
	Inherits System.Windows.Forms.Form
	
	Sub imgXlExport_Click(ByVal ExtractedTxtFileName As String, Optional ByRef bResult As Boolean = True, Optional ByRef Isform_ERI As Boolean = False)
		Dim bNewWorkBookOpen As Boolean
		Dim xlAppObj As Object = Nothing
		Dim cellvalue2 As String
		Dim SelectedAyCaptionAY As String
		' These two snapshots let the user's own choices be put back on every exit, because the
		' method overrides both options for the duration of the export.
		Dim chkTDS_checked As Byte
		Dim chkAdvSelfAsmnt_checked As Byte
		On Error GoTo ErrorExcelExport
		
		' ExportSWtoExcel is shared state that is reset to 0 on each exit path; while it is 1
		' after the import, the workbook is saved as xlsm, and a value of 2 skips the success
		' message.
		ExportSWtoExcel = 1
		
		chkTDS_checked = frmVbBrowserPopUp.chkTDS.CheckState
		chkAdvSelfAsmnt_checked = frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState
		
		frmVbBrowserPopUp.chkTDS.CheckState = System.Windows.Forms.CheckState.Checked
		' From assessment year 2023 on, the advance/self-assessment option is forced on, unless
		' Form26asTxtImprt is 2 and a prefill JSON path is set.
		If (ay_First_part >= 2023) AndAlso ((Form26asTxtImprt <> 2) OrElse (Trim(frmVbBrowserPopUp.prefill_json_path) = "")) Then
			frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		
		' The formula reads challan interest from SAChallan: item IN38 when the first four
		' characters of IN3 exceed 2018, otherwise IN41. If that is positive, the user is asked,
		' and answering No drops the section. For example, a first part of 2020 uses message 1354
		' and 2024 uses 2602.
		If frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = System.Windows.Forms.CheckState.Checked And ay_First_part >= 2015 And Val(get_result_from_formula(frmMain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[MSGETVALF(SAChallan,@1.02.10.00.00.00IN38)]:[MSGETVALF(SAChallan,@1.02.00.00.00.00IN41)]]")) > 0 Then
			If ay_First_part < 2023 Then
				SelectedAyCaptionAY = "1354"
			Else
				SelectedAyCaptionAY = "2602"
			End If
			Dim caption As String = "Input_Interest"
			Dim cellvalue1 As String = CStr(Val(get_result_from_formula(frmMain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[MSGETVALF(SAChallan,@1.02.10.00.00.00IN38)]:[MSGETVALF(SAChallan,@1.02.00.00.00.00IN41)]]")))
			cellvalue2 = ""
			Select Case MsgWelrezo(SelectedAyCaptionAY, caption, cellvalue1, cellvalue2)
				Case MsgBoxResult.No
					frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = System.Windows.Forms.CheckState.Unchecked
				Case Else
					frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = System.Windows.Forms.CheckState.Checked
			End Select
		End If
		
		
		CreateExcelappObject(xlAppObj)
		
		' Clearing the Tag means that only the import call can mark a successful export; a Tag
		' that is still empty afterwards closes Excel without any message.
		frmVbBrowserPopUp.imgXlExport.Tag = ""
		
		' Events and screen updating stay off while the import writes, and are switched back on
		' before Excel is shown or in the error handler.
		xlAppObj.EnableEvents = False
		xlAppObj.ScreenUpdating = False
		
		proc_stack = proc_stack & ">du"
		
		'calling form26as import to get frmlabel appropriate form26as report object
		cmdForm26ASimport_Click(ExtractedTxtFileName, bResult, xlAppObj, bNewWorkBookOpen, Isform_ERI)
		
		If Trim(CStr(frmVbBrowserPopUp.imgXlExport.Tag)) <> "" Then
			' The Tag is pipe-delimited, so wrapping it in pipes makes "DataExported" match only
			' as a whole token, case-insensitively; for example "X|DataExported" matches.
			If InStr(1, "|" & frmVbBrowserPopUp.imgXlExport.Tag & "|", "|DataExported|", CompareMethod.Text) > 0 Then
				'***don't display message box "Data Exported to excel successfully." in case of final return"
				
				If xlAppObj.version >= 12 And ExportSWtoExcel = 1 Then
					
					Call WorkBookHideSheets_Macro(xlAppObj)
					' The sheets are hidden before the Save As and unhidden only after it
					' succeeds. The base name is the workbook name minus its last two characters,
					' and format 52 is Excel's macro-enabled workbook format.
					If Save_Excel_File_As(CommonDialog1Save, Mid(xlWorkBookObj.Name, 1, Len(xlWorkBookObj.Name) - 2), xlAppObj, xlWorkBookObj, Nothing, "xlsm", fGetSpecialFolder(0, Me), 52, Me) = False Then
						' If the save does not succeed, the method resets the flag, restores the
						' check states and leaves without showing any message.
						ExportSWtoExcel = 0
						frmVbBrowserPopUp.chkTDS.CheckState = chkTDS_checked
						frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = chkAdvSelfAsmnt_checked
						Exit Sub
					Else
						Call WorkBookUnhideSheet_Macro(xlAppObj)
						xlWorkBookObj.Worksheets("INTER").rows(1).Hidden = False
						xlWorkBookObj.Worksheets(1).Activate()
						' Marking the workbook saved stops Excel from prompting about the unhide
						' changes made after the save.
						xlWorkBookObj.Saved = True
					End If
				Else
					xlWorkBookObj.Worksheets(1).Activate()
				End If
				
				xlAppObj.EnableEvents = True
				xlAppObj.ScreenUpdating = True
				If ExportSWtoExcel = 2 Then
				Else
					If ay_First_part < 2023 Then
						MsgWelrezo("280", "", "", "")
					Else
						MsgWelrezo("2601", "", "", "")
					End If
				End If
				' bNewWorkBookOpen is filled in by reference by the import call.
				If bNewWorkBookOpen = True Then
					MsgWelrezo("1184", "", "", "")
				End If
				
				xlAppObj.Visible = True
			Else
				' The Tag has content but no DataExported token, so the workbook is closed without
				' saving and Excel is quit.
				MsgWelrezo("1317", "", "", "")
				If xlWorkBookObj IsNot Nothing Then ExcelWorkBookClose(xlWorkBookObj, False)
				xlAppObj.Quit()
			End If
		Else
			If xlWorkBookObj IsNot Nothing Then ExcelWorkBookClose(xlWorkBookObj, False)
			xlAppObj.Quit()
		End If
		
		ExportSWtoExcel = 0
		
		
ExitLevel: 
		xlAppObj = Nothing
		xlWorkBookObj = Nothing
		frmVbBrowserPopUp.chkTDS.CheckState = chkTDS_checked
		frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = chkAdvSelfAsmnt_checked
		Exit Sub
		
ErrorExcelExport: 
		' On any error, Excel is re-enabled and closed unsaved, the check states are restored, and
		' the error is logged with the procedure name instead of being raised.
		ExportSWtoExcel = 0
		
		If xlAppObj IsNot Nothing Then
			xlAppObj.EnableEvents = True
			xlAppObj.ScreenUpdating = True
			If xlWorkBookObj IsNot Nothing Then ExcelWorkBookClose(xlWorkBookObj, False)
			xlAppObj.Quit()
		End If
		
		xlAppObj = Nothing
		xlWorkBookObj = Nothing
		frmVbBrowserPopUp.chkTDS.CheckState = chkTDS_checked
		frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = chkAdvSelfAsmnt_checked
		
		Call msglog(Err.Description & Space(10) & "FrmEret_imgXlExport_Click", False, True)
	End Sub
	
	''' <summary>
	''' Rounds column col for rows StartRow+1 to EndRow, counting only rows whose SlnoCol value is
	''' positive. When RoundoffEachCategory is set, it records each counted row in msfgRoundoffCols:
	''' grid row, original amount, rounded amount and difference.
	''' </summary>
	Private Function roundOffForm26AS(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef StartRow As Integer, ByRef EndRow As Integer, ByRef SlnoCol As Integer, ByRef col As Integer, Optional ByRef RoundoffEachCategory As Boolean = False, Optional ByRef msfgRoundoffCols As AxwingridCAERPV1.Axwingrid = Nothing) As Boolean
		Dim col_temp As Integer
		Dim col_temp2 As Integer
		Dim cents As Double
		Dim upRound As Boolean
		Dim downRound As Boolean
		Dim totalVALUE As Double
		Dim roundedTotal As Double
		Dim Diff_actual_total As Double
		Dim counter As Integer
		Dim diff_absolute As Integer
		Dim rowCounter As Integer
		Dim rowCounter2 As Integer
		Dim Sln As Integer
		Dim normal_col_width As Single
		Dim columnDecimalpart As Integer
		Dim columnIntegerPart As Integer
		Dim cell_in_round_off_cols As String
		Dim diff_in_round_off_col As Double
		
		Dim counter2 As Integer
		
		On Error GoTo ErrorRoundOff
		
		' Two helper columns are used: Sln holds each row's original order and columnDecimalpart
		' holds its fraction digits. If they would fall past the last column, the grid is widened
		' and col_temp2 records how many columns to remove later; per-category mode reuses the
		' last two existing columns.
		If RoundoffEachCategory = False Then
			Sln = Val(msfg.TextMatrix(StartRow, 1)) + 2
			columnDecimalpart = Sln + 1
			
			If Sln > msfg.Cols - 1 Then
				msfg.Cols = msfg.Cols + 2
				col_temp2 = 2
			ElseIf columnDecimalpart > msfg.Cols - 1 Then 
				msfg.Cols = msfg.Cols + 1
				col_temp2 = 1
			End If
		Else
			Sln = msfg.Cols - 1
			columnDecimalpart = msfg.Cols - 2
		End If
		Dim rowIndex As Integer
		
		For rowIndex = StartRow + 1 To EndRow
			' Every row gets an index 0, 1, 2 and so on, including skipped rows, so
			' StartRow+1+index recovers its grid row after sorting.
			msfg.TextMatrix(rowIndex, Sln) = CStr(counter2)
			counter2 = counter2 + 1
			If val_clear_coma(msfg.TextMatrix(rowIndex, SlnoCol)) > 0 Then
				totalVALUE = totalVALUE + val_clear_coma(msfg.TextMatrix(rowIndex, col))
				If RoundoffEachCategory Then
					msfgRoundoffCols.AddItem("")
					msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 0) = CStr(rowIndex)
					msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 1) = CStr(val_clear_coma(msfg.TextMatrix(rowIndex, col)))
				End If
				' Keeps the text after the dot, or "00" when there is none; a single digit is
				' scaled by 10 (for example "123.5" gives 50), so fractions compare as hundredths
				' against 50.
				msfg.TextMatrix(rowIndex, columnDecimalpart) = If(InStr(1, msfg.TextMatrix(rowIndex, col), ".", CompareMethod.Binary) > 0, Mid(msfg.TextMatrix(rowIndex, col), InStr(1, msfg.TextMatrix(rowIndex, col), ".", CompareMethod.Binary) + 1), "00")
				If Len(Trim(msfg.TextMatrix(rowIndex, columnDecimalpart))) = 1 Then
					msfg.TextMatrix(rowIndex, columnDecimalpart) = Val(msfg.TextMatrix(rowIndex, columnDecimalpart)) * 10
				End If
				' Rounds half up: 123.5 becomes 124 and 123.49 becomes 123.
				msfg.TextMatrix(rowIndex, col) = Int(Val(val_clear_coma(msfg.TextMatrix(rowIndex, col))) + 0.5)
				roundedTotal = roundedTotal + Val(msfg.TextMatrix(rowIndex, col))
				If RoundoffEachCategory Then
					msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 2) = CStr(val_clear_coma(msfg.TextMatrix(rowIndex, col)))
					diff_in_round_off_col = subtract_twoDigitDecimal_double(Val(msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 1)), Val(msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 2)))
					msfgRoundoffCols.TextMatrix(msfgRoundoffCols.Rows - 1, 3) = CStr(diff_in_round_off_col)
				End If
			End If
		Next 
		
		totalVALUE = totalVALUE * 100
		totalVALUE = Int(totalVALUE + 0.5)
		totalVALUE = totalVALUE / 100
		 
		roundedTotal = roundedTotal * 100
		roundedTotal = Int(roundedTotal + 0.5)
		roundedTotal = roundedTotal / 100
		
		' Both totals are first rounded to two decimals, then the actual total is rounded to a
		' whole number. For example, 10.5, 20.5 and 30 give a rounded sum of 62 against 61, so
		' Diff is 1 and one row must go down.
		totalVALUE = Int(totalVALUE + 0.5)
		Diff_actual_total = roundedTotal - totalVALUE
		If Diff_actual_total < 0 Then
			upRound = True
		End If
		diff_absolute = System.Math.Abs(Diff_actual_total)
		' A zero difference needs no adjustment, but any added helper columns are still removed.
		If diff_absolute = 0 Then
			If col_temp2 > 0 Then
				msfg.Cols = msfg.Cols - col_temp2
			End If
			Exit Function
		End If
		
		msfg.Col = columnDecimalpart 
		msfg.Row = StartRow + 1
		msfg.RowSel = EndRow
		
		' When the total is too high, rows are sorted by ascending fraction and the first row with
		' a fraction of 50 or more loses 1 (in the example, 11 becomes 10). When it is too low,
		' rows are sorted descending and the first row with a fraction below 50 but not 0 gains 1.
		' Setting the fraction to "00" keeps a row from being chosen twice.
		If upRound = False Then
			msfg.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
		Else
			msfg.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericDescending
		End If
		
		counter2 = StartRow + 1
		For counter = 1 To diff_absolute
			If upRound = False Then
				Do Until Val(msfg.TextMatrix(counter2, columnDecimalpart)) >= 50
					counter2 = counter2 + 1
				Loop 
				msfg.TextMatrix(counter2, col) = Val(msfg.TextMatrix(counter2, col)) - 1
				msfg.TextMatrix(counter2, columnDecimalpart) = "00"
			Else
				Do While Val(msfg.TextMatrix(counter2, columnDecimalpart)) >= 50 Or Val(msfg.TextMatrix(counter2, columnDecimalpart)) = 0
					counter2 = counter2 + 1
				Loop 
				msfg.TextMatrix(counter2, col) = Val(msfg.TextMatrix(counter2, col)) + 1
				msfg.TextMatrix(counter2, columnDecimalpart) = "00"
			End If
			If RoundoffEachCategory Then
				' The Sln index finds the original grid row, so the matching msfgRoundoffCols
				' record gets its new rounded value and difference.
				rowCounter2 = StartRow + 1 + CDbl(msfg.TextMatrix(counter2, Sln))
				For rowCounter = msfgRoundoffCols.Rows - 1 To 1 Step -1
					If Val(msfgRoundoffCols.TextMatrix(rowCounter, 0)) = rowCounter2 Then
						msfgRoundoffCols.TextMatrix(rowCounter, 2) = msfg.TextMatrix(counter2, col)
						diff_in_round_off_col = subtract_twoDigitDecimal_double(Val(msfgRoundoffCols.TextMatrix(rowCounter, 1)), Val(msfgRoundoffCols.TextMatrix(rowCounter, 2)))
						msfgRoundoffCols.TextMatrix(rowCounter, 3) = CStr(diff_in_round_off_col)
						Exit For
					End If
				Next 
			End If
			
		Next 
		
		' Sorting by Sln puts the rows back in their original order before the helper columns are
		' dropped.
		msfg.Col = Sln
		msfg.Row = StartRow + 1
		msfg.RowSel = EndRow
		msfg.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
		
		
		
		If col_temp2 > 0 Then
			msfg.Cols = msfg.Cols - col_temp2
		End If
		Exit Function
		
ErrorRoundOff: 
		Call msglog(Err.Description & Space(10) & "FrmEret_roundOffForm26AS", False, True)
		
	End Function
End Class
