' Manages the quarterly return (QRMP) quarter checklist on the main form: it fills the four
' quarter items, turns the checked items into a comma list of quarter month codes and back, and
' shows or hides the related controls by assessment year. It also sorts quarters into quarterly,
' monthly or both lists from grid formula results, strips upload status tags from a GSTR1 group
' before resubmission, checks a 15-character registration string against type-specific patterns,
' and styles the registration labels. The list routines index items 0 to 3 directly, so
' add_QRMPquarter_list must run before get_selected_quarters or set_QRMPlist. Every routine traps
' errors and logs them through msglog with its own name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
	
	''' <summary>
	''' Returns the codes of the checked quarters in list order, joined by commas, or an empty
	''' string when none is checked; on an error the result is left unassigned after logging.
	''' </summary>
	Public Function get_selected_quarters() As String
		'This Function gets the selected quarters from Quarterly Return For Corporate Assessee Field and Returns them As a "," Separated string. OMM SHREE GANESHAAYA 22/07/2010
		On Error GoTo err_handle
		Dim temp_string As String
		Dim s As Integer
		Dim q_month As String
		temp_string = ""
		
		' The fixed range 0 to 3 assumes the list holds the four items from add_QRMPquarter_list;
		' fewer items raise an error that goes to the handler.
		For s = 0 To 3
			If frmmain.lst_qrmp.GetItemChecked(s) = True Then
				' Takes the text after the first hyphen, so "April - June" gives "JUNE" before
				' RetrunMonthNumber converts it; with no hyphen InStr returns 0 and the whole item
				' text is used.
				q_month = RetrunMonthNumber(UCase(Trim(Mid(frmmain.lst_qrmp.Items.Item(s), InStr(1, frmmain.lst_qrmp.Items.Item(s), "-") + 1))))
				' The empty check keeps a leading comma off the first code, so two checked items
				' give "a,b" and never ",a,b".
				temp_string = CStr(IIf(Trim(temp_string) <> "", temp_string & "," & q_month, q_month))
			End If
		Next 
		get_selected_quarters = temp_string
		
		
		Exit Function
err_handle: 
		msglog(Err.Description & Space(10) & "get_selected_quarters", False, True)
		
	End Function
	''' <summary>
	''' Inverse of get_selected_quarters: item 0 maps to "06", 1 to "09", 2 to "12" and 3 to "03",
	''' and each item is explicitly checked or unchecked, so the previous state is fully
	''' overwritten.
	''' </summary>
	Public Sub set_QRMPlist(ByVal selected_list As String)
		'This Function sets the vlaue of the QRMP quarter list form the selected value. OMM SHREE GANESHAAYA 22/07/2010
		On Error GoTo err_handle
		Dim temp_string As String
		Dim s As Integer
		Dim w_changelast As Boolean
		temp_string = ""
		' Gridfocus is saved and held True while items are checked, then restored both on normal
		' exit and in the handler, so the flag never stays changed.
		w_changelast = Gridfocus
		Gridfocus = True
		For s = 0 To 3
			Select Case s
				Case 0
					temp_string = "06"
				Case 1
					temp_string = "09"
				Case 2
					temp_string = "12"
				Case 3
					temp_string = "03"
			End Select
			' Wrapping both sides in commas matches whole codes only: for "06,12" the text
			' ",06,12," contains ",06," and ",12,", so items 0 and 2 end up checked and items 1
			' and 3 unchecked.
			If InStr(1, "," & selected_list & ",", "," & temp_string & ",", CompareMethod.Text) > 0 Then
				frmmain.lst_qrmp.SetItemChecked(s, True)
			Else
				frmmain.lst_qrmp.SetItemChecked(s, False)
			End If
		Next 
		Gridfocus = w_changelast
		
		Exit Sub
err_handle: 
		Gridfocus = w_changelast
		msglog(Err.Description & Space(10) & "set_QRMPlist", False, True)
	End Sub
	Public Sub add_QRMPquarter_list()
		'This Function adds the apprpriate QRMP Quarter list into the QRMP Return Options field. OMM SHREE GANESHAAYA 22/07/2010
		On Error GoTo err_handle
		
        ' Clearing first prevents duplicate entries on repeated calls; the April to March order is
        ' what the index-to-code mapping in set_QRMPlist relies on.
        frmmain.lst_qrmp.Items.Clear()
        frmmain.lst_qrmp.ResetText()
        frmmain.lst_qrmp.Items.Add("April - June")
        frmmain.lst_qrmp.Items.Add("July - September")
        frmmain.lst_qrmp.Items.Add("October - December")
        frmmain.lst_qrmp.Items.Add("January - March")
		
		
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "add_QRMPquarter_list", False, True)
		
	End Sub
	Public Sub set_qrmp_controls_visibility()
		
		'This Function sets the visibility of the controls depending on the selection. OMM SHREE GANESHAAYA 22/07/2010
		
		On Error GoTo err_handle
        ' The year is the numeric value of the first four characters of txtname(2); Val gives 0
        ' for non-numeric text, which falls into the pre-2021 branch.
        If Val(VB.Mid(frmmain.txtname(2).Text, 1, 4)) >= 2021 Then
            If frmmain.ChkArray(10).CheckState = CheckState.Checked Then
                ' With ChkArray(10) checked, only the text box, its border and the picture are
                ' shown; the list itself is not made visible here.
                frmmain.txtname(20).Visible = True
                frmmain.ShpGSTTXTBorder(20).Visible = True
                frmmain.Picasstyear1(2).Visible = True
                frmmain.Picasstyear1(2).Enabled = True
                frmmain.Picasstyear1(2).BackColor = frmmain.fraGSTdetail.BackColor
            Else
                ' avoid_list_event is 1 only while txtname(20) is being hidden, so code reading it
                ' during that change sees 1, and it is back to 0 right after.
                avoid_list_event = 1
                frmmain.txtname(20).Visible = False
                avoid_list_event = 0
                frmmain.lst_qrmp.Visible = False
                frmmain.ShpGSTTXTBorder(20).Visible = False
                frmmain.Picasstyear1(2).Visible = False
                frmmain.Picasstyear1(2).BackColor = frmmain.fraGSTdetail.BackColor
            End If
        Else
            frmmain.txtname(20).Visible = False
            frmmain.lst_qrmp.Visible = False
            frmmain.ShpGSTTXTBorder(20).Visible = False
            ' Before 2021 the picture is hidden only when ChkArray(9) is unchecked; otherwise its
            ' visibility is left as it was.
            If frmmain.ChkArray(9).CheckState = CheckState.Unchecked Then
                frmmain.Picasstyear1(2).Visible = False
                frmmain.Picasstyear1(2).BackColor = frmmain.fraGSTdetail.BackColor
            End If
        End If
		
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "set_qrmp_controls_visibility", False, True)
	End Sub
	''' <summary>
	''' For each quarter, evaluates the formula whose name comes from a global constant against
	''' frmmain.msfg1 and adds the quarter code to onlyquarterly, onlymonthly or bothapplicable by
	''' whether the result is QUARTERLY, MONTHLY or anything else, blank included. Example for 2021
	''' on: results QUARTERLY, MONTHLY, QUARTERLY, blank give "06,12", "09" and "03".
	''' </summary>
	Public Sub get_quarterlist_basedon_returns(Optional ByRef onlyquarterly As String = "", Optional ByRef onlymonthly As String = "", Optional ByRef bothapplicable As String = "")
		'This Function gets the list of applicable quarters based on the monthly or quarterly fields defined. OMM SHREE GANESHAAYA 23/07/2010
		On Error GoTo err_handle
		Dim result_val As String
        If ay_First_part >= 2021 Then
            result_val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_Return_AprJun", ""))))
            If result_val = "QUARTERLY" Then
                ' The first quarter assigns rather than appends, so only the chosen output is
                ' replaced; the other two keep whatever the caller passed in, and later quarters
                ' append to them.
                onlyquarterly = "06"
            ElseIf result_val = "MONTHLY" Then 
                onlymonthly = "06"
            Else
                bothapplicable = "06"
            End If
            result_val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_Return_JulSep", ""))))
            If result_val = "QUARTERLY" Then
                onlyquarterly = CStr(IIf(Trim(onlyquarterly) = "", "09", onlyquarterly & ",09"))
            ElseIf result_val = "MONTHLY" Then 
                onlymonthly = CStr(IIf(Trim(onlymonthly) = "", "09", onlymonthly & ",09"))
            Else
                bothapplicable = CStr(IIf(Trim(bothapplicable) = "", "09", bothapplicable & ",09"))
            End If
            result_val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_Return_OctDec", ""))))
            If result_val = "QUARTERLY" Then
                onlyquarterly = CStr(IIf(Trim(onlyquarterly) = "", "12", onlyquarterly & ",12"))
            ElseIf result_val = "MONTHLY" Then 
                onlymonthly = CStr(IIf(Trim(onlymonthly) = "", "12", onlymonthly & ",12"))
            Else
                bothapplicable = CStr(IIf(Trim(bothapplicable) = "", "12", bothapplicable & ",12"))
            End If
            result_val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_Return_JanMar", ""))))
            If result_val = "QUARTERLY" Then
                onlyquarterly = CStr(IIf(Trim(onlyquarterly) = "", "03", onlyquarterly & ",03"))
            ElseIf result_val = "MONTHLY" Then 
                onlymonthly = CStr(IIf(Trim(onlymonthly) = "", "03", onlymonthly & ",03"))
            Else
                bothapplicable = CStr(IIf(Trim(bothapplicable) = "", "03", bothapplicable & ",03"))
            End If
        Else
            ' Before 2021 only the January to March formula is evaluated, so at most the "03" code
            ' is set.
            result_val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_Return_JanMar", ""))))
            If result_val = "QUARTERLY" Then
                onlyquarterly = "03"
            ElseIf result_val = "MONTHLY" Then 
                onlymonthly = "03"
            Else
                bothapplicable = "03"
            End If
        End If
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "get_quarterlist_basedon_returns", False, True)
	End Sub
	''' <summary>
	''' Acts only when frmfbt is loaded, FormName is GSTR1 in any case, and not in a child window;
	''' the subgroup name comes from column 27 of the group row.
	''' </summary>
	Private Sub gstr1_pre_submit_reset(ByVal GroupRow As Integer, ByVal FormName As String)
		On Error GoTo err_handle
		Dim SubGroup As String
		Dim int_loop As Integer
		Dim ResultStr, result_formatTM, result_json, result_sts, result_timestamp As String
		If IsFormLoaded("frmfbt", "") Then
			If UCase(Trim(FormName)) = "GSTR1" And inchildwindow = False Then
				SubGroup = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(GroupRow, 27), "SHOWXLXPORT", 0)
				frmfbt.ExportFormatToExcel_GST(True, SubGroup, False, "", True, False, "", 0)
				int_loop = searchforcategory(frmfbt.msfg1, SubGroup, GroupRow + 1, 0, "")
				' The row found is used as a truth value, so a result of 0 skips the whole reset
				' and its message.
				If int_loop Then
					For int_loop = int_loop To frmfbt.msfg1.Rows - 1
						' Rows are walked from the subgroup's first row until column 14 no longer
						' holds the subgroup name.
						If frmfbt.msfg1.get_TextMatrix(int_loop, 14) <> SubGroup Then Exit For
						' For rows with "+" in column 17, the child window is removed, then each
						' of six keys is read with "R" before its "$%KEY$%value$%KEY$%" segment is
						' removed from column 35; the read comes first because the stored value is
						' needed to build the exact text to remove, and the case-insensitive
						' Replace removes every occurrence.
						If InStr(1, frmfbt.msfg1.get_TextMatrix(int_loop, 17), "+") > 0 Then
							deletechildsubwindow(int_loop, frmfbt.msfg1)
							frmfbt.msfg1.Visible = False
							result_json = SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID", "", int_loop, "", Nothing, 0, False)
							frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%JSONREFID$%" & result_json & "$%JSONREFID$%", "", 1, -1, CompareMethod.Text))
							result_json = SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", int_loop, "", Nothing, 0, False)
							frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%JSONSTATUS$%" & result_json & "$%JSONSTATUS$%", "", 1, -1, CompareMethod.Text))
							result_json = SetAndGetGST_EreturnStatus("R", FormName, "METHOD", "", int_loop, "", Nothing, 0, False)
							frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%METHOD$%" & result_json & "$%METHOD$%", "", 1, -1, CompareMethod.Text))
							result_timestamp = SetAndGetGST_EreturnStatus("R", FormName, "DT_TM", "", int_loop, "", Nothing, 0, False)
							frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%DT_TM$%" & result_timestamp & "$%DT_TM$%", "", 1, -1, CompareMethod.Text))
                            result_sts = SetAndGetGST_EreturnStatus("R", FormName, "STS_CK_DT_TM", "", int_loop, "", Nothing, 0, False)
                            frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%STS_CK_DT_TM$%" & result_sts & "$%STS_CK_DT_TM$%", "", 1, -1, CompareMethod.Text))
                            result_formatTM = SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS_HISTORY", "", int_loop, "", Nothing, 0, False)
							frmfbt.msfg1.set_TextMatrix(int_loop, 35, Replace(frmfbt.msfg1.get_TextMatrix(int_loop, 35), "$%JSONSTATUS_HISTORY$%" & result_formatTM & "$%JSONSTATUS_HISTORY$%", "", 1, -1, CompareMethod.Text))
						End If
					Next
					frmfbt.msfg1.Visible = True
					' After the loop the reset time is written, the group row caption changes,
					' lock and identification data are removed, edit flags are cleared and message
					' 2177 is shown.
					SetAndGetGST_EreturnStatus("W", FormName, "RESET_DT_TM", Format(VB.Now, "dd-MMM-yyyy HH:mm:ss"), -1, "", Nothing, 0, False)
					frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload")
					UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, "", True, False, False)
					UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, Nothing, True, FormName, "")
					setflags_forfile_edit(False)
					MsgWelrezo("2177", "", "", "")
				End If
			End If
		End If
		' The import frame is hidden on every path without an error, even when the reset
		' conditions were not met.
		frmfbt.fragetimport.Visible = False
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "gstr1_pre_submit_reset", False, True)
	End Sub
	''' <summary>
	''' Returns an empty string when the value passes and "YES" after showing a message when it
	''' fails. Patterns are chosen by the first two characters of dtype; each bracket in a Like
	''' pattern matches one character, so only 15-character values can match.
	''' </summary>
	Public Function validate_GSTIN_new(ByVal dtype As String, ByVal GSTIN_str As String) As String
		Const myname As String = "validate_GSTIN_new"
		validate_GSTIN_new = ""
		On Error GoTo err_handle
		Dim i As Integer
		Dim validationRe(5) As String
		Dim formatStr, retStr As String
		Dim matched As Boolean
		dtype = Mid(Trim(dtype), 1, 2)
		If dtype = "TZ" Then
			validationRe(0) = "[0-9][0-9][0-9][0-9][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][0-9][UO][N][A-Z0-9]"
			validationRe(1) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][Z1-9A-J][0-9A-Z]"
			' For TZ the third pattern applies only before 2021.
			If ay_First_part < 2021 Then validationRe(2) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][0-9A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][1-9A-JZ][0-9A-Z]"
		ElseIf dtype = "TD" Then 
			validationRe(0) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z0-9][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][D][0-9A-Z]"
		ElseIf dtype = "TK" Then 
			validationRe(0) = "[0-9][0-9][0-9][0-9][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][0-9][A-Z][A-Z][A-Z0-9]"
			validationRe(1) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][Z1-9A-J][0-9A-Z]"
			validationRe(2) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z0-9][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][D][0-9A-Z]"
		ElseIf dtype = "TC" Then 
			validationRe(0) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][C][0-9A-Z]"
		Else
			' From 2020 on other types get no pattern, so the loop finds nothing to match and the
			' value fails with message 1933.
			If ay_First_part < 2020 Then validationRe(0) = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][1-9A-JZ][0-9A-Z]"
		End If
		For i = LBound(validationRe) To UBound(validationRe)
			' Patterns are filled from index 0 with no gaps, so the first empty slot ends the
			' list.
			If Trim(validationRe(i)) = "" Then Exit For
			If GSTIN_str Like validationRe(i) Then
				matched = True
				Exit For
			End If
		Next 
		If Not matched Then
			retStr = "YES"
			MsgWelrezo("1933", "", "", retStr)
			Return retStr
		Else
			' A pattern match is then checked for a valid state code in the first two characters
			' (message 1686), then for the check digit (message 1933); an error here leaves the
			' result at the empty string set at the start.
			formatStr = Mid(GSTIN_str, 1, 2)
			If Not Validate_StateCode(formatStr, "") Then
				retStr = "YES"
				MsgWelrezo("1686", "", "", retStr)
				Return retStr
			End If
			If Validate_CheckDigit(GSTIN_str) = False Then
				retStr = "YES"
				MsgWelrezo("1933", "", "", retStr)
				Return retStr
			End If
		End If
		Exit Function
err_handle: 
		msglog(Err.Description & Space(10) & myname, False, True)
	End Function
	''' <summary>
	''' True gives a plain "Temporarily Registered" label with the default cursor; False gives
	''' italic, underlined "Unregistered Copy" with a link cursor loaded from Icons\link.ico under
	''' curdir1.
	''' </summary>
	Public Sub set_unregcopylbl_GST(ByVal tempregcaption As Boolean)
		On Error GoTo err_handle
		If tempregcaption Then
			frmmain.lblunregcopy.Text = "Temporarily Registered"
			frmmain.lblunregcopy.Font = VB6.FontChangeItalic(frmmain.lblunregcopy.Font, False)
			frmmain.lblunregcopy.Cursor = System.Windows.Forms.Cursors.Default
			frmmain.lblunregcopy.Cursor = Nothing
			frmmain.lblunregcopy.Font = VB6.FontChangeUnderline(frmmain.lblunregcopy.Font, False)
		Else
			frmmain.lblunregcopy.Text = "Unregistered Copy"
			frmmain.lblunregcopy.Font = VB6.FontChangeItalic(frmmain.lblunregcopy.Font, True)
			frmmain.lblunregcopy.Font = VB6.FontChangeUnderline(frmmain.lblunregcopy.Font, True)
			frmmain.lblunregcopy.Cursor = New System.Windows.Forms.Cursor(curdir1 & "\Icons\link.ico")
		End If
		
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "set_unregcopylbl_GST", False, True)
	End Sub
	''' <summary>
	''' Copies colour, font name and bold from lblchangestatus to lblreg(1), forces italic and
	''' underline, and loads the link cursor; a missing icon file raises an error that is logged.
	''' </summary>
	Public Sub set_unregcopylbl_caerp()
		On Error GoTo err_handle
		frmmain.lblreg(1).ForeColor = frmmain.lblchangestatus.ForeColor
		frmmain.lblreg(1).Font = VB6.FontChangeItalic(frmmain.lblreg(1).Font, True)
		frmmain.lblreg(1).Font = VB6.FontChangeName(frmmain.lblreg(1).Font, frmmain.lblchangestatus.Font.Name)
		frmmain.lblreg(1).Font = VB6.FontChangeBold(frmmain.lblreg(1).Font, frmmain.lblchangestatus.Font.Bold)
		frmmain.lblreg(1).Font = VB6.FontChangeUnderline(frmmain.lblreg(1).Font, True)
		frmmain.lblreg(1).Cursor = New System.Windows.Forms.Cursor(curdir1 & "\Icons\link.ico")
		
		Exit Sub
err_handle: 
		msglog(Err.Description & Space(10) & "set_unregcopylbl_caerp", False, True)
	End Sub
End Module
