' Menu and checkbox handlers on the main form open the tax challans (wealth tax, self-assessment
' and regular assessment), the 10B and 10BB paper returns, the Form 3B and 3CD screens, the
' help-menu caption and the next-year advance tax step. The three challan functions follow the
' same path. They pass the compulsory() gate, set the title of frmchallan0021 and fill it through
' dataforchallan. Then they either show it modally and clear MSFGforms, or, when Online, run its
' activation procedure and close it. The income-head checkbox handlers share headalreadyselected:
' when it is set, selecthead is skipped and the flag is reset to False. Every handler sends its
' errors to msglog with the procedure name.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	Public WithEvents cmdProc As System.Windows.Forms.Button

	'ADDED ON 12082016 FOR NOT EXECUTING SELFORREGCHALLAN WHEN CALLED THROUGH myUpdate.idle EVENT
	Public Function mnuWealthtaxchallan_Click_event(Optional ByRef Online As Boolean = False) As Boolean
		On Error GoTo ErrHandler
		
		If compulsory() <> 1 Then Exit Function
		frmchallan0021.Text = "Wealth Tax Self Assessment Tax Challan"
		dataforchallan(MDIItax.MSFGforms, 1, Online)
		
		' Offline path: the challan is shown modally. The form is disposed if it is no longer
		' loaded, and then the MSFGforms grid that dataforchallan filled is cleared.
		If Online = False Then
			frmchallan0021.ShowDialog()
			If isFormloaded("frmchallan0021") = False Then Call Disposeforms(frmchallan0021)
			Call cleargrid(MDIItax.MSFGforms)
		Else
			' Online path: the activation procedure runs directly without showing the dialog, and
			' the form is then closed if it is still loaded.
			frmchallan0021.frmchallan0021_Activated_event_proc()
			If isFormloaded("frmchallan0021") = True Then
				' AvoidfrmActivated is 1 only while Select runs and goes back to 0 before Close.
				' Select is reached only when the form has no window handle yet.
				AvoidfrmActivated = 1
				If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select() 'ADDED ON 03012017
				AvoidfrmActivated = 0
				frmchallan0021.Close()
			End If
		End If
		
Cleanup: '----------------------------------
		mnuWealthtaxchallan_Click_event = True
		Exit Function
		
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuWealthtaxchallan_Click_event", False)
		Exit Function
	End Function

	''' <summary>
	''' The menu item is disabled while the return is prepared. It is re-enabled on every path after
	''' that point, including the error handler.
	''' </summary>
	Public Sub mnuform10bPaperReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10bPaperReturn.Click
		On Error GoTo ErrHandler
		If Not ThisFeatureApplicable("10B", False, "") Then Exit Sub
		If compulsory() = 1 Then
			mnuform10bPaperReturn.Enabled = False
			If BlockFeatures("10BPPRRETURN", "10B", True) Then
				mnuform10bPaperReturn.Enabled = True
				Exit Sub
			End If
			' From assessment year 2015 on, the warnings grid is prepared first. If showWarnings
			' returns True, the paper return is not generated.
			If ay_First_part >= 2015 Then
				Form_E_or_Paper = "DOC"
				lblErrWarningButton(0).Visible = False
				' Centres the right-hand warning label on its form: both widths are converted to
				' twips, the difference is halved, and the result is converted back. Example: form
				' 600 px and label 200 px at an even scale gives Left = 200 px.
				lblErrWarningButton(1).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblErrWarningButton(1).FindForm().Width) - VB6.PixelsToTwipsX(lblErrWarningButton(1).Width)) / 2)
				msfgWarning.Visible = True
				cmdProc.Text = "Generate Paper Return"
				If showWarnings(msfgWarning, False, "FORM10B", False) Then
					mnuform10bPaperReturn.Enabled = True
					Exit Sub
				End If
			End If
			OtherForms_showClick_event("FORM10B")
			mnuform10bPaperReturn.Enabled = True
		End If
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform10bPaperReturn_Click", False, True)
		mnuform10bPaperReturn.Enabled = True
	End Sub

	''' <summary>
	''' Same steps as the 10B handler, but without the assessment-year check and without disabling
	''' the menu item.
	''' </summary>
	Public Sub mnuform10bbPaperReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10bbPaperReturn.Click
		On Error GoTo ErrHandler
		If Not ThisFeatureApplicable("10BB", False, "") Then Exit Sub
		If compulsory() = 1 Then
			If BlockFeatures("10BBPPRRETURN", "10BB", True) Then Exit Sub
			Form_E_or_Paper = "DOC"
			lblErrWarningButton(0).Visible = False
			lblErrWarningButton(1).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblErrWarningButton(1).FindForm().Width) - VB6.PixelsToTwipsX(lblErrWarningButton(1).Width)) / 2)
			msfgWarning.Visible = True
			cmdProc.Text = "Generate Paper Return"
			If showWarnings(msfgWarning, False, "FORM10BB", False) Then Exit Sub
			OtherForms_showClick_event("FORM10BB")
		End If
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform10bbPaperReturn_Click", False, True)
	End Sub

	'Function to migrate the Form 3B pro-rata in XML
	Public Sub mnuform3Bxml_Click()
		On Error GoTo ErrHandler
		FrmXML.Visible = False
		frmforms_form_name = "Form3B"
		ref_table_name = ""
		form1_type_forms_show_click_event("XML", 1, 0, False, "", False, "", 0, 0)
		ref_table_name = ""
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform3Bxml_Click")
		
	End Sub
	
	'Function to view Form 3B pro-rata in Format 1
	Public Sub mnuform3Bshow_Click()
		On Error GoTo ErrHandler
		frmforms_form_name = "Form3B"
		form1_type_forms_show_click_event("DOC", 1, 0, False, "", False, "", 0, 0)
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform3Bshow_Click")
	End Sub
	
	'Function to enter details of Form 3B pro-rata
	Public Sub mnuform3Bdetails_Click()
		On Error GoTo ErrHandler
		frmforms_form_name = "Form3B"
		' Reuses the common details-entry routine; frmforms_form_name chooses the Form 3B layout.
		form1_type_forms_enterdetails_click_event(False, False)
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform3Bdetails_Click")
	End Sub

	Public Sub mnuform3CDdetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3CDdetails.Click
		On Error GoTo ErrHandler
		' When the ITRwithout3CD setting reads "YES" (case and surrounding spaces ignored),
		' message 1144 is shown and the 3CD details are not opened.
		If UCase(Trim(GetCurSetting(MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
			Call MsgWelrezo("1144", "", "", "")
			Exit Sub
		End If
		' The menu item is disabled during the toolbar handler and re-enabled when it returns or
		' fails.
		mnuform3CDdetails.Enabled = False
		Form3CDToolBarMenuClick()
		mnuform3CDdetails.Enabled = True
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform3CDdetails_Click", False, True)
		mnuform3CDdetails.Enabled = True
	End Sub

	Public Sub mnuform3CDshow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3CDshow.Click
		On Error GoTo ErrHandler
		mnuform3CDshow_Click_Event(False, "", 0, 0)
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuform3CDshow_Click", False, True)
	End Sub

	Public Sub mnuhelp_Click()
		On Error GoTo ErrHandler
		Dim MNU_index As Integer
		' menu_index returns -1 when no REGISTER entry exists, and then no caption is changed.
		MNU_index = menu_index(MDIItax.mnuHelpArray, "REGISTER")
		If MNU_index <> -1 Then
			If UnRegister = True Then
				MDIItax.mnuHelpArray.Item(MNU_index).Text = "Registration"
			Else
				MDIItax.mnuHelpArray.Item(MNU_index).Text = "Registration Information"
			End If
		End If
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuHelp_click")
	End Sub
	
	Public Sub mnuselfassesstaxchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuselfassesstaxchallan.Click
		On Error GoTo ErrHandler
		mnuselfassesstaxchallan_Click_event()
		Exit Sub
ErrHandler:
		msglog(Err.Description & "mnuselfassesstaxchallan_Click")
	End Sub

	''' <summary>
	''' Same flow as the other challans, plus a surcharge note on the challan form. Offline, it
	''' returns True once the dialog closes.
	''' </summary>
	Private Function mnuselfassesstaxchallan_Click_event(Optional ByRef Online As Boolean = False) As Boolean
		On Error GoTo ErrHandler
		
		If compulsory() <> 1 Then Exit Function
		frmchallan0021.Text = "Self Assessment Tax Challan"
		' The note is hidden and emptied first, so text from an earlier challan does not stay on
		' the form.
		frmchallan0021.lblnote.Visible = False
		frmchallan0021.lblnote.Text = ""
		If Online = False Then
			' The note appears only offline and only when the SURCHARGE_EXIST formula on msfg1
			' evaluates to "Y". Its text depends on the assessment year: 2022 and later, 2018 to
			' 2021, or earlier. For example, year 2020 gets the middle text.
			If UCase(Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("SURCHARGE_EXIST")))) = "Y" Then 'REVAMPED
				frmchallan0021.lblnote.Visible = True
				frmchallan0021.lblnote.ForeColor = System.Drawing.Color.Maroon
				frmchallan0021.lblnote.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
				'FOLLOWING CODE ADDED ON 11102022 FOR NOTE REPLACEMENT AS IS 22-23
				If ay_First_part >= 2018 Then
					If ay_First_part >= 2022 Then
						frmchallan0021.lblnote.Text = "SC portion in Advance tax/SA tax/TDS/AMT/MAT credit/Relief/Tax defferred is not known. Enter SC manually, if required."
					Else
						frmchallan0021.lblnote.Text = "Note: SC portion in Advance tax/SA tax/TDS/AMT/MAT credit/Relief is not known. Enter SC manually, if required."
					End If
				Else
					frmchallan0021.lblnote.Text = "Note: SC included in Advance tax/SA Tax/TDS is not known. Please enter the SC manually, if required."
				End If
				'UNTIL HERE ON 11102022
			End If
		End If
		dataforchallan(MDIItax.MSFGforms, 1, Online)
		
		If Online = False Then
			frmchallan0021.ShowDialog()
			If isFormloaded("frmchallan0021") = False Then Call Disposeforms(frmchallan0021)
			Call cleargrid(MDIItax.MSFGforms)
		Else
			frmchallan0021.frmchallan0021_Activated_event_proc()
			If isFormloaded("frmchallan0021") = True Then
				AvoidfrmActivated = 1
				If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select() 'ADDED FOR INDIAN FORMAT ON 03012017
				AvoidfrmActivated = 0
				frmchallan0021.Close() 'ADDED ON 12082016
			End If
		End If
		
Cleanup: '----------------------------------
		mnuselfassesstaxchallan_Click_event = True
		Exit Function
ErrHandler:
		msglog(Err.Description & "mnuselfassesstaxchallan_Click_event")
	End Function

	Public Sub mnuregassesstaxchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuregassesstaxchallan.Click
		On Error GoTo ErrHandler
		mnuregassesstaxchallan_Click_event()
		Exit Sub
ErrHandler:
		msglog(Err.Description & "mnuregassesstaxchallan_Click")
	End Sub

	''' <summary>
	''' Regular assessment challan: the same gate, fill, show-or-close steps as the wealth tax
	''' challan, with no note.
	''' </summary>
	Private Function mnuregassesstaxchallan_Click_event(Optional ByRef Online As Boolean = False) As Boolean
		On Error GoTo ErrHandler
		If compulsory() <> 1 Then Exit Function
		frmchallan0021.Text = "Regular Assessment Tax Challan"
		dataforchallan(MDIItax.MSFGforms, 1, Online)
		If Online = False Then
			frmchallan0021.ShowDialog()
			If isFormloaded("frmchallan0021") = False Then Call Disposeforms(frmchallan0021)
			Call cleargrid(MDIItax.MSFGforms)
		Else
			frmchallan0021.frmchallan0021_Activated_event_proc()
			If isFormloaded("frmchallan0021") = True Then
				AvoidfrmActivated = 1
				If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select() 'ADDED ON 03012017
				AvoidfrmActivated = 0
				frmchallan0021.Close()
			End If
		End If
		
Cleanup: '----------------------------------
		mnuregassesstaxchallan_Click_event = True
		Exit Function
ErrHandler:
		msglog(Err.Description & Space(10) & "mnuregassesstaxchallan_Click_event")
	End Function
	
	Public Sub mnuadvnextyear_Click()
		'********************************************************************************
		'*Name:          mnuAdvNextYear_Click                                           *
		'*Purpose:       This procedure calculates next year's advance tax based on     *
		'                current year's details                                         *
		'*Date created:  01 Jan 2001                                                    *
		'*Date modified: 23 March 2004                                                  *
		'********************************************************************************
		On Error GoTo ErrHandler
		Dim returnvalue As Boolean
		Dim MsgEntered As String
		
		' For status "T" from assessment year 2023 on, message 3058 is shown and nothing is
		' calculated.
		If (UCase(CurStatus_Char) = "T" And ay_First_part >= CDbl("2023")) Then
			returnvalue = True
		Else
			returnvalue = False
		End If

		If returnvalue Then
			Call MsgWelrezo("3058", "", "", "")
			Exit Sub
		End If
		MsgEntered = GetGlobalConstantValue("ADV_IT_CALC_ENABLED_TILL") 'REVAMPED 11102022
		' Only the first four characters of ADV_IT_CALC_ENABLED_TILL are compared, as a number.
		' Example: "2024" with year 2025 blocks the calculation. Message 476 or 1572 is chosen by
		' whether a release date is set.
		If ay_First_part > Val(Mid(MsgEntered, 1, 4)) Then
			If Trim(GetGlobalConstantValue("AdvTaxCalculatorReleaseDate")) = vbNullString Then
				' The message values are joined with "|". Mid from 6 gives "2025", adding 1 and
				' taking Mid from 3 gives "26", and the ADVNEXT menu caption follows with "&"
				' removed.
				Call MsgWelrezo("476", "Mid1 | Mid2 | Replace", Mid("2024-2025", 6) & "|" & Mid(CStr(Val(Mid("2024-2025", 6)) + 1), 3) & "|" & Replace(MDIItax.mnusubviews.Item(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Text, "&", ""), "")
			Else
				' Here Replace removes "&" from the caption and the release date together before
				' they are passed as the last two values.
				Call MsgWelrezo("1572", "Mid1 | Mid2 | Replace | Date", Mid("2024-2025", 6) & "|" & Mid(CStr(Val(Mid("2024-2025", 6)) + 1), 3) & "|" & Replace(MDIItax.mnusubviews.Item(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Text & "|" & GetGlobalConstantValue("AdvTaxCalculatorReleaseDate"), "&", ""), "")
			End If
			Exit Sub
		Else
			If compulsory() <> 1 Then Exit Sub
			' changemode runs when the ITSHEET value for cell (1,10) is not exactly "TRUE". The
			' value is then read again, ignoring case, and "TRUE" sets fbtflag to 2.
			If getArgColVal("ITSHEET", msfg1.get_TextMatrix(1, 10)) <> "TRUE" Then
				Call changemode()
			End If
			If UCase(getArgColVal("ITSHEET", msfg1.get_TextMatrix(1, 10))) = "TRUE" Then
				fbtflag = 2
			End If
		End If
		
Cleanup: '----------------------------------
		Exit Sub
ErrHandler:
		msglog(Err.Description & "mnuadvnextyear_Click")

	End Sub

	''' <summary>
	''' The checkbox state is saved before selecthead runs, so the follow-up check uses the state
	''' from before the click.
	''' </summary>
	Private Sub ChkBusiness_Click()
		On Error GoTo ErrHandler
		
		Dim bzchk As Boolean
		Dim FormerChkBusinessOption As Byte
		If headalreadyselected Then GoTo skipcode
		
		FormerChkBusinessOption = ChkArray(4).CheckState
		selecthead(msfg1, ChkArray(4), cmbArray(2))
		
		setflags_forfile_edit(False)
		' When PrevYearImporting is set, the edit flags are still updated but the follow-up
		' checkbox logic is skipped.
		If PrevYearImporting Then GoTo skipcode
		
		' From assessment year 2017 on, the status checks are bypassed. Earlier years need
		' individual, HUF or partnership firm status and a non-non-resident residential status.
		If ay_First_part >= 2017 Then bzchk = True
		
		If bzchk Then GoTo CheckNonResidentDone
		If UCase(Trim(lblchangestatus.Text)) = "INDIVIDUAL" Or UCase(Trim(lblchangestatus.Text)) = "HUF" _
		   Or UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" Then
			' The residential status is the text after the first "-". Example: "2 - Non Resident"
			' gives InStr 3, then Mid from 4 and Trim give "NON RESIDENT". With no "-", InStr is 0
			' and the whole text is used.
			If UCase(Trim(Mid(cmbResStatus.Text, InStr(1, cmbResStatus.Text, "-") + 1))) <> "NON RESIDENT" Then bzchk = True
		End If
CheckNonResidentDone:
		If bzchk = False Then GoTo CheckDone
		' This applies only if the box was checked before the click. Unless cell (2,24) is "NO",
		' ChkArray(3) is checked when it is enabled and unchecked.
		If FormerChkBusinessOption = 1 Then
			If UCase(Trim(msfg1.get_TextMatrix(2, 24))) = "NO" Then GoTo CheckDone 'REVAMPED ON 27072023                         that mean has not been switched on
			If ChkArray(3).Enabled = True And ChkArray(3).CheckState = System.Windows.Forms.CheckState.Unchecked Then
				ChkArray(3).CheckState = System.Windows.Forms.CheckState.Checked
			End If
		End If
		
CheckDone:
' Both labels fall through to the reset, so headalreadyselected is False when this handler ends,
' unless an error goes to ErrHandler first.
skipcode: '[TBMERGED 17082018][HEADALREADY SELECTED IS SET TO FALSE]
		headalreadyselected = False
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "ChkBusiness_Click")
		
	End Sub
	
	Private Sub ChkLetout_Click()
		On Error GoTo ErrHandler
		
		If headalreadyselected Then GoTo skipcode
		' Let-out property head: it is selected with its combo and the edit flags are updated
		' unless headalreadyselected was set.
		selecthead(msfg1, ChkArray(2), cmbArray(1))
		
		setflags_forfile_edit(False)
skipcode: '[TBMERGED 17082018][HEADALREADY SELECTED IS SET TO FALSE]
		headalreadyselected = False
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "ChkLetout_Click")
		
	End Sub
	
	Private Sub chkLongterm_Click()
		On Error GoTo ErrHandler
		
		If headalreadyselected Then GoTo skipcode
		' Long-term head: same pattern as the let-out handler, using ChkArray(6) and cmbArray(4).
		selecthead(msfg1, ChkArray(6), cmbArray(4))
		
		setflags_forfile_edit(False)
skipcode: '[TBMERGED 17082018][HEADALREADY SELECTED IS SET TO FALSE]
		headalreadyselected = False
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & "chkLongterm_Click_EH")
	End Sub
	
	Private Sub chkOthersource_Click()
		On Error GoTo ErrHandler
		
		If headalreadyselected Then GoTo skipcode
		' The other-sources head has no combo, so Nothing is passed, and no edit flags are set
		' here.
		selecthead(msfg1, ChkArray(8), Nothing)
skipcode: '[TBMERGED 17082018][HEADALREADY SELECTED IS SET TO FALSE]
		headalreadyselected = False
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & "chkOthersource_Click")
		
	End Sub
	
	Private Sub ChkProfession_Click()
		On Error GoTo ErrHandler
		Dim bzchk As Boolean
		If headalreadyselected Then GoTo skipcode
		selecthead(msfg1, ChkArray(5), cmbArray(3))
		' Companies skip the business follow-up but still reach setflags_forfile_edit.
		If UCase(Trim(lblchangestatus.Text)) = "DOMESTIC COMPANY" Or UCase(Trim(lblchangestatus.Text)) = "FOREIGN COMPANY" Then GoTo CheckNonResidentDone
		
		If PrevYearImporting Then GoTo CheckNonResidentDone
		If ay_First_part >= 2017 Then
			bzchk = True
		Else
			If UCase(Trim(lblchangestatus.Text)) = "INDIVIDUAL" Or UCase(Trim(lblchangestatus.Text)) = "HUF" _
			   Or UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" Then
				If UCase(Trim(Mid(cmbResStatus.Text, InStr(1, cmbResStatus.Text, "-") + 1))) <> "NON RESIDENT" Then bzchk = True
			End If
		End If
		If bzchk = False Then GoTo CheckNonResidentDone
		
		' Unlike the business handler, this reads the profession box's state after selecthead, not
		' before.
		If ChkArray(5).CheckState <> System.Windows.Forms.CheckState.Checked Then GoTo CheckNonResidentDone
		If UCase(Trim(msfg1.get_TextMatrix(2, 24))) = "NO" Then GoTo CheckNonResidentDone 'REVAMPED ON 27072023                         that mean has not been switched on
		If ChkArray(3).Enabled = True And ChkArray(3).CheckState = System.Windows.Forms.CheckState.Unchecked Then
			ChkArray(3).CheckState = System.Windows.Forms.CheckState.Checked
		End If
CheckNonResidentDone:
		setflags_forfile_edit(False)
skipcode: '[TBMERGED 17082018][HEADALREADY SELECTED IS SET TO FALSE]
		headalreadyselected = False
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & "ChkProfession_Click")
		
	End Sub
	
	Private Sub chkSalary_Click()
		On Error GoTo ErrHandler

		If headalreadyselected = False Then
			' When selecthead returns False, the handler exits before the edit flags are set;
			' headalreadyselected is already False on that path.
			If selecthead(msfg1, ChkArray(0), cmbArray(0)) = False Then Exit Sub
			setflags_forfile_edit(False)
		End If
		headalreadyselected = False
exit_sub:
		
		Exit Sub
ErrHandler:
		msglog(Err.Description & "chkSalary_Click")
		
	End Sub
	
End Class
