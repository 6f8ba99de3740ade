' Two routines live here. The first reads the PFAfterVC flag of a version-conversion row and,
' unless it is "NO", records pending-processing keys in one of several caller-owned ByRef
' accumulator strings; the window name picks which one (a per-index GST array, 92E, GST annual, or
' the generic SUB/MAIN pair). Each key is searched for before it is appended, so a repeated call
' leaves the lists unchanged. The second inserts or updates the static_MIS row for a PAN, storing
' the link-Aadhaar value, and writes an updation-log entry when bit 0 of DatabaseType is clear.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modFunction4
	
	''' <summary>
	''' Callers keep the accumulators across rows. Any runtime error leaves entries appended so far
	''' in place, sets ErrWhileMinorVerConv to 1 and logs the context.
	''' </summary>
	Public Sub existing_Fixed_row_cellmodified_PFreqd_case(ByVal rsvmc As Recordset, ByRef PFreqd As String, ByVal subwinname As String, ByVal rwmain As Integer, ByRef GST_process_pending() As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal childSWname As String, ByVal rw As Integer, ByVal frmarr As Integer, ByVal colnum As String, ByRef s92E_processs_pending As String, ByRef gstAnnual_processs_pending As String, ByRef PF_Pending_SUB As String, ByRef PF_Pending_MAIN As String, ByVal winname As String, ByVal clmain As Integer, ByRef ErrWhileMinorVerConv As Byte, ByVal fversion As String, ByVal Rowind As String, ByVal ErrorInPart As Byte, ByVal bDoPendingVc As Boolean, ByVal QryVersionRange As String, Optional ByVal not_a_childSubwindow As Boolean = False)
		On Error GoTo ErrPFreqd_case
		Dim pf_category As String = ""
		Dim err_vars As String
		Dim gst_index As String
		Dim star_pos As Integer
		
		' A DBNull flag becomes "", which is not "NO", so such rows are still queued. Only an
		' explicit "NO" (trimmed, any case) skips all recording.
		If Not IsDBNull(rsvmc.Fields("PFAfterVC").Value) Then
			PFreqd = CStr(rsvmc.Fields("PFAfterVC").Value)
		Else
			PFreqd = ""
		End If
		
		If UCase(Trim(PFreqd)) <> "NO" Then
			' For a child sub-window the branch is chosen by subwinname and keys are prefixed with
			' childSWname. Otherwise it is chosen by winname, keys use winname, and there is no
			' 92E branch.
			If Not not_a_childSubwindow Then
				If UCase(Trim(subwinname)) = "GST" Then
					' The asterisk position in column 14 of the main row is used as the start
					' offset into column 8. For example, column 14 "ab*c" gives 3, and column 8
					' "xy12.5" gives Mid(…,3,5-3) = "12", so index 12. With no asterisk, star_pos
					' is 0 and InStr/Mid raise an error that jumps to the handler.
					star_pos = InStr(1, Trim(Trim(msfg.get_TextMatrix(rwmain, 14))), "*", CompareMethod.Binary)
					gst_index = msfg.get_TextMatrix(rwmain, 8)
					gst_index = Mid(gst_index, star_pos, InStr(star_pos, gst_index, ".", CompareMethod.Binary) - star_pos)
					' "|" is prepended so the first entry can also match as "|key|". Entries are
					' "name,value|", and the match ignores case. For example, the list "GST,R1|"
					' searched for "|gst,r1|" is found, so nothing is appended.
					If InStr(1, "|" & GST_process_pending(CInt(Val(gst_index))), "|" & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
						GST_process_pending(CInt(Val(gst_index))) = GST_process_pending(CInt(Val(gst_index))) & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|"
					End If
					' When get_PFcategorylist returns True, the value it leaves in pf_category is
					' queued as a second entry under the same prefix and duplicate check.
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & GST_process_pending(CInt(Val(gst_index))), "|" & childSWname & "," & pf_category & "|", CompareMethod.Text) = 0 Then
							GST_process_pending(CInt(Val(gst_index))) = GST_process_pending(CInt(Val(gst_index))) & childSWname & "," & pf_category & "|"
						End If
					End If
				ElseIf UCase(Trim(subwinname)) = "92E" Then
					If InStr(1, "|" & s92E_processs_pending, "|" & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
						s92E_processs_pending = s92E_processs_pending & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|"
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & s92E_processs_pending, "|" & childSWname & "," & pf_category & "|", CompareMethod.Text) = 0 Then
							s92E_processs_pending = s92E_processs_pending & childSWname & "," & pf_category & "|"
						End If
					End If
				ElseIf UCase(Trim(subwinname)) = "GSTANNUAL" Then
					If InStr(1, "|" & gstAnnual_processs_pending, "|" & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
						gstAnnual_processs_pending = gstAnnual_processs_pending & childSWname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|"
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & gstAnnual_processs_pending, "|" & childSWname & "," & pf_category & "|", CompareMethod.Text) = 0 Then
							gstAnnual_processs_pending = gstAnnual_processs_pending & childSWname & "," & pf_category & "|"
						End If
					End If
				Else
					' SUB entries are "|"-led records of five "$"-joined fields: sub-grid column
					' 8, frmarr, main-row column 8, winname, clmain. Both sides are wrapped in "|"
					' so only whole records match.
					If InStr(1, "|" & PF_Pending_SUB & "|", "|" & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain) & "|", CompareMethod.Text) = 0 Then
						PF_Pending_SUB = PF_Pending_SUB & "|" & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain)
					End If
					' MAIN keeps each distinct main-row column 8 value once, in "|a|b" form.
					If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg.get_TextMatrix(rwmain, 8) & "|", CompareMethod.Text) = 0 Then
						PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg.get_TextMatrix(rwmain, 8)
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & PF_Pending_SUB & "|", "|" & pf_category & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain) & "|", CompareMethod.Text) = 0 Then
							PF_Pending_SUB = PF_Pending_SUB & "|" & pf_category & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain)
						End If
					End If
				End If
			Else
				' Same GST index derivation and dedup as the child branch, but the prefix is
				' winname.
				If UCase(Trim(winname)) = "GST" Then
					star_pos = InStr(1, Trim(msfg.get_TextMatrix(rwmain, 14)), "*", CompareMethod.Binary)
					gst_index = msfg.get_TextMatrix(rwmain, 8)
					gst_index = Mid(gst_index, star_pos, InStr(star_pos, gst_index, ".", CompareMethod.Binary) - star_pos)
					If InStr(1, "|" & GST_process_pending(CInt(Val(gst_index))), "|" & winname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
						GST_process_pending(CInt(Val(gst_index))) = GST_process_pending(CInt(Val(gst_index))) & winname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|"
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & GST_process_pending(CInt(Val(gst_index))), "|" & winname & "," & pf_category & "|", CompareMethod.Text) = 0 Then
							GST_process_pending(CInt(Val(gst_index))) = GST_process_pending(CInt(Val(gst_index))) & winname & "," & pf_category & "|"
						End If
					End If
				ElseIf UCase(Trim(winname)) = "GSTANNUAL" Then
					If InStr(1, "|" & gstAnnual_processs_pending, "|" & winname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
						gstAnnual_processs_pending = gstAnnual_processs_pending & winname & "," & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "|"
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & gstAnnual_processs_pending, "|" & winname & "," & pf_category & "|", CompareMethod.Text) = 0 Then
							gstAnnual_processs_pending = gstAnnual_processs_pending & winname & "," & pf_category & "|"
						End If
					End If
				Else
					' Identical SUB/MAIN bookkeeping to the child branch; winname and clmain still
					' locate the main cell.
					If InStr(1, "|" & PF_Pending_SUB & "|", "|" & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain) & "|", CompareMethod.Text) = 0 Then
						PF_Pending_SUB = PF_Pending_SUB & "|" & My.Forms.frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 8) & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain)
					End If
					If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg.get_TextMatrix(rwmain, 8) & "|", CompareMethod.Text) = 0 Then
						PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg.get_TextMatrix(rwmain, 8)
					End If
					If get_PFcategorylist(rw, colnum, My.Forms.frmmain.MSFGsw(frmarr), pf_category) Then
						If InStr(1, "|" & PF_Pending_SUB & "|", "|" & pf_category & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain) & "|", CompareMethod.Text) = 0 Then
							PF_Pending_SUB = PF_Pending_SUB & "|" & pf_category & "$" & CStr(frmarr) & "$" & msfg.get_TextMatrix(rwmain, 8) & "$" & winname & "$" & CStr(clmain)
						End If
					End If
				End If
			End If
		End If
		Exit Sub
		
' Reached from any failing step, including a bad GST index or array bounds.
ErrPFreqd_case: 
		' The flag is how the caller learns the row failed, since the routine returns normally.
		ErrWhileMinorVerConv = 1
		err_vars = "VARS:" & fversion & "," & winname & "," & Rowind & "," & childSWname & "," & colnum & ",EIP=" & CStr(ErrorInPart) & ",PVC=" & CStr(bDoPendingVc) & "QVR=" & QryVersionRange
		SpecialErrorMsgLog(Err.Description, "versionminorconversion-8", err_vars, Nothing, True, True, False, False, -1)
	End Sub
	
	'Module Name : add_LinkAadhaar_static_MIS
	'Module Date : 3/29/2019
	'Module Description: To add link aadhaar inforamtion in static_MIS/update link aadhaar info in static_MIS if any change
	Public Sub add_LinkAadhaar_static_MIS(ByRef cust_name As String, ByRef pass_wd As String, ByRef pan_str As String, ByRef DOB_str As String, ByVal Aadhaar_str As String)
		' The error path logs and closes the recordset, so no exception reaches the caller.
		On Error GoTo ErrLinkAadhaar_static_MIS
		
		
		Dim rs As New Recordset
		' A blank PAN writes nothing; PAN is the only lookup key.
		If Trim(pan_str) = "" Then
			Exit Sub
		End If
		' Spaces are stripped in place (pan_str is ByRef, so the caller sees it), and quotes are
		' doubled only for the SQL literal.
		pan_str = Replace(pan_str, " ", "")
		rs.Open("select * from static_MIS where PAN='" & Replace(pan_str, "'", "''") & "'", ConStaticMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		
		' No row found: a full row is created, with username set to the PAN. The encrypted
		' password is stored only when avoid_password_save(False) returns False.
		If rs.EOF Then
			rs.AddNew()
			rs.Fields("Name").Value = cust_name
			rs.Fields("username").Value = pan_str
			If avoid_password_save(False) = False Then rs.Fields("password_enc").Value = password_encryption(pass_wd, 0)
			rs.Fields("PAN").Value = pan_str
			' The timestamp is written as text such as "05-Mar-2019 14:07:09".
			rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
			rs.Fields("Date_Birth").Value = DOB_str
			rs.Fields("LINK_AADHAAR").Value = Aadhaar_str
			rs.Update()
			' Bit 0 set in DatabaseType suppresses the updation log. For example, 3 And 1 = 1
			' skips it, and 2 And 1 = 0 logs it.
			If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "ADDNEW", "", False, False)
		Else
			' For an existing row, an empty Aadhaar_str keeps the stored link value, but Date_time
			' is still refreshed. Name, DOB and password are never changed here.
			If Aadhaar_str <> "" Then rs.Fields("LINK_AADHAAR").Value = Aadhaar_str
			rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
			rs.Update()
			If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "UPDATE", "Link_Aadhaar", False, False)
		End If
		' 1 is adStateOpen; closing only an open recordset avoids an error on Close.
		If rs.State = 1 Then rs.Close()
		rs = Nothing
		Exit Sub
		
ErrLinkAadhaar_static_MIS: 
		' Method name appended so the log line identifies its source.
		Call msglog(Err.Description & Space(10) & "add_LinkAadhaar_static_MIS", False, True)
		' Releases the recordset even when the failure happened mid-update.
		close_recordsetcommon(rs, 0, 0, True)
	End Sub
End Module
