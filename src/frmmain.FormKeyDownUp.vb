' Turns keystrokes on the main form into toolbar clicks, menu actions, dialogs and grid searches,
' and lets the key-up of the main grid and the xml grid reach the code-grid handler.
' FormKeyDownEvent passes the key to formtogrid first. Alt keys are then mapped to Toolbar(2)
' buttons, a single ElseIf chain handles one combination, an ITR follow-up step runs, and last
' comes the Alt fast search for income heads. Shift uses the codes 1 for Shift, 2 for Ctrl and 4
' for Alt. Many branches write zero back into the ByRef KeyCode so the caller gets zero. Shared
' fields such as focus_flag, proc_stack and fullmode carry state between these handlers and the
' rest of the form.
Option Strict Off
Option Explicit On

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Also checks GST_Software, which acts as a mode switch: when it is 1, many income-tax
    ''' shortcuts leave the whole sub at once, and some keys take a GST-only path.
    ''' </summary>
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo errHandler
        Dim elect_cal_val As Integer
        Dim wait_count As Integer
        Dim ITR_shorts As Boolean
        ' While an import or TDS export is running, every shortcut is ignored, so no action can
        ' start in the middle of it.
        If importall = 5 Or ExportDataToTDS = 1 Or IsConvertorImport() = True Or importall = 8 Or importall = 9 Or importall = 13 Then 'Item import
            Exit Sub
        End If
        ' Runs before any shortcut is matched, with the same ByRef KeyCode and Shift.
        formtogrid(Me, msfg1, KeyCode, Shift)
        If Shift = 4 Then
            ' The value -1 means "no Toolbar(2) button". Any other value is used straight as the
            ' item index.
            elect_cal_val = -1
            Select Case KeyCode
                Case System.Windows.Forms.Keys.E 'Alt+E
                    elect_cal_val = 0
                Case System.Windows.Forms.Keys.Q 'Alt+Q
                    If GST_Software = 1 Then Exit Sub
                    elect_cal_val = 1
                Case System.Windows.Forms.Keys.P 'Alt+P
                    elect_cal_val = 2
                Case System.Windows.Forms.Keys.M 'Alt+M 
                    elect_cal_val = 3
                Case System.Windows.Forms.Keys.I 'Alt+I
                    elect_cal_val = 4
                Case System.Windows.Forms.Keys.D0 'Alt+0
                    elect_cal_val = 5
                Case System.Windows.Forms.Keys.S 'Alt+S
                    ' Alt+S picks button 6 only in GST mode. Otherwise it stays -1 and is left for
                    ' the head search at the end of the sub.
                    If GST_Software = 1 Then elect_cal_val = 6
                Case Else
                    elect_cal_val = -1
            End Select
            ' KeyCode is not cleared in this block, so a key like Alt+M also reaches the Alt+M
            ' minimize branch further down after its toolbar click.
            If Not elect_cal_val = -1 Then
                focus_flag = False
                ' The DoEvents calls around Focus let the focus events run before the wait loop.
                ' The loop itself never yields, so it only runs out a fixed 1001 passes unless
                ' focus_flag is already True.
                System.Windows.Forms.Application.DoEvents()
                msfgfocus.Focus()
                System.Windows.Forms.Application.DoEvents()
                wait_count = 0
                Do While focus_flag = False
                    If wait_count > 1000 Then
                        Exit Do
                    Else
                        wait_count = wait_count + 1
                    End If
                Loop
                ' proc_stack gathers short markers of which path ran; this path adds ">ap".
                proc_stack = proc_stack & ">ap"
                Toolbar2_ButtonClick(Toolbar(2).Items(elect_cal_val))
                focus_flag = False
                ' In compact mode the caret goes back to the first name box with no text selected
                ' after the button action.
                If fullmode = False Then
                    txtname(0).Focus()
                    txtname(0).SelectionLength = 0
                End If
            End If
        End If
        If KeyCode = System.Windows.Forms.Keys.F5 And Shift = 0 Then  'F5
            ' Zeroed before the action so the caller sees the key as consumed, even if the called
            ' routine fails into the handler.
            KeyCode = 0
            If GST_Software = 1 Then
                GSTNext_Window()
            Else
                changemode()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then 'F9
            If GST_Software = 1 Then Exit Sub
            ' toolbar_index finds the button by its key name, and the click only happens when that
            ' button is enabled. KeyCode is left unchanged here.
            If Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "ERETURN")).Enabled = True Then
                Toolbar1_ButtonClick(Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "ERETURN")))
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.M And Shift = 4 Then 'Minisize All Forms
            KeyCode = 0
            minimizeselect()
        ElseIf KeyCode = System.Windows.Forms.Keys.N And Shift = 2 Then 'Ctrl + N
            KeyCode = 0
            mnunew_Click(mnunew, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.Z And Shift = 2 Then 'Ctrl + Z
            ' Undo and redo apply only in full mode. In compact mode the key is not cleared.
            If fullmode = True Then
                KeyCode = 0
                FrmMainUndoEvent(0)
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Y And Shift = 2 Then 'Ctrl + Y
            If fullmode = True Then
                KeyCode = 0
                FrmMainRedoEvent(0)
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.O And Shift = 2 Then 'Ctrl + O
            KeyCode = 0
            proc_stack = proc_stack & ">aq"
            openselect(False, False, "", 0, "", 0)
        ElseIf KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then  'F7
            ' If the formula check returns 0, the sub exits with KeyCode still set, and the
            ' options dialog is not opened.
            If valid_formula_proces() = 0 Then Exit Sub
            KeyCode = 0
            mnusubtools_Click_event("OPTIONS")
        ElseIf KeyCode = System.Windows.Forms.Keys.S And Shift = 2 Then 'Ctrl + S
            KeyCode = 0
            saveselect(False, "", "", False)
        ElseIf KeyCode = System.Windows.Forms.Keys.F And Shift = 2 Then 'Ctrl + F
            If msfgxml.Visible = False Then
                KeyCode = 0
                proc_stack = proc_stack & ">ar"
                mnuopengrid_Click()
            Else
                KeyCode = 0
                ' Integer division picks the grid to search: values 0 to 14 give msfgxml, 15 to 29
                ' give msfgWarning (for example 17 \ 15 = 1), and any other value opens no find
                ' dialog.
                If xml_err_view \ 15 = 0 Then
                    FrmFind.fndshow(FrmFind, msfgxml, 1)
                ElseIf xml_err_view \ 15 = 1 Then
                    FrmFind.fndshow(FrmFind, msfgWarning, 1)
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.P And Shift = 2 Then 'Ctrl + P
            KeyCode = 0
            If GST_Software = 1 Then Exit Sub
            printselect() 'Ctrl + P
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 And Shift = 1 Then 'Shift + F1
            saveas_process()
            KeyCode = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.W And Shift = 2 Then  'Ctrl + W
            ' The form is closed before KeyCode is zeroed. The write-back still happens unless the
            ' exit raises an error.
            mnuexit_Click(mnuexit, New System.EventArgs())
            KeyCode = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then 'F8
            If GST_Software = 1 Then Exit Sub
            If Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "PAPERRETURN")).Enabled = True Then
                Toolbar1_ButtonClick(Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "PAPERRETURN")))
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then 'F6
            ' Runs the close routine before opening the assessment-year status tool.
            cmdclose_Click_Event(False)
            mnusubtools_Click_event("STATUS_ASSTYEAR")
        ElseIf KeyCode = System.Windows.Forms.Keys.R And Shift = 2 Then 'Ctrl + R
            mnucalculator_Click()
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 And Shift = 0 Then 'F1
            Show_Assessee_IT_Help()
        ElseIf KeyCode = System.Windows.Forms.Keys.I And Shift = 2 Then 'Ctrl + I ITR
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            SetFocusBeforePopup()
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "ITR")))
            focus_flag = False
            If fullmode = False Then
                txtname(0).Focus()
            End If
            ' The selection is reset in both modes, but focus only moves in compact mode.
            txtname(0).SelectionLength = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.B And Shift = 2 Then 'Ctrl + B Balance sheet
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            SetFocusBeforePopup()
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "TB")))
        ElseIf KeyCode = System.Windows.Forms.Keys.D And Shift = 2 Then 'Ctrl + D Form 3CD
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "3CD")))
        ElseIf KeyCode = System.Windows.Forms.Keys.T And Shift = 2 Then 'Ctrl + T
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "IT")))
        ElseIf KeyCode = System.Windows.Forms.Keys.L And Shift = 2 Then 'Ctrl + L
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "PL")))
        ElseIf KeyCode = System.Windows.Forms.Keys.G And Shift = 2 And GST_Software = 0 Then 'Ctrl + G
            KeyCode = 0
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "GST")))
        ElseIf KeyCode = 77 And Shift = 2 Then 'Ctrl + M
            If GST_Software = 1 Then Exit Sub
            ' Big-firm licences get no MISC shortcut when ay_First_part is 2018 or later.
            If (BigFirmLic > 0 Or BigFirmType > 0) And ay_First_part > 2017 Then Exit Sub

            KeyCode = 0
            SetFocusBeforePopup()
            proc_stack = proc_stack & ">as"
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "MISC")))
            focus_flag = False
        ElseIf KeyCode = System.Windows.Forms.Keys.OemQuestion And Shift = 2 Or KeyCode = System.Windows.Forms.Keys.Divide And Shift = 2 Then 'Ctrl + /
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "BS")))
        ElseIf (KeyCode = System.Windows.Forms.Keys.D1 Or KeyCode = System.Windows.Forms.Keys.NumPad1) And Shift = 2 And InStr(1, "," & str_forms, ",1,") > 0 Then        'Ctrl + 1
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ' The Boolean result decides whether the enter-details step runs after the chain.
            ITR_shorts = ItrShortcuts(1)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D2 Or KeyCode = System.Windows.Forms.Keys.NumPad2) And Shift = 2 And InStr(1, "," & str_forms, ",2,") > 0 Then  'Ctrl + 2
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(2)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D3 Or KeyCode = System.Windows.Forms.Keys.NumPad3) And Shift = 2 And InStr(1, "," & str_forms, ",3,") > 0 Then 'Ctrl + 3
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(3)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D4 Or KeyCode = System.Windows.Forms.Keys.NumPad4) And Shift = 2 And InStr(1, "," & str_forms, ",4,") > 0 Then 'Ctrl + 4
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(4)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D5 Or KeyCode = System.Windows.Forms.Keys.NumPad5) And Shift = 2 And InStr(1, "," & str_forms, ",5,") > 0 Then 'Ctrl + 5
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(5)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D6 Or KeyCode = System.Windows.Forms.Keys.NumPad6) And Shift = 2 And InStr(1, "," & str_forms, ",6,") > 0 Then 'Ctrl + 6
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(6)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D7 Or KeyCode = System.Windows.Forms.Keys.NumPad7) And Shift = 2 And InStr(1, "," & str_forms, ",7,") > 0 Then 'Ctrl + 7
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(7)
        ElseIf (KeyCode = System.Windows.Forms.Keys.D8 Or KeyCode = System.Windows.Forms.Keys.NumPad8) And Shift = 2 And InStr(1, "," & str_forms, ",8,") > 0 Then 'Ctrl + 8
            If GST_Software = 1 Then Exit Sub
            KeyCode = 0
            ITR_shorts = ItrShortcuts(8)
        ElseIf KeyCode = System.Windows.Forms.Keys.F10 Then 'F10
            KeyCode = 0
            impcon = 37
            frmblankforms.ShowDialog()
            ' If the dialog is no longer loaded after it closes, its instance is disposed.
            If Not IsFormLoaded("frmblankforms") Then
                Disposeforms(frmblankforms)
            End If
            impcon = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.D9 And Shift = 4 Then
            ' In GST mode, Alt+9 and Alt+4 both open the annual return button. Alt+9 works only
            ' when the forms box does not hold CMP-08, and Alt+4 only when it does.
            If GST_Software = 1 Then
                If FormIn_FormsTextbox("CMP-08", False, "") = False Then
                    Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "ANNUALRETURN")))
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.D4 And Shift = 4 Then
            If GST_Software = 1 Then
                If FormIn_FormsTextbox("CMP-08", False, "") = True Then
                    Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "ANNUALRETURN")))
                End If
            End If
        End If
        ' ITR_shorts is only True after one of the Ctrl+digit branches, and only if ItrShortcuts
        ' returned True.
        If ITR_shorts = True Then
            toolbar_enterdetailsclick(False, False, "")
        End If

        'Fast Search for Head Code
        If GST_Software <> 1 Then
            If fullmode Then
                If Shift = 4 Then
                    Select Case KeyCode
                        Case System.Windows.Forms.Keys.S 'Alt + S 
                            searchhead(msfg1, CShort(salaryhead.Value))
                        Case System.Windows.Forms.Keys.H 'Alt + H
                            searchhead(msfg1, CShort(househead.Value))
                        Case System.Windows.Forms.Keys.B 'Alt + B
                            searchhead(msfg1, CShort(businesshead.Value))
                        Case System.Windows.Forms.Keys.C 'Alt + C
                            searchhead(msfg1, CShort(capitalgainhead.Value))
                        Case System.Windows.Forms.Keys.O 'Alt + O
                            searchhead(msfg1, CShort(othersourceshead.Value))
                    End Select
                End If
            End If
        End If
        Exit Sub
errHandler:
        ' Any run-time error is logged together with the procedure name, and the sub then ends
        ' with no shortcut retried.
        msglog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
    End Sub
    ''' <summary>
    ''' On key-up, keys go to the code-grid handler only in full mode. Otherwise key-up does
    ''' nothing.
    ''' </summary>
    Public Sub FormKeyUpEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo errHandler
        If fullmode Then
            Code_Grid_KeyDown(KeyCode, Shift, msfg1, Me.Name)
        End If
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "FormKeyUpEvent", False, True)
    End Sub

    ''' <summary>
    ''' Sends the xml grid's key-up code and modifier state to the shared key-up handler, passing
    ''' the event fields by reference.
    ''' </summary>
    Private Sub msfgxml_KeyUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgxml.KeyUpEvent
        On Error GoTo errHandler
        Call FormKeyUpEvent(e.keyCode, e.shift)


        If e.keyCode = 0 Then Exit Sub

        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "MSFgxml_KeyUpEvent", False, True)
    End Sub
End Class
