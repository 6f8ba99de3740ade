' Records a per-quarter filing-frequency choice passed in a DDE-style argument string, trims
' trailing delimiters from an antivirus report, and flags and warns about a GSTR-3B error GSTIN
' list. Frequency choices are stored as keyed values in cell (8, 24) of frmmain.msfg1, and the
' frmmain.lst_qrmp ticks are kept in step. The GSTR-3B check runs in two passes that share
' component 2/59. With show_msg_case False it caches the list in a dated file and the
' GSTR3Berror_gstinlist global, and marks the company when it matches. With show_msg_case True it
' shows the message once. Each state change ends in GSTSave.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports Microsoft.Win32
Imports scripting
Partial Module modFunction4
	
	Public Sub GSTR_QRMP_Tick_UnTick(ByVal DDEstring As String)
		On Error GoTo L_ERROR
		Dim frequency As String
		Dim quarter As String
		Dim dbcolmnname_Dbvalue_STR As String
		Dim quarter_num As Integer
		Dim bGridfocus As Boolean
		
		' Captured before any work so that L_ERROR can restore Gridfocus even if a failure happens
		' before a branch saves it.
		bGridfocus = Gridfocus
		
		dbcolmnname_Dbvalue_STR = "QUARTER_STR"
		quarter = VB.UCase(VB.Trim(getArgColVal(dbcolmnname_Dbvalue_STR, DDEstring)))
		If quarter <> "" Then
			' "Q3" gives 3. An empty quarter leaves quarter_num at 0, so the key is built with
			' "_Q0".
			quarter_num = Val(VB.Replace(quarter, "Q", ""))
		End If
		
		dbcolmnname_Dbvalue_STR = "FREQUENCY_STR"
		frequency = VB.UCase(VB.Trim(getArgColVal(dbcolmnname_Dbvalue_STR, DDEstring)))
		If frequency = "MONTHLY" Then
			' With ay_First_part 2021 and quarter 2, the key is "#2021_Q2_FREQUENCY$" inside the
			' pipe-delimited cell text.
			frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & quarter_num & "_FREQUENCY$", "|", "", True, "MONTHLY"))
			bGridfocus = Gridfocus
			' Gridfocus is held True only while the list tick changes, and the prior value is put
			' back before formtogrid copies the form into the grid.
			Gridfocus = True
			' The list index is zero-based, so quarter 1 maps to item 0.
			If frmmain.lst_qrmp.GetItemChecked(quarter_num - 1) = True Then
				frmmain.lst_qrmp.SetItemChecked(quarter_num - 1, False)
			End If
			Gridfocus = bGridfocus
			Call formtogrid(frmmain, frmmain.msfg1, -1, -1)
		ElseIf frequency = "QUARTERLY" Then
			frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & quarter_num & "_FREQUENCY$", "|", "", True, "QUARTERLY"))
			bGridfocus = Gridfocus
			Gridfocus = True
			' Choosing quarterly also forces ChkArray(10) on, besides ticking the quarter.
			If frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked Then frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked
			If frmmain.lst_qrmp.GetItemChecked(quarter_num - 1) = False Then
				frmmain.lst_qrmp.SetItemChecked(quarter_num - 1, True)
			End If
			Gridfocus = bGridfocus
			Call formtogrid(frmmain, frmmain.msfg1, -1, -1)
		ElseIf frequency = "" Then 
			' An empty frequency only clears the stored value. The list tick is left as it is and
			' formtogrid is not called.
			frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & quarter_num & "_FREQUENCY$", "|", "", True, ""))
		End If
		' Reached for every frequency, including unrecognised ones, which change nothing above.
		Call set_qrmp_controls_visibility()
		If IsFormLoaded("frmfbt", "") = True Then processformulasub(frmfbt.msfg1, 0, False)
		Call GSTSave()
		Exit Sub
L_ERROR: 
		Gridfocus = bGridfocus
		Call msglog(Err.Description & Space(10) & "GSTR_QRMP_Tick_UnTick", False, True)
	End Sub
	''' <summary>
	''' Strips, in this order and once each, a trailing "``", then CRLF, then CR, then LF. "A\r\n``"
	''' becomes "A", but in "A``\r\n" the "``" stays because it is checked before the CRLF is
	''' removed.
	''' </summary>
	Public Function get_antivirus_name(ByVal ListofPgms As String) As String
		On Error GoTo L_ERROR
		get_antivirus_name = Report_AV_Installed(ListofPgms)
		If VB.Right(get_antivirus_name, 2) = "``" Then
			get_antivirus_name = VB.Left(get_antivirus_name, Len(get_antivirus_name) - 2)
		End If
		If VB.Right(get_antivirus_name, 2) = vbCrLf Then
			get_antivirus_name = VB.Left(get_antivirus_name, Len(get_antivirus_name) - 2)
		End If
		If VB.Right(get_antivirus_name, 1) = vbCr Then
			get_antivirus_name = VB.Left(get_antivirus_name, Len(get_antivirus_name) - 1)
		End If
		If VB.Right(get_antivirus_name, 1) = vbLf Then
			get_antivirus_name = VB.Left(get_antivirus_name, Len(get_antivirus_name) - 1)
		End If
		Exit Function
L_ERROR: 
		Call msglog(Err.Description & Space(10) & "get_antivirus_name", False, True)
	End Function
	
	Public Sub check_and_update_gstr3berror(ByVal show_msg_case As Boolean)
		On Error GoTo L_ERROR
		Dim common_list As String
		Dim presentlistofgstin As String
		Dim previousdate As String
		Dim present_gstr3berror_gstinlist_STR As String
		Dim FSO As Scripting.FileSystemObject
		Dim gstinstr As String
		Dim i As Integer
		Dim j As Integer
		Dim curmonth As String
		' Every gate must pass: year 2021, a regular supplier, not the annual or composition
		' variant, and a current month of July to September.
		If ay_First_part = 2021 Then
			If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
				If special_sw_name <> "GSTANNUAL" And UCase(Trim(special_sw_name)) <> "GSTCOMPOSITION" Then
					FSO = New Scripting.FileSystemObject
					curmonth = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
					If curmonth = "JULY" Or curmonth = "AUGUST" Or curmonth = "SEPTEMBER" Then
						If show_msg_case = False Then
							' An empty component 2/59 means this company has not yet been marked.
							If Trim(readwrite_GSTcomp("R", 2, 59, "", "", "", 0, Nothing, "")) = "" Then
								If Trim(GSTR3Berror_gstinlist) = "" Then
									If FSO.FileExists(curdir1 & "\gstr3berror_gstinlist.txt") = False Then
										present_gstr3berror_gstinlist_STR = send_gstr3berror_gstinlist_str_from_web()
										' The file holds "$%DATE$%dd-MMM-yyyy$%DATE$%" followed by
										' the list, so the fetch date can be checked on the next
										' run.
										presentlistofgstin = "$%DATE$%" & VB6.Format(Now, "DD-MMM-YYYY") & "$%DATE$%" & present_gstr3berror_gstinlist_STR
										Call WriteContentToFile(curdir1 & "\gstr3berror_gstinlist.txt", presentlistofgstin)
										GSTR3Berror_gstinlist = AsciiEncrypt(present_gstr3berror_gstinlist_STR, 1, "check_and_update_gstr3berror_1")
									Else
										common_list = readcontentfromfile(Trim(curdir1 & "\gstr3berror_gstinlist.txt"))
										' If the marker is absent, nothing is loaded and the
										' global stays empty, so no marking happens.
										If InStr(1, common_list, "$%DATE$%", CompareMethod.Text) > 0 Then
											i = InStr(1, common_list, "$%DATE$%", CompareMethod.Text) + Len("$%DATE$%")
											j = InStr(i, common_list, "$%DATE$%", CompareMethod.Text)
											previousdate = Mid(common_list, i, j - i)
											' The cached list is reused only if it was written
											' today. Otherwise it is fetched again and the file is
											' rewritten.
											If CommonObj.is_date_fromDLL(previousdate) = True And DateDiff(DateInterval.Day, CDate(VB6.Format(Now, "dd-mmm-yyyy")), CDate(VB6.Format(previousdate, "dd-mmm-yyyy"))) = 0 Then
												present_gstr3berror_gstinlist_STR = Mid(common_list, j + Len("$%DATE$%"))
												GSTR3Berror_gstinlist = AsciiEncrypt(present_gstr3berror_gstinlist_STR, 1, "check_and_update_gstr3berror_2")
											Else
												present_gstr3berror_gstinlist_STR = send_gstr3berror_gstinlist_str_from_web()
												presentlistofgstin = "$%DATE$%" & VB6.Format(Now, "DD-MMM-YYYY") & "$%DATE$%" & present_gstr3berror_gstinlist_STR
												Call WriteContentToFile(curdir1 & "\gstr3berror_gstinlist.txt", presentlistofgstin)
												GSTR3Berror_gstinlist = AsciiEncrypt(present_gstr3berror_gstinlist_STR, 1, "check_and_update_gstr3berror_3")
											End If
										End If
									End If
								End If
								If Trim(GSTR3Berror_gstinlist) <> "" Then
									gstinstr = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
									' Wrapping both sides in pipes forces a whole-entry match:
									' "|A|B|" contains "|B|" but a partial GSTIN will not match.
									If Trim(gstinstr) <> "" And InStr(1, "|" & GSTR3Berror_gstinlist & "|", "|" & gstinstr & "|", CompareMethod.Text) > 0 Then
										Call readwrite_GSTcomp("W", 2, 59, "", "ERRORCASE_MSGNOTSHOWN", "", 0, Nothing, "")
										Call GSTSave()
									End If
								End If
							End If
						Else
							' Shows the message once, then stores ERRORCASE_MSGSHOWN so later
							' calls skip it. It is skipped while set-off or filing is already
							' done.
							If UCase(Trim(readwrite_GSTcomp("R", 2, 59, "", "", "", 0, Nothing, ""))) = "ERRORCASE_MSGNOTSHOWN" Then
								If is_gstr3b_setoff_or_filedone() = False Then
									MsgWelrezo("2222", "", "", "")
									Call readwrite_GSTcomp("W", 2, 59, "", "ERRORCASE_MSGSHOWN", "", 0, Nothing, "")
									Call GSTSave()
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		Exit Sub
L_ERROR: 
		Call msglog(Err.Description & Space(10) & "check_and_update_gstr3berror", False, True)
	End Sub
End Module
