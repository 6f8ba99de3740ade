' Runs a per-period GST form retrieval cycle whose state lives in one special-string entry of grid
' cell (7,31), keyed by the form name plus "GETALL" and holding entries like
' "#July$REQUESTED,timestamp|". gst_mass_download_and_import reads that entry and, when it is
' empty, seeds it with a NOTREQUESTED entry for every period of the year. It then groups the
' periods by status and acts on one group: importing downloaded files, launching the browser
' download, or sending the request. The calledfrom value ("MENU", "DATAENTRYOPEN", "TIMER")
' decides which prompts appear and whether a declined prompt arms frmmain.timerLinkWindow. The
' result is True only after an import runs or a download is launched; every other exit, including
' errors, returns False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3
	
	
	''' <summary>
	''' FormName is ByRef, so the GSTR2 to GSTR2A rename below is also seen by the caller. Any exit
	''' before the result is assigned returns False.
	''' </summary>
	Public Function gst_mass_download_and_import(ByRef FormName As String, ByRef calledfrom As String) As Boolean
		
		On Error GoTo ErrHandler
		
		Dim LTP_1c As String
		Dim str_all, final_all_forms_str, gst_form_given_value, retstr, all_request_str, requested_str As String
		Dim retvalue, i, k As Integer
		Dim import_downloaded_json_files As Boolean
		Dim not_usually_requested_value As String
		Dim start_pos, lenn As Integer
		Dim k_values_arr(), value_1a As String
		Dim k_len As Integer
		Dim is_quaterly As Boolean
		Dim month_array() As String
		Dim imm_data_entry As Boolean
		Dim period_list_str As String
		Dim after_upload As Boolean
		
		final_all_forms_str = ""
		retstr = ""
		str_all = ""
		import_downloaded_json_files = False
		If UCase(Trim(FormName)) = "GSTR2" Then
			FormName = "GSTR2A"
		End If
		
		value_1a = ""
		' Only menu calls for GSTR1 and GSTR4 get the 2082 confirmation. Answering No leaves
		' before the stored state is read.
		If calledfrom = "MENU" Then
			If FormName = "GSTR1" Then
				value_1a = "GSTR-1"
			ElseIf FormName = "GSTR4" Then 
				value_1a = "GSTR-4"
			End If
			If value_1a <> "" Then
				retvalue = MsgWelrezo("2082", "GstTable", value_1a, "")
				If retvalue = vbNo Then
					Exit Function
				End If
			End If
		End If
		' The searches below for "$REQUESTED" match only entries whose status is exactly
		' REQUESTED. In "$NOTREQUESTED" the "$" comes before NOT, so it does not match.
		all_request_str = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
		
		' A call made on opening data entry does nothing unless some period is still REQUESTED.
		' For GSTR2A and GSTR4A it also stops while any period is NOTREQUESTED, or while
		' timerLinkWindow is already enabled.
		If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Then
			If InStr(1, all_request_str, "$REQUESTED", CompareMethod.Text) = 0 Then
				
				Exit Function
			Else
				If FormName = "GSTR2A" Or FormName = "GSTR4A" Then  ''  to check gstr2a downlloading proccesss should stopped or not ...
					If InStr(1, all_request_str, "$NOTREQUESTED", CompareMethod.Text) > 0 Then
						Exit Function
					End If
					If InStr(1, all_request_str, "$REQUESTED", CompareMethod.Text) > 0 Then
						If frmmain.timerLinkWindow.Enabled = True Then
							Exit Function
						End If
					End If
				End If
			End If
		End If
		
		' From the menu, a non-empty entry that has none of the four status markers is not in the
		' expected form. Answering Yes to 2029 clears it, so the empty-entry branch below reseeds
		' it; answering No returns False.
		If FormName = "GSTR2A" Or FormName = "GSTR4A" Or FormName = "GSTR1" Then     'if GST_ALL not requested then again asking .. to restric it ....
			If calledfrom = "MENU" Then
				If Trim(all_request_str) <> "" Then
					If InStr(1, all_request_str, "$NOTREQUESTED", CompareMethod.Text) = 0 And InStr(1, all_request_str, "$REQUESTED", CompareMethod.Text) = 0 And InStr(1, all_request_str, "$IMPORTED", CompareMethod.Text) = 0 And InStr(1, all_request_str, "$DOWNLOADED", CompareMethod.Text) = 0 Then
						retvalue = MsgWelrezo("2029", "", "", "")
						If retvalue = vbYes Then
							frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", "", 0)
							all_request_str = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
						Else
							Exit Function
						End If
					End If
				End If
			End If
		End If
		' The quarterly flag only changes which period names are seeded when the entry is empty.
		If UCase(Trim(result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
			is_quaterly = True
		End If
		
		' An empty entry is seeded only by a menu or other call; data-entry and timer calls leave
		' with False.
		If Trim(all_request_str) = "" Then
			If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Then
				Exit Function
			ElseIf UCase(Trim(calledfrom)) = "TIMER" Then 
				Exit Function
			Else
				If is_quaterly Then
					' When ay_First_part is 2017 the list starts at July or Jul-Sep; in other
					' years it starts at April or Apr-Jun.
					If filemodule.ay_First_part = 2017 Then
						period_list_str = "Jul-Sep,Oct-Dec,Jan-Mar"
					Else
						period_list_str = "Apr-Jun,Jul-Sep,Oct-Dec,Jan-Mar"
					End If
				Else
					If filemodule.ay_First_part = 2017 Then
						period_list_str = "July,August,September,October,November,December,January,February,March"
					Else
						period_list_str = "April,May,June,July,August,September,October,November,December,January,February,March"
					End If
				End If
				
				month_array = Split(period_list_str, ",")
				If period_list_str = "" Then
					lenn = -1
				Else
					lenn = UBound(month_array)
				End If
				' Each period gets its own "#period$NOTREQUESTED,timestamp" entry.
				' final_all_forms_str gets one NOTREQUESTED bucket holding the whole comma list,
				' e.g. "April,May,...,March" for a monthly non-2017 year. Because that bucket is
				' set here, the same call goes on to send the request for every period.
				For i = LBound(month_array) To lenn
					If Trim(month_array(i)) <> "" Then
						str_all = GetOrSetArgValue(str_all, "#" & month_array(i) & "$", "|", "", True, "NOTREQUESTED," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
					End If
				Next 
				final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", True, period_list_str)
				frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", str_all, 0)
				GSTSave()
			End If
		Else
			' final_all_forms_str becomes a grouping keyed by status, "#STATUS$period,period|",
			' built by appending each period to the bucket for its status.
			month_array = Split(all_request_str, "|")
			If all_request_str = "" Then
				lenn = -1
			Else
				lenn = UBound(month_array)
			End If
			For i = LBound(month_array) To lenn
				import_downloaded_json_files = False
				If Trim(month_array(i)) <> "" Then
					' The period name is the text between the first "#" and the first "$", so each
					' entry needs a "$" after its "#". For example, "#July$REQUESTED,t" gives
					' "July".
					start_pos = InStr(1, month_array(i), "#") + 1
					k = InStr(1, month_array(i), "$")
					requested_str = Mid(month_array(i), start_pos, k - start_pos)
					
					gst_form_given_value = Trim(GetOrSetArgValue(month_array(i) & "|", "#" & requested_str & "$", "|", "", False, ""))
					' Field 0 of the value is the status and field 1 the timestamp. For
					' DOWNLOADED, field 2 is what is_file_exists_proc checks.
					k_values_arr = Split(gst_form_given_value, ",")
					If gst_form_given_value = "" Then
						k_len = -1
					Else
						k_len = UBound(k_values_arr)
					End If
					' Entries with any other status join no bucket and so trigger no action.
					If UCase(Trim(k_values_arr(0))) = "NOTREQUESTED" Or UCase(Trim(k_values_arr(0))) = "REQUESTED" Or UCase(Trim(k_values_arr(0))) = "DOWNLOADED" Or UCase(Trim(k_values_arr(0))) = "IMPORTED" Or UCase(Trim(k_values_arr(0))) = "NOTAVAILABLE" Or UCase(Trim(k_values_arr(0))) = "NILDATA" Or UCase(Trim(k_values_arr(0))) = "OPTED_QUARTERLY" Then
						If Trim(requested_str) <> "" Then
							If UCase(Trim(k_values_arr(0))) = "DOWNLOADED" Then
								' A DOWNLOADED period whose file is missing is sent back to the
								' start. It joins the NOTREQUESTED bucket, and its stored entry is
								' rewritten to NOTREQUESTED with the current time and saved. The
								' flag then keeps it out of the DOWNLOADED bucket.
								If Not is_file_exists_proc(Trim(k_values_arr(2))) Then                               'if file not exists then again asking .. to restric it ....
									not_usually_requested_value = GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", False, "")
									If not_usually_requested_value = "" Then
										final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", True, requested_str)
									Else
										final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", True, not_usually_requested_value & "," & requested_str)
									End If
									LTP_1c = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
									LTP_1c = GetOrSetArgValue(LTP_1c, "#" & requested_str & "$", "|", "", True, "NOTREQUESTED," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
									frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", LTP_1c, 0)
									GSTSave()
									import_downloaded_json_files = True
								End If
							End If
							If Not import_downloaded_json_files Then
								not_usually_requested_value = GetOrSetArgValue(final_all_forms_str, "#" & UCase(Trim(k_values_arr(0))) & "$", "|", "", False, "")
								If not_usually_requested_value = "" Then
									final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#" & UCase(Trim(k_values_arr(0))) & "$", "|", "", True, requested_str)
								Else
									final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#" & UCase(Trim(k_values_arr(0))) & "$", "|", "", True, not_usually_requested_value & "," & requested_str)
								End If
								' A REQUESTED period stamped more than 20 minutes ago (e.g. 25
								' minutes) sets imm_data_entry. That flag is what lets a
								' data-entry call reach the download prompt instead of returning
								' False.
								If UCase(Trim(k_values_arr(0))) = "REQUESTED" And UCase(Trim(calledfrom)) = "DATAENTRYOPEN" And imm_data_entry = False Then
									If DateDiff(DateInterval.Minute, CDate(VB.Format(CDate(k_values_arr(1)), "dd-MMM-yyyy HH:mm:ss")), CDate(VB.Format(Now, "dd-MMM-yyyy HH:mm:ss"))) > 20 Then
										imm_data_entry = True
									End If
								End If
							End If
						End If
					End If
				End If
			Next 
		End If
		
		' For GSTR2A and GSTR4A only the earliest pending stage is kept. DOWNLOADED is dropped
		' while any period is REQUESTED or NOTREQUESTED, and REQUESTED is dropped while any period
		' is NOTREQUESTED. For example, IMPORTED=July, REQUESTED=August and NOTREQUESTED=September
		' leaves only the September request to send.
		If UCase(Trim(FormName)) = "GSTR2A" Or UCase(Trim(FormName)) = "GSTR4A" Then
			If InStr(1, final_all_forms_str, "#DOWNLOADED$", CompareMethod.Text) > 0 Then
				If InStr(1, final_all_forms_str, "#REQUESTED$", CompareMethod.Text) > 0 Or InStr(1, final_all_forms_str, "#NOTREQUESTED$", CompareMethod.Text) > 0 Then
					final_all_forms_str = Replace(final_all_forms_str, "#DOWNLOADED$" & GetOrSetArgValue(final_all_forms_str, "#DOWNLOADED$", "|", "", False, "") & "|", "", 1, -1, CompareMethod.Text)
				End If
			End If
			If InStr(1, final_all_forms_str, "#REQUESTED$", CompareMethod.Text) > 0 Then
				If InStr(1, final_all_forms_str, "#NOTREQUESTED$", CompareMethod.Text) > 0 Then
					final_all_forms_str = Replace(final_all_forms_str, "#REQUESTED$" & GetOrSetArgValue(final_all_forms_str, "#REQUESTED$", "|", "", False, "") & "|", "", 1, -1, CompareMethod.Text)
				End If
			End If
		End If
		
		
		'''' MAR 20 15 ALL_NIL_DATA
		If Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) <> "" And Trim(GetOrSetArgValue(final_all_forms_str, "#NOTAVAILABLE$", "|", "", False, "")) <> "" Then
			' When some period is IMPORTED, the NOTAVAILABLE, NILDATA and OPTED_QUARTERLY periods
			' are folded into the IMPORTED list and their buckets emptied, so a re-request covers
			' them too. For example, IMPORTED=April and NILDATA=May become IMPORTED=April,May. If
			' nothing is IMPORTED, these buckets drive no action.
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", True, Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) & "," & Trim(GetOrSetArgValue(final_all_forms_str, "#NOTAVAILABLE$", "|", "", False, "")))
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#NOTAVAILABLE$", "|", "", True, "")
		End If
		
		'''' MAR 23 15 ALL_NIL_DATA
		If Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) <> "" And Trim(GetOrSetArgValue(final_all_forms_str, "#NILDATA$", "|", "", False, "")) <> "" Then
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", True, Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) & "," & Trim(GetOrSetArgValue(final_all_forms_str, "#NILDATA$", "|", "", False, "")))
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#NILDATA$", "|", "", True, "")
		End If
		
		If Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) <> "" And Trim(GetOrSetArgValue(final_all_forms_str, "#OPTED_QUARTERLY$", "|", "", False, "")) <> "" Then
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", True, Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) & "," & Trim(GetOrSetArgValue(final_all_forms_str, "#OPTED_QUARTERLY$", "|", "", False, "")))
			final_all_forms_str = GetOrSetArgValue(final_all_forms_str, "#OPTED_QUARTERLY$", "|", "", True, "")
		End If
		
		'''' MAR 23 15 ALL_NIL_DATA closed
		
		retstr = retstr & "$GSTFORMNAME%" & UCase(Trim(FormName)) & "$GSTFORMNAME%"
		
		' The buckets are checked in a fixed order: DOWNLOADED, REQUESTED, NOTREQUESTED, then
		' IMPORTED. Only the first non-empty bucket is acted on, because each branch ends the
		' call.
		If Trim(GetOrSetArgValue(final_all_forms_str, "#DOWNLOADED$", "|", "", False, "")) <> "" Then
			If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Or UCase(Trim(calledfrom)) = "TIMER" Then
				
				' Data-entry and timer calls ask with 1900 before importing. A No from a timer
				' call rearms timerLinkWindow for 60000 ms, storing in its Tag the form, a zero
				' VALUE, the GSTIN read from the grid formula without spaces, and the year built
				' from ay_First_part and two characters of AssYear.
				retvalue = MsgWelrezo("1900", "", "", "")
				If retvalue = vbNo Then
					If UCase(Trim(calledfrom)) = "TIMER" Then
						frmmain.timerLinkWindow.Tag = "#FORMNAME$" & UCase(Trim(FormName)) & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#VALUE$" & "0" & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#GSTIN$" & UCase(Trim(Replace(result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#FINYEAR$" & filemodule.ay_First_part & "-" & Mid(filemodule.AssYear, 8, 2) & "|"
						frmmain.timerLinkWindow.Interval = "60000"
						frmmain.timerLinkWindow.Enabled = True
					End If
					Exit Function
				End If
			End If
			' GSTR2A and GSTR4A are merged by merge_multiple_json_file, the two calls differing
			' only in the third argument. The result is True unless the merge sets after_upload.
			' Other forms go straight to gst_import_downloaded_json_files and return True.
			If UCase(Trim(FormName)) = "GSTR2A" Then
				merge_multiple_json_file(FormName, after_upload, False)
				If Not after_upload Then
					gst_mass_download_and_import = True
					Exit Function
				Else
					gst_mass_download_and_import = False
					Exit Function
				End If
			ElseIf UCase(Trim(FormName)) = "GSTR4A" Then 
				merge_multiple_json_file(FormName, after_upload, True)
				If Not after_upload Then
					gst_mass_download_and_import = True
					Exit Function
				Else
					gst_mass_download_and_import = False
					Exit Function
				End If
			Else
				Call gst_import_downloaded_json_files(UCase(Trim(FormName)))
				gst_mass_download_and_import = True
				Exit Function
			End If
		End If
		
		If Trim(GetOrSetArgValue(final_all_forms_str, "#REQUESTED$", "|", "", False, "")) <> "" Then
			If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Or UCase(Trim(calledfrom)) = "TIMER" Then
				' A data-entry call goes on only when a request older than 20 minutes set
				' imm_data_entry.
				If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" And imm_data_entry = False Then
					gst_mass_download_and_import = False
					Exit Function
				End If
				' The prompt shows the form name with a hyphen, e.g. GSTR2A as GSTR-2A. On No, the
				' timer is rearmed as above for timer calls and for GSTR2A opened from data entry.
				retvalue = MsgWelrezo("1898", "GST_FORM", Replace(UCase(Trim(FormName)), "GSTR", "GSTR-"), "")
				If retvalue = vbNo Then
					If UCase(Trim(calledfrom)) = "TIMER" Or (UCase(Trim(FormName)) = "GSTR2A" And UCase(Trim(calledfrom)) = "DATAENTRYOPEN") Then
						frmmain.timerLinkWindow.Tag = ""
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#FORMNAME$" & UCase(Trim(FormName)) & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#VALUE$" & "0" & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#GSTIN$" & UCase(Trim(Replace(result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) & "|"
						frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#FINYEAR$" & filemodule.ay_First_part & "-" & Mid(filemodule.AssYear, 8, 2) & "|"
						frmmain.timerLinkWindow.Interval = "60000"
						frmmain.timerLinkWindow.Enabled = True
					End If
					Exit Function
				End If
			End If
			' The command line carries the form name, the REQUESTED periods joined by "|" between
			' $GST_PERIOD_ALL% markers, the basic details and the request command. It is handed to
			' the browser automation as the form name plus _INVOICE_DWNLOD_ALL.
			retstr = retstr & "$GST_PERIOD_ALL%" & Replace(Trim(GetOrSetArgValue(final_all_forms_str, "#REQUESTED$", "|", "", False, "")), ",", "|") & "$GST_PERIOD_ALL%"
			retstr = retstr & GST_GetBasicDetailsForCmdLine(True, False)
			retstr = retstr & GSTreq_CommandLine(8, 0, UCase(Trim(FormName)), 0, "", "", True, "", "", -1, 0)
			Call display_chrome_automation_frame(False, "")
			Call LoginToIT_Chrom(UCase(Trim(FormName)) & "_INVOICE_DWNLOD_ALL", retstr, True, False, "", False, "", False)
			
			
			gst_mass_download_and_import = True
			Exit Function
		End If
		' Requests are sent only from calls other than data entry and timer; those two return
		' False here. A request carries the form name and the periods joined by "|", without the
		' basic details and command that downloads add.
		If Trim(GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", False, "")) <> "" Then
			If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Or UCase(Trim(calledfrom)) = "TIMER" Then
				gst_mass_download_and_import = False
				Exit Function
			Else
				retstr = retstr & "$GST_PERIOD_ALL%" & Replace(Trim(GetOrSetArgValue(final_all_forms_str, "#NOTREQUESTED$", "|", "", False, "")), ",", "|") & "$GST_PERIOD_ALL%"
				Call GST_OnlineMenuloginBasedonId(UCase(Trim(FormName)) & "_INVOICE_REQUEST_ALL", retstr, True, False)
			End If
		Else
			' This runs only when nothing is NOTREQUESTED. Periods already imported, with any
			' folded-in NOTAVAILABLE, NILDATA or OPTED_QUARTERLY ones, can be requested again
			' after the 1901 prompt from the menu. Calls with other calledfrom values skip the
			' prompt and send the request directly.
			If Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")) <> "" Then
				If UCase(Trim(calledfrom)) = "DATAENTRYOPEN" Or UCase(Trim(calledfrom)) = "TIMER" Then
					gst_mass_download_and_import = False
					Exit Function
				ElseIf UCase(Trim(calledfrom)) = "MENU" Then 
					retvalue = MsgWelrezo("1901", "", "", "")
					If retvalue = vbNo Then
						gst_mass_download_and_import = False
						Exit Function
					End If
				End If
				retstr = retstr & "$GST_PERIOD_ALL%" & Replace(Trim(GetOrSetArgValue(final_all_forms_str, "#IMPORTED$", "|", "", False, "")), ",", "|") & "$GST_PERIOD_ALL%"
				Call GST_OnlineMenuloginBasedonId(UCase(Trim(FormName)) & "_INVOICE_REQUEST_ALL", retstr, True, False)
			End If
		End If
		
		' Sending a request also ends here, so request paths return False.
		gst_mass_download_and_import = False
		Exit Function
		
		
ErrHandler: 
		' Any runtime error is logged with the function name, and the call returns False.
		Call msglog(Err.Description & Space(TokenStatistics) & "gst_mass_download_and_import", False, True)
	End Function
End Module
