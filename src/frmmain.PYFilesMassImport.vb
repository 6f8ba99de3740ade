' Runs a bulk import of previous-year files listed in msfg, calling ImportFilesAndSave for each
' eligible row and recording skipped or failed files in a temporary report grid. A history file of
' earlier batches is loaded into a newly created MsfgInter element. Any earlier entry that shares
' a path with this batch is removed, the new batch is appended, and the history is written back
' unless the run ends with importall = 4. The shared flags in filemodule (can_pro, importall,
' imported_count, FileSameName, ExcelReportShown) are reset at the start and the end. Failures are
' exported to a spreadsheet report, a message is shown, and the OPEN toolbar action may then run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' FolderPath is trimmed in place, and filecount drives the progress bar maximum, the time
	''' estimate and the summary note. Rows of msfg are read by column 0 (full file path) and column
	''' 6 (import status code).
	''' </summary>
	Public Sub PYFilesMassImport(ByRef FolderPath As String, ByRef filecount As Integer, ByRef msfg As Axwingrid)
		
		Dim b As Boolean
		
		' Any runtime error jumps to es, which restores the toolbars and timer, logs the error,
		' removes the report grid and unloads the MsfgInter element.
		On Error GoTo es
		
		Dim afile As New Scripting.FileSystemObject
		
		Dim k As Integer, i As Integer, tmpFolderName As String
		Dim fname As String, rowcount As Integer
		Dim noimp As String
		Dim tmparr() As String
		Dim filePaths As String
		Dim ay_folder_path As String
		Dim ReBuildFlag As Boolean
		Dim existingErrExcel As Boolean
		Dim tmpMsg As String
		Dim line_inputArr() As String
		Dim col_indx As Integer
		Dim reportGrid As Axwingrid
		Dim repstring As String
		
		noimp = ""
		' The array has 26 slots (0 to 25), matching the 25 passed to FileReadWrite and the 26
		' grid columns.
		ReDim line_inputArr(25)
		' A new element is loaded at the next free index so existing elements are untouched. Every
		' exit path unloads it again.
		k = MsfgInter.UBound + 1
		MsfgInter.Load(k)
		MsfgInter.Item(k).Name = getArrayGridname(MsfgInter.Item(k).Name, k)
		MsfgInter.Item(k).Rows = 0
		MsfgInter.Item(k).Cols = 26
		
		FolderPath = Trim(FolderPath)
		
		' The two-digit year parts come from fixed positions of AssYear. For example, "2023-2024"
		' would give "23-24", and the file name would end in "PYImportAll_23-24.txt".
		If filemodule.GST_Software = 0 Then
			fname = filemodule.data_folder_path & "\OtherData\PYImportAll_" & Mid(filemodule.AssYear, 3, 2) & "-" & Mid(filemodule.AssYear, 8, 2) & ".txt"
		Else
			fname = filemodule.data_folder_path & "\OtherData\GST_PYImportAll_" & Mid(filemodule.AssYear, 3, 2) & "-" & Mid(filemodule.AssYear, 8, 2) & ".txt"
		End If
		
		filePaths = modTB.GetPathsForFile(FolderPath)
		
		
		If afile.FileExists(fname) Then
			Call modTB.FileReadWrite(fname, False, 25, "", "RA", line_inputArr, "", MsfgInter.Item(k), "", "", False, False, "PYFilesMassImport", False, Nothing)
			' A trailing empty row left after reading is dropped, so later Rows - 1 lookups hit
			' real data.
			If MsfgInter.Item(k).get_TextMatrix(MsfgInter.Item(k).Rows - 1, 0) = "" Then
				MsfgInter.Item(k).RemoveItem(MsfgInter.Item(k).Rows - 1)
			End If
		End If
		
		tmparr = Split(filePaths, "|")
		' rowcount of -1 makes the inner path loop run zero times when no paths were returned.
		If filePaths = "" Then
			rowcount = -1
		Else
			rowcount = UBound(tmparr)
		End If
		
		'removing previously not imported file.
		For i = MsfgInter.Item(k).Rows - 1 To 0 Step -1
			If Trim(MsfgInter.Item(k).get_TextMatrix(i, 0)) <> "" Then
				For col_indx = LBound(tmparr) To rowcount
					' A match requires a path wrapped in pipes to appear inside the stored column
					' 0. On the first match, the old row's column 1 (that run's timestamp) is kept
					' in noimp and passed to every ImportFilesAndSave call.
					If InStr(1, MsfgInter.Item(k).get_TextMatrix(i, 0), "|" & tmparr(col_indx) & "|", CompareMethod.Text) > 0 Then
						noimp = MsfgInter.Item(k).get_TextMatrix(i, 1)
						' A lone remaining row is cleared by setting Rows to 0 instead of being
						' removed.
						If MsfgInter.Item(k).Rows <> 1 Then
							MsfgInter.Item(k).RemoveItem(i)
						Else
							MsfgInter.Item(k).Rows = 0
						End If
						Exit For
					End If
				Next col_indx
				' Only the first matching history row is removed; the scan then stops.
				If noimp <> "" Then
					Exit For
				End If
			End If
		Next 
		
		' The new history row holds the path list, the current timestamp and the batch number. Its
		' column 1 is read back as the last row for every ImportFilesAndSave call.
		MsfgInter.Item(k).AddItem("")
		MsfgInter.Item(k).set_TextMatrix(MsfgInter.Item(k).Rows - 1, 0, filePaths)
		MsfgInter.Item(k).set_TextMatrix(MsfgInter.Item(k).Rows - 1, 1, Format(VB.Now, "dd-MMM-yyyy HH:mm:ss"))
		MsfgInter.Item(k).set_TextMatrix(MsfgInter.Item(k).Rows - 1, 2, filemodule.batchno)
		
		' If the report grid cannot be added, nothing on screen has changed yet, so unloading the
		' element is the only cleanup needed.
		If Not ModFilter.addGridControl(Me, "PyMassImprtGrd") Then
			MsfgInter.Unload(k)
			Exit Sub
		End If
		' Report columns are path, reason and a flag. Column 2 holds "1" for files skipped before
		' import, and rows with "2" are retried in the second pass.
		CObj(Me.Controls.Item("PyMassImprtGrd")).rows = 1
		CObj(Me.Controls.Item("PyMassImprtGrd")).cols = 3
		CObj(Me.Controls.Item("PyMassImprtGrd")).set_TextMatrix(0, 0, "File path")
		CObj(Me.Controls.Item("PyMassImprtGrd")).set_TextMatrix(0, 1, "Failure Reasons ")
		CObj(Me.Controls.Item("PyMassImprtGrd")).set_TextMatrix(0, 2, "Imported")
		filemodule.can_pro = False
		' importall is 2 during the first pass and 3 during the retry pass. A value of 4 after any
		' call stops both loops and suppresses the history write.
		filemodule.importall = 2
		filemodule.imported_count = 0
		filemodule.ExcelReportShown = False
		filemodule.FileSameName = 0
		Timer1.Enabled = False
		PbarMassImport(1).Visible = False 
		CmdCancelMI.Text = "Cancel Import"
		Label2(3).Visible = True
		Label2(5).Visible = True
		Label2(3).Text = "Mass import of previous year files going on"
		Label2(5).Text = "Note: You can minimise this window and work on other programs. After completion of the process, this window will be maximised."
		
		For i = 0 To Toolbar.Count - 1
			Toolbar.Item(i).Visible = False
		Next 
		If filemodule.GST_Software = 0 Then
			tmpFolderName = "AY"
		Else
			tmpFolderName = "FY"
		End If
		' The estimate assumes 10 seconds per file, and CShort rounds. For example, 30 files gives
		' 300 / 60 = 5, so "5 minutes" is shown. 5 files gives 50 / 60 ≈ 0.83, which rounds to 1,
		' so the "few seconds" text is shown.
		tmpMsg = 10 * Val(CStr(filecount))
		tmpMsg = CStr(CShort(tmpMsg / 60))
		
		If tmpMsg <= 1 Then
			LblMassImport.Text = "Files of " & filecount & " Assessees are being imported to " & tmpFolderName & " " & filemodule.ay_First_part & "-" & Mid(VB.LTrim(filemodule.AssYear), 8, 2) & ". It may take few seconds. Please wait....."
		Else
			LblMassImport.Text = "Files of " & filecount & " Assessees are being imported to " & tmpFolderName & " " & filemodule.ay_First_part & "-" & Mid(VB.LTrim(filemodule.AssYear), 8, 2) & ". It may take " & tmpMsg & " minutes.  Please wait....."
		End If
		
		FraMassImport.Top = 0
		FraMassImport.Visible = True
		FraMassImport.BringToFront()
		Refresh()
		
		PbarMassImport(0).Maximum = filecount
		PbarMassImport(0).Value = 0
		If filemodule.GST_Software = 0 Then
			ay_folder_path = afile.BuildPath(filemodule.data_folder_path, filemodule.AssYear)
		Else
			ay_folder_path = afile.BuildPath(filemodule.GSTdata_folder_path, filemodule.AssYear)
		End If
		
		reportGrid = CType(Me.Controls.Item("PyMassImprtGrd"), Axwingrid)
		
		For i = 0 To msfg.Rows - 1
			' DoEvents keeps the form responsive, and can_pro becoming True ends the loop before
			' the next row.
			System.Windows.Forms.Application.DoEvents()
			If filemodule.can_pro = True Then
				Exit For
			End If

			ReBuildFlag = False
			existingErrExcel = False

			' Status "1" imports directly. "2" is only reported as already imported. "3" imports
			' into the "Last 2 years return not filed" subfolder unless the path already lies in
			' such a folder, in which case it is reported instead. Any other value is skipped
			' without a report row.
			Select Case msfg.get_TextMatrix(i, 6)
				Case "1"
					ReBuildFlag = True
				Case "2"
					'Maybe same file imported
					reportGrid.Rows = reportGrid.Rows + 1
					reportGrid.Row = reportGrid.Rows - 1
					reportGrid.set_TextMatrix(reportGrid.Row, 0, msfg.get_TextMatrix(i, 0))
					reportGrid.set_TextMatrix(reportGrid.Row, 1, "Latest file (Revised/Rectified) of this assessee is already imported.")
					reportGrid.set_TextMatrix(reportGrid.Row, 2, "1")
					'maybe 2 years old return or more
				Case "3"
					If InStr(1, msfg.get_TextMatrix(i, 0), "\Last 2 years return not filed\", CompareMethod.Text) = 0 Then
						ReBuildFlag = True
						existingErrExcel = True
					Else
						reportGrid.Rows = reportGrid.Rows + 1
						reportGrid.Row = reportGrid.Rows - 1
						reportGrid.set_TextMatrix(reportGrid.Row, 0, msfg.get_TextMatrix(i, 0))
						reportGrid.set_TextMatrix(reportGrid.Row, 1, "Last 3 years return not filed")
						reportGrid.set_TextMatrix(reportGrid.Row, 2, "1")
					End If
			End Select

			If ReBuildFlag = True Then
				' Files that no longer exist are skipped silently. For existing files a report row
				' is added and made current before the import call.
				If afile.FileExists(msfg.get_TextMatrix(i, 0)) Then
					reportGrid.Rows = reportGrid.Rows + 1
					reportGrid.set_TextMatrix(reportGrid.Rows - 1, 0, msfg.get_TextMatrix(i, 0))
					reportGrid.Row = reportGrid.Rows - 1
					If existingErrExcel = True Then
						proc_stack = proc_stack & ">w1"
						Call ImportFilesAndSave(FolderPath, ay_folder_path & "\Last 2 years return not filed", filecount, noimp, MsfgInter.Item(k).get_TextMatrix(MsfgInter.Item(k).Rows - 1, 1))
					Else
						proc_stack = proc_stack & ">w2"
						Call ImportFilesAndSave(FolderPath, ay_folder_path, filecount, noimp, MsfgInter.Item(k).get_TextMatrix(MsfgInter.Item(k).Rows - 1, 1))
					End If
					If filemodule.importall = 4 Then
						Exit For
					End If
				End If
			End If
		Next 
		
		For i = 0 To Toolbar.Count - 1
			Toolbar.Item(i).Visible = True
		Next 
		' The panel is hidden and shown again only if it was already visible.
		If frapanel.Visible = True Then
			frapanel.Visible = False
			frapanel.Visible = True
		End If
		' The window is restored after a minimised run, as promised by the note shown at the
		' start.
		If MDIItax.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			MDIItax.WindowState = System.Windows.Forms.FormWindowState.Normal
		End If
		' The retry pass runs only if the report has data rows and the run was not stopped with
		' importall = 4. The progress bar is then rescaled to the number of report rows.
		If CBool((CObj(Me.Controls.Item("PyMassImprtGrd")).rows > 1) And Not (filemodule.importall = 4)) Then
			PbarMassImport(0).Maximum = CObj(Me.Controls.Item("PyMassImprtGrd")).rows - 1
			PbarMassImport(0).Value = 0
			' With two or more data rows, rows 1 through the last are selected and sorted
			' case-insensitively. The header row 0 stays in place.
			If CObj(Me.Controls.Item("PyMassImprtGrd")).rows <> 2 Then
				CObj(Me.Controls.Item("PyMassImprtGrd")).row = 1
				reportGrid.RowSel = reportGrid.Rows - 1
				CObj(Me.Controls.Item("PyMassImprtGrd")).Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending
			End If
			For i = CObj(Me.Controls.Item("PyMassImprtGrd")).rows - 1 To 1 Step -1
				System.Windows.Forms.Application.DoEvents()
				If filemodule.can_pro = True Then
					Exit For
				End If
				' Each row flagged "2" is retried with importall = 3. Its flag is cleared first,
				' the row is made current, and the target is the main year folder, not the
				' subfolder.
				If Trim(CObj(Me.Controls.Item("PyMassImprtGrd")).get_TextMatrix(i, 2)) = "2" Then
					filemodule.importall = 3
					CObj(Me.Controls.Item("PyMassImprtGrd")).set_TextMatrix(i, 2, "")
					CObj(Me.Controls.Item("PyMassImprtGrd")).row = i
					proc_stack = proc_stack & ">w3"
					Call ImportFilesAndSave(FolderPath, ay_folder_path, filecount, noimp, MsfgInter.Item(k).get_TextMatrix(MsfgInter.Item(k).Rows - 1, 1))
					If filemodule.importall = 4 Then
						Exit For
					End If
				End If
			Next i
		End If
		Call imgclosefile_Click(imgclosefile, New System.EventArgs())
		FraMassImport.Visible = False
		Dim fname1 As String
		
		'''''''initializing grid for error excel sheet
		If CBool(CObj(Me.Controls.Item("PyMassImprtGrd")).rows > 1) Then
			CObj(Me.Controls.Item("PyMassImprtGrd")).set_TextMatrix(0, 2, "File name")
			For rowcnt As Integer = 1 To CObj(Me.Controls.Item("PyMassImprtGrd")).rows - 1
				reportGrid.set_TextMatrix(rowcnt, 2, afile.GetFileName(reportGrid.get_TextMatrix(rowcnt, 0)))
				reportGrid.set_TextMatrix(rowcnt, 0, afile.GetParentFolderName(reportGrid.get_TextMatrix(rowcnt, 0)))
			Next rowcnt
			CObj(Me.Controls.Item("PyMassImprtGrd")).set_ColPosition(2, 0)

			''''''generating excel name

			If filemodule.GST_Software = 0 Then
				' The report name is stamped with the current date and time and placed in the
				' special folder returned for index 0.
				fname1 = "\Welrezo_not imported files_" & Format(VB.Today, "ddMMMyy") & "_" & Format(VB.TimeOfDay, "hh-mm-ss tt")
			Else
				fname1 = "\GST_Welrezo_not imported files_" & Format(VB.Today, "ddMMMyy") & "_" & Format(VB.TimeOfDay, "hh-mm-ss tt")
			End If
			fname1 = ModFilter.fGetSpecialFolder(0, Me) & fname1

			' The note wording depends on whether any files were skipped as already imported, on
			' GST mode, and on singular versus plural. Each variant names the menu path for
			' importing files one at a time.
			If filemodule.FileSameName > 0 Then
				If GST_Software = 1 Then
					If filemodule.FileSameName = 1 Then
						repstring = "NOTE: Out of the " & filecount & " files, " & imported_count & " files have been imported successfully. " & filemodule.FileSameName & " file is not imported as the same was already imported. The remaining files, " & "which could not be imported and specific reasons for not importing are shown below. However, these files can be imported individually. To do" & " so, go to 'File' menu ->'" & Replace(mnusubfile(modTB.menu_index(mnusubfile, "FILEPYIMPORT")).Text, "&", "") & "' ->'" & Replace(MnuPyImportArr(1).Text, "&", "") & "'."
					Else
						repstring = "NOTE: Out of the " & filecount & " files, " & imported_count & " files have been imported successfully. " & filemodule.FileSameName & " files are not imported as those files were already imported. The remaining files, " & "which could not be imported and specific reasons for not importing are shown below. However, these files can be imported individually. To do" & " so, go to 'File' menu ->'" & Replace(mnusubfile(modTB.menu_index(mnusubfile, "FILEPYIMPORT")).Text, "&", "") & "' ->'" & Replace(MnuPyImportArr(1).Text, "&", "") & "'."
					End If
				Else
					repstring = "NOTE: Out of the " & filecount & " files, " & imported_count & " files have been imported successfully. " & filemodule.FileSameName & " files could not be imported due to either latest Revised/Rectified/Defect - rectified file has been imported and therefore, other files of the same Assessee have not been imported or file has been imported earlier. The remaining files, " & "which could not be imported and specific reasons for not importing are shown below. However, " & "you can try to individually import anyone of these files. To do" & " so, go to 'File' menu ->'" & Replace(mnusubfile(modTB.menu_index(mnusubfile, "FILEPYIMPORT")).Text, "&", "") & "' ->'" & Replace(MnuPyImportArr(1).Text, "&", "") & "'."
				End If

			Else
				repstring = "NOTE: Out of the " & filecount & " files, " & imported_count & _
							" files have been imported successfully. " & _
							"The remaining files, which could not be imported and reasons for not importing are shown below. However, you can try to individually import anyone of these files. " _
							& "To do so, go to 'File' menu ->'" & _
							Replace(mnusubfile(modTB.menu_index(mnusubfile, "FILEPYIMPORT")).Text, "&", "") & "' ->'" & _
							Replace(MnuPyImportArr(1).Text, "&", "") & "'."
			End If
			' The note is inserted as row 0, above the header row.
			CObj(Me.Controls.Item("PyMassImprtGrd")).AddItem(repstring, 0)

			modTB.GetErrReportInXl(CType(Me.Controls.Item("PyMassImprtGrd"), Axwingrid), fname1, 0)
			fname1 = afile.GetFileName(fname1)
			' The extension is cut at the last dot for the message text. Without a dot, no message
			' is shown.
			If InStr(1, fname1, ".") > 0 Then
				fname1 = Mid(fname1, 1, InStrRev(fname1, ".") - 1)
				If GST_Software = 1 Then
					modTB.CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", "Some of the files could not be imported and reasons for the same are noted in the excel file '" & fname1 & "'. The excel file is stored in your desktop and the same is now kept open. Please check.##Welrezo GST-All files Import", False, AppWinStyle.NormalFocus, -1, "")
				Else
					' When the config value is YES, the grid check is skipped and the plain
					' message branch runs.
					If UCase(Trim(CStr(modFunction.GetWebConfigValue("AVOID_SUBTABLE_ERROR_FOR_PYIMPORT")))) <> "YES" Then
						b = modFunction.CheckSubTbleErrInGrid(CType(Me.Controls.Item("PyMassImprtGrd"), Axwingrid))
					End If
					If b = True Then
						modTB.CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", "Some of the files could not be imported because of detection of corrupted data and other reasons. The same are noted in the Excel file '" & fname1 & "'." & vbNewLine & "The excel file is saved in your desktop and kept open. Please check.##Welrezo CA-ERP-All files Import", False, AppWinStyle.NormalFocus, -1, "")
						Call mnuWelrezoService_clickEvent(True, "", "", False, Nothing, False, "", True, "Corrupted data has been detected in some of the previous year’s CA-ERP files")
						b = False
					Else
						modTB.CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", "Some of the files could not be imported and reasons for the same are noted in the excel file '" & fname1 & "'. The excel file is saved in your desktop and kept open. Please check.##Welrezo CA-ERP-All files Import", False, AppWinStyle.NormalFocus, -1, "")
					End If
				End If
			End If
		End If
		' The report grid is removed whether or not a report was produced.
		Me.Controls.Remove(Me.Controls.Item("PyMassImprtGrd"))
		If Not filemodule.importall = 4 Then
			' The updated history, with the old matching row removed and the new row added, is
			' saved in "WA" mode.
			Call modTB.FileReadWrite(fname, False, 25, "", "WA", line_inputArr, "", MsfgInter.Item(k), "", "", False, False, "PYFilesMassImport1", False, Nothing)
		End If
		MsfgInter.Unload(k)
		Array.Clear(line_inputArr, 0, line_inputArr.Length)
		Erase tmparr

		proc_stack = proc_stack & ">w4"

		' The OPEN toolbar action runs if anything was imported, any file was skipped as a
		' duplicate, or the run was stopped.
		If (filemodule.imported_count > 0 Or filemodule.FileSameName > 0 Or filemodule.importall = 4) Then
			Call Toolbar1_ButtonClick(Toolbar.Item(1).Items(ModFilter.toolbar_index(Toolbar.Item(1), "OPEN")), False, False)
		End If
		filemodule.importall = 0
		filemodule.imported_count = 0
		filemodule.ExcelReportShown = False
		Timer1.Enabled = True
		filemodule.can_pro = False
		PbarMassImport(1).Visible = True
		Label2(3).Visible = False
		Label2(5).Visible = False
		Exit Sub
' This path does not write the history file and does not run the OPEN action.
es: 
		filemodule.importall = 0
		Timer1.Enabled = True
		filemodule.can_pro = False
		FraMassImport.Visible = False
		For i = 0 To Toolbar.Count - 1
			Toolbar.Item(i).Visible = True
		Next 
		If frapanel.Visible = True Then
			frapanel.Visible = False
			frapanel.Visible = True
		End If
		modFunction.msglog(Err.Description & Space(10) & "PYFilesMassImport", False, True)
		ModFilter.RemoveGridControl("PyMassImprtGrd")
		' The unload is guarded because the error may have happened before the element was loaded,
		' when k is still 0, or after it was already unloaded at the normal exit.
		If k > 0 And MsfgInter.UBound >= k Then
			MsfgInter.Unload(k)
		End If
		
	End Sub
End Class
