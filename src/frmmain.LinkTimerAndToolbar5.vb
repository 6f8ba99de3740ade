' Runs a polling timer, the Form 10B/10BB e-return menu items, the e-filing password submenu and
' the support-query launcher. When GST_Software is 1, the timer keeps a tick counter in its Tag as
' "#KEY$value|" pairs and starts the mass GST download and import on the twentieth tick. In any
' other mode it fires once to finish linked-window navigation. mnuWelrezoService_clickEvent builds
' a "#key$value|" command text, passes it through Create_CmdTxtFile_ForWinWeb and launches
' WinWebMsg.exe. Toolbar5_ButtonClick and QueryManager_PendingReply both route into that method.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In GST mode the Tag carries FORMNAME, VALUE (tick count), GSTIN and FINYEAR between ticks,
    ''' so clearing the Tag cancels the pending import.
    ''' </summary>
    Public WithEvents timerLinkWindow As System.Windows.Forms.Timer
	
    Private Sub timerLinkWindow_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timerLinkWindow.Tick
        On Error GoTo errHandler
        Dim myargname As String
        Dim count As Integer
        Dim tmpFormname As String

        ' Only the GST branch uses the Tag; the other branch does its work on a single tick and
        ' stops the timer.
        If GST_Software = 1 Then
            ' An empty Tag means nothing is queued, so the timer switches itself off.
            If Trim(timerLinkWindow.Tag) = "" Then
                timerLinkWindow.Enabled = False
                Exit Sub
            End If
            'if pb6, don't proceed with linked window validation for other GSTIN available, but not imported at start time
            If UCase(Trim(getArgColVal("GSTIN", timerLinkWindow.Tag))) = UCase(Trim(Replace(get_result_from_formula(msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) And Trim(getArgColVal("FINYEAR", timerLinkWindow.Tag)) = ay_First_part & "-" & Mid(AssYear, 8, 2) Then
                ' This block runs only while the Tag's GSTIN and FINYEAR still match the grid's
                ' GSTIN (spaces removed, upper-cased) and the year built from ay_First_part and
                ' two characters of AssYear; any mismatch cancels the queue below.
                myargname = "VALUE"
                ' A non-numeric VALUE makes CShort raise an error, which jumps to errHandler with
                ' the Tag and timer left as they were.
                count = CShort(getArgColVal(myargname, timerLinkWindow.Tag))
                myargname = "FORMNAME"
                tmpFormname = getArgColVal(myargname, timerLinkWindow.Tag)

                count = count + 1

                ' Each tick adds one to the count, so a Tag holding VALUE$19 reaches 20 and
                ' triggers the import. Counting from 0, the import comes on the twentieth tick.
                If count = 20 Then
                    ' These early exits leave the Tag unchanged, so the next tick again computes
                    ' 20 and retries until frmfbt is loaded and no child window is open.
                    If Not IsFormLoaded("frmfbt", "") Then Exit Sub
                    If inchildwindow Then Exit Sub
                    ' The Tag is cleared and the timer stopped before the import is called, so any
                    ' later tick sees an empty Tag and stops instead of starting the import again.
                    timerLinkWindow.Tag = ""
                    timerLinkWindow.Enabled = False
                    gst_mass_download_and_import(tmpFormname, "TIMER")
                Else
                    ' The Tag is rebuilt from scratch with the new count and the current GSTIN and
                    ' year, in the "#KEY$value|" form that getArgColVal reads back.
                    timerLinkWindow.Tag = ""
                    timerLinkWindow.Tag = timerLinkWindow.Tag & "#" & "FORMNAME" & "$" & tmpFormname & "|"
                    timerLinkWindow.Tag = timerLinkWindow.Tag & "#" & "VALUE" & "$" & count & "|"
                    timerLinkWindow.Tag = timerLinkWindow.Tag & "#" & "GSTIN" & "$" & UCase(Trim(Replace(get_result_from_formula(msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) & "|"
                    timerLinkWindow.Tag = timerLinkWindow.Tag & "#" & "FINYEAR" & "$" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "|"
                    timerLinkWindow.Enabled = True
                    Exit Sub
                End If
            Else
                timerLinkWindow.Tag = ""
                timerLinkWindow.Enabled = False
            End If
        Else
            ' Disabling first makes this branch one-shot, whatever happens after it.
            timerLinkWindow.Enabled = False
            If LinkedwindowOpen = 1 Then
                If fraprogress.Visible Then pBarIncrement(ProgressBar2, 10)
                proc_stack = proc_stack & ">cm"
                Linkedwindow_LocateRow("Main", MDIItax.MsfgLinkedwindow)
                clearLinkedwindowDetails()

                ' For years before 2021, the row is located and details are cleared, but nothing
                ' returns to 3CD.
                If ay_First_part < 2021 Then Exit Sub

                ' Unless 3CD navigation is active or suppressed, the grd3CD grid is unloaded and
                ' the "3CD" button of toolbar 4 is clicked in code; both flags are then reset.
                If Frm3cdnavigation = 0 And AvoidBackTo3CD = False Then
                    'delete the frm3cd grid
                    MsfgInter.Unload(grd3CD)
                    Toolbar4_ButtonClick(Toolbar(4).Items(toolbar_index(Toolbar(4), "3CD")), False)
                    AvoidNav_NextLink = False
                    DelNotenterdSubtbl = False
                End If
            End If
        End If

        Exit Sub
errHandler:
        ' The handler logs the error and clears linked-window details, but it does not stop the
        ' timer.
        msglog(Err.Description & Space(10) & "timerLinkWindow_Timer", False, True)
        clearLinkedwindowDetails()
    End Sub

    ''' <summary>
    ''' The applicability and read-only checks run while the item is still enabled. After them the
    ''' item is disabled during generation and re-enabled on every later exit, including an error.
    ''' </summary>
    Sub mnuform10beReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10beReturn.Click
        On Error GoTo ErrorHandler

        If ThisFeatureApplicable("10B", False, "") = False Then Exit Sub
        If CheckReadOnlyFile Then Exit Sub

        mnuform10beReturn.Enabled = False
        If BlockFeatures("10BERETURN", "10B", True) = True Then
            mnuform10beReturn.Enabled = True
            Exit Sub
        End If
        OtherFormEReturnGeneration("FORM10B", 0)
        mnuform10beReturn.Enabled = True
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "mnuform10beReturn_Click", False, True)
        mnuform10beReturn.Enabled = True
    End Sub
    ''' <summary>
    ''' Follows the same disable/re-enable pattern as the 10B handler, for Form 10BB.
    ''' </summary>
    Sub mnuform10bbeReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10bbeReturn.Click
        On Error GoTo ErrorHandler

        If ThisFeatureApplicable("10BB", False, "") = False Then Exit Sub
        If CheckReadOnlyFile Then Exit Sub

        mnuform10bbeReturn.Enabled = False
        If BlockFeatures("10BBERETURN", "10BB", True) = True Then
            mnuform10bbeReturn.Enabled = True
            Exit Sub
        End If
        OtherFormEReturnGeneration("FORM10BB", 0)
        mnuform10bbeReturn.Enabled = True
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "mnuform10bbeReturn_Click", False, True)
        mnuform10bbeReturn.Enabled = True
    End Sub
    Sub mnuOnlineArray_Password_Click(ByRef Index As Integer)
        On Error GoTo errHandler
        ' Dispatches on the upper-cased menu Tag; any other Tag does nothing.
        Select Case UCase(MDIItax.mnuOnlineArray_Password(Index).Tag)
            Case "CHANGEITPW"
                If BlockOnlineFeatures("CHANGEITPW", "") Then Exit Sub
                Dim Login_Successful As Boolean
                ' For a password change, the Chrome check must pass before the login flow is
                ' started for the current AssYear.
                If ChromeVersionValid(2, False, Login_Successful, False, "", False, False, False) Then
                    LoginToIT_Chrom("CHANGEITPW", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
                Else
                    If Login_Successful Then Exit Sub
                End If
            Case "FORGOTPW"
                If BlockOnlineFeatures("FORGOTPW", "") Then Exit Sub
                If ChromeVersionValid(1, False, False, False, "", False, False, False) Then LoginToIT_Chrom("FORGOTPW", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
            Case "PSSWORDEXPORT"
                PassworExportToXl(False)
            Case "DELPASS"
                ' Deletion proceeds only when CanEditInserverCopy allows it.
                If CanEditInserverCopy("DELETEPASSWORD", False) = False Then Exit Sub
                DeleteEfilingPassword(False, False)
            Case "PASSWORDIMPORT"
                ' impcon is set before the modal form opens. If the form is no longer loaded after
                ' the dialog closes, it is disposed.
                impcon = 30
                frmblankforms.ShowDialog()
                If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
        End Select
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Password_Click", False, True)
    End Sub
    ''' <summary>
    ''' Optional ByRef parameters let callers pass values through unchanged.
    ''' QueryManager_PendingReply uses waitetime and RequestToWeb, and the raise-query flags decide
    ''' whether the helper window is shown.
    ''' </summary>
    Sub mnuWelrezoService_clickEvent(ByVal fromMenu As Boolean, Optional ByRef waitetime As String = "", Optional ByRef RequestToWeb As String = "", Optional ByRef PrintScreenrequired As Boolean = True, Optional ByRef FrmSrc As Object = Nothing, Optional ByVal flgRaiseQryMainReg As Boolean = False, Optional ByVal Commandline As String = "", Optional ByRef raisequery_splerr As Boolean = False, Optional ByVal auto_query_str As String = "")
        On Error GoTo errHandler
        Dim cmdText As String = "", tmpPanNum As String = ""
        Dim fp_extfilepath As String = ""
        Dim Chrom_Ver As String
        Dim tempValue As String = ""
        Dim Login_Successful As Boolean

        Dim objFs As New Scripting.FileSystemObject

        ' When launched from the menu while WinWebMsg is already running and a saved screenshot
        ' exists, message 1400 is shown; any answer other than Yes aborts before a new capture
        ' overwrites that state.
        If PrintScreenrequired Then
            If fromMenu Then
                If IsExeRunning("WinWebMsg.exe", curdir1 & "\SupportPrg\WinWebMsg", 0, 0, False, False) Then
                    If objFs.FileExists(CurUserAPPpath & "\" & "QM_Printscreen.bmp") Then
                        If MsgWelrezo("1400", "", "", "") <> vbYes Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' Without a source form the current window is captured; otherwise the given form is
            ' captured.
            If FrmSrc Is Nothing Then
                currentWindowPrintScreen(True, "", Nothing)
            Else
                currentWindowPrintScreen(False, "", FrmSrc)
            End If
        End If
        getRegisteredAstYr(tmpPanNum, False)
        ' cmdText starts empty, so every pair appended below follows whatever
        ' retCmndLineForWINWEBMSG leaves in it.
        Call retCmndLineForWINWEBMSG(cmdText, fromMenu, True, RequestToWeb, False, fp_extfilepath)
        cmdText = cmdText & "#" & "regKey" & "$" & tmpPanNum & "|"
        cmdText = cmdText & "#" & "CallManager" & "$" & "YES" & "|"
        ' Only menu launches attach the last two blackbox messages, falling back to today's log.
        ' Msgwinman messages are added only when TimeDiffWithinThreeMinutes accepts their entry.
        If fromMenu Then
            If Trim(LastandPrevMsg(0)) <> "" Then
                cmdText = cmdText & "#" & "LastBlackbox" & "$" & LastandPrevMsg(0) & "|"
            Else
                cmdText = cmdText & "#" & "LastBlackbox" & "$" & getTodaysBlackboxerr_fromlog(False) & "|"
            End If
            If Trim(LastandPrevMsg(1)) <> "" Then
                cmdText = cmdText & "#" & "LastButOneBlackbox" & "$" & LastandPrevMsg(1) & "|"
            Else
                cmdText = cmdText & "#" & "LastButOneBlackbox" & "$" & getTodaysBlackboxerr_fromlog(True) & "|"
            End If

            If TimeDiffWithinThreeMinutes(LastandPrevMsg(2)) Then
                cmdText = cmdText & "#" & "LastMsgwinman" & "$" & LastandPrevMsg(2) & "|"
            End If
            If TimeDiffWithinThreeMinutes(LastandPrevMsg(3)) Then
                cmdText = cmdText & "#" & "LastButOneMsgwinman" & "$" & LastandPrevMsg(3) & "|"
            End If
        End If

        If Trim(waitetime) <> "" Then cmdText = cmdText & "#" & "waitetime" & "$" & waitetime & "|"

        ' A stored last-query date is sent only when Label1(13) has text. When it is blank, the
        ' launch below saves today's date under the same key instead.
        If Trim(Label1(13).Text) <> "" Then
            Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "SLNO_BLNAK_QUERY_DATE", tempValue, "", Nothing)
            If Trim(tempValue) <> "" Then cmdText = cmdText & "#" & "SlNoBlnkLastQueryDate" & "$" & tempValue & "|"
        End If

        cmdText = cmdText & "#" & "AppPath_PcName" & "$" & GetAppPCName() & "|"
        cmdText = cmdText & "#" & "ServerType" & "$" & ServerType & "|"

        ' Chrome version, default browser and encrypted config version are sent only when
        ' BigFirmLic is 0. The "Chrome Version- " prefix is added only when Login_Successful comes
        ' back true.
        If BigFirmLic = 0 Then
            Chrom_Ver = GetChromeVersion(Login_Successful, False, "")
            If Login_Successful Then
                Chrom_Ver = "Chrome Version- " & Chrom_Ver
            End If
            cmdText = cmdText & "#" & "ChromeVersion" & "$" & Chrom_Ver & "|"
        End If

        If BigFirmLic = 0 Then
            cmdText = cmdText & "#" & "DefaultBrowser" & "$" & GetDefaultBrowserof_PC_and_Software() & "|"
            cmdText = cmdText & "#" & "ConfigVersion" & "$" & AsciiEncrypt(CStr(GetWebConfigValue("versionDetails")), 0, "mnuWelrezoService_clickEvent") & "|"
        End If

        If raisequery_splerr Then cmdText = cmdText & "#" & "RaiseQrySpecialError" & "$" & "YES" & "|"

        If Trim(auto_query_str) <> "" Then
            cmdText = cmdText & "#" & "AutoQry_FromSw" & "$" & auto_query_str & "|"
        End If

        ' Commandline is appended raw, so callers must pass it already in "#key$value|" form.
        If flgRaiseQryMainReg Then
            cmdText = cmdText & "#" & "RaiseQryMainReg" & "$" & "YES" & "|"
            cmdText = cmdText & Commandline
        End If

        cmdText = cmdText & GetSettingsBasedOnIDs()

        ' The text returned by Create_CmdTxtFile_ForWinWeb replaces cmdText and is what the
        ' executable receives.
        cmdText = Create_CmdTxtFile_ForWinWeb(cmdText, fp_extfilepath)
        ' With setup option 2 the launch also needs the REF1 feature; otherwise it always happens.
        ' Raise-query and special-error requests run hidden, and all others run with normal focus.
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "REF1", True, False) Then
                If Trim(Label1(13).Text) = "" Then Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "SLNO_BLNAK_QUERY_DATE", VB6.Format(Today, "dd-MMM-yyyy"), "", Nothing, False, False, False)

                If flgRaiseQryMainReg Or raisequery_splerr Then
                    Call CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg" & "\" & "WinWebMsg.exe", cmdText, False, vbHide, -1, "")
                Else
                    Call CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg" & "\" & "WinWebMsg.exe", cmdText, False, vbNormalFocus, -1, "")
                End If
            End If
        Else
            If Trim(Label1(13).Text) = "" Then Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "SLNO_BLNAK_QUERY_DATE", VB6.Format(Today, "dd-MMM-yyyy"), "", Nothing, False, False, False)
            If flgRaiseQryMainReg Or raisequery_splerr Then
                Call CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg" & "\" & "WinWebMsg.exe", cmdText, False, vbHide, -1, "")
            Else
                Call CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg" & "\" & "WinWebMsg.exe", cmdText, False, vbNormalFocus, -1, "")
            End If
        End If

        CheckAndCallInternetRelatedProcess(False)
        objFs = Nothing
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "mnuWelrezoService_clickEvent", False, True)
    End Sub

    ''' <summary>
    ''' The screenshot is taken here before ProcessBeforeToolBarClick, so the call below passes
    ''' PrintScreenrequired as False to avoid capturing twice.
    ''' </summary>
    Sub Toolbar5_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton)
        On Error GoTo errHandler
        Dim objFs As New Scripting.FileSystemObject
        If UCase(Trim(Button.Tag)) = "CALLMANAGER" Then
            If IsExeRunning("WinWebMsg.exe", curdir1 & "\SupportPrg\WinWebMsg", 0, 0, False, False) Then
                If objFs.FileExists(CurUserAPPpath & "\" & "QM_Printscreen.bmp") Then
                    If MsgWelrezo("1400", "", "", "") <> vbYes Then
                        Exit Sub
                    End If
                End If
            End If
            currentWindowPrintScreen(True, "", Nothing)
        End If
        objFs = Nothing
        If ProcessBeforeToolBarClick(5) = False Then Exit Sub
        Toolbar(5).Refresh()
        Select Case UCase(Trim(Button.Tag))
            Case "CALLMANAGER"
                mnuWelrezoService_clickEvent(True, "", "", False, Nothing, False, "", False, "")
        End Select
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "Toolbar5_ButtonClick", False, True)
    End Sub
    ''' <summary>
    ''' Does nothing while WinWebMsg is running or QryPending.txt is absent. A file written today
    ''' sets REPLYCHECK and suppresses the AUTOCHECK fallback.
    ''' </summary>
    Sub QueryManager_PendingReply()
        On Error GoTo errHandler

        Dim Resultstr As String = ""
        Dim cmdtxt As String
        Dim DontReply As Boolean

        If IsExeRunning("WinWebMsg.exe", curdir1 & "\SupportPrg\WinWebMsg", 0, 0, False, False) Then Exit Sub

        Dim objFs As New Scripting.FileSystemObject
        Dim filPath As String = GetFileOriginalPath("QryPending.txt", False)
        If Not objFs.FileExists(filPath) Then Exit Sub

        getvalfromfile(filPath, Resultstr)
        If VB6.Format(FileDateTime(filPath), "dd-mmm-yyyy") = VB6.Format(Now, "dd-mmm-yyyy") Then
            DontReply = True
            cmdtxt = "REPLYCHECK"
        Else
            cmdtxt = ""
        End If

        ' "PENDING#" and "PENDING*" are tested before plain "PENDING" because both contain it.
        If InStr(1, Trim(UCase(Resultstr)), "PENDING#", 1) Then
            ' The text after the first "#" is passed through unchanged as the wait time.
            Dim tempstr As String = Mid(Trim(Resultstr), InStr(1, Trim(Resultstr), "#") + 1)
            mnuWelrezoService_clickEvent(False, tempstr, cmdtxt, False, Nothing, False, "", False, "")
        Else
            If InStr(1, Trim(UCase(Resultstr)), "PENDING*", 1) Then
                Dim tempstr As String
                Const TotalMin As Integer = 45
                ' The number after "*" is subtracted from 45, so "PENDING*30" sends a wait time of
                ' 15.
                tempstr = TotalMin - CDbl(Mid(Trim(Resultstr), InStr(1, Trim(Resultstr), "*") + 1))
                mnuWelrezoService_clickEvent(False, tempstr, cmdtxt, False, Nothing, False, "", False, "")
            Else
                If InStr(1, Trim(UCase(Resultstr)), "PENDING", 1) Then
                    mnuWelrezoService_clickEvent(False, "", cmdtxt, False, Nothing, False, "", False, "")
                Else
                    ' With no pending marker, an automatic check is requested only when the file
                    ' was not written today.
                    If Not DontReply Then
                        mnuWelrezoService_clickEvent(False, "", "AUTOCHECK", False, Nothing, False, "", False, "")
                    End If
                End If
            End If
        End If
        objFs = Nothing

        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "QueryManager_PendingReply", False, True)
    End Sub
End Class
