' Handles help-menu actions and keyboard input on the main form's grid. The shortcut-panel menu
' flips panel visibility, mirrors the state in its check mark and saves it to the user-info grid.
' The user guide is opened as a PowerPoint show through late-bound COM, then polled once a second
' until reading the show's state fails with any error other than one tolerated code. The grid key
' handler first passes keys to FormKeyDownEvent, then dispatches on key and shift state to
' input-box placement, list filling, sub-window navigation, cut/copy/paste and link opening. The
' code shares form-level state such as proc_stack, rowsel, colsel, traverseflag and changeflag.
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Private Sub mnushortcuts_Click()
		On Error GoTo err_
        ' The menu item is looked up by the key "SHORTC" on every access; its Checked flag is the
        ' only record of the panel state, so the panel and the check mark are always changed
        ' together.
        If MDIItax.mnusubviews.Item(modTB.menu_index(MDIItax.mnusubviews, "SHORTC")).Checked = False Then
            panelvisible((True))
            MDIItax.mnusubviews.Item(modTB.menu_index(MDIItax.mnusubviews, "SHORTC")).Checked = True
        Else
            panelvisible((False))
            MDIItax.mnusubviews.Item(modTB.menu_index(MDIItax.mnusubviews, "SHORTC")).Checked = False
        End If
        ' Runs after the toggle, so the saved value is the new state, written as the text "True"
        ' or "False".
        SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "SHORTCUTPANNEL", CStr(MDIItax.mnusubviews.Item(modTB.menu_index(MDIItax.mnusubviews, "SHORTC")).Checked), "", Nothing, False, False, False)
		Exit Sub
err_: 
		msglog(Err.Description & Space(10) & "mnushortcuts_Click", False, True)
		Return 
	End Sub
	
	
	Private Sub mnuuserguide_Click()
		On Error GoTo err_
        userguideselect()

		Exit Sub
err_: 
		msglog(Err.Description & Space(10) & "mnuuserguide_Click", False, True)
		Return 
	End Sub

    Public Sub userguideselect()
        On Error GoTo err_

        ' The feature check applies only when InstalledSetupOption is 2; any other value goes
        ' straight to the slide show.
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then
                Exit Sub
            End If
        End If

        RunSlideShow(curdir1 & "\docs\User Guide.pps")
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "userguideselect", False, True)
        Return
    End Sub
    Private Sub RunSlideShow(ByVal s As String)
        On Error GoTo err_
        Dim objPowerPointApp As Object
        Dim objPowerPointpres As Object
        Dim objPowerPointSlShow As Object
        Dim objViewState As Integer


        ' Late-bound COM; if PowerPoint cannot be started or the file cannot be opened, control
        ' jumps to err_ and the error is only logged.
        objPowerPointApp = CreateObject("PowerPoint.Application")

        objPowerPointpres = objPowerPointApp.Presentations.Open(s, False, False, False)


        ' Reuses a slide show window that is already running, otherwise starts one from the
        ' presentation's settings.
        objPowerPointSlShow = objPowerPointpres.SlideShowWindow

        If objPowerPointSlShow Is Nothing Then
            objPowerPointSlShow = objPowerPointpres.SlideShowSettings.Run
        End If

        '// As long as MyPowerPoint.Application is available, the loop will
        '// continue. Begin loop by initializing objViewState to the View
        '// state.
        On Error Resume Next
        ' Under Resume Next this first read may fail; Err.Clear resets the number to 0 so the loop
        ' below is always entered at least once.
        objViewState = objPowerPointSlShow.View.State
        Err.Clear()

        ' Keeps polling while the last read succeeded or failed with &H80010001; any other error,
        ' such as the one raised once the show window is gone, ends the loop.
        While (Err.Number = &H80010001 Or Err.Number = 0)

            ' DoEvents lets the form repaint and handle input between the one-second sleeps.
            System.Windows.Forms.Application.DoEvents()
            '// Pause for one second. During this time, continue to examine the
            '// View state.
            Sleep(1000)
            objViewState = objPowerPointSlShow.View.State

        End While
        '// Clean up
        objPowerPointpres.Close()
        objPowerPointApp.Quit()
        objPowerPointpres = Nothing
        objPowerPointApp = Nothing
        On Error GoTo 0
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "RunSlideShow", False, True)
        Return
    End Sub
    Public Sub MSFG1_KeyDownEvent_proc(ByRef eventSender As Object, ByRef eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent)
        On Error GoTo err_
        Dim crcolno As Integer
        Dim inputcolno As Integer
        Dim crrowno As Integer
        Dim defaultxlpath As String


        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If
        ' Appends a marker to proc_stack, which records the path of calls taken through these
        ' handlers.
        proc_stack = proc_stack & ">k1"
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)

        ' A key code of 0 after FormKeyDownEvent means no grid-specific action is taken.
        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        defaultxlpath = ""
        crrowno = msfg1.Row
        crcolno = msfg1.Col

        ' Shift value 1 is Shift and 2 is Ctrl; Shift+Enter moves back to the previous input box,
        ' plain Enter forward to the next one.
        If eventArgs.shift = 1 And eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            previousinputbox(msfg1, txtinput, crrowno, crcolno)


        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            nextinputbox(msfg1, txtinput, crrowno, crcolno, False, False, False)

        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F3 And eventArgs.shift = 0 Then 'F3
            Dim errresnum As String

            ' The validity result is built from columns 11 and 15 of the current row; the list is
            ' filled unless the result starts with "L" or "W" and the column also carries a "P"
            ' control.
            errresnum = checkfordatavalidity(Trim(msfg1.get_TextMatrix(msfg1.Row, 11)), Trim(msfg1.get_TextMatrix(msfg1.Row, 15)), msfg1.Col)

            If Not ((Mid(Trim(errresnum), 1, 1) = "L" Or Mid(Trim(errresnum), 1, 1) = "W") And _
                ThisColHasControl(msfg1.get_TextMatrix(msfg1.Row, 10), "P", msfg1.Col, "", False)) Then

                ' The list source is picked by the first character of column 8 in row rowsel, not
                ' the current row; for example "3x" gives Val 3 and so rssalaryitems(3).
                Add_items_to_List(msfg1, rssalaryitems(CInt(Val(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)))), (msfg1.Row), (msfg1.Col), Nothing)
            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
            ' A cell counts as editable only if its column number, as text, appears in the row's
            ' column 11 text.
            If InStr(1, Trim(msfg1.get_TextMatrix(crrowno, 11)), CStr(crcolno)) > 0 Then
                inputcolno = checkwhetherinputposition(msfg1, crrowno, crcolno)

                If (inputcolno = crcolno) Then
                    placetxtinput(msfg1, txtinput, crrowno, crcolno)
                    ' F2 places the input box and then replays F4 into it, using the position
                    ' check instead of the existence check used by F4.
                    txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(Keys.F4))
                End If
            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F4 Then
            If InStr(1, Trim(msfg1.get_TextMatrix(crrowno, 11)), CStr(crcolno)) > 0 Then
                inputcolno = checkwhetherinputexists(msfg1, crrowno, crcolno)

                If (inputcolno = crcolno) Then
                    placetxtinput(msfg1, txtinput, crrowno, crcolno)
                    txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(CType(eventArgs.keyCode Or 0, Keys)))
                End If
            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F11 Then 'f11

            inputcolno = checkwhetherinputexists(msfg1, crrowno, crcolno)

            ' Column 17 holds the default path; anything from the first "+" on is cut off, so
            ' "book+2" becomes "book".
            If inputcolno = crcolno Or crcolno = 1 Then

                rowsel = (msfg1.Row)
                colsel = (msfg1.Col)
                defaultxlpath = Trim(msfg1.get_TextMatrix(rowsel, 17))
                If InStr(1, defaultxlpath, "+") > 0 Then
                    defaultxlpath = Mid(defaultxlpath, 1, InStr(1, defaultxlpath, "+") - 1)
                End If
                proc_stack = proc_stack & ">k2"
                gotosubwindow(msfg1, "", defaultxlpath)
            ElseIf UCase(Mid(Trim(msfg1.get_TextMatrix(msfg1.Row, 16)), 1, 2)) = "XL" And msfg1.CellPicture <> "" Then
                msfg1.set_TextMatrix(msfg1.Row, 16, UCase(Mid(Trim(msfg1.get_TextMatrix(msfg1.Row, 16)), 1, 2)) & " " & userxlpath)

            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then 'delete
            If InStr(1, Trim(msfg1.get_TextMatrix(crrowno, 11)), CStr(crcolno)) > 0 Then

                inputcolno = checkwhetherinputexists(msfg1, crrowno, crcolno)
                Dim tbflag As Boolean = True
                ' An empty cell skips the unlock prompt; a non-empty one is cleared only if
                ' UnlockWithMsg returns True.
                If inputcolno = crcolno And msfg1.Text <> "" Then
                    tbflag = UnlockWithMsg(Me, 2, False, False)
                End If
                If inputcolno = crcolno And tbflag = True Then
                    placetxtinput(msfg1, txtinput, crrowno, crcolno)
                    txtinput.Focus()
                    txtinput.SelectionLength = 0
                    If msfg1.Text <> "" Then
                        traverseflag = False
                        changeflag = True

                        ' Shift+Home then Backspace clears the text in the focused input box; the
                        ' flags are set first so the edit is treated as a change.
                        Call SendKeysNew("+{HOME}", False)
                        Call SendKeysNew("{BS}", False)
                    End If
                End If
            ElseIf UCase(Mid(Trim(msfg1.get_TextMatrix(msfg1.Row, 16)), 1, 2)) = "XL" And msfg1.CellPicture <> "" And _
                InStr(1, Trim(msfg1.get_TextMatrix(msfg1.Row, 16)), " ") > 0 Then
                If MsgWelrezo("502", "", "", "") = DialogResult.Yes Then 'delete
                    msfg1.set_TextMatrix(msfg1.Row, 16, UCase(Mid(Trim(msfg1.get_TextMatrix(msfg1.Row, 16)), 1, 2)))
                End If
            End If
        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Apps Then
            proc_stack = proc_stack & ">k3"
            ' The Apps key simulates a right-button press (button 2) 10 units inside the current
            ' cell's top-left corner.
            MSFg1_MouseDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_MouseDownEvent(2, -1, (msfg1.CellLeft + 10), (msfg1.CellTop + 10)))
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.C Then 'ctrl c for copy
            ' Copy works only from column 0 on a row whose column 9 is "0", and only when the next
            ' row shares column 14 or also has "0" in column 9.
            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    If msfg1.get_TextMatrix(msfg1.Row, 14) = msfg1.get_TextMatrix(msfg1.Row + 1, 14) Or msfg1.get_TextMatrix(msfg1.Row + 1, 9) = "0" Then
                        mnurccopy_Click(mnurccopy, New System.EventArgs())
                    End If
                End If
            End If
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.V Then 'ctrl v for paste
            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    ' Paste needs a non-empty pastestr whose saved pastecheck equals this row's
                    ' column 14.
                    If Trim(pastecheck) = Trim(msfg1.get_TextMatrix(msfg1.Row, 14)) And pastestr <> "" Then
                        mnurcpaste_Click(mnurcpaste, New System.EventArgs())
                    End If
                End If
            End If
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.X Then 'ctrl x for cut
            If msfg1.Col = 0 Then
                If msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    ' Cut is stricter than copy: the next row must share column 14 and also have
                    ' "0" in column 9.
                    If msfg1.get_TextMatrix(msfg1.Row, 14) = msfg1.get_TextMatrix(msfg1.Row + 1, 14) And _
                        msfg1.get_TextMatrix(msfg1.Row + 1, 9) = "0" Then
                        mnurccut_Click(mnurccut, New System.EventArgs())
                    End If
                End If
            End If
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.K And eventArgs.shift = 2 Then 'ctrl k
            OpenLinkOrPath(msfg1, 0, Me)
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MSFG1_KeyDownEvent_proc", False, True)
        Return
    End Sub
    Private Sub MSFG1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.Leave
        On Error GoTo err_
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MSFG1_LostFocus", False, True)
        Return
    End Sub
    Public Sub lstsalaryitems_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstsalaryitems.KeyPress
        ' The key is copied to KeyAscii so it can be written back to the event after the shared
        ' routine runs.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo errorLabel
        proc_stack = proc_stack & ">bp"

        lstsalaryitems_KeyPress_event(KeyAscii, True, False)
        ' Jumps past the logging, but both the normal and the error path reach EventExitSub, so
        ' the write-back always runs.
        GoTo EventExitSub
errorLabel:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress_EH", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A KeyAscii of 0 marks the keystroke handled, so the list box does not process it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
End Class
