' Main-form event code that passes events from indexed control arrays to per-item routines, chosen
' by array index or by button Tag. It also handles the state check box, form closing and key-up.
' Every handler uses On Error GoTo, so a failure is logged through msglog with the handler's name
' and is not raised. The key-press routers give the key code to the item routine, write it back
' into the event, and swallow the key when it comes back as zero. Gridfocus is shared state: it is
' raised around each text write the code makes, and the state handler returns early while it is
' set.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Scripting

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Designer-declared controls; WithEvents is what lets the Handles clauses below bind to their
	''' events.
	''' </summary>
	Public WithEvents _Shape_3 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents ShXml As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents lblgtooltip As System.Windows.Forms.Label
	Public WithEvents ShReg As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents _mnusubGSTR9_27 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuOtherFormsOnline_7 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnusubGstForms_28 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuOnlineChallanArray_7 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuOnlineChallanArray_8 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents _mnuGSTR2ereturnArr_20 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnusubGstForms_29 As System.Windows.Forms.ToolStripMenuItem
#End Region
	
	Private Sub ChkArray_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkArray.CheckStateChanged
		Dim Index As Integer = ChkArray.GetIndex(CType(eventSender, System.Windows.Forms.CheckBox))
		On Error GoTo ErrHandler
		' Check-state changes fired while the form is being set up are ignored, so setting initial
		' values does not run the item routines.
		If IsInitializing Then Exit Sub
		' Indices 0 to 10 each map to one routine, and any other index does nothing.
		Select Case Index
			Case 0
				chkSalary_Click()
			Case 1
				ChkSelfoccupied_Click()
			Case 2
				ChkLetout_Click()
			Case 3
				chkSpecialbusiness_Click()
			Case 4
				ChkBusiness_Click()
			Case 5
				ChkProfession_Click()
			Case 6
				chkLongterm_Click()
			Case 7
				chkShortterm_Click()
			Case 8
				chkOthersource_Click()
			Case 9
				chkGSTQuarter_Click()
			Case 10
				chkGSTQuarter_monthpayment_Click()
		End Select
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "ChkArray_Click", False, True)
	End Sub
	
	Private Sub ChkArray_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ChkArray.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = ChkArray.GetIndex(CType(eventSender, System.Windows.Forms.CheckBox))
		On Error GoTo ErrHandler
		' Only indices 0 to 8 are routed here, so keys on check boxes 9 and 10 reach the
		' write-back below untouched.
		Select Case Index
			Case 0
				chkSalary_KeyPress(KeyAscii)
			Case 1
				ChkSelfoccupied_KeyPress(KeyAscii)
			Case 2
				ChkLetout_KeyPress(KeyAscii)
			Case 3
				chkSpecialbusiness_KeyPress(KeyAscii)
			Case 4
				ChkBusiness_KeyPress(KeyAscii)
			Case 5
				ChkProfession_KeyPress(KeyAscii)
			Case 6
				chkLongterm_KeyPress(KeyAscii)
			Case 7
				chkShortterm_KeyPress(KeyAscii)
			Case 8
				chkOthersource_KeyPress(KeyAscii)
		End Select
		GoTo EventExitSub
ErrHandler: 
		msglog(Err.Description & Space(10) & "ChkArray_KeyPress", False, True)
' The error path falls through to this label as well, so the key is written back even after a
' failure.
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		' A routine that sets KeyAscii to 0 cancels the keystroke; for example, 0 marks the event
		' handled.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub chkState_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkState.CheckStateChanged
		On Error GoTo ErrHandler
		
		If IsInitializing Then Exit Sub
		' This is a string comparison, so it is lexical: "2049" exits here, while "2050" and "3"
		' both carry on.
		If ay_First_part < "2050" Then Exit Sub
		Dim gridfocuskarvana As Boolean
		' This keeps the entry value of Gridfocus so that ErrHandler can put it back if an error
		' strikes between a raise and a lower.
		gridfocuskarvana = Gridfocus
		If chkState.CheckState = System.Windows.Forms.CheckState.Checked Then
			PicCmb(0).Visible = False
			PicCmb(1).Visible = False
			chkState.ForeColor = System.Drawing.Color.Black
		Else
			PicCmb(0).Visible = True
			PicCmb(1).Visible = True
			chkState.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
		End If
		' While Gridfocus is set, only the combo visibility and colour above are updated and the
		' field logic is skipped.
		If Gridfocus = True Then Exit Sub
		If chkState.CheckState = System.Windows.Forms.CheckState.Checked Then
			MsgWelrezo("2185", "", "", "")
			Gridfocus = True
			txtname(19).Text = "State outside India"
			Gridfocus = False
			' The AUTO_LOCALITY and AUTO_POSTOFC flags are read from the setting text in msfg1
			' cell (8,17). Only when a flag is "YES" is the matching field (22 or 21) cleared and
			' its saved selection reset.
			If GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%AUTO_LOCALITY%M%", "%E%", "", False, "") = "YES" Then
				Gridfocus = True
				txtname(22).Text = ""
				Gridfocus = False
				Save_AutoSelectIdentification(22, "")
			End If
			If GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%AUTO_POSTOFC%M%", "%E%", "", False, "") = "YES" Then
				Gridfocus = True
				txtname(21).Text = ""
				Gridfocus = False
				Save_AutoSelectIdentification(21, "")
			End If
		Else
			' When a flag is "YES", the list is reloaded. Otherwise the field is checked against
			' txtname(8), but only if that field holds exactly six characters once spaces are
			' removed; for example, "400 001" becomes "400001" and is checked.
			If GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%AUTO_LOCALITY%M%", "%E%", "", False, "") = "YES" Then
				Loadlist_Pincode(0, 22, "", False, False, False, False)
			Else
				If Len(Replace(txtname(8).Text, " ", "")) = 6 Then
					validateinpincodedb(22, 0)
				End If
			End If
			If GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%AUTO_POSTOFC%M%", "%E%", "", False, "") = "YES" Then
				Loadlist_Pincode(1, 21, "", False, False, False, False)
			Else
				If Len(Replace(txtname(8).Text, " ", "")) = 6 Then
					validateinpincodedb(21, 1)
				End If
			End If
			' With no value in txtname(8), any leftover text in fields 22 and 21 is cleared,
			' together with their saved selections.
			If txtname(8).Text = "" Then
				If txtname(22).Text <> "" Then
					Gridfocus = True
					txtname(22).Text = ""
					Gridfocus = False
					Save_AutoSelectIdentification(22, "")
				End If
				If txtname(21).Text <> "" Then
					Gridfocus = True
					txtname(21).Text = ""
					Gridfocus = False
					Save_AutoSelectIdentification(21, "")
				End If
			End If
		End If
		' These run in both branches, so the stored details follow whatever fields 22 and 21 now
		' hold.
		Save_PincodeDetails(22)
		Save_PincodeDetails(21)
		If chkState.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			' The state name comes back from the STATE_NAME setting only when fields 8, 22 and 21
			' all hold text. Otherwise field 19 is blanked.
			If Trim(txtname(8).Text) <> "" And Trim(txtname(22).Text) <> "" And Trim(txtname(21).Text) <> "" Then
				Gridfocus = True
				txtname(19).Text = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%", "", False, "")
				Gridfocus = False
			Else
				Gridfocus = True
				txtname(19).Text = ""
				Gridfocus = False
			End If
		End If
		Exit Sub
ErrHandler: 
		Gridfocus = gridfocuskarvana
		msglog(Err.Description & Space(10) & "chkState_Click", False, True)
	End Sub
	
	Private Sub cmbArray_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbArray.Enter
		Dim Index As Integer = cmbArray.GetIndex(CType(eventSender, System.Windows.Forms.ComboBox))
		On Error GoTo ErrHandler
		' The combo indices map to different items than the check-box indices: here 1 is let-out
		' and 6 is self-occupied, while ChkArray uses 1 for self-occupied and 2 for let-out.
		Select Case Index
			Case 0
				cmbSalary_GotFocus()
			Case 6
				cmbSelfOccupied_GotFocus()
			Case 1
				cmbLetout_GotFocus()
			Case 2
				cmbbusiness_GotFocus()
			Case 3
				cmbprofession_GotFocus()
			Case 4
				cmbLongterm_GotFocus()
			Case 5
				cmbShortterm_GotFocus()
		End Select
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmbArray_GotFocus", False, True)
	End Sub
	
	Private Sub cmbArray_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbArray.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = cmbArray.GetIndex(CType(eventSender, System.Windows.Forms.ComboBox))
		On Error GoTo ErrHandler
		' This uses the same index-to-item mapping as cmbArray_Enter. Any index outside 0 to 6
		' passes the key through unchanged.
		Select Case Index
			Case 0
				cmbSalary_KeyPress(KeyAscii)
			Case 6
				cmbSelfOccupied_KeyPress(KeyAscii)
			Case 1
				cmbletout_KeyPress(KeyAscii)
			Case 2
				cmbbusiness_KeyPress(KeyAscii)
			Case 3
				cmbprofession_KeyPress(KeyAscii)
			Case 4
				cmbLongterm_KeyPress(KeyAscii)
			Case 5
				cmbShortterm_KeyPress(KeyAscii)
		End Select
		GoTo EventExitSub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmbArray_KeyPress", False, True)
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub cmbArray_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbArray.Leave
		Dim Index As Integer = cmbArray.GetIndex(CType(eventSender, System.Windows.Forms.ComboBox))
		On Error GoTo ErrHandler
		' This follows the same mapping as cmbArray_Enter, so the focus and blur routines stay
		' paired for each combo.
		Select Case Index
			Case 0
				cmbSalary_LostFocus()
			Case 6
				cmbSelfOccupied_LostFocus()
			Case 1
				cmbletout_LostFocus()
			Case 2
				cmbbusiness_LostFocus()
			Case 3
				cmbprofession_LostFocus()
			Case 4
				cmbLongterm_LostFocus()
			Case 5
				cmbShortterm_LostFocus()
		End Select
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmbArray_LostFocus", False, True)
	End Sub
	
	Private Sub cmbResStatus_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbResStatus.DropDown
		On Error GoTo ErrHandler
		' The call is made for its own effects; the method ends whatever value it returns.
		If Not UnlockWithMsg(Me, 1, False, False) Then Exit Sub
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmbResStatus_DropDown", False, True)
	End Sub
	
	Private Sub cmd_onlinefeaturecancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_onlinefeaturecancel.Click
		On Error GoTo ErrHandler
		' The panel is hidden only when the process cleanup reports success. Otherwise it stays on
		' screen.
		If KillChromeRelatedExes("GST_MASS_GET_IMPORT", False) Then
			fraonlinefeature.Visible = False
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmd_onlinefeaturecancel_Click", False, True)
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim Index As Integer = Command1.GetIndex(CType(eventSender, System.Windows.Forms.Button))
		On Error GoTo ErrHandler
		Select Case Command1(Index).Tag
			Case "GST_HSN"
				' The label is trimmed and upper-cased, so the match ignores case and padding. For
				' the two supplier types, HSN and client-info are blocked with a message.
				If UCase(Trim(Label1(28).Text)) = "COMPOSITION SUPPLIER" Or UCase(Trim(Label1(28).Text)) = "SUPPLIER TAXABLE AT 6%" Then
					MsgWelrezo("1972", "type", Label1(28).Text, "")
				Else
					OpenGST_SubWindow("GST_HSN", 0, False)
				End If
			Case "GST_CLIENTINFO"
				If UCase(Trim(Label1(28).Text)) = "COMPOSITION SUPPLIER" Or UCase(Trim(Label1(28).Text)) = "SUPPLIER TAXABLE AT 6%" Then
					MsgWelrezo("1784", "type", Label1(28).Text, "")
				Else
					OpenGST_SubWindow("GST_CLIENTINFO", 0, False)
				End If
			Case "GST_OTHERINFO"
				OpenGST_SubWindow("GST_OTHERINFO", 0, False)
			Case "GST_SUPPLIERINFO"
				OpenGST_SubWindow("GST_SUPPLIERINFO", 0, False)
		End Select
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "Command1_Click", False, True)
	End Sub
	
	Private Sub frmmain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error GoTo ErrHandler
		' This flag is cleared at the start of each close attempt and set again only if the close
		' is cancelled.
		avoidappclosedflg = 0
		' frmmainclosingstarted is 0 when idle, 1 while a close is running and 2 once the form has
		' closed. A repeated close event stops here, so the closing work runs only once.
		If frmmainclosingstarted > 0 Then Exit Sub
		frmmainclosingstarted = 1
		If Not Avoid_MDICloseEventCode Then
			MDIItax.MDIItax_FormClosing_Event(sender, e)
		End If
		
		' On cancel, the guard is reset to 0 so that a later close attempt runs the full sequence
		' again.
		If e.Cancel Then
			avoidappclosedflg = 1
			frmmainclosingstarted = 0
		Else
			frmmainclosingstarted = 2
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "FrmMain_FormClosing_eh", False, True)
	End Sub
	
	Private Sub frmmain_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyCode
		' Integer division turns the modifier bits of KeyData into a small mask. For example,
		' Ctrl+Shift+S gives &H30053 \ &H10000 = 3, with Shift as 1, Ctrl as 2 and Alt as 4.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo ErrHandler
		FormKeyUpEvent(KeyCode, Shift)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "Form_KeyUp", False, True)
	End Sub
	
End Class
