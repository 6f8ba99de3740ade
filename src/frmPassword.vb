Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmPassword
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the password that must be matched in two places: the enter-password layout and the
    ''' current-password check in change or remove mode. Both sides are trimmed before comparing, so
    ''' leading or trailing spaces never matter.
    ''' </summary>
    Public strpassword As String
    ''' <summary>
    ''' Copied, trimmed, into the hint question box when the forgot-password path starts, where it
    ''' is shown read-only.
    ''' </summary>
    Public strHintQuestion As String
    ''' <summary>
    ''' Expected hint answer. The forgot-password path compares it, trimmed, with what the user
    ''' types, and a match unlocks either removal or the new-password layout.
    ''' </summary>
    Public strHintAnswer As String
    ''' <summary>
    ''' form_load_manual reads this to pick the first layout: 1 gives layout 1, 2 gives layout 2 and
    ''' 3 gives layout 6. Any other value applies no layout at all. Cmdok_Click and cmdCancel_Click
    ''' also branch on it, so it has to be set before the form loads.
    ''' </summary>
    Public FormShowFor As Byte '1 for passworod gives first time '2 for change password or remove password '3 for enter password '4 for forgot Password and reset password
    ''' <summary>
    ''' Full path of the file being opened. Layout 6 shows only the part after the last backslash.
    ''' If the path contains AutorecoverStr followed by "_temp" (compared without case), the title,
    ''' message and form height switch to their auto-recover variants.
    ''' </summary>
    Public strOpenFileName As String

    Private Sub frmPassword_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Modifier keys sit in the high word of KeyData, so integer division by &H10000 keeps only
        ' them. For Shift+F1, KeyData is &H10070 and the result is 1, so help is not launched;
        ' plain F1 gives 0.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo ErrorHandler
        If KeyCode = System.Windows.Forms.Keys.F1 And Shift = 0 Then
            ' When InstalledSetupOption is 2, help opens only if ChkFeatureAvailable returns True
            ' for the help feature; otherwise the handler exits before launching anything.
            If InstalledSetupOption = 2 Then
                If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then Exit Sub
            End If
            CheckAndShell((curdir1 & "\ST Help\WinHelp.exe"), "", False, AppWinStyle.NormalFocus, -1, "")
        End If
        If KeyCode = 0 Then
            eventArgs.Handled = True
        End If
        Exit Sub
' Every handler in this form ends the same way: the error text, ten spaces and the routine's name
' go to msglog. The error is not rethrown, so a failure leaves the form open in whatever state it
' had reached.
ErrorHandler:
        msglog(Err.Description & Space(10) & "frmPassword_KeyDown", False, True)
    End Sub

    ''' <summary>
    ''' All setup is handed to form_load_manual, whose guard flag makes any repeated call skip the
    ''' setup until the form closes.
    ''' </summary>
    Public Sub frmPassword_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        On Error GoTo ErrorHandler
        form_load_manual()
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "frmPassword_Load", False, True)
    End Sub
    ''' <summary>
    ''' Applies one of six layouts by toggling visibility, captions and titles, then calls
    ''' form_settings to reposition what is visible. The layouts are: 1 set a new password with
    ''' hint, 2 change, 3 remove, 4 answer the hint question, 5 type a new password after a correct
    ''' answer, 6 enter the password to open a file. Values outside 1 to 6 skip the visibility
    ''' changes but still copy tooltips and run the common part of form_settings.
    ''' </summary>
    Private Sub Password_form_settings(ByRef displayIndex As Integer)
        On Error GoTo ErrorHandler

        Select Case displayIndex
            Case 1 'password protection yes
                lblwarning.Visible = True
                txtoldpassword.Visible = False
                lbloldpassword.Visible = False
                txtpassword.Visible = True
                lblPass.Visible = True
                txtConfirm.Visible = True
                lblConfirm.Visible = True
                Frahint.Visible = True
                lblnote.Visible = True
                ' This runs each time layout 1 is applied. The settings line is appended to the
                ' note rather than replacing it, and form_settings enlarges the form under the
                ' same setting to fit the extra text.
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) = "YES" Then
                    lblnote.Text = lblnote.Text & vbCrLf & " If Password protection is not required for all the files, go to 'Tools' menu -> Settings -> select 'No' for 'Compulsory Password protection for files'"
                End If
                cmdforgot.Visible = False
                fraopt.Visible = False
                lblfilename.Visible = False
                lblPass.Text = "Password"
                Me.Text = "Security Settings"
                ' cmdforgot_Click makes the question read-only, so layout 1 restores editing for
                ' entering a new question.
                txtHintQuestion.ReadOnly = False
                ToolTip1.SetToolTip(txtHintQuestion, "If you forget the password, you can recover it by answering the Hint question correctly.")
            Case 2 'change password
                lblwarning.Visible = False
                txtoldpassword.Visible = True
                lbloldpassword.Visible = True
                txtpassword.Visible = True
                lblPass.Visible = True
                txtConfirm.Visible = True
                lblConfirm.Visible = True
                Frahint.Visible = False
                lblnote.Visible = False
                cmdforgot.Visible = True
                fraopt.Visible = True
                lblfilename.Visible = False
                ' Setting Checked raises optChange_CheckedChanged, which reapplies this layout
                ' only once Tag is LOADED. A button that is already checked raises no event, so
                ' this cannot repeat endlessly.
                optChange.Checked = True
                lbloldpassword.Text = "Current Password"
                lblPass.Text = "New Password"
                ' Only the new-password boxes are cleared; the current-password box keeps its text
                ' when switching between change and remove.
                txtpassword.Text = ""
                txtConfirm.Text = ""
                Me.Text = "Change Password"
                ToolTip1.SetToolTip(txtHintQuestion, "")
            Case 3 'remove password
                lblwarning.Visible = False
                txtoldpassword.Visible = True
                lbloldpassword.Visible = True
                ' Removal needs only the current password, so the new and confirm rows are hidden.
                ' Cmdok_Click reads optRemove to choose the removal branch.
                txtpassword.Visible = False
                lblPass.Visible = False
                txtConfirm.Visible = False
                lblConfirm.Visible = False
                Frahint.Visible = False
                lblnote.Visible = False
                cmdforgot.Visible = True
                fraopt.Visible = True
                lblfilename.Visible = False
                optRemove.Checked = True
                lbloldpassword.Text = "Current Password"
                Me.Text = "Remove Password"
                ToolTip1.SetToolTip(txtHintQuestion, "")
            Case 4 'forgot password
                lblwarning.Visible = False
                ' Only the hint frame is shown. cmdforgot_Click has already filled the question
                ' and cleared every input before calling this case, and focus is set before
                ' form_settings moves the controls.
                txtoldpassword.Visible = False
                lbloldpassword.Visible = False
                txtpassword.Visible = False
                lblPass.Visible = False
                txtConfirm.Visible = False
                lblConfirm.Visible = False
                Frahint.Visible = True
                lblnote.Visible = False
                cmdforgot.Visible = False
                fraopt.Visible = False
                lblfilename.Visible = False
                Me.Text = "Forgot Password"
                txtHintAnswer.Focus()
                txtHintAnswer.SelectionLength = 0
                ToolTip1.SetToolTip(txtHintQuestion, "")
            Case 5 'reset password
                lblwarning.Visible = False
                txtoldpassword.Visible = False
                lbloldpassword.Visible = False
                ' This layout is reached after a correct hint answer. Hiding the current-password
                ' box is what lets Cmdok_Click skip the current-password check in change mode on
                ' the next OK.
                txtpassword.Visible = True
                lblPass.Visible = True
                txtConfirm.Visible = True
                lblConfirm.Visible = True
                Frahint.Visible = False
                lblnote.Visible = False
                cmdforgot.Visible = False
                fraopt.Visible = False
                lblfilename.Visible = True
                lblfilename.Text = "Enter new password for the file"
                lblPass.Text = "New Password"
                Me.Text = "Reset Password"
                ToolTip1.SetToolTip(txtHintQuestion, "")
            ' Used when FormShowFor is 3. The confirm box is hidden, and Cmdok_Click relies on
            ' that hidden state to tell this layout apart from layout 5 in the same mode.
            Case 6 'enter module password
                lblwarning.Visible = False
                txtoldpassword.Visible = False
                lbloldpassword.Visible = False
                txtpassword.Visible = True
                lblPass.Visible = True
                txtConfirm.Visible = False
                lblConfirm.Visible = False
                Frahint.Visible = False
                lblnote.Visible = False
                cmdforgot.Visible = True
                fraopt.Visible = False
                lblfilename.Visible = True
                lblPass.Text = "Password"
                ToolTip1.SetToolTip(txtHintQuestion, "")
                If InStr(1, strOpenFileName, AutorecoverStr & "_temp", CompareMethod.Text) = 0 Then
                    ' For C:\x\f.dat, InStrRev finds the last backslash at position 5 and Mid from
                    ' 6 gives f.dat. A name with no backslash makes InStrRev return 0, so Mid from
                    ' 1 keeps the whole string.
                    lblfilename.Text = "'" & Mid(strOpenFileName, InStrRev(strOpenFileName, "\", , CompareMethod.Binary) + 1) & "' is protected."
                    Me.Text = "Welrezo's Software Password"
                Else
                    lblfilename.Text = "This file wasn't saved properly due to improper exit and is being recovered." & vbCrLf & "It is protected."
                    Me.Text = "Welrezo's Software Password - Auto Recover"
                End If
        End Select
        ' The question's tooltip, set or cleared above, is copied to the answer box and both
        ' labels so all four show the same text; in layouts 2 to 6 this clears them.
        ToolTip1.SetToolTip(txtHintAnswer, ToolTip1.GetToolTip(txtHintQuestion))
        ToolTip1.SetToolTip(Label1, ToolTip1.GetToolTip(txtHintQuestion))
        ToolTip1.SetToolTip(Label2, ToolTip1.GetToolTip(txtHintQuestion))
        ' Positions depend on which controls are visible, so layout has to follow the visibility
        ' changes, not precede them.
        Call form_settings(displayIndex)
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "Password_form_settings", False, True)
    End Sub

    ''' <summary>
    ''' Does the work for whichever layout is showing; FormShowFor plus the visibility of the hint
    ''' frame, current-password box and confirm box decide the branch. Results go either to row 1 of
    ''' frmmain.msfg1 (columns 4 to 6 for password, hint question and hint answer) or to
    ''' validPassword and filepassword. Each failed check shows a numbered message, focuses the
    ''' offending box and leaves the form open.
    ''' </summary>
    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo ErrorHandler
        Dim strCFS As String
        Dim strTable As String
        Dim strFieldName As String
        Dim strColumns As String
        If FormShowFor = 1 Then 'first time

            ' The confirmation appears only when SAVE_MIS is NO and PASSWORD_PROTECT is not YES.
            ' Which numbered message is shown depends on GST_Software and, failing that, on
            ' whether ay_First_part is at least 2021. Answering No cancels before any validation.
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "SAVE_MIS", 0, False, "", False))) = "NO" Then
                If Trim(UCase(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) <> "YES" Then
                    If GST_Software = 1 Then
                        If MsgWelrezo("1615", "", "", "") = MsgBoxResult.No Then Exit Sub
                    Else

                        'for AY2021
                        If ay_First_part >= 2021 Then
                            If MsgWelrezo("3053", "", "", "") = MsgBoxResult.No Then Exit Sub
                        Else
                            If MsgWelrezo("29", "", "", "") = MsgBoxResult.No Then Exit Sub
                        End If

                    End If
                End If
            End If

            ' Checks run in a fixed order: password, confirmation, hint question, hint answer.
            ' They stop at the first failure, so only one message appears per click. Values are
            ' trimmed, so a password made only of spaces counts as empty.
            If Trim(txtpassword.Text) = "" Then
                MsgWelrezo("966", "", "", "")
                txtpassword.Text = ""
                txtpassword.Focus()
                txtpassword.SelectionLength = 0
                Exit Sub
            End If

            ' On a mismatch only the confirm box is cleared; the typed password is kept.
            If Trim(txtpassword.Text) <> Trim(txtConfirm.Text) Then
                MsgWelrezo("967", "", "", "")
                txtConfirm.Text = ""
                txtConfirm.Focus()
                txtConfirm.SelectionLength = 0
                Exit Sub
            End If

            If Trim(txtHintQuestion.Text) = "" Then
                MsgWelrezo("968", "", "", "")
                txtHintQuestion.Focus()
                txtHintQuestion.SelectionLength = 0
                Exit Sub
            End If

            If Trim(txtHintAnswer.Text) = "" Then
                MsgWelrezo("969", "", "", "")
                txtHintAnswer.Focus()
                txtHintAnswer.SelectionLength = 0
                Exit Sub
            End If


            ' With SAVE_MIS set to NO, protecting the file also removes its stored rows, keyed by
            ' row 0, column 34. Nothing is deleted when that cell is blank.
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "SAVE_MIS", 0, False, "", False))) = "NO" Then
                If Trim(frmmain.msfg1.get_TextMatrix(0, 34)) <> "" Then
                    strFieldName = Trim(frmmain.msfg1.get_TextMatrix(0, 34))
                    strCFS = frmmain.msfg1.get_TextMatrix(0, 3)
                    If GST_Software = 0 Then
                        strTable = "MIS"
                        ' The table name is MIS plus the 4th and the last character of the row 0,
                        ' column 3 cell. For ABCDEF this gives MISDF. A non-empty cell shorter
                        ' than 4 characters gives MIS plus just its last character.
                        strCFS = VB.Mid(strCFS, 4, 1) & VB.Mid(strCFS, Len(strCFS), 1)
                        ' Bit 0 of DatabaseType picks the statement form: plain DELETE FROM when
                        ' set, DELETE * FROM otherwise. In both forms single quotes in the key are
                        ' doubled, so A'B becomes A''B inside the literal.
                        If (DatabaseType And 1) = 1 Then
                            strColumns = "Delete from " & strTable & strCFS & " where AssesseeKey = '" & Replace(strFieldName, "'", "''") & "'"
                            ExecuteQuery(strColumns, conmis)
                        Else
                            strColumns = "Delete * from " & strTable & strCFS & " where AssesseeKey = '" & Replace(strFieldName, "'", "''") & "'"
                            ExecuteQuery(strColumns, conmis)
                        End If

                        ' The deletion is written to the update log with the table name and the
                        ' key.
                        SaveMisUpdationINUpdationLog(strTable & strCFS, strFieldName, "DELETE", "", False, False)
                    End If
                    ' MDIItax.msfgMISData is emptied whenever the key cell is non-blank, even when
                    ' GST_Software is not 0 and no delete ran.
                    If MDIItax.msfgMISData.Rows > 0 Then MDIItax.msfgMISData.Rows = 0
                End If
            End If
            ' Trimmed values are stored, which matches the trimmed comparisons used in the other
            ' modes.
            frmmain.msfg1.set_TextMatrix(1, 4, Trim(txtpassword.Text))
            frmmain.msfg1.set_TextMatrix(1, 5, Trim(txtHintQuestion.Text))
            frmmain.msfg1.set_TextMatrix(1, 6, Trim(txtHintAnswer.Text))
            Call setflags_forfile_edit(False)
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
        Else 'for change / remove password

            ' Outside first-time mode the hint frame is shown by the forgot-password layout, so
            ' this branch handles a typed hint answer.
            If Frahint.Visible = True Then
                If Trim(txtHintAnswer.Text) = "" Then
                    MsgWelrezo("970", "", "", "")
                    txtHintAnswer.Focus()
                    txtHintAnswer.SelectionLength = 0
                    Exit Sub
                End If
                ' A correct answer does one of two things. In change/remove mode with Remove
                ' selected, it removes protection at once. Otherwise it moves to layout 5 for a
                ' new password, which hides the hint frame so the next OK lands in the lower
                ' branch.
                If Trim(txtHintAnswer.Text) = Trim(Me.strHintAnswer) Then
                    If FormShowFor = 2 Then
                        If optRemove.Checked Then
                            ' Removal needs one more confirmation; answering No leaves the form
                            ' open in the hint layout.
                            If MsgWelrezo("971", "", "", "") = MsgBoxResult.Yes Then
                                ' Blanking columns 4 to 6 removes the password, question and
                                ' answer together.
                                frmmain.msfg1.set_TextMatrix(1, 4, "")
                                frmmain.msfg1.set_TextMatrix(1, 5, "")
                                frmmain.msfg1.set_TextMatrix(1, 6, "")
                                Call setflags_forfile_edit(False)
                                If Not Me.IsHandleCreated Then Me.Select()
                                Me.Close()
                            End If
                        Else
                            Password_form_settings(5)
                            txtpassword.Focus()
                            txtpassword.SelectionLength = 0
                        End If
                    Else
                        Password_form_settings(5)
                        txtpassword.Focus()
                        txtpassword.SelectionLength = 0
                    End If
                Else
                    MsgWelrezo("972", "", "", "")
                    txtHintAnswer.Focus()
                    txtHintAnswer.SelectionLength = 0
                    Exit Sub
                End If
            Else
                If FormShowFor = 2 Then
                    ' The current-password box is hidden in layout 5, so after a correct hint
                    ' answer this check is skipped. In layouts 2 and 3 the typed value must equal
                    ' strpassword.
                    If txtoldpassword.Visible Then
                        If Trim(Me.strpassword) <> Trim(txtoldpassword.Text) Then
                            MsgWelrezo("973", "", "", "")
                            txtoldpassword.Focus()
                            txtoldpassword.SelectionLength = 0
                            Exit Sub
                        End If
                    End If

                    ' Remove mode needs only the verified current password, then the same numbered
                    ' confirmation used after a correct hint answer.
                    If optRemove.Checked Then
                        If MsgWelrezo("971", "", "", "") = MsgBoxResult.Yes Then
                            frmmain.msfg1.set_TextMatrix(1, 4, "")
                            frmmain.msfg1.set_TextMatrix(1, 5, "")
                            frmmain.msfg1.set_TextMatrix(1, 6, "")
                            Call setflags_forfile_edit(False)
                            If Not Me.IsHandleCreated Then Me.Select()
                            Me.Close()
                        End If
                    Else
                        If Trim(txtpassword.Text) = "" Then
                            MsgWelrezo("966", "", "", "")
                            txtpassword.Focus()
                            txtpassword.SelectionLength = 0
                            Exit Sub
                        End If
                        If Trim(txtpassword.Text) <> Trim(txtConfirm.Text) Then
                            MsgWelrezo("967", "", "", "")
                            txtConfirm.Focus()
                            txtConfirm.SelectionLength = 0
                            Exit Sub
                        End If
                        ' Only column 4 changes; the stored hint question and answer stay as they
                        ' were.
                        frmmain.msfg1.set_TextMatrix(1, 4, Trim(txtpassword.Text))
                        Call setflags_forfile_edit(False)
                        If Not Me.IsHandleCreated Then Me.Select()
                        Me.Close()
                    End If
                ElseIf FormShowFor = 3 Then
                    If txtConfirm.Visible = False Then
                        If Trim(txtpassword.Text) = "" Then
                            ' An empty entry shows a message and keeps the form open. There is no
                            ' Exit Sub, but nothing else runs before the end.
                            MsgWelrezo("974", "", "", "")
                            txtpassword.Focus()
                            txtpassword.SelectionLength = 0
                        Else
                            If Trim(Me.strpassword) <> Trim(txtpassword.Text) Then
                                MsgWelrezo("975", "", "", "")
                                txtpassword.Focus()
                                txtpassword.SelectionLength = 0
                            Else 'show this process
                                ' validPassword becomes 1 only on a match. The form then closes
                                ' without touching the stored password or calling
                                ' setflags_forfile_edit.
                                validPassword = 1
                                If Not Me.IsHandleCreated Then Me.Select()
                                Me.Close()
                            End If
                        End If
                    Else
                        If Not Trim(txtpassword.Text) = "" Then
                            If Not Trim(txtpassword.Text) = Trim(txtConfirm.Text) Then
                                MsgWelrezo("967", "", "", "")
                                txtConfirm.Focus()
                                txtConfirm.SelectionLength = 0
                                Exit Sub
                            Else
                                ' After a hint reset the new password goes to filepassword rather
                                ' than to the grid, and setflags_forfile_edit is called, unlike
                                ' the plain match above.
                                validPassword = 1
                                filepassword = Trim(txtpassword.Text)
                                Call setflags_forfile_edit(False)
                                If Not Me.IsHandleCreated Then Me.Select()
                                Me.Close()
                            End If
                        Else
                            MsgWelrezo("966", "", "", "")
                            txtpassword.Focus()
                            txtpassword.SelectionLength = 0
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "cmdOK_Click", False, True)
    End Sub

    ''' <summary>
    ''' Starts the hint path from layouts 2, 3 or 6, where this button is visible, and is blocked
    ''' while ExportDataToTDS is 1. Clearing every box keeps text typed before the switch from
    ''' carrying into the reset step.
    ''' </summary>
    Private Sub cmdforgot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdforgot.Click
        On Error GoTo ErrorHandler

        If ExportDataToTDS = 1 Then
            MsgBoxvb6("This option is unavailable while exporting data to TDS.", MsgBoxStyle.Information, ProductTitle)
            Exit Sub
        End If

        txtHintQuestion.Text = Trim(Me.strHintQuestion)
        ' Read-only because the question is only displayed here; layout 1 makes it editable again.
        txtHintQuestion.ReadOnly = True
        txtHintAnswer.Text = ""
        txtConfirm.Text = ""
        txtpassword.Text = ""
        txtoldpassword.Text = ""
        Password_form_settings(4)
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "cmdforgot_Click", False, True)
    End Sub

    ''' <summary>
    ''' Resetting IsfrmPasswordLoad lets form_load_manual run its setup again on the next load. The
    ''' name is also removed from the list that set_loadedformslist added it to.
    ''' </summary>
    Private Sub frmPassword_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrorHandler
        IsfrmPasswordLoad = 0
        Unset_loadedformslist(Me.Name)

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "FrmPassword_Unload", False, True)
    End Sub

    ''' <summary>
    ''' With the hint frame showing, Cancel steps back instead of closing, except in first-time
    ''' mode. Change/remove mode returns to whichever option is checked, and enter-password mode
    ''' returns to layout 6; any other FormShowFor does nothing. With the frame hidden, including
    ''' layout 5, Cancel closes the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        On Error GoTo ErrorHandler
        If Frahint.Visible = True Then
            If FormShowFor = 1 Then
                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
            ElseIf FormShowFor = 2 Then
                If optChange.Checked = True Then
                    Password_form_settings(2)
                Else
                    Password_form_settings(3)
                End If
            ElseIf FormShowFor = 3 Then
                Password_form_settings(6)
            End If
        Else
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
        End If
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
    End Sub

    Private Sub optChange_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optChange.CheckedChanged
        ' CheckedChanged fires for the button being cleared as well as the one being set, so only
        ' the newly checked button acts. eventSender is late-bound, which compiles under Option
        ' Strict Off.
        If eventSender.Checked Then

            On Error GoTo ErrorHandler
            If IsInitializing Then
                Exit Sub
            End If
            ' Tag becomes LOADED only at the end of form_load_manual, so checks made while the
            ' first layout is applied do not rerun the layout.
            If Me.Tag = "LOADED" Then
                Password_form_settings(2)
            End If
            Exit Sub
ErrorHandler:
            msglog(Err.Description & Space(10) & "optChange_Click", False, True)
        End If
    End Sub

    Private Sub optRemove_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optRemove.CheckedChanged
        If eventSender.Checked Then

            On Error GoTo ErrorHandler
            If IsInitializing Then
                Exit Sub
            End If
            If Me.Tag = "LOADED" Then
                ' Same guards as optChange_CheckedChanged; this one switches to the remove layout.
                Password_form_settings(3)
            End If
            Exit Sub
ErrorHandler:
            msglog(Err.Description & Space(10) & "optRemove_Click", False, True)
        End If
    End Sub
    ''' <summary>
    ''' Positions controls for a layout from Password_form_settings, in the form's VB6 user scale: X
    ''' spans 6239.3 units over 443 pixels, Y spans 3039.84 units over 343. One unit is about 0.071
    ''' pixel across and 0.113 pixel down. Most lines convert a control's position to units, add a
    ''' fixed offset and convert back, stacking each control below the previous one. The function
    ''' returns no value.
    ''' </summary>
    Private Function form_settings(ByVal display_index As Integer)
        On Error GoTo ErrorHandler

        ' 120 units is about 8.5 pixels. Every other label, the hint frame and the button row are
        ' aligned from this left edge.
        lblPass.Left = VB6.ToPixelsUserX(120, 0, 6239.3, 443)
        Select Case display_index
            Case 1
                lblwarning.Top = VB6.ToPixelsUserY(100, 0, 3039.84, 343)
                lblwarning.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 30, 0, 6239.3, 443)
                txtpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblwarning.Top, 0, 3039.84, 343) + VB6.FromPixelsUserHeight(lblwarning.Height, 3039.84, 343) + 50, 0, 3039.84, 343)

                ' A label is centred vertically by adding half the height difference to the
                ' textbox Top. A 400-unit box with a 200-unit label puts the label 100 units
                ' lower.
                lblPass.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblPass.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                ' Rows are 300 units apart, about 34 pixels.
                txtConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                lblConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtConfirm.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblConfirm.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                Frahint.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(Frahint.Top, 0, 3039.84, 343) + 650, 0, 3039.84, 343)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 1800, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                lblnote.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                lblnote.Left = VB6.ToPixelsUserX(1300, 0, 6239.3, 443)
                Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(lblnote.Top, 0, 3039.84, 343) + 2500)
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(txtpassword.Width, 6239.3, 443) + 600)
                ' This is the same setting that made Password_form_settings append to the note, so
                ' the form grows taller and the note wider and further left to fit the longer
                ' text.
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) = "YES" Then
                    Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(lblnote.Top, 0, 3039.84, 343) + 3200)
                    lblnote.Left = VB6.ToPixelsUserX(500, 0, 6239.3, 443)
                    lblnote.Width = VB6.ToPixelsUserWidth(VB6.FromPixelsUserWidth(lblnote.Width, 6239.3, 443) + 1500, 6239.3, 443)
                End If

            Case 2
                ' Change and remove both start with the option frame at the top. Remove then drops
                ' the new-password rows and puts OK 350 units below the current password instead
                ' of below the confirm box.
                fraopt.Top = VB6.ToPixelsUserY(80, 0, 3039.84, 343)
                fraopt.Left = VB6.ToPixelsUserX(1200, 0, 6239.3, 443)
                txtoldpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(fraopt.Top, 0, 3039.84, 343) + 250, 0, 3039.84, 343)
                lbloldpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtoldpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtoldpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lbloldpassword.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                txtpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtoldpassword.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                lblPass.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblPass.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                txtConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                lblConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtConfirm.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblConfirm.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + 350, 0, 3039.84, 343)


                ' The button row runs Forgot, OK, Cancel, each starting 600 units after the
                ' previous one's right edge.
                cmdforgot.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 700, 0, 6239.3, 443)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdforgot.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdforgot.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)

                Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1900)
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(txtpassword.Width, 6239.3, 443) + 600)
            Case 3
                fraopt.Top = VB6.ToPixelsUserY(80, 0, 3039.84, 343)
                fraopt.Left = VB6.ToPixelsUserX(1200, 0, 6239.3, 443)
                txtoldpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(fraopt.Top, 0, 3039.84, 343) + 250, 0, 3039.84, 343)
                lbloldpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtoldpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtoldpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lbloldpassword.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)

                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtoldpassword.Top, 0, 3039.84, 343) + 350, 0, 3039.84, 343)
                cmdforgot.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 700, 0, 6239.3, 443)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdforgot.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdforgot.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1500)
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(txtpassword.Width, 6239.3, 443) + 600)


            Case 4
                ' Only the hint frame and the buttons are placed; OK sits 650 units below the
                ' frame's top.
                Frahint.Top = VB6.ToPixelsUserY(100, 0, 3039.84, 343)
                Frahint.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(Frahint.Top, 0, 3039.84, 343) + 650, 0, 3039.84, 343)
                Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1500)
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(Frahint.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(Frahint.Width, 6239.3, 443) + 600)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 1800, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
            Case 5
                lblfilename.Top = VB6.ToPixelsUserY(100, 0, 3039.84, 343)
                lblfilename.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
                txtpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblfilename.Top, 0, 3039.84, 343) + 225, 0, 3039.84, 343)
                lblPass.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblPass.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                txtConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + 300, 0, 3039.84, 343)
                txtConfirm.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443), 0, 6239.3, 443)
                lblConfirm.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtConfirm.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblConfirm.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtConfirm.Top, 0, 3039.84, 343) + 350, 0, 3039.84, 343)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 1800, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1700)
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(txtpassword.Width, 6239.3, 443) + 600)


            Case 6
                lblfilename.Top = VB6.ToPixelsUserY(100, 0, 3039.84, 343)
                lblfilename.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
                txtpassword.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblfilename.Top, 0, 3039.84, 343) + VB6.FromPixelsUserY(lblfilename.Top, 0, 3039.84, 343) + VB6.FromPixelsUserHeight(lblfilename.Height, 3039.84, 343), 0, 3039.84, 343)
                txtpassword.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 1600, 0, 6239.3, 443)
                lblPass.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + (VB6.FromPixelsUserHeight(txtpassword.Height, 3039.84, 343) - VB6.FromPixelsUserHeight(lblPass.Height, 3039.84, 343)) / 2, 0, 3039.84, 343)
                cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(txtpassword.Top, 0, 3039.84, 343) + 350, 0, 3039.84, 343)
                cmdforgot.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443) + 500, 0, 6239.3, 443)
                cmdok.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdforgot.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdforgot.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                cmdcancel.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(cmdok.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(cmdok.Width, 6239.3, 443) + 600, 0, 6239.3, 443)
                ' The auto-recover message is taller, so the form gets 150 more units of height.
                If InStr(1, strOpenFileName, AutorecoverStr & "_temp", CompareMethod.Text) = 0 Then
                    Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1450)
                Else
                    Me.Height = VB6.TwipsToPixelsY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343) + 1600)
                End If
                Me.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443) + VB6.FromPixelsUserWidth(txtpassword.Width, 6239.3, 443) + 600)

        End Select
        ' Cancel and Forgot always share OK's row, whichever layout ran.
        cmdcancel.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343), 0, 3039.84, 343)
        cmdforgot.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(cmdok.Top, 0, 3039.84, 343), 0, 3039.84, 343)
        lblConfirm.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
        lbloldpassword.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
        Frahint.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblPass.Left, 0, 6239.3, 443), 0, 6239.3, 443)
        txtConfirm.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(txtpassword.Left, 0, 6239.3, 443), 0, 6239.3, 443)
        ' Centres the form vertically against frmmain's height, in twips. On first load
        ' form_load_manual then calls CenterToScreen, which sets the final position.
        Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmmain.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
        Exit Function
ErrorHandler:
        msglog(Err.Description & Space(10) & "form_settings", False, True)
    End Function
    ''' <summary>
    ''' Exposes the designer's component collection to callers.
    ''' </summary>
    Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
    ''' <summary>
    ''' set_loadedformslist is called every time, but once IsfrmPasswordLoad is 1 later calls return
    ''' before any setup until frmPassword_FormClosed resets it. The steps run in order: textbox
    ''' heights are fixed first because the layouts read them, then the layout is applied, then Tag
    ''' is set so option events start reacting, then the form is centred once its size is known.
    ''' </summary>
    Public Sub form_load_manual()
        On Error GoTo ErrorHandler
        Call set_loadedformslist(Me.Name)

        If IsfrmPasswordLoad = 1 Then Exit Sub
        IsfrmPasswordLoad = 1

        ' With AutoSize off, the textboxes keep the 405-twip height set below; the layout code
        ' centres labels against these heights.
        txtHintAnswer.AutoSize = False
        txtHintQuestion.AutoSize = False
        txtConfirm.AutoSize = False
        txtpassword.AutoSize = False
        txtoldpassword.AutoSize = False
        txtHintAnswer.Height = VB6.TwipsToPixelsY(405)
        txtHintQuestion.Height = VB6.TwipsToPixelsY(405)
        txtConfirm.Height = VB6.TwipsToPixelsY(405)
        txtpassword.Height = VB6.TwipsToPixelsY(405)
        txtoldpassword.Height = VB6.TwipsToPixelsY(405)
        lblwarning.Text = "Caution: If you lose or forget both the password and the hint answer, password cannot be recovered later and you cannot open the file. 'Welrezo' will not be able to help you to recover the password. It is advisable to keep a list of passwords and their corresponding file names in a safe place.(Remember: Passwords are case-sensitive)"
        If FormShowFor = 1 Then
            Password_form_settings(1)
        ElseIf FormShowFor = 2 Then
            Password_form_settings(2)
        ElseIf FormShowFor = 3 Then
            Password_form_settings(6)
        End If
        Me.Tag = "LOADED"
        CenterToScreen()

        ' The icon is read from the icons folder under curdir1. If the file is missing, the error
        ' reaches the handler after layout and centring are already done.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "frmpassword_form_load_manual", False, True)
    End Sub
End Class
