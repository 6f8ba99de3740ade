' Event handlers and helpers for a form built around the grid msfg1. They re-run validation
' through the main window, launch help and reference pages, and copy belated-loss amounts from the
' main window's BelatedLossCorrGrid into fixed code rows of msfg1. They also reset shared flags
' when the form activates or closes. Every routine uses On Error GoTo to send failures to msglog,
' tagged with its own routine name, instead of raising them. Module-level flags such as
' frmSal1_loadcompleted, IsFrmSalLoad, changes_saved and dataentered link these handlers to code
' elsewhere.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Class frmSal1
	Inherits System.Windows.Forms.Form
	
	Public WithEvents mnuOpenpath As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ShapeContainer5 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents lblgtooltip As System.Windows.Forms.Label
	
	''' <summary>
	''' Dictionary of string pairs; within this form it is only released, being set to Nothing in
	''' the FormClosed handler.
	''' </summary>
	Public CHKListbox As Dictionary(Of String, String)
	
	Private Sub CmderrValid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmderrValid.Click
		
		On Error GoTo ErrHandler
		
		
		' The error frame is hidden first; if backtomainwindow(0) returns False it is shown again
		' on top, and nothing is cleared or regenerated.
		Fraerr.Visible = False
		
		If Not backtomainwindow(0) Then
			Fraerr.Visible = True
			Fraerr.BringToFront()
			Exit Sub
		End If
		
		' frmmain.msfgxml is cleared before ReGenerateEReturn runs.
		XML_clear_grid((frmmain.msfgxml))
		
		'XML_VIEW COLUMN VALUE
		
		xml_err_view = 15 * CInt(xml_err_view \ 15) + 3
		
		' xml_err_view is snapped down to a multiple of 15 and offset by 3, both before and after
		' this call. For example 37 gives 15*2+3 = 33, and 33 maps to 33 again, so the second pass
		' changes the value only if the call moved it.
		ReGenerateEReturn()
		
		'XML_VIEW COLUMN VALUE
		
		xml_err_view = 15 * CInt(xml_err_view \ 15) + 3
		
		
		Exit Sub
' Any runtime error above is logged with the routine name rather than propagated.
ErrHandler: 
		msglog((Err.Description & Space(10) & "CmderrValid_Click"), False, True) ' ERROR MESSAGE
		
	End Sub
	
	
	Private Sub cmdTooltip_Click()
		On Error GoTo ErrHandler
		Dim Texttosearch As String
		Dim formname As String
		Dim headingpart As String
		Dim leftstr As String
		' With InstalledSetupOption 2 the ST_HELP feature must pass ChkFeatureAvailable, otherwise
		' no help is launched.
		If InstalledSetupOption = 2 Then
			If Not ChkFeatureAvailable(Me, "ST_HELP", True, False) Then
				Exit Sub
			End If
		End If
		
		' ImgHelp.Tag is either a bare form name or a form name followed by a heading part that
		' starts at the first '|'. Tag 'Salary|Sec1' gives headingpart '|Sec1' and formname
		' 'Salary', so the argument becomes 'BKM' plus the cleaned 'Salary' plus '|Sec1'.
		If InStr(1, ImgHelp.Tag, "|") > 0 Then
			headingpart = Mid(ImgHelp.Tag, InStr(1, ImgHelp.Tag, "|"))
			formname = Mid(ImgHelp.Tag, 1, InStr(1, ImgHelp.Tag, headingpart, CompareMethod.Text) - 1)
			Texttosearch = "BKM" & SpecialCharsreplaceForSWHelp(formname, "")
			leftstr = curdir1 & "\ST Help\WinHelp.exe"
			CheckAndShell(leftstr, Texttosearch & headingpart, False, AppWinStyle.NormalFocus, -1, "")
		Else
			Texttosearch = "BKM" & SpecialCharsreplaceForSWHelp((ImgHelp.Tag), "")
			leftstr = curdir1 & "\ST Help\WinHelp.exe"
			CheckAndShell(leftstr, Texttosearch & "|SWR.htm|SWMain.htm", False, AppWinStyle.NormalFocus, -1, "")
		End If
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "cmdTooltip_Click", False, True) ' ERROR MESSAGE
	End Sub
	
	''' <summary>
	''' Copies up to four values from the current row of BelatedLossCorrGrid into column 2 of msfg1,
	''' then writes a status into column 10 of that source row. Source columns 2, 4, 3 and 5 feed
	''' the 3.xx rows paired with codes 1.04.01, 1.04.02, 1.05.03 and 1.05.04, in that order.
	''' </summary>
	Private Sub BelatedLossCorrProcess()
		Dim isSameValue As Integer
		On Error GoTo ErrorHandler
		Dim rowBelatedLoss As Integer
		Dim rowIncomeByLossBroughtForward As Integer
		
		' msfg1 is hidden here, and this routine does not show it again.
		msfg1.Visible = False
		
		' Late-bound through Object, so TextMatrix and row are resolved at run time; if frmmain
		' has no such control, the error handler takes over.
		Dim myContribution As Object = frmmain.Controls("BelatedLossCorrGrid")
		rowBelatedLoss = searchforindex(msfg1, "1.04.01.00.00.00", 0, 1, False, 0, "")
		rowIncomeByLossBroughtForward = searchforindex(msfg1, "3.04.01.00.00.00", 0, 1, False, 0, "")
		' searchforindex returning 0 counts as not found, so a block runs only when both its 1.xx
		' and 3.xx rows exist.
		If rowBelatedLoss <> 0 And rowIncomeByLossBroughtForward <> 0 Then
			If Trim(myContribution.get_TextMatrix(myContribution.row, 2)) <> "" Then
				' isSameValue counts non-blank source values that were not copied because the 1.xx
				' row's column 2 already had text; each successful copy cancels its own increment.
				' With three non-blank sources and one blocked target, it ends at 1.
				isSameValue = isSameValue + 1
				If Trim(msfg1.get_TextMatrix(rowBelatedLoss, 2)) = "" Then
					' The value is written to the 3.xx row, marked as final input and made the
					' current row before processformula recalculates it.
					msfg1.set_TextMatrix(rowIncomeByLossBroughtForward, 2, myContribution.get_TextMatrix(myContribution.row, 2))
					ImportedCellMakeInputFinal(msfg1, 2, rowIncomeByLossBroughtForward, False, "")
					msfg1.Row = rowIncomeByLossBroughtForward
					processformula(msfg1, rowIncomeByLossBroughtForward, False, False, False, False, False, False, "", 0)
					setflags_forfile_edit(False)
					isSameValue = isSameValue - 1
				End If
			End If
		End If
		
		rowBelatedLoss = searchforindex(msfg1, "1.04.02.00.00.00", 0, 1, False, 0, "")
		rowIncomeByLossBroughtForward = searchforindex(msfg1, "3.04.02.00.00.00", 0, 1, False, 0, "")
		If rowBelatedLoss <> 0 And rowIncomeByLossBroughtForward <> 0 Then
			If Trim(myContribution.get_TextMatrix(myContribution.row, 4)) <> "" Then
				isSameValue = isSameValue + 1
				If Trim(msfg1.get_TextMatrix(rowBelatedLoss, 2)) = "" Then
					msfg1.set_TextMatrix(rowIncomeByLossBroughtForward, 2, myContribution.get_TextMatrix(myContribution.row, 4))
					ImportedCellMakeInputFinal(msfg1, 2, rowIncomeByLossBroughtForward, False, "")
					msfg1.Row = rowIncomeByLossBroughtForward
					processformula(msfg1, rowIncomeByLossBroughtForward, False, False, False, False, False, False, "", 0)
					setflags_forfile_edit(False)
					isSameValue = isSameValue - 1
				End If
			End If
		End If
		
		rowBelatedLoss = searchforindex(msfg1, "1.05.03.00.00.00", 0, 1, False, 0, "")
		rowIncomeByLossBroughtForward = searchforindex(msfg1, "3.05.03.00.00.00", 0, 1, False, 0, "")
		If rowBelatedLoss <> 0 And rowIncomeByLossBroughtForward <> 0 Then
			If Trim(myContribution.get_TextMatrix(myContribution.row, 3)) <> "" Then
				isSameValue = isSameValue + 1
				If Trim(msfg1.get_TextMatrix(rowBelatedLoss, 2)) = "" Then
					msfg1.set_TextMatrix(rowIncomeByLossBroughtForward, 2, myContribution.get_TextMatrix(myContribution.row, 3))
					ImportedCellMakeInputFinal(msfg1, 2, rowIncomeByLossBroughtForward, False, "")
					msfg1.Row = rowIncomeByLossBroughtForward
					processformula(msfg1, rowIncomeByLossBroughtForward, False, False, False, False, False, False, "", 0)
					setflags_forfile_edit(False)
					isSameValue = isSameValue - 1
				End If
			End If
		End If
		
		rowBelatedLoss = searchforindex(msfg1, "1.05.04.00.00.00", 0, 1, False, 0, "")
		rowIncomeByLossBroughtForward = searchforindex(msfg1, "3.05.04.00.00.00", 0, 1, False, 0, "")
		If rowBelatedLoss <> 0 And rowIncomeByLossBroughtForward <> 0 Then
			If Trim(myContribution.get_TextMatrix(myContribution.row, 5)) <> "" Then
				isSameValue = isSameValue + 1
				If Trim(msfg1.get_TextMatrix(rowBelatedLoss, 2)) = "" Then
					msfg1.set_TextMatrix(rowIncomeByLossBroughtForward, 2, myContribution.get_TextMatrix(myContribution.row, 5))
					ImportedCellMakeInputFinal(msfg1, 2, rowIncomeByLossBroughtForward, False, "")
					msfg1.Row = rowIncomeByLossBroughtForward
					processformula(msfg1, rowIncomeByLossBroughtForward, False, False, False, False, False, False, "", 0)
					setflags_forfile_edit(False)
					isSameValue = isSameValue - 1
				End If
			End If
		End If
		
		' Zero means every non-blank source value was copied, including the case where no block
		' ran at all.
		myContribution.set_TextMatrix(myContribution.row, 10, IIf(isSameValue = 0, "Corrected Successfully", "Corrected Partially"))
		myContribution = Nothing
		' dataentered is raised only while changes_saved is False.
		If Not changes_saved Then
			dataentered = True
		End If
		Exit Sub
ErrorHandler: 
		msglog(Err.Description & Space(10) & "BelatedLossCorrProcess", False, True)
	End Sub
	
	Private Sub frmSal1_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
		On Error GoTo ErrHandler
		' Skipped while AvoidfrmActivated is 1 or before frmSal1_loadcompleted is set. Clearing
		' the flag makes form_activate_event run once per load, not on every later activation.
		If AvoidfrmActivated = 1 Then Exit Sub
		If frmSal1_loadcompleted = 0 Then Exit Sub
		
		frmSal1_loadcompleted = 0
		
		Call Me.Refresh()
		' Appends the '>di' marker to the shared proc_stack string.
		proc_stack = proc_stack & ">di"
		
		Call form_activate_event("")
		
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10) & "Frmsa1l_Activate"), False, True) ' ERROR MESSAGE
	End Sub
	
	''' <summary>
	''' Set to 1 on the first FormClosed so the cleanup below runs only once per form instance.
	''' </summary>
	Dim issal1frmclosed_forcefully As Byte
	
	Private Sub frmSal1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		On Error GoTo ErrHandler
		
		If issal1frmclosed_forcefully = 1 Then Exit Sub
		
		issal1frmclosed_forcefully = 1
		' Clears the shared load flag and removes this form from the loaded-forms list before its
		' undo/redo entries are cleared.
		IsFrmSalLoad = 0
		
		Unset_loadedformslist(Me.Name)
		
		'this function is used to remove all the entries from the undo redo array for the active and previous forms
		ClearUndoGrid(Me, False, frmmain)
		
		' Only when no auto-create processing is running and the SHORTC view item is checked, a
		' hidden frapanel is shown and frmmain.msfg1 shrinks by the panel's height. Heights go
		' through twips so both are subtracted in the same unit.
		If SW_AutoCreate_Processing = 0 Then
			' RESETTING THE SHORT-CUTS TOOL BAR WINDOW
			If MDIItax.mnusubviews(menu_index((MDIItax.mnusubviews), "SHORTC")).Checked = True Then
				If frmmain.frapanel.Visible = False Then
					frmmain.frapanel.Visible = True
					frmmain.msfg1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.msfg1.Height) - VB6.PixelsToTwipsY(frmmain.frapanel.Height))
				End If
			End If
		End If
		
		CHKListbox = Nothing
		
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10) & "Form_Unload"), False, True) ' ERROR MESSAGE
		
	End Sub
	
	Public Sub mnuIT_Act_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuIT_Act.Click
		
		On Error GoTo ErrHandler
		' Opens the page with the shell's 'Open' verb and show command 1; GetHTTPpart supplies the
		' scheme prefix.
		ShellExecute(Me.Handle.ToInt32, "Open", GetHTTPpart("") & "www.incometaxindia.gov.in/pages/acts/income-tax-act.aspx", "", "", 1)
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10) & "mnuIT_Act_Click"), False, True) ' ERROR MESSAGE
	End Sub
	
	Public Sub mnuIT_Rules_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuIT_Rules.Click
		
		On Error GoTo ErrHandler
		ShellExecute(Me.Handle.ToInt32, "Open", GetHTTPpart("") & "www.incometaxindia.gov.in/pages/rules/income-tax-rules-1962.aspx", "", "", 1)
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10) & "mnuIT_Rules_Click"), False, True) ' ERROR MESSAGE
	End Sub
	
	Public Sub mnuOpenpath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenpath.Click
		
		On Error GoTo ErrHandler
		
		' Only records this item's name in mnuOther.Tag; no other action is taken here.
		mnuOther.Tag = mnuOpenpath.Name
		
		Exit Sub
		
ErrHandler: 
		msglog((Err.Description & Space(10) & "mnuOpenpath"), False, True) ' ERROR MESSAGE
		
	End Sub
	
	Public Sub mnuSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSection.Click
		On Error GoTo ErrHandler
		Dim AssessmentSectionID As String
		Dim ITActSection As String
		' The section ID comes from header row 0, column 27. It is mapped through
		' Get_IT_ACT_Section before BlockOnlineFeatures decides whether the online lookup may run.
		AssessmentSectionID = msfg1.get_TextMatrix(0, 27)
		ITActSection = Get_IT_ACT_Section(AssessmentSectionID)
		
		If BlockOnlineFeatures("SECTION_NUM_ACT", "") Then Exit Sub
		LoginToIT_Chrom("SECTION_NUM_ACT", ChromeCmdlineformat(Trim(ITActSection), "SECTION_ID", ""), True, False, "", False, "", False)
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuSection_Click", False, True) ' ERROR MESSAGE
	End Sub
	
	Private Sub msfg1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.ClickEvent
		
		' Handler body is empty; only the error trap is set.
		On Error GoTo ErrHandler
		
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10) & "MSFG1_Click"), False, True) ' ERROR MESSAGE
	End Sub
	
	Private Sub msfg1_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfg1.KeyUpEvent
		
		On Error GoTo ErrHandler
		
		' Every key, including code 0, is passed to FormKeyUpEvent before the check below.
		FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
		
		If eventArgs.keyCode = 0 Then Exit Sub
		
		
		Exit Sub
		
ErrHandler: 
		msglog((Err.Description & Space(10) & "MSFG1_KeyUp"), False, True) ' ERROR MESSAGE
	End Sub
End Class
