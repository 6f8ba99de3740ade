' Imports one row of the mass-import grid per call: it maps the source file's folder under the
' default save path, renames the file with the assessment-year suffix, and then skips, flags or
' opens and saves it, removing handled rows. Progress text comes from filemodule.imported_count,
' which this code increments after each successful save. Each routine sends its errors to msglog
' with its own name.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Private Sub ImportFilesAndSave(ByVal ParentFolder As String, ByVal DefaultSavePath As String, ByVal filecount As Integer, ByVal PrevImprtDate As String, ByVal CurImprtDate As String)
		
		On Error GoTo ErrHandler
		Dim File_noext As String
		Dim Source_Path As String
		Dim post_str As String
		Dim Suffix_add As String
		Dim RelPath As String
		Dim SavePath As String
		Dim MatchingString As String
		Dim FS As Scripting.FileSystemObject
		Dim filedate As String
		Dim srcfiledate As String
		FS = New Scripting.FileSystemObject
		
		' The remaining-time message is refreshed only when the imported count is a multiple of
		' ten and at least 10. It assumes 10 seconds per file, so 100 files with 40 imported gives
		' 60 * 10 / 60 = 10 minutes.
		If filemodule.imported_count > 9 And filemodule.imported_count Mod 10 = 0 Then

			' The message is shown only when the rounded estimate is above one minute.
			If CShort(Val(CStr(filecount - filemodule.imported_count)) * 10 / 60) > 1 Then
				If filemodule.GST_Software = 1 Then
					post_str = " FY "
				Else
					post_str = " AY "
				End If
				LblMassImport.Text = "Out of total " & filecount & " files, " & filecount - filemodule.imported_count & " files are remaining for import to" & post_str & CStr(filemodule.ay_First_part) & "-" & Mid(LTrim(filemodule.AssYear), 8, 2) & ". " & CInt(CShort(Val(CStr(filecount - filemodule.imported_count)) * 10 / 60)) & " minutes remaining. Please wait....."

			End If

		End If

		modTB.pBarIncrement(PbarMassImport.Item(0), 1)
		With CType(Me.Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
			
			RelPath = FS.GetParentFolderName(.TextMatrix(.Row, 0))
			RelPath = Mid(RelPath, InStr(1, RelPath, ParentFolder, CompareMethod.Text) + Len(ParentFolder))
			' Any number of leading "\Last 2 years return not filed" segments are stripped, so
			' those files save into the same relative folder as the others.
			Do While InStr(1, RelPath, "\Last 2 years return not filed", CompareMethod.Text) = 1
				RelPath = Mid(RelPath, Len("\Last 2 years return not filed") + 1)
			Loop 
			SavePath = DefaultSavePath & RelPath
			Source_Path = .TextMatrix(.Row, 0)
			File_noext = FS.GetBaseName(Source_Path)
			' For example, with "24" at positions 3-4 and "25" at positions 8-9 of AssYear, the
			' suffix is "_24-25" and MatchingString is "23-24".
			Suffix_add = "_" & Mid(filemodule.AssYear, 3, 2) & "-" & Mid(filemodule.AssYear, 8, 2)
			MatchingString = CStr(CDbl(Mid(filemodule.AssYear, 3, 2)) - 1) & "-" & Mid(filemodule.AssYear, 3, 2)
			' The previous-year tag is removed with and then without its underscore, and the
			' revision and rectification tags are removed too. This gives the base name a single
			' current suffix.
			File_noext = Replace(File_noext, "_" & MatchingString, "", 1)
			File_noext = Replace(File_noext, MatchingString, "", 1)
			'Revised Return
			File_noext = Replace(File_noext, "_Revised", "", 1, -1, CompareMethod.Text)
			' Returns marked as defect rectified
			File_noext = Replace(File_noext, "_Rectified", "", 1, -1, CompareMethod.Text)
			File_noext = Replace(File_noext, "_Defect rectified", "", 1, -1, CompareMethod.Text)
			File_noext = File_noext & Suffix_add
			File_noext = findall_and_replace(File_noext, "/\:?*""<>|[]", "") 'replaces all invalid file name characters
			
			' When the target already exists, the row stays flagged only if there was a previous
			' import, the target predates this import and the source changed after the previous
			' import. Otherwise the row is dropped.
			If FS.FileExists(SavePath & "\" & File_noext & "." & filemodule.File_Extnsn) Then
				filemodule.FileSameName = filemodule.FileSameName + 1

				If PrevImprtDate <> "" Then
					filedate = Format(FileDateTime(SavePath & "\" & File_noext & "." & filemodule.File_Extnsn), "dd-MMM-yyyy HH:mm:ss")

					If (DateDiff(DateInterval.Second, CDate(filedate), CDate(CurImprtDate)) > 0) Then

						srcfiledate = Format(FileDateTime(Source_Path), "dd-MMM-yyyy HH:mm:ss")

						If (DateDiff(DateInterval.Second, CDate(PrevImprtDate), CDate(srcfiledate)) > 0) Then
							.TextMatrix(.Row, 1) = "File already imported on " & VB6.Format(PrevImprtDate, "dd-mmm-yyyy") & ". However, " & filemodule.ay_First_part - 1 & "-" & Mid(filemodule.AssYear, 3, 2) & " file has been modified after import."
							.TextMatrix(.Row, 2) = "1"
							' The row is kept and marked "1" in column 2, so it is not counted as
							' a same-name skip.
							filemodule.FileSameName = filemodule.FileSameName - 1
						Else
							.RemoveItem((.Row))
						End If
					Else
						.RemoveItem((.Row))
					End If
				Else
					.RemoveItem((.Row))
				End If
			Else
				proc_stack = proc_stack & ">" & "x"
				' The source is opened and saved only while column 2 is blank. If saving leaves
				' column 2 non-blank, the row is kept and the close-file handler runs instead.
				openselect(False, True, Source_Path, 0, "", 0)
				makeinvisible()

				If Trim(.TextMatrix(.Row, 2)) = "" Then
					Call setflags_forfile_edit(False)
					saveselect(False, SavePath, File_noext, False)

					If Trim(.TextMatrix(.Row, 2)) = "" Then
						.RemoveItem((.Row))

						' With importall = 4 the routine returns before the count is incremented.
						If filemodule.importall = 4 Then
							Exit Sub
						End If

						filemodule.imported_count = filemodule.imported_count + 1
					Else
						Call imgclosefile_Click(imgclosefile, New System.EventArgs())
					End If
				End If

			End If


		End With
		Exit Sub
ErrHandler: 
		Dim apname As String

		apname = Err.Description & Space(10) & "ImportFilesAndSave"
		Call msglog(apname, False, True)
	End Sub

	Public Function imgclosefile_ClickEvent() As Byte
		On Error GoTo ErrHandler
		' Form values are written back to msfg1 before newselect runs, and its result is returned.
		Call formtogrid(Me, msfg1, -1, -1)
		
		imgclosefile_ClickEvent = newselect(False, False, "")

		
		Exit Function
ErrHandler: 
		Dim apname As String
		apname = Err.Description & Space(10) & "imgclosefile_ClickEvent"
		Call msglog(apname, False, True)
	End Function

	Private Sub picSplBusinessHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picSplBusinessHelp.Click
		Dim Index As Integer = picSplBusinessHelp.GetIndex(eventSender)
		On Error GoTo ErrHandler
		Select Case UCase(Trim(picSplBusinessHelp(Index).Tag))
			Case "SPL_BUSINESS"
				Call CheckAndShell(filemodule.curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("SplBusiness_Help", ""), False, AppWinStyle.NormalFocus, -1, "")

			Case "CURR_DATE"
				Call Show_help(Me, "", "", "", GetGlobalConstantValue("CurrentDate_Help", ""))

			Case "LOCALITY_POST"
				' The locality help is shown only when ay_First_part compares at or above "2050".
				If filemodule.ay_First_part >= "2050" Then
					Call Show_help(Me, "", "", "", GetGlobalConstantValue("Locality_Postofc_help", ""))
				End If
		End Select

		Exit Sub
ErrHandler: 
		Dim apname As String
		apname = Err.Description & Space(10) & "picSplBusinessHelp_Click"
		Call msglog(apname, False, True)
	End Sub
End Class
