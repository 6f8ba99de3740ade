Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module modFunction3

	''' <summary>
	''' Shows or hides the Tally import button and menu entry and the annual return button on frm,
	''' and sets that button's icon and shortcut tooltip; frm is late bound and must expose
	''' Toolbar1, Toolbar4 and both menu arrays.
	''' </summary>
	Public Sub toolbarvisible_fbt(ByVal frm As Object)
		On Error GoTo HandlerIn
		
		' Any value other than 1 goes to the Else branch, which hides both buttons.
		If GST_Software = 1 Then
			frm.Toolbar1.Items.Item(ModFilter.toolbar_index(frm.Toolbar1, "TALLYIMPORT")).Visible = False
			
			
			frm.mnuGSTXlXptData(1).Visible = False
			frm.mnuGSTXlXptData(2).Visible = True
			
			' And binds tighter than Or, so "TAX DEDUCTOR" alone hides the annual return button,
			' while CMP-08 hides it only when the year is above the configured highest enabled
			' year.
			If FormIn_FormsTextbox("CMP-08", False, "") And ay_First_part > Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", "")) Or UCase(Trim(frmmain.Label1(28).Text)) = "TAX DEDUCTOR" Then
				frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = False
			Else
				If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
					' Outside GSTANNUAL the import needs year 2019 or later and shows the menu
					' entry; in GSTANNUAL it needs 2020 or later and hides the entry but shows the
					' button.
					If special_sw_name <> "GSTANNUAL" Then
						If ay_First_part >= 2019 Then
							frm.mnutallymainimp(modTB.menu_index(frm.mnutallymainimp, "TALLY_GSTR_SALES")).Visible = True
							frm.Toolbar1.Items.Item(ModFilter.toolbar_index(frm.Toolbar1, "TALLYIMPORT")).Visible = True
						End If
						
					ElseIf special_sw_name = "GSTANNUAL" Then 
						If ay_First_part >= 2020 Then
							frm.mnutallymainimp(modTB.menu_index(frm.mnutallymainimp, "TALLY_GSTR_SALES")).Visible = False
							frm.Toolbar1.Items.Item(ModFilter.toolbar_index(frm.Toolbar1, "TALLYIMPORT")).Visible = True
						End If
					End If
				End If
				' The caption formula is re-evaluated in each ElseIf; a result matching none of
				' the three keeps the current icon and tooltip, but the button is still shown.
				If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
					' With a configured highest year of 2022, year 2022 gets the combined 9/9C
					' icon and 2023 the 9C icon.
					If ay_First_part <= Val(GetGlobalConstantValue("GSTR9C_HIGHEST_ENABLED_FY", "")) Then
						frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Image = ImageFromFile((curdir1 & "\Icons\" & "GSTR-9_9C.ico"))
					Else
						frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Image = ImageFromFile((curdir1 & "\Icons\" & "GSTR-9C.ico"))
					End If
					frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).ToolTipText = "[Alt+9]"
				ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then 
					frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Image = ImageFromFile((curdir1 & "\Icons\" & "GSTR-9A.ico"))
					frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).ToolTipText = "[Alt+9]"
				ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-4" Then 
					frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Image = ImageFromFile((curdir1 & "\Icons\" & "GSTR-4.ico"))
					frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).ToolTipText = "[Alt+4]"
				End If
				frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = True
			End If
		Else
			frm.Toolbar1.Items.Item(ModFilter.toolbar_index(frm.Toolbar1, "TALLYIMPORT")).Visible = False
			frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = False
			
		End If
		Exit Sub
' A failure is logged with the routine name and not raised, so the remaining visibility changes
' are skipped.
HandlerIn: 
		Dim strError As String
		strError = Err.Description & Space(TokenStatistics) & "toolbarvisible_fbt"
		modFunction.msglog(strError, False, True)
	End Sub
	''' <summary>
	''' Maps the trimmed, case-insensitive form name to a message code for MsgWelrezo; unlisted
	''' names get the default code.
	''' </summary>
	Public Sub gst_lock_msg(ByRef frmname As String)
		On Error GoTo HandlerIn
		Dim strError As String
		Dim aty As String
		Dim aty1 As String
		Dim aty2 As String
		Dim aty3 As String
		
		
		If UCase(Trim(frmname)) = "GSTR1" Then
			aty = "1910"
			aty1 = ""
			aty2 = ""
			aty3 = ""
			
			Call MsgWelrezo(aty, aty1, aty2, aty3)
			Exit Sub
		ElseIf UCase(Trim(frmname)) = "GSTR3B" Then 
			aty3 = "1911"
			aty2 = ""
			aty1 = ""
			aty = ""
			' Only the variable names differ from the GSTR1 call; in every call the code comes
			' first, then three empty strings.
			Call MsgWelrezo(aty3, aty2, aty1, aty)
		ElseIf UCase(Trim(frmname)) = "GSTR4" Or UCase(Trim(frmname)) = "GSTR4A" Or UCase(Trim(frmname)) = "GSTR7" Then 
			aty3 = "1912"
			aty2 = ""
			aty1 = ""
			aty = ""
			Call MsgWelrezo(aty3, aty2, aty1, aty)
		Else
			aty3 = "1693"
			aty2 = ""
			aty1 = ""
			aty = ""
			Call MsgWelrezo(aty3, aty2, aty1, aty)
		End If
		Exit Sub
HandlerIn: 
		strError = Err.Description & Space(TokenStatistics) & "gst_lock_msg"
		modFunction.msglog(strError, False, True)
	End Sub
End Module
