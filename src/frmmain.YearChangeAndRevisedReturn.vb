' Migrates form data across years and runs several menu and toolbar actions on the main form.
' Form1And3CDYearChangeEvent queries the yearchange table for the source grid's form and hands the
' rows to form1_type_forms_yrch, which fills the destination grid. While it runs, it temporarily
' changes the shared ref_table_name and frmforms_form_name and restores them on both normal and
' error exits. mnuProcessingStatusArray_Click uses a status text file to coordinate with external
' helper programs before acting on the clicked item's Tag. mnurevisedreturn_Click switches the
' open return to revised, and ProcessBeforeToolBarClick validates and commits pending edits before
' a toolbar command runs.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Copies one form's values from MsfgSource into msfgDest using yearchange mapping rows.
	''' msfgDest is cleared before the copy and MsfgSource after it. UndoEventAvoidMassProcess is 1
	''' for the whole run and is reset to 0 on every exit.
	''' </summary>
	Sub Form1And3CDYearChangeEvent(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgDest As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ErrorHandler
		Dim i As Integer
		Dim my_coll As Microsoft.VisualBasic.Collection
		Dim FirstFrom As Integer
		Dim lastFrom As Integer
		Dim sqlstr As String
		Dim temp_ref_Table_name As String
		Dim tempformname As String
		Dim tempFormName3 As String

		FirstFrom = 1
		lastFrom = 1
		UndoEventAvoidMassProcess = 1
		ClearITRGrid(msfgDest)

		' These yearchange column names are passed to form1_type_forms_yrch together with the
		' query.
		my_coll = New Microsoft.VisualBasic.Collection
		my_coll.Add("oldwindowname")
		my_coll.Add("oldindex")
		my_coll.Add("oldcolumn")
		my_coll.Add("newwindowname")
		my_coll.Add("newindex")
		my_coll.Add("newcolumn")
		my_coll.Add("listtext")

		' Saves the shared globals so they can be restored at the end; otherwise callers would be
		' left pointing at the source form's context.
		temp_ref_Table_name = ref_table_name
		tempformname = frmforms_form_name

		'----Form1 data start
		i = MsfgSource.Rows
		' Reads the FORM argument from the grid's Tag and upper-cases it. For example, "Form16"
		' becomes "FORM16", and tempFormName3 becomes "FRM16".
		frmforms_form_name = UCase(getArgColVal("FORM", MsfgSource.Tag))
		tempFormName3 = Replace(frmforms_form_name, "FORM", "FRM")

		' Works out the reference table for the form name just set. An empty result selects the
		' single-form query below.
		ref_table_name = get_ref_table_name("")

		get_Permanent_info(MDIItax.MSFG_Pinfo)
		' Every query keeps rows whose Status is null or does not contain CurStatus_Char. From the
		' year cutoff onward, rows whose GST is YES are also dropped. Sorting by newwindowname,
		' oldindex and oldcolumn fixes the processing order.
		If ref_table_name = "" Then
			If ay_First_part < 2018 Then
				sqlstr = "select * from yearchange where " & _
				         "(instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) " & _
				         "and (ucase(trim(oldwindowname))='" & tempFormName3 & "') order by newwindowname,oldindex,oldcolumn"
			Else
				sqlstr = "select * from yearchange where " & _
				         "(instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) " & _
				         "and (ucase(trim(oldwindowname))='" & tempFormName3 & "') and (ucase(trim(GST))<>'YES' or isnull(GST) = true) order by newwindowname,oldindex,oldcolumn"
			End If

			form1_type_forms_yrch(tempFormName3, FirstFrom, lastFrom, sqlstr, my_coll, MsfgSource, msfgDest, True, False)
		Else
			' With a reference table, a row also matches when oldwindowname is the generic 'FRM'
			' and the comma-wrapped Forms list contains the form name without "FORM". For example,
			' "FORM16" searches for ",16," in ",16,16A,", so "16" cannot match "160".
			If ay_First_part < 2018 Then
				sqlstr = "select * from yearchange where " & _
				         "(instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) " & _
				         "and (ucase(trim(oldwindowname))='" & tempFormName3 & "' " & _
				         "or (ucase(trim(oldwindowname))='FRM' " & _
				         "and instr(1,',' & Forms & ',','," & Replace(frmforms_form_name, "FORM", "", , , CompareMethod.Text) & ",')>0)) " & _
				         "order by newwindowname,oldindex,oldcolumn"
			Else
				sqlstr = "select * from yearchange where " & _
				         "(instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) " & _
				         "and (ucase(trim(oldwindowname))='" & tempFormName3 & "' " & _
				         "or (ucase(trim(oldwindowname))='FRM' " & _
				         "and instr(1,',' & Forms & ',','," & Replace(frmforms_form_name, "FORM", "", , , CompareMethod.Text) & ",')>0)) " & _
				         "and (ucase(trim(GST))<>'YES' or isnull(GST) = true) order by newwindowname,oldindex,oldcolumn"
			End If

			' The window name passed here is built from ref_table_name rather than from the grid
			' Tag.
			form1_type_forms_yrch("FRM" & Replace(UCase(ref_table_name), "FORM", "FRM"), FirstFrom, lastFrom, sqlstr, my_coll, MsfgSource, msfgDest, True, False)
		End If
		' Runs on the destination grid after the mapping has filled it.
		versionconversion_dataentry_yrch(msfgDest)

		my_coll = Nothing

		ref_table_name = temp_ref_Table_name
		frmforms_form_name = tempformname

		ClearITRGrid(MsfgSource)

		UndoEventAvoidMassProcess = 0
		Exit Sub
' The error path restores the same globals but leaves MsfgSource uncleared.
ErrorHandler:
		ref_table_name = temp_ref_Table_name
		frmforms_form_name = tempformname
		UndoEventAvoidMassProcess = 0
		msglog(Err.Description & Space(10) & "Form1And3CDYearChangeEvent", False, True)
	End Sub

	''' <summary>
	''' IntimationReturnReport.txt in CurUserAPPpath carries VIEWREPORT and UPDATEREPORT flags. If
	''' ReadPDF.exe is running, or ChromBrowser.exe is running while an update is pending, the click
	''' only shows a message and returns.
	''' </summary>
	Sub mnuProcessingStatusArray_Click(ByRef Index As Integer)
		On Error GoTo L2
		Dim FinalChrmCommand As String = ""
		Dim rtn As MsgBoxResult
		Dim msx As Scripting.FileSystemObject
		Dim FileContent As String = ""
		Dim ProcessingStatusTextfilepath As String
		Dim FilePathToGetToken As String
		Dim i As Integer

		ProcessingStatusTextfilepath = ""
		FilePathToGetToken = ""

		msx = New Scripting.FileSystemObject

		ProcessingStatusTextfilepath = CurUserAPPpath & "\IntimationReturnReport.txt"

		If msx.FileExists(ProcessingStatusTextfilepath) Then

			FileContent = My.Computer.FileSystem.ReadAllText(ProcessingStatusTextfilepath)
			' While ReadPDF.exe is running, the message shown depends on the VIEWREPORT flag and
			' the item's Tag. No further action is taken.
			If IsExeRunning("ReadPDF.exe", curdir1 & "\SupportPrg\ReadPDF", 0, 0, False, False) Then

				If getArgColVal("VIEWREPORT", FileContent) = "YES" Then

					Select Case UCase(MDIItax.mnuProcessingStatusArray(Index).Tag)

						Case "VIEWEFILINGPROCESSINGSTATUS"
							MsgWelrezo("3048", "", "", "")

						Case Else
							MsgWelrezo("3049", "", "", "")
					End Select
				Else
					If getArgColVal("UPDATEREPORT", FileContent) = "YES" Then
						MsgWelrezo("3050", "", "", "")
					End If

				End If

				msx = Nothing

				Return
			Else

				Select Case UCase(MDIItax.mnuProcessingStatusArray(Index).Tag)

					Case "VIEWEFILINGPROCESSINGSTATUS"

						' i stays 0 unless an update was requested and the browser helper is still
						' running. When i is 0 the status file is deleted and the view continues.
						If getArgColVal("UPDATEREPORT", FileContent) = "YES" Then

							If IsExeRunning("ChromBrowser.exe", curdir1 & "\SupportPrg\ChromeWebBrowser", 0, 0, False, False) Then
								i = 1
							End If

						End If

						If i <> 0 Then
							MsgWelrezo("3049", "", "", "")

							msx = Nothing
							Return
						End If
						DeleteFileNew(ProcessingStatusTextfilepath, "mnuProcessingStatusArray_Click", "")

				End Select

			End If

		End If


		Select Case UCase(MDIItax.mnuProcessingStatusArray(Index).Tag)
			Case "EFILINGSTATUS"

				If BlockOnlineFeatures("EFILINGSTATUS", "") Then
					Exit Sub
				End If

				' A TAN must be entered before any automation is launched.
				If Trim(txtname(EFCTextBoxIndex.TanNo).Text) = "" Then
					MsgWelrezo("1857", "", "", "")
					msx = Nothing
					Return
				End If
				'Creating chrome command line format
				FinalChrmCommand = ChromeCmdlineformat("YES", "DOWNLOAD_INTIMATION", "")
				FinalChrmCommand = FinalChrmCommand & ChromeCmdlineformat("2024-2025", "HIGHEST_AY", "")
				FinalChrmCommand = FinalChrmCommand & ChromeCmdlineformat(CommandForFAQ, "CommandForFAQ", "")


				' Overwrites the status file before the browser starts, so later clicks can see
				' that an update is in progress.
				My.Computer.FileSystem.WriteAllText(ProcessingStatusTextfilepath, "#UPDATEREPORT$YES|", False)

				' GetMethodForAutomation fills FilePathToGetToken, which is then used for the
				' block check and the browser command line.
				If GetMethodForAutomation(FilePathToGetToken, "DEFAULT_AUTOMATION_METHOD", False) = False Then
					Exit Sub
				End If

				If Not CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "PROCESSINGSTATUSCURRENTASSESSEE", False, FilePathToGetToken) Then

					LoginToIT_Chrom("EFILINGSTATUS", ChromeCmdlineformat(AssYear, "AY", "") & ChromeCmdlineformat(FilePathToGetToken, "AUTOMATION_METHOD", "") & FinalChrmCommand, False, False, "", False, "", False)

				End If


			Case "VIEWEFILINGPROCESSINGSTATUS"

				' Newer years show the report directly. Older years export to Excel, but only if
				' the server copy may be edited.
				If ay_First_part >= 2021 Then
					ShowInitimationProcessingReport()
				Else
					If CanEditInserverCopy("VIEWEFILINGPROCESSINGSTATUS", False) Then

						efilingStatusExporToExcel()
					End If
				End If

			Case "EFILINGSTATUSALL"
				Dim commentstr As String
				Dim ProcessingStatuslastUpdateDate As String
				commentstr = ""
				If ay_First_part >= 2021 Then
					' When the DOWNLOAD_INTIMATION setting is NO, the prompt is shown once. The
					' INTIMATIONDOWNLOAD marker is saved before the answer is checked, so the
					' prompt does not reappear even if the user answers No.
					If (UCase(Trim(GetCurSetting(MsfgInter(0), "DOWNLOAD_INTIMATION", 0, False, "", False))) = "NO") Then

						GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "EFILINGSTATUSALLMSG", commentstr, "", Nothing)
						If Trim(commentstr) <> "INTIMATIONDOWNLOAD" Then
							rtn = MsgWelrezo("3011", "", "", "")
							SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "EFILINGSTATUSALLMSG", "INTIMATIONDOWNLOAD", "", Nothing, False, False, False)
							If rtn = MsgBoxResult.No Then
								Exit Sub
							End If
						End If

					End If

					GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "REDOWNLOAD_PROCESING_STATUS", ProcessingStatuslastUpdateDate, "", Nothing)
					If Trim(ProcessingStatuslastUpdateDate) <> "" Then
						' Prompts when the stored redownload date is 90 or more days before today.
						' A date 100 days old prompts; a date 30 days old does not. A date that
						' cannot be parsed makes CDate fail, and the error is logged at L2.
						If DateDiff(DateInterval.Day, CDate(ProcessingStatuslastUpdateDate), CDate(VB6.Format(Today, "dd-MMM-yyyy"))) >= 90 Then
							rtn = MsgWelrezo("3148", "", "", "")
							If rtn = MsgBoxResult.No Then
								msx = Nothing
								Return
							End If
						End If
					End If

				End If

				If CanEditInserverCopy("EFILINGSTATUSALL", False) Then
					If BlockOnlineFeatures("EFILINGSTATUSALL", "") Then
						Exit Sub
					End If
					ChkAndUnload_frmEreturnSubmitform()

					mass_Efiling_Check_chrome(False, False, "", False)
				End If


		End Select
		msx = Nothing


		Return

L2:
		msglog(Err.Description & Space(10) & "mnuProcessingStatusArray_Click", False, True)
	End Sub

	''' <summary>
	''' Ignored when compulsory is 0. can_change_filetype can cancel the change, and it sets
	''' selectrevised.
	''' </summary>
	Public Sub mnurevisedreturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurevisedreturn.Click
		Dim selectrevised As Boolean
		On Error GoTo PROC_ERR

		If compulsory = 0 Then 'not mandatory validation
			Exit Sub
		End If
		Newfileonmenuclick = False
		proc_stack = proc_stack & ">ci"
		If Not can_change_filetype("Revised", selectrevised) Then
			Exit Sub
		End If
		Dim st As String
		' Cell (2,3) of msfg1 holds the return type. If the return is not yet Revised, or the user
		' picked revised, the finalise identity is deleted and ForRevisedReturn is set. If it is
		' already Revised, older years show the help text below instead.
		If UCase(Trim(msfg1.get_TextMatrix(2, 3))) <> "REVISED" Or selectrevised Then
			DeleteFinaliseIdentity(True, False)
			ForRevisedReturn = 1
		Else
			If ay_First_part < 2022 Then
				st = "To generate the e-return or paper return, go to 'Forms' menu. To change " & _
			"Return type from 'Original' to 'Revised' in the ITR data entry window, you " & _
			"have to click this menu." & vbNewLine & vbNewLine & "Steps to revise a return:" & vbNewLine & "   1.  " & _
			"Open the file for which revised return has to be generated." & vbNewLine & "   2.  Go to 'File' " & _
			"menu -> 'Revised return' to change the Return type from 'Original' to " & vbNewLine & Space(8) & "'Revised'." & _
			vbNewLine & "   3.  Now, the ITR data entry page will be opened -> Enter 'Date of Filing' and 'Receipt " & vbNewLine & Space(8) & "Number'" & _
			" of original return." & vbNewLine & "   4.  Remaining steps are same as that of an original return." & vbNewLine _
			& "   5.  Note: The revised file will be saved separately with additional text 'Revised' in the file " & vbNewLine & Space(8) & "name."
				ShowMsgBox(st, "Revised", 0, 0, "", "", 1, "", 0, 0, "")
			End If
		End If
		Exit Sub

PROC_ERR:
		msglog(Err.Description & Space(10) & "mnurevisedreturn_Click", False, True)
	End Sub

	''' <summary>
	''' Returns True only when any pending edit has been closed and validated; callers should skip
	''' the toolbar action on False. Codes 1, 4 and 5 run formula validation only. Code 2 runs
	''' formula validation when an edit is in progress or the form is not in full mode. Code 3 and
	''' all other code 2 cases run inputvalidations and then formtogrid. msfg1.Redraw is restored on
	''' every exit.
	''' </summary>
	Function ProcessBeforeToolBarClick(ByRef FromToolbar As Byte) As Boolean
		On Error GoTo PROC_ERR
		Dim ReDrawBackup As Boolean

		ReDrawBackup = msfg1.Redraw
		msfg1.Redraw = False

		ProcessBeforeToolBarClick = False
		cmdclose_Click_Event(False)
		If fullmode Then
			checkforaddrow(msfg1, 0)
		End If
		If FromToolbar = 1 Or FromToolbar = 4 Or FromToolbar = 5 Then
			If valid_formula_proces = 0 Then
				msfg1.Redraw = ReDrawBackup
				Exit Function
			End If
		ElseIf (FromToolbar = 2 Or FromToolbar = 3) Then
			If (FromToolbar = 2) And ((fullmode And txtinput.Visible And changeflag) Or (Not fullmode)) Then
				If valid_formula_proces = 0 Then
					msfg1.Redraw = ReDrawBackup
					Exit Function
				End If
			Else
				If Not inputvalidations() Then
					msfg1.Redraw = ReDrawBackup
					Exit Function
				End If
				formtogrid(Me, msfg1, -1, -1)
			End If
		End If


		' For code 4, dontgolostfocus is set before makeinvisible hides the input box.
		If FromToolbar = 4 Then
			If txtinput.Visible Then

				dontgolostfocus = True
			End If
		End If


		makeinvisible()
		If fullmode Then
			If msfg1.Visible Then
				msfg1.Focus()
			End If
		End If

		ProcessBeforeToolBarClick = True

		msfg1.Redraw = ReDrawBackup
		Exit Function

PROC_ERR:
		msfg1.Redraw = ReDrawBackup
		msglog(Err.Description & Space(10) & "ProcessBeforeToolBarClick", False, True)

	End Function

End Class
