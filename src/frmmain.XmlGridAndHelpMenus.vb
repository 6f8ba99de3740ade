' Routes the msfgxml grid's double-click, key, scroll and row/column-change events to
' msfgError_warning routines, and handles several menu commands: restoring MIS data, opening web
' pages through ShellExecute, checking for updates, opening ITR forms from a toolbar menu and
' dispatching help items. Several handlers append a short marker to proc_stack before delegating,
' so that string grows as handlers run. Each handler traps errors with On Error GoTo and passes
' the error description plus the handler's name to msglog instead of letting the error propagate.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility
Imports System
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
#If Not WIN64 Then
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Private Sub MsfgXml_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxml.DblClick
		On Error GoTo MsfgXML_DblClick_err
		
		' Called before the shared handler, so it runs even when the double-click handler later
		' raises an error.
		Call ModFilter.StoreUsedFeatureInFile("Error Link", False)
		
		proc_stack = proc_stack & ">cb"
		Call MsfgError_warning_DblClick_event(msfgxml)
		
		Exit Sub
MsfgXML_DblClick_err: 
		Call msglog(Err.Description & Space(10) & "msfgXML_dblClick", False, True)
	End Sub
	
	Private Sub MsfgXml_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgxml.KeyDownEvent
		On Error GoTo msfgxml_Keydown_err
		proc_stack = proc_stack & ">cc"
		' The form-level key handler sees the key first; afterwards a keyCode of 0 sends nothing
		' to the grid-specific handler, while any other code is passed on with the shift state.
		Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then
		Else
			Call msfgError_warning_KeyDown_event(msfgxml, eventArgs.keyCode, eventArgs.shift)
		End If
		Exit Sub
msfgxml_Keydown_err: 
		Call msglog(Err.Description & Space(10) & "msfgxml_Keydown", False, True)
		
	End Sub
	
	Private Sub MsfgXml_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgxml.KeyPressEvent
		On Error GoTo msfgxml_KeyPress_err
		proc_stack = proc_stack & ">cd"
		' Form-level handling runs before the grid-specific handler, and both receive the same
		' keyAscii.
		Call FormKeyPressEvent(eventArgs.keyAscii)
		Call msfgError_warning_KeyPress_event(msfgxml, eventArgs.keyAscii)
		
		Exit Sub
msfgxml_KeyPress_err: 
		Call msglog(Err.Description & Space(10) & "msfgxml_KeyPress", False, True)
	End Sub
	
	Private Sub MsfgXml_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxml.Scroll
		On Error GoTo msfgxml_Scroll_err
		Call msfgError_Warning_Scroll()
		Exit Sub
msfgxml_Scroll_err: 
		Call msglog(Err.Description & Space(10) & "msfgxml_Scroll", False, True)
	End Sub
	
	Private Sub MsfgXml_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxml.RowColChange
		On Error GoTo msfgxml_RowColChange_err
		
		' While no_rwcl_chg is 1 the change is ignored, so code that sets it can move the grid
		' selection without triggering the warning handler.
		If no_rwcl_chg = 1 Then
			Exit Sub
		End If
		Call msfgError_Warning_RowColChange_event(msfgxml)
		
		Exit Sub
msfgxml_RowColChange_err: 
		Call msglog(Err.Description & Space(10) & "msfgxml_RowColChange", False, True)
	End Sub
	
	Private Sub mnurestoremis_Click()
		On Error GoTo mnurestoremis_Click_err
		
		Call newselect(False, False, "")
		Dim fso As Scripting.FileSystemObject
		fso = New Scripting.FileSystemObject
		' With recreateMISFast at 0 and the file named by the RecreateMISList setting present
		' under curdir1, an earlier recreate is resumed instead of showing the restore dialog; if
		' that file is missing, or recreateMISFast is any other value such as 1, the dialog is
		' shown.
		If recreateMISFast = 0 Then
			Dim RecreateMISList_file As String
			RecreateMISList_file = GST_saral_Variables("RecreateMISList")
			
			If (fso.FileExists(curdir1 & RecreateMISList_file)) Then
				
				proc_stack = proc_stack & ">r"
				Call Resume_RecreateMIS(True)
			Else
				frmmisrestore.ShowDialog()
				' After the modal dialog returns, the form is disposed only if IsFormLoaded
				' reports it is no longer loaded.
				If Not IsFormLoaded("frmmisrestore", "") Then frmmisrestore.Dispose()
			End If
		Else
			frmmisrestore.ShowDialog()
			If Not IsFormLoaded("frmmisrestore", "") Then frmmisrestore.Dispose()
		End If
		fso = Nothing
		
		Exit Sub
mnurestoremis_Click_err: 
		' The error path also releases fso, because the normal release above is skipped when an
		' error jumps here.
		fso = Nothing
		Call msglog(Err.Description & "mnurestoremis_Click", False, True)
	End Sub
	
	Public Sub mnuItrInstructions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrInstructions.Click
		On Error GoTo mnuItrinstructions_Click_Err
		
		Dim retVal As Integer
		
		retVal = ShellExecute(Me.Handle.ToInt32, "Open", "http://www.vendor.example/CAERP_Instructions.htm", "", "", 1)
		Exit Sub
mnuItrinstructions_Click_Err: 
		Call msglog(Err.Description & Space(10) & "mnuItrInstructions_Click", False, True)
	End Sub
	
	Private Sub mnuwealth_tax_Click()
		On Error GoTo mnuwealth_tax_Click_Err
		
		' Only sets fbtflag to 4; nothing else happens in this handler.
		fbtflag = 4
		Exit Sub
mnuwealth_tax_Click_Err: 
		Call msglog(Err.Description & "mnuwealth_tax_Click", False, True)
	End Sub
	Public Sub mnuTBItr1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTBItr1.Click
		Dim Index As Integer = mnuTBItr1.GetIndex(eventSender)
		On Error GoTo mnuTBItr1_Click_err
		' Toolbar_options picks the action. 1 calls EnterITRForms, with the second argument False
		' for item 1 and True for other items. 2 calls XMLITRForms, 3 calls ShowITRForms, and any
		' other value does nothing. The form name is "Form" plus the item's Tag, so Tag "3" gives
		' "Form3".
		If Toolbar_options = 1 Then
			If Index = 1 Then
				Call EnterITRForms("Form" & mnuTBItr1(Index).Tag, False, False, False)
			Else
				Call EnterITRForms("Form" & mnuTBItr1(Index).Tag, True, False, False)
			End If
		ElseIf Toolbar_options = 2 Then 
			Call XMLITRForms("Form" & mnuTBItr1(Index).Tag, False, "")
		ElseIf Toolbar_options = 3 Then 
			Call ShowITRForms("Form" & mnuTBItr1(Index).Tag, False, 0, "DOC", 0, False, "", 0, 0)
		End If
		
		Exit Sub
mnuTBItr1_Click_err: 
		Call msglog(Err.Description & Space(10) & "mnuTBItr1_Click", False, True)
	End Sub
	
	Private Sub mnuWelrezo_Click()
		On Error GoTo mnuWelrezoClick_err
		
		Dim retVal As Integer
		' Opens the site first, then runs the internet-related check; the ShellExecute result is
		' stored but not tested.
		retVal = ShellExecute(Me.Handle.ToInt32, "Open", "www.vendor.example", "", "", 1)
		Call CheckAndCallInternetRelatedProcess(False)
		Exit Sub
mnuWelrezoClick_err: 
		Call msglog(Err.Description & Space(10) & "mnuWelrezoClick", False, True)
	End Sub
	
	Public Sub mnuUpDate_click()
		On Error GoTo mnuUpdate_Click_err
		modFunction3.CommonUpdate.CheckForUpdate(0, False, 1, Nothing, 0)
		Exit Sub
mnuUpdate_Click_err: 
		Call msglog(Err.Description & Space(10) & "mnuUpdate_Click", False, True)
		
	End Sub
	Public Sub mnuHelpArray_Click(ByRef Index As Integer)
		On Error GoTo mnuHelpArray_Click_err
		proc_stack = proc_stack & ">s"
		' Passes the Tag of MDIItax's help item at Index rather than the index itself, so what
		' happens depends on the Tag set on that item.
		Call mnuHelpArray_Click_event(MDIItax.mnuHelpArray(Index).Tag)
		Exit Sub
mnuHelpArray_Click_err: 
		Call msglog(Err.Description & Space(10) & "mnuHelpArray_Click", False, True)
	End Sub
End Class
#End If
