' Handles the form's key input, mainly the Escape key, and routes key events from the msfgfocus
' and msfgxmlerr grids into the shared FormKeyDownEvent, FormKeyPressEvent and FormKeyUpEvent
' handlers. Each grid handler copies the event's key fields into locals, passes them by reference,
' then writes them back, so a handler that zeroes a key suppresses it. Down and press handlers
' append a short marker to proc_stack before forwarding. Every routine logs errors through msglog,
' tagged with its own name.
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' KeyAscii is ByRef so the grid handlers can read back a zeroed key. Only Escape is acted on
	''' here; other keys fall through untouched.
	''' </summary>
	Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
		On Error GoTo loc_err
		If KeyAscii = System.Windows.Forms.Keys.Escape Then
			Call LSTGridVisibility(False)
			' The grid is already hidden at this point, but for import modes 5, 8, 9 and 13, or a
			' converter import, nothing else is undone, not even TxtTooltip.
			If importall = 5 Or IsConvertorImport = True Or importall = 8 Or importall = 9 Or importall = 13 Then Exit Sub
			' While an export or progress display is active, Escape only sets can_pro and then
			' hides TxtTooltip.
			If (ExportDataToTDS = 1) Or fraprogress.Visible = True Or ShowPBar_PaperEret > 0 Then
				can_pro = True
			Else
				If (txtinput.Visible = True) And fullmode = True Then
					' When the in-cell editor is open in full mode and the old value is restored,
					' the key is consumed and all tooltips are hidden.
					If oldvalue_for_escapepress(msfg1, txtinput, lstsalaryitems, rowsel, colsel) Then
						KeyAscii = 0
						TxtTooltip.Visible = False
						pictooltip.Visible = False
						lbltooltip.Visible = False
						' Lets a failed Focus call return silently instead of reaching loc_err.
						On Error Resume Next
						If msfg1.Visible = True Then msfg1.Focus()
						Exit Sub
					End If
				Else
                    ' Escape closes only one thing per press: the tooltip first, then the salary
                    ' item list.
                    If Me.lbltooltip.Visible = True Then
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                        Call lstsalaryitems_position(0, lbltooltip)
						Exit Sub
                    ElseIf fullmode = False And Me.lstsalaryitems.Visible = True Then
                        lstsalaryitems.Visible = False
                        Exit Sub

                    ElseIf fullmode = True And Me.lstsalaryitems.Visible = True Then
                        ' The first character of checkfordatavalidity's result for columns 11 and
                        ' 15 must be "L", and ThisColHasControl must return True for column 10
                        ' with "P" and the selected column.
                        If Mid(UCase(Trim(checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15))))), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel) = True Then
                            ' A blank cell leaves the list open.
                            If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                                ' The record set is chosen by the first character of column 8. On
                                ' success, the list is shown again and an Enter keypress (13) is
                                ' replayed into it.
                                If LockedListLostfocus(msfg1, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), txtinput, lstsalaryitems) = True Then
                                    lstsalaryitems.Visible = True
                                    lstsalaryitems.BringToFront()
                                    proc_stack = proc_stack & ">at"
                                    Call lstsalaryitems_KeyPress_event(13)
                                Else
                                    ' Stops as soon as LockedListFocusIfEmpty reports True.
                                    If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False) Then Exit Sub
                                    If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False) Then Exit Sub
                                End If

                            End If

                        End If
                    End If
				End If

			End If
			' Reached by every Escape path that did not exit early.
			TxtTooltip.Visible = False
		End If
		Exit Sub 
loc_err: 
		Call msglog(Err.Description & Space(10) & "frmmain_FormKeyPressEvent")
	End Sub

	Private Sub msfgfocus_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgfocus.KeyDownEvent
		Dim Keycode As Short = eventArgs.keyCode
		Dim Shift As Short = eventArgs.shift
		On Error GoTo loc_err
		proc_stack = proc_stack & ">cp"
        'the forms keydown
		Call FormKeyDownEvent(Keycode, Shift)
        eventArgs.shift = Shift
        eventArgs.keyCode = Keycode
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgfocus_KeyDownEvent")
	End Sub
	
	Private Sub msfgfocus_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgfocus.KeyPressEvent
		Dim KeyAscii As Short = eventArgs.keyAscii
		On Error GoTo loc_err
		proc_stack = proc_stack & ">cq"
		Call FormKeyPressEvent(KeyAscii)
        eventArgs.keyAscii = KeyAscii
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgfocus_KeyPressEvent")
	End Sub
	
	''' <summary>
	''' Key-up forwarding adds no proc_stack marker.
	''' </summary>
	Private Sub msfgfocus_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgfocus.KeyUpEvent
		Dim Keycode As Short = eventArgs.keyCode
		Dim Shift As Short = eventArgs.shift
		On Error GoTo loc_err
		Call FormKeyUpEvent(Keycode, Shift)
        eventArgs.shift = Shift
        eventArgs.keyCode = Keycode
		If eventArgs.keyCode = 0 Then Exit Sub
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgfocus_KeyUpEvent")
	End Sub

	''' <summary>
	''' Gives the msfgxmlerr grid the same forwarding as msfgfocus, with its own proc_stack markers.
	''' </summary>
	Private Sub msfgxmlerr_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgxmlerr.KeyDownEvent
		Dim Keycode As Short = eventArgs.keyCode
		Dim Shift As Short = eventArgs.shift
		On Error GoTo loc_err
		proc_stack = proc_stack & ">cr"
		Call FormKeyDownEvent(Keycode, Shift)
        eventArgs.shift = Shift
        eventArgs.keyCode = Keycode
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgxmlerr_KeyDownEvent")
	End Sub
	
	Private Sub msfgxmlerr_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgxmlerr.KeyPressEvent
		Dim KeyAscii As Short = eventArgs.keyAscii
		On Error GoTo loc_err
		proc_stack = proc_stack & ">cs"
		Call FormKeyPressEvent(KeyAscii)
        eventArgs.keyAscii = KeyAscii
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgxmlerr_KeyPressEvent")
	End Sub

	Private Sub msfgxmlerr_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgxmlerr.KeyUpEvent
		Dim Keycode As Short = eventArgs.keyCode
		Dim Shift As Short = eventArgs.shift
		On Error GoTo loc_err
		Call FormKeyUpEvent(Keycode, Shift)
        eventArgs.shift = Shift
        eventArgs.keyCode = Keycode
		If eventArgs.keyCode = 0 Then Exit Sub
		Exit Sub
loc_err: 
		Call msglog(Err.Description & Space(10) & "msfgxmlerr_KeyUpEvent")
	End Sub

End Class
