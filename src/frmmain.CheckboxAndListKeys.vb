' Handles keyboard and mouse events for the main form's check boxes, its two-entry lstPin dropdown
' and the salary-item list, along with form activation, panel visibility, a one-line status file
' writer and an e-verify menu dispatch. Most key handlers turn Enter into a Tab keystroke through
' SendKeysNew, so focus moves to the next control. A choice in lstPin is copied into txtname(22)
' or txtname(21), followed by Select_postOfc_Locality and Save_PincodeDetails, and from a later
' ay_First_part onward by Save_AutoSelectIdentification. Gridfocus is held True around each of
' those programmatic text changes. Every routine traps errors with On Error GoTo and reports
' through msglog with a routine label appended after spaces.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ServiceModel
Imports System.ComponentModel

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"
#End Region

    ''' <summary>
    ''' Takes the key code by reference in the older style. Only Keys.Return (13) triggers the Tab.
    ''' Other keys pass through unchanged because KeyAscii is never modified here.
    ''' </summary>
    Private Sub chkLongterm_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "chkLongterm_KeyPress", False, True)
    End Sub
    Private Sub chkOthersource_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "chkOthersource_KeyPress", False, True)
    End Sub
    Private Sub ChkProfession_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "ChkProfession_KeyPress", False, True)
    End Sub

    Private Sub chkSalary_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "chkSalary_KeyPress", False, True)
    End Sub
    Private Sub ChkSelfoccupied_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & Space(10) & "ChkSelfoccupied_KeyPress", False, True)
    End Sub
    ''' <summary>
    ''' Event-bound form of the same Enter-to-Tab rule. KeyChar is turned into an integer, and at
    ''' EventExitSub it is written back. Handled is set only when KeyAscii is 0, which this handler
    ''' never sets, so the keystroke itself still reaches the check box.
    ''' </summary>
    Private Sub chkSenior_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles chkSenior.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHand

        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        GoTo EventExitSub

ErrHand:
        msglog(Err.Description & Space(10) & "chkSenior_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub chkShortterm_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "chkShortterm_KeyPress", False, True)
    End Sub
    Private Sub chkSpecialbusiness_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "chkSpecialbusiness_KeyPress", False, True)
    End Sub
    Private Sub frmmain_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo ErrHand
        ' AvoidfrmActivated = 1 suppresses the whole handler. frmmain_loadcompleted works as a
        ' one-shot flag: it is cleared here, so the rest runs only on the first activation after
        ' each time it becomes True.
        If AvoidfrmActivated = 1 Then Exit Sub
        If frmmain_loadcompleted = False Then Exit Sub
        frmmain_loadcompleted = False

        ' A pending AvoidMainActv consumes this activation: the flag is reset and nothing else
        ' runs.
        If AvoidMainActv = True Then
            AvoidMainActv = False
            Exit Sub
        End If
        ' AvoidMainActv is held True while MdiParent is assigned, so an Activated call raised
        ' during the assignment returns at the check above. It is then restored, which here is
        ' always False because a True value already returned.
        Dim oldAvoidMainActv As Boolean
        oldAvoidMainActv = AvoidMainActv
        AvoidMainActv = True
        MdiParent = MDIItax
        AvoidMainActv = oldAvoidMainActv

        If ExeRunningInHiddenMode = 0 Then
            liknTextBoxAction()
        End If

        ' The upload follow-up runs once and its flag is cleared afterwards. If the call raises an
        ' error, ErrHand skips the reset and the flag stays True.
        If form3cd_flow_after_upload Then
            ChkandCallProcessIndexes("FORM_3CD_UPLOAD", False, "", False)
            form3cd_flow_after_upload = False
        End If
        Exit Sub
ErrHand:
        NWERR_reopen = False
        msglog(Err.Description & Space(10) & "frmmain_Activate", False, True)
    End Sub
    ''' <summary>
    ''' Maintains two one-line, comma-separated OTP.txt files, one under curdir1 and one under
    ''' CurUserAPPpath. Each is read first and then rewritten. cur_file_no mirrors whichever handle
    ''' is open so ErrHand can close it; it is 0 when no file is open.
    ''' </summary>
    Private Sub WriteOTPCompletionStatus2File()
        On Error GoTo ErrHand
        Dim cur_file_no As Integer
        Dim myFileSystemObject As New Scripting.FileSystemObject
        Dim OTPCompletionStatusMessage, curline As String
        Dim fileNumber As Integer
        OTPCompletionStatusMessage = ""
        ' The first file is rewritten only when the running flag matches the current GST_Software
        ' mode. When the file is missing or empty, only the current mode's half of the pair is
        ' written and the other half is left empty. Any existing line, whatever it holds, is
        ' replaced by both halves.
        If (GST_Software = 0 And bAppOTPRunning_saral = 1) Or (GST_Software = 1 And bAppOTPRunning_gst = 1) Then
            If myFileSystemObject.FileExists(curdir1 & "\OTP.txt") = True Then
                fileNumber = FreeFile()
                FileOpen(fileNumber, curdir1 & "\OTP.txt", OpenMode.Input, , OpenShare.Shared)
                cur_file_no = fileNumber
                If Not EOF(fileNumber) Then
                    OTPCompletionStatusMessage = LineInput(fileNumber)
                End If
                FileClose(fileNumber)
                cur_file_no = 0
            End If
            ' Output mode truncates the file, so the read above has to finish and close first, or
            ' its line would be lost.
            fileNumber = FreeFile()
            FileOpen(fileNumber, curdir1 & "\OTP.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            cur_file_no = fileNumber
            If OTPCompletionStatusMessage = "" Then
                If GST_Software = 1 Then
                    PrintLine(fileNumber, ",GST")
                Else
                    PrintLine(fileNumber, "CAERP,")
                End If
            Else
                PrintLine(fileNumber, "CAERP,GST")
            End If
            FileClose(fileNumber)
            cur_file_no = 0
        End If
        ' The second file records OneTimeProc_saral and OneTimeProc_gst as "saral,gst". A blank or
        ' missing file gets both values. Otherwise only the current mode's half is replaced and
        ' the other half is kept.
        If OneTimeProc <> 0 Then
            OTPCompletionStatusMessage = ""
            fileNumber = FreeFile()
            If myFileSystemObject.FileExists(CurUserAPPpath & "\OTP.txt") = True Then
                FileOpen(fileNumber, CurUserAPPpath & "\OTP.txt", OpenMode.Input, , OpenShare.Shared)
                cur_file_no = fileNumber
                If Not EOF(fileNumber) Then
                    OTPCompletionStatusMessage = LineInput(fileNumber)
                End If
                FileClose(fileNumber)
                cur_file_no = 0
            End If
            fileNumber = FreeFile()
            FileOpen(fileNumber, CurUserAPPpath & "\OTP.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            cur_file_no = fileNumber
            If Trim(OTPCompletionStatusMessage) = "" Then
                PrintLine(fileNumber, OneTimeProc_saral & "," & OneTimeProc_gst)
            Else
                If GST_Software = 1 Then
                    ' Keeps the text up to and including the first comma. Example: existing "A,B"
                    ' gives InStr 2, Mid gives "A,", and the line becomes "A," followed by
                    ' OneTimeProc_gst. With no comma, InStr is 0, curline is empty, and only
                    ' OneTimeProc_gst is written.
                    curline = Mid(OTPCompletionStatusMessage, 1, InStr(1, OTPCompletionStatusMessage, ","))
                    PrintLine(fileNumber, curline & OneTimeProc_gst)
                Else
                    ' Keeps the text from the first comma onward. Example: "A,B" gives ",B", and
                    ' OneTimeProc_saral is placed before it.
                    curline = Mid(OTPCompletionStatusMessage, InStr(1, OTPCompletionStatusMessage, ","))
                    PrintLine(fileNumber, OneTimeProc_saral & curline)
                End If
            End If
            FileClose(fileNumber)
            cur_file_no = 0
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "WriteOTPCompletionStatus2File", False, True)
        ' Under Option Strict Off a nonzero handle counts as True, so only a handle still open
        ' when the error struck is closed.
        If cur_file_no Then
            FileClose(cur_file_no)
        End If
    End Sub

    ''' <summary>
    ''' In fullmode the grid msfg1 gives up or regains exactly frapanel's height, so the grid and
    ''' panel share the same space. The Visible checks stop repeated calls from shifting the height
    ''' twice. Example: grid 400 px, panel 100 px; showing gives 300, and showing again leaves 300.
    ''' Outside fullmode only visibility changes.
    ''' </summary>
    Public Sub panelvisible(ByRef vis As Boolean)
        On Error GoTo ErrHand
        If fullmode Then
            If vis Then
                If Not frapanel.Visible Then msfg1.Height = (VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfg1.Height) - (VB6.PixelsToTwipsY(frapanel.Height)))))
                frapanel.Visible = True
            Else
                If frapanel.Visible Then msfg1.Height = (VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfg1.Height) + (VB6.PixelsToTwipsY(frapanel.Height)))))
                frapanel.Visible = False
            End If
        Else
            If vis Then
                frapanel.Visible = True
            Else
                frapanel.Visible = False
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "panelvisible", False, True)
    End Sub
    ''' <summary>
    ''' When avoiduser_action returns True, KeyAscii becomes 0 and the key is swallowed through
    ''' Handled. Otherwise "&gt;au" is appended to proc_stack and the key goes to FormKeyPressEvent.
    ''' Whatever value KeyAscii holds afterwards is written back to the event.
    ''' </summary>
    Private Sub frmmain_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHand
        If avoiduser_action("frmmain_KeyPress") Then
            KeyAscii = 0
            GoTo EventExitSub
        Else
            proc_stack = proc_stack & ">au"
        End If
        FormKeyPressEvent(KeyAscii)
        GoTo EventExitSub

ErrHand:
        msglog(Err.Description & Space(10) & "frmmain_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Clicking the frame closes open dropdowns. The lstPin pair is hidden only when GST_Software
    ''' is 0.
    ''' </summary>
    Private Sub Frame2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Frame2.Click
        On Error GoTo ErrHand
        lstsalaryitems.Visible = False
        If GST_Software = 0 Then lstPin(0).Visible = False
        If GST_Software = 0 Then lstPin(1).Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Frame2_Click", False, True)
    End Sub
    Private Sub Frame3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Frame3.Click
        On Error GoTo ErrHand
        lstsalaryitems.Visible = False
        If GST_Software = 0 Then lstPin(0).Visible = False
        If GST_Software = 0 Then lstPin(1).Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Frame3_Click", False, True)
    End Sub
    ''' <summary>
    ''' Index comes from the lstPin control array. Gridfocus is saved so that ErrHand can restore it
    ''' if an error strikes while it is forced True.
    ''' </summary>
    Private Sub lstPin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstPin.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = lstPin.GetIndex(eventSender)
        Dim curtxt1 As Integer

        Dim gridfocusold As Boolean
        On Error GoTo ErrHand

        gridfocusold = Gridfocus
        ' ay_First_part is compared as a string, ordinally, so "2023" < "2024" holds. Below that
        ' value the key passes through untouched.
        If ay_First_part < "2024" Then GoTo EventExitSub

        ' Acts only while curtxt points at txtname(21) or txtname(22). curtxt1 keeps that index
        ' for the restore further down.
        If curtxt = 21 Or curtxt = 22 Then
            curtxt1 = CShort(curtxt)

            ' Escape closes the list without choosing anything and puts the caret at the end of
            ' the text box.
            If KeyAscii = System.Windows.Forms.Keys.Escape Then 'escape to exit without selecting dropdown
                lstPin(Index).Visible = False
                txtname(CShort(curtxt)).Focus()
                txtname(CShort(curtxt)).SelectionStart = Len(txtname(CShort(curtxt)).Text)

            ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
                Gridfocus = True
                txtname(CShort(curtxt)).Text = Trim(lstPin(Index).Text)
                Gridfocus = False
                txtname(CShort(curtxt)).Focus()
                txtname(CShort(curtxt)).SelectionStart = Len(txtname(CShort(curtxt)).Text)

                lstPin(Index).Visible = False
                If curtxt = 22 Then
                    Select_postOfc_Locality(txtname(8).Text, 1, CShort(curtxt), "[Post office Name]", "trim([Locality Name])")
                Else
                    Select_postOfc_Locality(txtname(8).Text, 0, CShort(curtxt), "[Locality Name]", "")
                End If
                ' curtxt is reset from the copy taken at entry, so Save_PincodeDetails receives
                ' the field this key was for even if the calls above changed curtxt.
                curtxt = curtxt1
                Save_PincodeDetails(CShort(curtxt))

                ' From "2050" onward, txtname(19) takes the state name parsed from
                ' msfg1.TextMatrix(8, 17) only when txtname(8), 22 and 21 are all non-blank.
                ' Otherwise txtname(19) is cleared.
                If ay_First_part >= "2050" Then
                    If Trim(txtname(8).Text) <> "" And Trim(txtname(22).Text) <> "" And Trim(txtname(21).Text) <> "" Then
                        Gridfocus = True
                        txtname(19).Text = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%", "", False, "")
                        Gridfocus = False
                    Else
                        Gridfocus = True
                        txtname(19).Text = ""
                        Gridfocus = False
                    End If
                    Save_AutoSelectIdentification(CShort(curtxt), "NO")
                End If
            Else
                ' Any other key is forwarded to the text box: focus returns there and the
                ' character, or "{BS}" for Backspace, is re-sent. KeyAscii is zeroed so the list
                ' ignores the key, and the list closes, so typing while the list has focus still
                ' edits the field.
                txtname(CShort(curtxt)).Focus()
                txtname(CShort(curtxt)).SelectionLength = 0

                If KeyAscii <> System.Windows.Forms.Keys.Back Then
                    SendKeysNew(Chr(KeyAscii), False)
                Else
                    SendKeysNew("{BS}", False)
                End If
                KeyAscii = 0
                lstPin(Index).Visible = False
            End If
        End If
        GoTo EventExitSub

ErrHand:
        Gridfocus = gridfocusold
        msglog(Err.Description & Space(10) & "lstPin_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Closes the list whenever focus leaves it, but only from "2024" onward.
    ''' </summary>
    Private Sub lstPin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPin.Leave
        Dim Index As Integer = lstPin.GetIndex(eventSender)

        On Error GoTo ErrHand
        If ay_First_part < "2024" Then Exit Sub
        If lstPin(Index).Visible Then lstPin(Index).Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstPin_LostFocus", False, True)
    End Sub
    Private Sub lstPin_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstPin.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = lstPin.GetIndex(eventSender)
        Dim gridfocusold As Boolean
        On Error GoTo ErrHand
        If ay_First_part < "2024" Then Exit Sub
        gridfocusold = Gridfocus

        ' Unlike the key handler, the list index chooses the field here, not curtxt: entry 0
        ' always fills txtname(22). Entry 1 fills txtname(21) only from "2050" onward, and before
        ' that a click on it just closes it.
        If Index = 0 Then
            Gridfocus = True
            txtname(22).Text = Trim(lstPin(Index).Text)
            Gridfocus = False
            Select_postOfc_Locality(txtname(8).Text, 1, 22, "[Post office Name]", "trim([Locality Name])")
            Save_PincodeDetails(22)
            Save_AutoSelectIdentification(22, "NO")
        ElseIf Index = 1 Then
            If ay_First_part >= "2050" Then
                Gridfocus = True
                txtname(21).Text = Trim(lstPin(Index).Text)
                Gridfocus = False
                Select_postOfc_Locality(txtname(8).Text, 0, 21, "[Locality Name]", "")
                Save_PincodeDetails(21)
                Save_AutoSelectIdentification(21, "NO")
            End If
        End If
        lstPin(Index).Visible = False

        ' Fills the state name under the same three-field rule as the Enter path. Here, though, an
        ' incomplete set leaves txtname(19) unchanged instead of clearing it.
        If ay_First_part >= "2050" Then
            If Trim(txtname(8).Text) <> "" And Trim(txtname(22).Text) <> "" And Trim(txtname(21).Text) <> "" Then
                Gridfocus = True
                txtname(19).Text = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%STATE_NAME%M%", "%E%", "", False, "")
                Gridfocus = False
            End If
        End If
        Exit Sub
ErrHand:
        Gridfocus = gridfocusold
        msglog(Err.Description & Space(10) & "lstPin_MouseUp", False, True)
    End Sub
    Private Sub lstsalaryitems_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstsalaryitems.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' KeyData divided by &H10000 leaves the modifier bits, so 1 means Shift alone. Shift with
        ' Control or Alt gives a different value and does nothing.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo ErrHand
        ' Only in fullmode, with Shift alone, does KeyCode 40 or 41 move focus to txtinput and
        ' re-send Chr(KeyCode) there.
        If fullmode Then
            If Shift = 1 Then
                If KeyCode = 40 Or KeyCode = 41 Then
                    txtinput.Focus()
                    txtinput.SelectionLength = 0
                    SendKeysNew(Chr(KeyCode), False)
                End If
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyDown", False, True)
    End Sub
    Private Sub lstsalaryitems_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstsalaryitems.Leave
        On Error GoTo ErrHand
        ' Outside fullmode the salary list closes when it loses focus. In fullmode it stays
        ' visible.
        If Not fullmode And lstsalaryitems.Visible Then lstsalaryitems.Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstsalaryitems_LostFocus", False, True)
    End Sub
    Public Sub imgclosefile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgclosefile.Click
        On Error GoTo ErrHand
        ' dontgolostfocus is raised for the length of the close. The close goes to cmdclose_Click
        ' when FrmXML is showing, and to imgclosefile_ClickEvent otherwise. ErrHand does not clear
        ' the flag.
        dontgolostfocus = True
        If FrmXML.Visible Then
            cmdclose_Click(cmdclose, New System.EventArgs())
        Else
            imgclosefile_ClickEvent()
        End If
        dontgolostfocus = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "imgclosefile_Click", False, True)
    End Sub
    Public Sub Mnu_everifyReturn_Click(ByRef Index As Integer)
        On Error GoTo ErrHand
        ' Dispatches on the Tag of the clicked menu item. For the five online tags,
        ' BlockOnlineFeatures returning True stops the action; otherwise everify_in_chrome is
        ' called with the same tag. Either outcome ends the routine. A tag with no matching case
        ' does nothing.
        Select Case MDIItax.Mnu_everifyReturn(Index).Tag

            Case "ENTER_EVC"
                If BlockOnlineFeatures("ENTER_EVC", "") Then Exit Sub
                If everify_in_chrome("ENTER_EVC") Then Exit Sub

            Case "GENERATE_EVC"
                If BlockOnlineFeatures("GENERATE_EVC", "") Then Exit Sub
                If everify_in_chrome("GENERATE_EVC") Then Exit Sub

            Case "GENERATE_ADHAAR_OTP"
                If BlockOnlineFeatures("GENERATE_ADHAAR_OTP", "") Then Exit Sub
                If everify_in_chrome("GENERATE_ADHAAR_OTP") Then Exit Sub

            Case "EVC_WITHOUT_LOGIN"
                If BlockOnlineFeatures("EVC_WITHOUT_LOGIN", "") Then Exit Sub
                If everify_in_chrome("EVC_WITHOUT_LOGIN") Then Exit Sub

            Case "EVERIFY_PREVYEAR"
                If BlockOnlineFeatures("EVERIFY_PREVYEAR", "") Then Exit Sub
                If everify_in_chrome("EVERIFY_PREVYEAR") Then Exit Sub

            Case "EVC_HELP"
                ' Starts WinHelp.exe from the "ST Help" folder under curdir1, opened at the
                ' bookmark stored under the EVC_Help_Bookmark constant.
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("EVC_Help_Bookmark", ""), False, AppWinStyle.NormalFocus, -1, "")

        End Select

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Mnu_everifyReturn_Click", False, True)
    End Sub

End Class
