' Builds an Excel workbook from a template, fills it from the grid msfg1 and then saves it, shows
' it or hands it back to the caller. The chosen template, group name and gstr2a_inv_case decide
' how the workbook is created and how it finishes. Progress is shown in frapb while the work runs.
' Success is reported only through ExportSuccessful, which is set to True only at the end of the
' normal path. Errors go to a handler that restores Excel's settings, logs the message and closes
' the workbook.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

	Public Sub mnuexport_Click_Event(ByRef objXL As Object, ByRef ExportSuccessful As Boolean, Optional ByVal WithValues As Boolean = False, Optional ByRef ExportExcelcategory As String = "", Optional ByRef shortcutatdest As Boolean = False, Optional ByRef grp_id As String = "", Optional ByVal from9aimport As Boolean = False, Optional ByVal for_3ceb As Boolean = False, Optional ByVal is_tempErrorXL As Boolean = False, Optional ByRef objWB As Object = Nothing, Optional ByVal file_path_passed As String = "", Optional ByRef gstr2a_inv_case As Byte = 0)
		On Error GoTo ErrHandler
		Dim xlVersion As String
		Dim savePath As String
		Dim fso As Scripting.FileSystemObject
		Dim monthName As String
		Dim xlSheet As Object
		Dim groupName As String
		Dim selectedItems As String
		Dim xlBook As Object
		Dim fileName As String = ""
		Dim templatePath As String
		selectedItems = ""
		' Only the major part of the version is compared. For example, "8.0" becomes 8, so message
		' 290 is shown and nothing is exported, while "16.0" becomes 16 and the export goes on. An
		' empty version, or one without a dot, skips the check.
		xlVersion = ModFilter.get_excel_version()
		If xlVersion <> "" Then
			If InStr(1, xlVersion, ".") > 0 Then
				xlVersion = Mid(xlVersion, 1, InStr(1, xlVersion, ".") - 1)
				If Val(xlVersion) < 9 Then
					modTB.MsgWelrezo("290", "", "", "")
					Exit Sub
				End If
			End If
		End If
		' Centres the progress frame on the form by converting to twips and back to pixels: half
		' the form width minus half the frame width.
		frapb.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(frapb.Width) / 2)
		frapb.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) / 2 - VB6.PixelsToTwipsY(frapb.Height) / 2)
		frapb.Visible = True
		frapb.BringToFront()
		If filemodule.GST_Software = 1 And is_tempErrorXL Then
			lblpb.Text = "Importing to Software..."
		Else
			lblpb.Text = "Exporting format to Excel..."
		End If
		If objXL Is Nothing AndAlso Not is_tempErrorXL Then
			modFunction2.CreateExcelappObject(objXL)
		End If
		If for_3ceb Then
			templatePath = filemodule.curdir1 & "\Docs\IMPORT_3CEB.xlt"
		Else
			templatePath = filemodule.curdir1 & "\Docs\IMPORT_GST.xlt"
		End If
		' A name taken from the main form is used only when no path is passed in, and the listed
		' characters are stripped from it.
		If Trim(file_path_passed) = "" Then
			fileName = Trim(My.Forms.frmmain.txtname(12).Text)
			fileName = ModFilter.findall_and_replace(fileName, "/\:?*""<>|", "")
		End If
		If is_tempErrorXL Then
			If filemodule.IsTallyImport = 1 Then
				msfg1.Row = modFunction.searchforcategory(msfg1, "1.05.00.*.00.00", 0, 0, "")
			ElseIf filemodule.IsTallyImport = 2 Then
				If filemodule.special_sw_name = "GSTANNUAL" Then
					msfg1.Row = modFunction.searchforcategory(msfg1, "3.80.00.*.00.00", 0, 0, "")
				Else
					msfg1.Row = modFunction.searchforcategory(msfg1, "1.10.00.*.00.00", 0, 0, "")
				End If
			ElseIf filemodule.IsTallyImport = 3 Then
				msfg1.Row = modFunction.searchforcategory(msfg1, "3.80.31.01.*.00", 0, 0, "")
			End If
		End If
		fso = New Scripting.FileSystemObject
		If for_3ceb Then
			groupName = "3CEB"
		ElseIf grp_id = "" Then
			groupName = modFunction4.getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.Row, 27), "XLGRPID", 0)
		Else
			groupName = grp_id
		End If
		' When a template copy is made, it is written to the temp folder under a name built from
		' the file and group names. The workbook is added from that copy, and the copy is deleted
		' once the workbook exists.
		If gstr2a_inv_case = 1 Then
			xlBook = objXL.Workbooks.add("")
		ElseIf fileName <> "" Then
			fileName = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\" & ModProcessFormula.GetXlFileName(fileName, groupName, True) & ".xlt"
			fso.CopyFile(templatePath, fileName, True)
			xlBook = objXL.Workbooks.add(fileName)
			ModFilter.DeleteFileNew(fileName, "mnuexport_Click_Event", "")
		ElseIf Trim(file_path_passed) <> "" Then
			fso.CopyFile(templatePath, file_path_passed & ".xlt", True)
			xlBook = objXL.Workbooks.add(file_path_passed & ".xlt")
			ModFilter.DeleteFileNew(file_path_passed & ".xlt", "mnuexport_Click_Event", "")
		Else
			xlBook = objXL.Workbooks.add(templatePath)
		End If
		' Passes the workbook back to the caller through objWB.
		objWB = xlBook
		' Events and screen updating stay off during the fill. Both the normal path and the error
		' handler turn them back on.
		objXL.EnableEvents = False
		objXL.ScreenUpdating = False
		xlSheet = xlBook.Worksheets(1)
		If Trim(groupName) <> "" Then
			If UCase(Trim(groupName)) = "GSTR2A" Or UCase(Trim(groupName)) = "GSTR2B" Then
				xlSheet.Name = "Index"
			Else
				xlSheet.Name = Trim(groupName)
			End If
		End If
		If for_3ceb Then
			modFunction2.exporttoxl(msfg1, pb1, lstsalaryitems, xlSheet, WithValues, False, "", True, 0)
		Else
			' Sub-tables are deselected before the fill and reselected after it, using the same
			' selectedItems variable for both calls.
			Me.SelectAndDeselectAllSubTbales(False, selectedItems, ExportExcelcategory, msfg1)
			modFunction2.exporttoxl(msfg1, pb1, lstsalaryitems, xlSheet, WithValues, True, ExportExcelcategory, False, gstr2a_inv_case)
			Me.SelectAndDeselectAllSubTbales(True, selectedItems, ExportExcelcategory, msfg1)
		End If
		If gstr2a_inv_case > 0 Then
			' In case 2, alerts are turned off so that deleting the first sheet does not ask for
			' confirmation. Any other non-zero case closes the workbook without saving.
			If gstr2a_inv_case = 2 Then
				objXL.DisplayAlerts = False
				xlSheet.delete()
				objXL.DisplayAlerts = True
			Else
				ModFilter.ExcelWorkBookClose(xlBook, False)
			End If
		ElseIf objXL.version >= 12 Then
			ModFilter.WorkBookHideSheets_Macro(objXL)
			If Trim(file_path_passed) = "" Then
				If Not filemodule.GST_Software = 1 Then
					savePath = ModFilter.fGetSpecialFolder(0, Me)
				Else
					monthName = modFunction3.gst_get_monthname_or_annual()
					savePath = fso.BuildPath(filemodule.GSTdata_folder_path, "\GSTR_Excels\" & My.Forms.frmmain.txtname(2).Text & "\" & monthName)
					If Not fso.FolderExists(savePath) Then
						ModFilter.CreateFolderRecursive(savePath)
					End If
				End If
				If from9aimport Then
					' Drops the last two characters of the workbook name to form the target file
					' name.
					savePath = savePath & "\" & Mid(xlBook.Name, 1, Len(xlBook.Name) - 2)
					modFunction3.set_gstr9a_excelpath(savePath, xlBook, 52)
				ElseIf Not is_tempErrorXL Then
					' If the save dialog fails or is cancelled, references are released and the
					' progress frame is hidden. The method then returns without setting
					' ExportSuccessful.
					If Not ModFilter.Save_Excel_File_As(CommonDialog1Save, Mid(xlBook.Name, 1, Len(xlBook.Name) - 2), objXL, xlBook, xlSheet, "xlsm", savePath, 52, Me) Then
						objXL = Nothing
						xlBook = Nothing
						xlSheet = Nothing
						fso = Nothing
						frapb.Visible = False
						Exit Sub
					End If
				End If
			Else
				xlBook.SaveAs(filename:=file_path_passed & ".xlsm", FileFormat:=CByte(52), CreateBackup:=False)
			End If
			If filemodule.GST_Software = 1 Then
				' A shortcut is created only when the saved workbook lies under the data folder.
				If InStr(1, xlBook.path, filemodule.GSTdata_folder_path, CompareMethod.Text) > 0 Then
					ModFilter.CreateShortCutAtDest(fso.BuildPath(filemodule.GSTdata_folder_path, "GSTR_Excels"), ModFilter.fGetSpecialFolder(0, Me), "GSTR_Excels", "", "")
					shortcutatdest = True
				End If
			End If
			ModFilter.WorkBookUnhideSheet_Macro(objXL)
			xlBook.Worksheets("Help").rows(1).Hidden = False
			xlSheet = xlBook.Worksheets(1)
			xlSheet.Activate()
			If Not is_tempErrorXL Then
				' Marks the workbook as saved so that the unhide and activate steps do not trigger
				' a save prompt.
				xlBook.Saved = True
			End If
		Else
			If Trim(file_path_passed) = "" Then
				xlBook.Worksheets(1).Activate()
			Else
				' Older Excel versions save as .xls, with the format code chosen by version.
				xlBook.SaveAs(filename:=file_path_passed & ".xls", FileFormat:=IIf(objXL.version > 11, 56, -4143))
			End If
		End If
		frapb.Visible = False
		' Excel is shown to the user only for a normal export that is not case 1.
		If Not is_tempErrorXL Then
			If Not gstr2a_inv_case = 1 Then
				objXL.ScreenUpdating = True
				objXL.EnableEvents = True
				objXL.Application.Visible = True
			End If
		End If
		xlBook = Nothing
		xlSheet = Nothing
		ExportSuccessful = True
		Exit Sub
ErrHandler:
		If Not is_tempErrorXL AndAlso objXL IsNot Nothing Then
			objXL.ScreenUpdating = True
			objXL.EnableEvents = True
		End If
		modFunction.msglog(Err.Description & Space(10) & "mnuexport_Click_Event", False, True)
		' Cleanup errors are ignored, including when objXL is Nothing. Excel quits only if no
		' workbooks remain open.
		On Error Resume Next
		ModFilter.ExcelWorkBookClose(xlBook, False)
		If objXL.workbooks.count = 0 Then
			objXL.Quit()
		End If
		On Error GoTo 0
	End Sub
End Class
