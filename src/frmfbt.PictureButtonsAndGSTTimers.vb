' Form handlers for the delete, print, previous and reconcile-help picture buttons, a GST import
' routine and two polling timers. The timers keep their own state in their Tag strings as
' "#KEY$value|" pairs that getArgColVal reads back. On each tick the VALUE counter goes up by one
' until it reaches a threshold, and then the timer stops and starts a GST web call for the named
' form. The import routine sets the shared swLoading and IsTallyImport flags, and every exit path,
' including the error handler, resets them.
#Region "Imports..."
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports ADODB
Imports stdformat
Imports System.Xml.XPath
Imports System.Xml.Serialization
#End Region

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

	Private Sub picdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picdelete.Click
		On Error GoTo ErrHndl
		Dim Ask As String
		' Nothing happens while a bulk import, a TDS export or an automatic multi-cell process is
		' running (any of those counters above zero), or when the GST build has hidden the delete
		' button.
		If GST_Software = 1 And picdelete.Visible = False Then Exit Sub
		If importall > 0 OrElse ExportDataToTDS > 0 OrElse Mult_cell_Auto_proc > 0 Then Exit Sub
		If GST_Software = 1 Then
			If UnlockWithMsg(Me, 2, False, False) = False Then Exit Sub
		Else
			If UnlockWithMsg(Me, 0, True, False) = False Then Exit Sub
		End If
		If GST_Software = 1 Then
			If isGSTdata_AlreadyImported(msfg_fbt, False) = True Then
				Ask = "1661"
			Else
				Ask = "282"
			End If
			' In the GST build the condition grid is emptied before the confirmation is shown, so
			' it stays cleared even if the user answers No.
			MsfgCond.Rows = 0
		Else
			Ask = "282"
		End If
		Dim Ans As Short = MsgWelrezo(Ask, "", "", "")

		If Ans = MsgBoxResult.Yes Then
			' When the main grid is hidden, the whole sub window is closed instead of a child row.
			' The form index goes back to the previous one unless that is -1, and the current
			' index is set to -1.
			If msfg_fbt.Visible = False Then
				deletesubwindow(frmArrayIndex, Me)
				FormHide = True
				AfterClosingProcess()
				If prev_frmArrayIndex <> -1 Then
					frmArrayIndex = prev_frmArrayIndex
				End If
				cur_frmArrayIndex = -1
			Else
				common_del_child(False)
			End If
		End If
		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "picdelete_Click", False, True)
	End Sub
	''' <summary>
	''' The print route depends on which grid is visible and on special_sw_name. The GST variants
	''' export to Excel, WTX prints in Excel mode, and every other name uses the default print.
	''' </summary>
	Private Sub picprint_Click()
		On Error GoTo ErrHndl
		If msfg_fbt.Visible = True Then
			If special_sw_name <> "WTX" And special_sw_name <> "92E" And special_sw_name <> "GST" And special_sw_name <> "GSTANNUAL" And VB.UCase(VB.Trim(special_sw_name)) <> "GSTCOMPOSITION" Then
				common_print_click(msfg_fbt, "")
			Else
				If special_sw_name = "WTX" Or special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or VB.UCase(VB.Trim(special_sw_name)) = "GSTCOMPOSITION" Then
					If special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or VB.UCase(VB.Trim(special_sw_name)) = "GSTCOMPOSITION" Then
						' Reconcile columns are included in the export only when column 27 of the
						' header row has both RECONCILE_TBL and RECONCILE_BTN set to "YES"; if
						' either is missing, a plain export is done.
						If UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "RECONCILE_TBL", 0))) = "YES" And UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "RECONCILE_BTN", 0))) = "YES" Then
							ExportToExcelWithData(msfg_fbt, True, "", "", "")
						Else
							ExportToExcelWithData(msfg_fbt, False, "", "", "")
						End If
					Else
						common_print_click(msfg_fbt, "EXCEL")
					End If
				Else
					common_print_click(msfg_fbt, "")
				End If
			End If
		Else
			If special_sw_name = "WTX" Then
				common_print_click(msfg1, "EXCEL")
			Else
				common_print_click(msfg1, "")
			End If
		End If
		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "picprint_Click", False, True)
	End Sub
	Private Sub GSTImportFromExcel_Click(Optional ByVal ImportCategory As String = "", Optional ByVal OverWrite As Boolean = False)
		On Error GoTo ErrHndl
		Dim ParamText As String = ""
		Dim ImportType As String
		Dim ImportFromTally As Boolean = False
		Dim forGST As String = ""
		Dim ErrorInkFileName As String = ""
		' The caller's swLoading is saved here so that each early exit and the error handler can
		' restore it after the import forces it to 1.
		Dim SavedSWLoading As Byte = swLoading
		Dim ImportInitDone As Boolean
		swLoading = 1
		If UnlockWithMsg(Me, 1, False, False) = False Then
			swLoading = SavedSWLoading
			IsTallyImport = 0
			Exit Sub
		End If
		Dim objXL As Object = Nothing
		Dim objwb As Object = Nothing
		ImportType = ImportCategory
		' If the Excel initialisation fails, the parameter text is read from the clipboard
		' instead, and ImportInitDone stays False for the main import.
		If GSTExcelImportNew_Init(objXL, objwb, ParamText, OverWrite, ErrorInkFileName, ImportCategory, ImportFromTally) = False Then
			ParamText = ClipBoardText("mnuimport_Click", 0, 0)
		Else
			ImportInitDone = True
		End If
		Dim SavedCanIE As Boolean = caniE
		' A requested category that is not empty and no longer matches ImportCategory after
		' initialisation stops the import with a message.
		If ImportType <> "" And ImportType <> ImportCategory Then
			MsgWelrezo("1605", "", "", "")
			If IsTallyImport = 0 And ImportFromTally = True Then
				close_tempErrorXL(objwb)
			End If
			swLoading = SavedSWLoading
			IsTallyImport = 0
			Exit Sub
		End If
		' Only text that begins with "»" is treated as importable data. A "CANCEL" result exits
		' without a message, and any other text shows message 1614.
		If Mid(ParamText, 1, 1) = "»" Then
			If OverWrite = True Then
				If Trim(ErrorInkFileName) <> "" Then
					Dim ChkMsg As String
					' IsTallyImport values 1 to 3 pick the other overwrite prompt. Value 1 fills
					' in "Sales" and values 2 and 3 fill in "Purchase".
					If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then
						ChkMsg = "2050"
						forGST = IIf(IsTallyImport = 1, "Sales", "Purchase")
					Else
						ChkMsg = "1608"
					End If
					Dim Ans As Short = MsgWelrezo(ChkMsg, "OverwriteMessageStr | importType", ErrorInkFileName & "|" & forGST, "")
					If Ans = MsgBoxResult.No Then
						If IsTallyImport = 0 Then
							close_tempErrorXL(objwb)
						End If
						caniE = SavedCanIE
						swLoading = SavedSWLoading
						IsTallyImport = 0
						Exit Sub
					End If
				End If
			End If
			' Data that starts with "»" but contains no "à" is rejected with a message that
			' includes AssYear.
			If InStr(1, ParamText, "à") > 0 Then
				GST_ImportFromExcelMain(ParamText, ImportInitDone, objwb, OverWrite)
			Else
				MsgWelrezo("293", "assyear", AssYear, "")
				If IsTallyImport = 0 Then
					close_tempErrorXL(objwb)
				End If
				swLoading = SavedSWLoading
				IsTallyImport = 0
				Exit Sub
			End If
		Else
			If ParamText = "CANCEL" Then
			Else
				MsgWelrezo("1614", "", "", "")
			End If
			If IsTallyImport = 0 And ImportFromTally = True Then
				close_tempErrorXL(objwb)
			End If
			swLoading = SavedSWLoading
			IsTallyImport = 0
			Exit Sub
		End If
		' caniE is restored on the normal path and on the overwrite-declined path, but not on the
		' other early exits.
		caniE = SavedCanIE
		swLoading = SavedSWLoading
		IsTallyImport = 0
		Exit Sub
ErrHndl:
		IsTallyImport = 0
		swLoading = SavedSWLoading
		msglog(Err.Description & VB.Space(10) & "GSTImportFromExcel_Click", False, True)
	End Sub
	Private Sub picPrev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picPrev.Click
		On Error GoTo ErrHndl
		NavigateTo_Subtbl(False)
		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "picPrev_Click", False, True)
	End Sub
	Private Sub picRecosileHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picRecosileHelp.Click
		On Error GoTo ErrHndl
		Dim HlpName As String
		If Show_NewFAQ() = True Then
			HlpName = Trim(GetGlobalConstantValue("ReconcileHelp_New", ""))
		Else
			HlpName = Trim(GetGlobalConstantValue("ReconcileHelp", ""))
		End If
		' A help name that starts with "[" is treated as a formula and is evaluated against msfg1
		' to get the actual help argument.
		If Mid(HlpName, 1, 1) = "[" Then
			CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", get_result_from_formula(msfg1, HlpName), False, AppWinStyle.NormalFocus, -1, "")
		Else
			CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", HlpName, False, AppWinStyle.NormalFocus, -1, "")
		End If


		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "picRecosileHelp_Click", False, True)
	End Sub
	''' <summary>
	''' The tick count travels in the Tag, so the counter has no field of its own. For example,
	''' starting at VALUE 0, the ticks write back 1, 2 and so on up to 19, and the tick that reaches
	''' 20 starts the download.
	''' </summary>
	Private Sub TmrGSTJsnDwnload_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrGSTJsnDwnload.Tick
		On Error GoTo ErrHndl
		Dim I As Integer = CShort(getArgColVal("VALUE", TmrGSTJsnDwnload.Tag))
		Dim Frmname As String = getArgColVal("FORMNAME", TmrGSTJsnDwnload.Tag)
		Dim SHOWINPAPERRETURN As String = getArgColVal("SHOWINPAPERRETURN", TmrGSTJsnDwnload.Tag)
		Dim Get2APR As String = getArgColVal("GET2APR", TmrGSTJsnDwnload.Tag)
		Dim GSTR_XL_TIMER As Boolean
		If getArgColVal("GSTR_XL_TIMER", TmrGSTJsnDwnload.Tag) = "YES" Then
			GSTR_XL_TIMER = True
		End If
		I = I + 1

		' If a child window is open at the threshold, the method returns without rewriting the
		' Tag. VALUE stays at 19, so the next tick reaches 20 again and retries.
		If I = 20 Then
			If inchildwindow = True Then Exit Sub
			TmrGSTJsnDwnload.Enabled = False
			Dim CurRowNum As Integer = -1
			' A row number of -1 from the group lookup means the download is skipped, and the
			' timer stays disabled.
			CurRowNum = GETRowNum_Group(Frmname, Nothing, "", Nothing)
			If CurRowNum <> -1 Then
				If UCase(VB.Trim(SHOWINPAPERRETURN)) = "YES" Then
					If UCase(VB.Trim(Get2APR)) = "YES" Then
						GSTR_Invoice_Dwnlod_Web("TIMER", Frmname, CurRowNum, True, "", True, True, False, False)
					Else
						GSTR_Invoice_Dwnlod_Web("TIMER", Frmname, CurRowNum, True, "", False, False, False, False)
					End If
				Else
					GSTR_Invoice_Dwnlod_Web("TIMER", Frmname, CurRowNum, False, "", False, False, False, GSTR_XL_TIMER)
				End If
			End If
		Else
			' Rebuilding the Tag keeps only the keys for the current mode. The XL mode drops
			' SHOWINPAPERRETURN and GET2APR, and the other mode drops GSTR_XL_TIMER.
			If GSTR_XL_TIMER = True Then
				TmrGSTJsnDwnload.Tag = "#FORMNAME$" & Frmname & "|" & "#VALUE$" & I & "|" & "#GSTR_XL_TIMER$" & getArgColVal("GSTR_XL_TIMER", TmrGSTJsnDwnload.Tag) & "|"
			Else
				TmrGSTJsnDwnload.Tag = "#FORMNAME$" & Frmname & "|" & "#VALUE$" & I & "|" & "#SHOWINPAPERRETURN$" & SHOWINPAPERRETURN & "|" & "#GET2APR$" & Get2APR & "|"
			End If

		End If
		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "TmrGSTJsnDwnload_Timer", False, True)
	End Sub
	''' <summary>
	''' This uses the same Tag counter pattern as the download timer, with a threshold of 15, and
	''' then checks the e-return status for the named form.
	''' </summary>
	Private Sub TmrGSTStatus_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrGSTStatus.Tick
		On Error GoTo ErrHndl
		Dim I As Integer = CShort(getArgColVal("VALUE", TmrGSTStatus.Tag))
		Dim Frmname As String = getArgColVal("FORMNAME", TmrGSTStatus.Tag)
		I = I + 1
		' As with the download timer, an open child window makes the method exit at the threshold
		' without saving the count, so the check is retried on the next tick.
		If I = 15 Then
			If inchildwindow = True Then Exit Sub
			TmrGSTStatus.Enabled = False

			GST_CheckEreturnStatusweb("TIMER", Frmname, 0, False)

		Else
			TmrGSTStatus.Tag = "#FORMNAME$" & Frmname & "|" & "#VALUE$" & I & "|"
		End If
		Exit Sub
ErrHndl:
		msglog(Err.Description & VB.Space(10) & "TmrGSTStatus_Timer", False, True)
	End Sub
End Class
