' Handles keyboard input for the settings form's options grid and its in-cell text editor. Key
' presses and F2/F4/Delete in the grid first ask OptionCanBeChanged whether the focused cell may
' be edited, then place an editor over it with placeControlInOptGrid. OptionCanBeChanged checks
' that the row is filled, asks for edit rights once and records success in the CanEdit field,
' warns on some settings, refuses connection settings, and then matches the column against the
' row's selection code. A key typed in the grid is replayed through txtoptInput_KeyPress, which
' filters it and leaves any accepted character in the shared TxtOptContent field.
Option Strict Off
Option Explicit On

Partial Class frmSettings
	Inherits System.Windows.Forms.Form
	
#Region "ControlEventFunctions"

    Private Sub MsfgOptionsGrid_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MsfgOptionsGrid.KeyPressEvent
        Dim keyAscii As Short = eventArgs.keyAscii
        Dim colOptCaption As Integer
        On Error GoTo ErrorHandler
        colOptCaption = 11

        ' Characters below '0' are dropped unless they are '-' (45), space or Escape, so Enter and
        ' Backspace pressed on the grid end the handler here.
        If keyAscii < System.Windows.Forms.Keys.D0 Then
            If keyAscii <> 45 And keyAscii <> System.Windows.Forms.Keys.Space And keyAscii <> System.Windows.Forms.Keys.Escape Then Exit Sub
        End If
        ' Escape closes both the list and the text editor, and the test below then skips opening a
        ' new one.
        If keyAscii = System.Windows.Forms.Keys.Escape Then
            lstOpts.Visible = False
            Me.txtoptInput.Visible = False
        End If
        If keyAscii <> System.Windows.Forms.Keys.Enter And keyAscii <> System.Windows.Forms.Keys.Escape Then

            ' Column 11 supplies the caption passed to placeControlInOptGrid.
            If OptionCanBeChanged(MsfgOptionsGrid, MsfgOptionsGrid.Row, MsfgOptionsGrid.Col) = True Then
                placeControlInOptGrid(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptCaption))
                ' The pressed key is replayed only when the placed editor is the text box, so
                ' typing starts editing with that character.
                If txtoptInput.Visible = True Then
                    ' TxtOptContent is cleared first because txtoptInput_KeyPress sets it only for
                    ' accepted keys. Pressing '5' on a ROWHEIGHT_SETTINGS row leaves the box
                    ' holding "5", while 'a' on an EFILE_PSWD_GTI row is rejected and leaves the
                    ' box empty.
                    TxtOptContent = ""
                    txtoptInput_KeyPress(txtoptInput, New System.Windows.Forms.KeyPressEventArgs(Chr(keyAscii)))
                    txtoptInput.Text = TxtOptContent
                    txtoptInput.SelectionStart = Len(txtoptInput.Text)
                    TxtOptContent = ""
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "MsfgOptionsGrid_KeyPress", False, True)
    End Sub

    Private Sub MsfgOptionsGrid_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgOptionsGrid.KeyDownEvent
        Dim colOptInputValidD As Integer
        Dim colOptCaption As Integer
        Dim TempType As String
        On Error GoTo ErrorHandler
        ' The form-wide key handler sees the key first, and a key code of zero stops all grid
        ' handling.
        Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then Exit Sub
        colOptCaption = 11
        colOptInputValidD = 12
        ' Column 12 holds the validation string. Only the part before '$' is kept, and its first
        ' letter picks the key: "A" rows open on F2 or Delete, "L" and "D" rows on F4 or Delete.
        TempType = get_InputValidationdata(MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptInputValidD), False)
        If eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
            If Mid(TempType, 1, 1) = "A" Then
                If OptionCanBeChanged(MsfgOptionsGrid, MsfgOptionsGrid.Row, MsfgOptionsGrid.Col) = True Then
                    placeControlInOptGrid(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptCaption))
                End If
            End If

        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.F4 Then
            If Mid(TempType, 1, 1) = "L" Or Mid(TempType, 1, 1) = "D" Then
                If OptionCanBeChanged(MsfgOptionsGrid, MsfgOptionsGrid.Row, MsfgOptionsGrid.Col) = True Then
                    placeControlInOptGrid(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptCaption))
                End If
            End If

        ElseIf eventArgs.shift = 0 And eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then
            If Mid(TempType, 1, 1) = "A" Then
                If OptionCanBeChanged(MsfgOptionsGrid, MsfgOptionsGrid.Row, MsfgOptionsGrid.Col) = True Then
                    placeControlInOptGrid(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptCaption))
                    ' Delete on an "A" row focuses the new text box with no selection, then sends
                    ' Shift+Home and a backspace to empty it.
                    Me.txtoptInput.Focus()
                    txtoptInput.SelectionLength = 0
                    SendKeysNew("+{HOME}", False)
                    'now remove all the content
                    SendKeysNew("{BS}", False)
                End If
            ElseIf Mid(TempType, 1, 1) = "L" Or Mid(TempType, 1, 1) = "D" Then
                If OptionCanBeChanged(MsfgOptionsGrid, MsfgOptionsGrid.Row, MsfgOptionsGrid.Col) = True Then
                    placeControlInOptGrid(MsfgOptionsGrid, MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, colOptCaption))
                End If
            End If
        End If
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "MsfgOptionsGrid_KeyDown", False, True)
    End Sub
#End Region

    Private Function OptionCanBeChanged(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef cl As Integer) As Boolean
        Dim DataInGrid_stngNAME As Integer
        Dim DataInGrid_stngLevel As Integer
        Dim DataInGrid_stngSelection As Integer
        Dim col_Level As Integer
        Dim col_scr As Integer
        Dim col_row As Integer
        Dim col_OptionCaption As Integer
        On Error GoTo ErrorHandler
        ' These column indexes are fixed and must match the grid layout, and this function reads
        ' MsfgOptionsGrid directly.
        DataInGrid_stngNAME = 15
        DataInGrid_stngLevel = 12
        DataInGrid_stngSelection = 8
        col_Level = 3
        col_scr = 4
        col_row = 11
        col_OptionCaption = 22

        'check whether editable or not via : input action, datatype L,D and its selection

        Dim strTemp As String
        ' Every Exit Function here returns the default False, so a row with no name or level, or
        ' with "0" in column 11, is never editable; only the Return lines below give True.
        If Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME)) = "" Then Exit Function
        If Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngLevel)) = "" Then Exit Function
        If MsfgOptionsGrid.get_TextMatrix(rw, col_row) = "0" Then Exit Function

        ' its editable in screeen or row tracking (means useragent did not edit here
        If MsfgOptionsGrid.ColSel <> col_scr And MsfgOptionsGrid.ColSel <> col_OptionCaption Then
            ' While CanEdit is 0, POWERUSER and POWERUSERLOGICREQ rows go through the power-user
            ' check and all other rows through CanEditInserverCopy. Once a check passes, CanEdit
            ' is set to 1 and later edits skip these prompts.
            If CanEdit = 0 Then

                If Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "POWERUSERLOGICREQ" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "POWERUSER" Then
                    If Trim(UCase(GetCurSetting(frmmain.MsfgInter(0), "PowerUserLogicReq", 0, False, "", False))) = "YES" Then
                        ' With no power-user login and no web validation, a non-empty PowerUser
                        ' value makes message 1208 ask the user; answering No or failing
                        ' ChkValidUser refuses the edit. An empty PowerUser value lets the edit
                        ' pass.
                        If (PowerUserLoggedIn_ForAll = 0 And WebRetValue_ValidateUser = 0) Then
                            strTemp = GetCurSetting(MsfgOptionsGrid, "PowerUser", 0, False, "", False)
                            If Trim(strTemp) <> "" Then
                                If MsgWelrezo("1208", "", "", "") = MsgBoxResult.Yes Then
                                    If ChkValidUser(False) = False Then Exit Function
                                Else
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Else
                    If CanEditInserverCopy("TOOLS_SETTINGS", False) = False Then Exit Function
                End If
                CanEdit = 1
            End If
            ' Message 1210 is shown on every POWERUSER edit outside columns 4 and 22, even after
            ' CanEdit is 1.
            If Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "POWERUSER" Then
                Call MsgWelrezo("1210", "", "", "")
            End If

            ' Only under GST_Software = 1 and only at the level column: AUTOFILL_PROCESS_FORMULA
            ' currently "NO" asks message 1879 and a No answer refuses, while GST_MASS_GETNAME_GSP
            ' currently "NO" only shows message 1941 without blocking.
            If GST_Software = 1 Then
                If Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "AUTOFILL_PROCESS_FORMULA" Then
                    If cl = col_Level Then
                        If Trim(UCase(GetCurSetting(MsfgOptionsGrid, "AUTOFILL_PROCESS_FORMULA", 0, False, "", False))) = "NO" Then
                            If MsgWelrezo("1879", "", "", "") = MsgBoxResult.No Then Exit Function
                        End If
                    End If
                End If

                If Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "GST_MASS_GETNAME_GSP" Then
                    If cl = col_Level Then
                        If Trim(UCase(GetCurSetting(MsfgOptionsGrid, "GST_MASS_GETNAME_GSP", 0, False, "", False))) = "NO" Then
                            Call MsgWelrezo("1941", "", "", "")
                        End If
                    End If
                End If
            End If
        End If


        ' UnlockWithMsg runs for every column, including 4 and 22, and a False result refuses the
        ' edit.
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Function

        ' Database, server, port, authentication, user, password and SQL file settings are always
        ' refused with message 1451, whatever the column.
        If Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "DATABASE_OPT" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "SVRNAME" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "PORTNUM" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "AUTHENTICATION_OPT" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "UNAME" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "PASSWORDDISP" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "SQL_MDF" Or Trim(UCase(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngNAME))) = "SQL_LDF" Then
            Call MsgWelrezo("1451", "", "", "") 'not possible to edit
            Exit Function
        End If

        'check whether this option can be change in  selectd level or not
        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngSelection))) = "P" Then
            If cl = col_Level Then Return (True)  'can be edit in program level
        ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngSelection))) = opt_PrgAndUserLevel Then
            If cl = col_Level Or cl = col_OptionCaption Then Return (True)  'can be edit in progrm and user level
        ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngSelection))) = "U" Then
            If cl = col_OptionCaption Then Return (True)  'can be edit in user level
        ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(rw, DataInGrid_stngSelection))) = "F" Then
            If cl = col_scr Then Return (True)
        Else
            If cl = col_Level Or cl = col_scr Then Return (True)
        End If

        Exit Function
ErrorHandler:
        ' After an error the failure is logged and the function returns False.
        Call msglog(Err.Description & Space(10) & "OptionCanBeChanged", False, True)
    End Function

    ''' <summary>
    ''' With GetDtype True, returns the text after the first '$', or "" when there is no '$'.
    ''' Otherwise returns the text before it, or the whole string. For "A$N" the two results are "N"
    ''' and "A", and for "L" they are "" and "L".
    ''' </summary>
    Private Function get_InputValidationdata(ByVal inputValidationstr As String, Optional ByRef GetDtype As Boolean = False) As String
        get_InputValidationdata = ""
        On Error GoTo ErrorHandler
        If GetDtype = True Then
            If InStr(1, inputValidationstr, "$") > 0 Then
                get_InputValidationdata = Mid(inputValidationstr, InStr(1, inputValidationstr, "$") + 1)
            End If
        Else
            get_InputValidationdata = inputValidationstr
            If InStr(1, inputValidationstr, "$") > 0 Then
                get_InputValidationdata = Mid(inputValidationstr, 1, InStr(1, inputValidationstr, "$") - 1)
            End If
        End If
        Exit Function
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "get_InputValidationdata", False, True)
    End Function

    Private Sub TimerUserBtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        Dim i As Integer
        On Error GoTo ErrorHandler
        ' The timer disables itself first, so each enabling gives one pass over all user buttons.
        timeruserbtns.Enabled = False
        For i = 0 To PicUserBtns.Count() - 1
            Call PicBtnTransform(PicUserBtns(i), 1)
        Next

        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "frmSettings-TimerUserBtns_Timer", False, True)
    End Sub

    Private Sub txtoptInput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtoptInput.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Col_optType As Integer
        On Error GoTo ErrorHandler
        Dim strTemp As String
        Col_optType = 12
        strTemp = MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, Col_optType)
        ' Ctrl+V arrives as character 22 and is zeroed, so it is rejected below.
        If KeyAscii = 22 Then 'ctrl+v
            KeyAscii = 0
        End If

        ' Escape or Enter hides the editor and returns focus to the grid, but the key still goes
        ' through the filters below.
        If KeyAscii = System.Windows.Forms.Keys.Escape Or KeyAscii = System.Windows.Forms.Keys.Enter Then
            Me.txtoptInput.Visible = False
            MsfgOptionsGrid.Focus()
        End If

        Dim DataInGrid_stngNAME As Integer
        DataInGrid_stngNAME = 15
        ' ROWHEIGHT_SETTINGS accepts only digits and backspace. With nothing selected, a digit is
        ' refused once the text already has three characters, so "120" plus '5' is rejected, while
        ' replacing a selection is allowed.
        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, DataInGrid_stngNAME))) = "ROWHEIGHT_SETTINGS" Then
            If (KeyAscii >= System.Windows.Forms.Keys.D0 And KeyAscii <= System.Windows.Forms.Keys.D9) Or KeyAscii = System.Windows.Forms.Keys.Back Then
                'allow numeric and backspace up to the length limit
                If Len(txtoptInput.SelectedText) = 0 Then
                    If Len(txtoptInput.Text) > 2 And KeyAscii <> System.Windows.Forms.Keys.Back And KeyAscii <> System.Windows.Forms.Keys.Enter Then
                        KeyAscii = 0 'invalid
                    End If
                End If
            Else
                KeyAscii = 0 'invalid
            End If
        ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(MsfgOptionsGrid.Row, DataInGrid_stngNAME))) = "EFILE_PSWD_GTI" Then ' efile passwd is numeric only
            ' EFILE_PSWD_GTI takes digits and backspace with no length limit.
            If (KeyAscii >= System.Windows.Forms.Keys.D0 And KeyAscii <= System.Windows.Forms.Keys.D9) Or KeyAscii = System.Windows.Forms.Keys.Back Then
                'allow numeric and backspace
            Else
                KeyAscii = 0 'invalid
            End If
        End If
        ' The accepted character is left in TxtOptContent for the grid key-press handler.
        If KeyAscii <> 0 Then TxtOptContent = Chr(KeyAscii)
        GoTo EventExitSub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "txtoptInput_KeyPress", False, True)
' Both the normal path and the error path write the result back; a zero marks the key handled so
' the text box drops it, and after an error the original key passes.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtoptInput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtoptInput.Leave
        On Error GoTo ErrorHandler
        ' Leaving the editor runs the same lost-focus routine that the rest of the form uses.
        Call txtOptInputLostFocusEvent()
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "txtoptInput_LostFocus", False, True)
    End Sub

End Class
