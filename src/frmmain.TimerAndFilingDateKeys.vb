' Runs the main form's periodic background work from one timer handler and handles keys for two
' small text boxes. Each tick first drains requests that other code leaves in shared fields (PDF
' reader, Chrome, DDE text). It then advances the counter ak and compares it with fixed counts to
' schedule startup tasks, hourly downloads, update checks and auto-save. Once ak reaches 300 it
' goes back to 0. A second counter, NetConnNow, drives a repeating online cycle after startup, and
' PriceCalcAutoDownloadCheck keeps two dates in the app-info grid so daily and other calls are
' throttled separately.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tick counter shared by every check in Timer1_Tick; it is reset to 0 once it is 300 or more,
    ''' either in the auto-save block or on the demo path, so tests for counts below 300 fire once
    ''' per cycle.
    ''' </summary>
    Private ak As Integer

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        On Error GoTo err_Renamed
        Dim flgUSBDriveConnected As Boolean
        Dim tempsstr As String = ""
        ' Ticks before the form has loaded return here without advancing ak, so the schedule
        ' starts counting only after load.
        If Frmmain_Loaded = False Then Exit Sub


        ak = ak + 1
        Dim ReadStr As String
        Dim PicDownloadUpdateStats As Byte

        ' The request is consumed in one tick: it is cleared even when its READPDF_REQUEST
        ' argument is not YES, so such a request is dropped rather than retried.
        If Trim(isReadPDF_Request) <> "" Then
            If ModProcessFormula.getArgColVal("READPDF_REQUEST", isReadPDF_Request) = "YES" Then
                PassSQL_ConnStrTo_ReadPDF(isReadPDF_Request)
            End If
            isReadPDF_Request = ""
        End If

        If isChromeExe_Request = 1 Then
            PassSQL_ConnStrTo_ChromeExe()
        End If
        isChromeExe_Request = 0
        hwndvalue = 0

        ' DDE text can hold several messages joined by dde_seperator_str, compared
        ' case-insensitively; only the first is run per tick and the rest waits. With separator
        ' "|", "A|B|C" runs "A" and leaves "B|C", so "B" runs on the next tick.
        If Trim(DDEstringFromOtherExe) <> "" Then
            If InStr(1, DDEstringFromOtherExe, dde_seperator_str, CompareMethod.Text) > 0 Then
                Dim seperator_ind As Integer

                seperator_ind = InStr(1, DDEstringFromOtherExe, dde_seperator_str, CompareMethod.Text)

                ReadStr = Mid(DDEstringFromOtherExe, 1, seperator_ind - 1)
                ' Mid is 1-based, so the remainder starts just past the whole separator, whatever
                ' its length.
                DDEstringFromOtherExe = Mid(DDEstringFromOtherExe, seperator_ind + Len(dde_seperator_str))
            Else
                ReadStr = DDEstringFromOtherExe
                DDEstringFromOtherExe = ""
            End If

            AddToLast100EventsGrid("TmrDDEE")
            proc_stack = proc_stack + ">" + "bu"
            DDEeventExcecute(ReadStr)
        End If


        ' At count 30 the offer frame is hidden once, and only if it is still showing.
        If ak = 30 Then    'when start up
            If Fraoffer.Visible = True Then
                Fraoffer.Visible = False
                showtraining_icon(False)
            End If
        End If

        ' An empty stamp also enters the block, so the first tick does not wait for count 300.
        ' Seeding the stamp with midnight of yesterday puts it at least 1440 minutes in the past,
        ' which passes the 60-minute test and downloads at once.
        If ak = 300 Or webconfiglastdownloadtime = "" Then  '5 min
            If Trim(webconfiglastdownloadtime) = "" Then webconfiglastdownloadtime = Format(DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, Today), "dd-MMM-yyyy hh:mm:ss tt")
            If Trim(webconfiglastdownloadtime) <> "" Then
                ' Formatting and parsing both times again drops sub-second parts before the minute
                ' difference is taken. The stamp is set to now before the download runs, so the
                ' next attempt waits at least 60 minutes whatever the download does.
                If DateDiff(Microsoft.VisualBasic.DateInterval.Minute, CDate(Format(CDate(webconfiglastdownloadtime), "dd-MMM-yyyy hh:mm:ss tt")), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt")), FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) >= 60 Then
                    webconfiglastdownloadtime = Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                    WebconfigTxt_dwnld()
                End If
            End If
        End If


        If ak = 300 Then 'download update info.txt 
            If Trim(updateinfolastdownloadtime) = "" Then updateinfolastdownloadtime = Format(DateAdd(DateInterval.Day, -1, Today), "dd-MMM-yyyy hh:mm:ss tt")

            If Trim(updateinfolastdownloadtime) <> "" Then
                If DateDiff(Microsoft.VisualBasic.DateInterval.Minute, CDate(Format(CDate(updateinfolastdownloadtime), "dd-MMM-yyyy hh:mm:ss tt")), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt")), FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) >= 60 Then
                    ' The in-memory stamp is replaced with the persisted last download time, which
                    ' makes the final decision.
                    updateinfolastdownloadtime = getlastupdateinfodownloadtime()

                    If Trim(updateinfolastdownloadtime) = "" Then
                        PicDownloadUpdateStats = 1
                        ' With no persisted time, the check is forced and the stamp is set 1800
                        ' seconds back. The 60-minute gate then opens again after 30 more minutes,
                        ' at the first count of 300 after that.
                        updateinfolastdownloadtime = Format(DateAdd(DateInterval.Second, -1800, Now), "dd-MMM-yyyy hh:mm:ss tt")
                    Else
                        If DateDiff(Microsoft.VisualBasic.DateInterval.Minute, CDate(Format(CDate(updateinfolastdownloadtime), "dd-MMM-yyyy hh:mm:ss tt")), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt")), FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) >= 60 Then
                            PicDownloadUpdateStats = 1
                        Else
                            PicDownloadUpdateStats = 0
                        End If
                    End If


                Else
                    PicDownloadUpdateStats = 0
                End If
            Else
                PicDownloadUpdateStats = 1
            End If

            If PicDownloadUpdateStats = 1 Then 'UPDATE CHECK ON EACH 5 MIN
                CommonUpdate.CheckForUpdate(0, True, 0, Nothing, 0)
                PicDownloadUpdateStats = 0
            End If

        End If

        ' Startup phase: counts 60, 120 and 180 of the first cycle each run once, and count 180
        ' sets twoMinutesPast so later ticks use the NetConnNow cycle instead.
        If twoMinutesPast = 0 Then
            If ak = 60 Then
                QueryManager_PendingReply()
            ElseIf ak = 120 Then
                If MDIItax.WindowState <> FormWindowState.Minimized Then
                    RunWinWebMsgExe(False)
                End If
            ElseIf ak = 180 Then '3 mins
                twoMinutesPast = 1

                AutoDownloadMailProcess()

                ' True selects the daily date in PriceCalcAutoDownloadCheck; the call at count 120
                ' of the online cycle uses the other date.
                PriceCalcAutoDownloadCheck(True)
            End If
        Else
            ' NetConnNow only advances while it is non-zero, so the cycle starts when it is set
            ' elsewhere. At 60 it checks updates and reports, at 120 it shows messages and checks
            ' price lists, and at 180 it returns to 0 and stops until set again.
            If NetConnNow > 0 Then 'every one min
                NetConnNow = NetConnNow + 1
                If NetConnNow = 60 Then
                    CommonUpdate.CheckForUpdate(0, True, 0, Nothing, 0)


                    AutoRegIECon = 1

                    If BigFirmLic = 0 And OneTimeProc > 2 Then
                        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "REPORT_TO_WEB", tempsstr, "", Nothing)
                        ' The report runs only when the stored REPORT_TO_WEB id is below the
                        ' global reportTowebID, and the global id is saved afterwards. Stored 3
                        ' with global 4 reports and saves 4; the next pass compares 4 < 4 and
                        ' skips it.
                        If Val(tempsstr) < Val(GetGlobalConstantValue("reportTowebID", "")) Then
                            If CheckWebfeatureBlocked_new("AVOID_REPORTTOWEB", "AUTO-GlobconstNew", flgUSBDriveConnected, "") = False Then
                                tempsstr = Val(GetGlobalConstantValue("reportTowebID", ""))
                                ' frmAbout is loaded by hand if needed so the report can use it,
                                ' then closed once the report is done.
                                If IsFormLoaded("frmAbout", "") = False Then
                                    frmAbout.form_load_manual()
                                End If
                                frmAbout.imgicon_DblClick_Event(False)
                                frmAbout.PrepareUserReport(True, True, False, False, 0, False, "Registration", "", False, False, "AUTO-Globconst", flgUSBDriveConnected)

                                If IsFormLoaded("frmAbout", "") Then
                                    If Not frmAbout.IsHandleCreated Then
                                        frmAbout.Select()
                                    End If
                                    frmAbout.Close()
                                End If

                                Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "REPORT_TO_WEB", tempsstr, "", Nothing, False, False, False)
                            End If
                        End If
                    End If


                ElseIf NetConnNow = 120 Then

                    If MDIItax.WindowState <> FormWindowState.Minimized Then
                        RunWinWebMsgExe(False)
                    End If

                    PriceCalcAutoDownloadCheck()

                    ' The date of the last internet connection found is written to the registry
                    ' through SaveSetting.
                    SaveSetting("TelvaNix", "PCWiseSetting", "INTERNETFOUNDDATE", VB6.Format(Today, "dd-mmm-yyyy"))
                ElseIf NetConnNow = 180 Then
                    NetConnNow = 0
                    AutoDownloadMailProcess()
                End If
            End If
        End If

        ' Blinks the icon while its tag is NONET: a visible icon is hidden on ticks where ak is a
        ' multiple of 4 and shown again on the next tick.
        If PicDownloadUpdate.Tag = "NONET" Then
            If PicDownloadUpdate.Visible And ak Mod 4 = 0 Then
                PicDownloadUpdate.Visible = False
            Else
                PicDownloadUpdate.Visible = True
            End If
        End If

        ' Demo states skip auto-save. An unregistered non-GST copy also skips it when its saving
        ' limit is 0 or less, or when its save count has reached that limit.
        If time_demo Then GoTo check_demo_lable_point
        If UnRegister Then
            If GST_Software <> 1 Then
                If CommonObj.DemoExtentSavingLimit_fromDll <= 0 Then GoTo check_demo_lable_point
                If CommonObj.DemoExtentSavingCount_fromDll >= CommonObj.DemoExtentSavingLimit_fromDll Then GoTo check_demo_lable_point
            End If
        End If


        If ak >= 300 Then

            ' Auto-save runs only when auto_changes_saved is False, the file is not locked by an
            ' error and no read-only file is set.
            If auto_changes_saved Then 'if auto save false
            Else
                If FileLockedByError <> 1 Then
                    If ReadOnlyFile = "" Then
                        AddToLast100EventsGrid("Tmr1AS")
                        If Trim(autosavefile) <> "" Then
                            SaveToFile(msfg1, autosavefile, False, True, False, False)
                        Else
                            ' With no auto-save file name, savetoautorecoverfile runs before
                            ' SaveToFile writes to autosavefile.
                            savetoautorecoverfile()
                            SaveToFile(msfg1, autosavefile, False, True, False, False)
                        End If
                        changes_saved = False
                    End If
                End If
            End If

            ak = 0
        End If


        Exit Sub
check_demo_lable_point:
        If ak >= 300 Then
            ak = 0
        End If
        ' While the label blinks, the title gains "Unregistered Copy" after 10 spaces each time
        ' the label is hidden. Removing it cuts the last 27 characters (10 spaces plus 17 letters
        ' and a space), which is the suffix added at the line above.
        If UnRegister And demoremaindate > 5 And CommonObj.DemoExtentSavingLimit_fromDll <= 0 Then
            If lbldemo.Visible Then
                lbldemo.Visible = False
                If InStr(1, MDIItax.Text, "Unregistered Copy") = 0 Then MDIItax.Text = MDIItax.Text & Space(10) & "Unregistered Copy"
            Else
                lbldemo.Visible = True
                If InStr(1, MDIItax.Text, "Unregistered Copy") > 0 Then MDIItax.Text = Mid(MDIItax.Text, 1, Len(MDIItax.Text) - Len(Space(10) & "Unregistered Copy"))
            End If
        End If

        Exit Sub
err_Renamed:
        msglog(Err.Description & Space(10) & "timer1_timer", False, True)
    End Sub

    ''' <summary>
    ''' The PRCLST_AUTODWNLD_DATE entry holds two dates: the first for non-daily calls and the
    ''' second for daily ones. Each call tests and rewrites only its own date and keeps the other,
    ''' so each kind runs at most once per day.
    ''' </summary>
    Private Sub PriceCalcAutoDownloadCheck(Optional ByVal flgDailyCheck As Boolean = False)
        On Error GoTo err_Renamed
        Dim DateStr As String
        Dim DateStr1 As String
        Dim PriceCalDueCalcDate As String
        Dim DownloadList As Byte

        DateStr = ""
        DateStr1 = ""

        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PRCLST_AUTODWNLD_DATE", DateStr, DateStr1, Nothing)

        If flgDailyCheck Then
            If DateStr1 <> "" Then
                If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(DateStr1), Today, FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) = 0 Then
                    Exit Sub
                End If
            End If
        Else
            If DateStr <> "" Then
                If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(DateStr), Today, FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) = 0 Then
                    Exit Sub
                End If
            End If
        End If

        DownloadList = 1

        ' The price calculator runs only when DUECALCDATE in PriceCal.txt is empty or 7 or more
        ' days old. A date 3 days back gives 3, so it does not run; 8 days back gives 8, so it
        ' runs. A future date gives a negative value and also blocks the run.
        PriceCalDueCalcDate = Trim(ModProcessFormula.retValueFromFile(curdir1 & "\Price\PriceCal.txt", "DUECALCDATE", "MISC"))
        If PriceCalDueCalcDate <> "" Then
            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(PriceCalDueCalcDate), CDate(VB6.Format(Today, "dd-MMM-yyyy")), FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) < 7 Then DownloadList = 0
        End If


        If DownloadList = 1 Then
            PriceCalExe = 6
            Call RunPriceCalculator(True, False)
        End If

        ' Today is saved even when the calculator did not run, so the 7-day test happens at most
        ' once a day per kind of call.
        If flgDailyCheck Then
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PRCLST_AUTODWNLD_DATE", DateStr, VB6.Format(Today, "dd-MMM-yyyy"), Nothing, False, False, False)
        Else
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PRCLST_AUTODWNLD_DATE", VB6.Format(Today, "dd-MMM-yyyy"), DateStr1, Nothing, False, False, False)
        End If

        Exit Sub
err_Renamed:
        msglog(Err.Description & Space(10) & "PriceCalcAutoDownloadCheck", False, True)
    End Sub

    ''' <summary>
    ''' A click on any toolbar button hides the LST grid.
    ''' </summary>
    Private Sub Toolbar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Toolbar.Click
        Dim Index As Integer = Toolbar.GetIndex(eventSender)
        On Error GoTo ErrHandler
        LSTGridVisibility(False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Toolbar_Click", False, True)
    End Sub

    Private Sub txtdummy_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtdummy.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' The modifier bits of KeyData sit above bit 16, so dividing by &H10000 moves them into
        ' Shift.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        ' Arrows move focus out of the dummy box only at the grid ends: down from the header row
        ' into the first input, and up from the last row into the last row's input.
        If KeyCode = System.Windows.Forms.Keys.Down Or KeyCode = System.Windows.Forms.Keys.PageDown Then 'DOWN ARROW
            If msfg1.Row <= 0 Then
                nextinputbox((msfg1), txtinput, 0, 1, False, False, False)
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.Up Or KeyCode = System.Windows.Forms.Keys.PageUp Then 'UP ARROW
            If msfg1.Row = msfg1.Rows - 1 Then
                previousinputbox(msfg1, txtinput, msfg1.Rows - 1, 1)
            End If
        End If

        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtdummy_KeyDown", False, True)
    End Sub

    Private Sub txtdummy_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtdummy.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' KeyAscii 13 for Enter equals Keys.Enter. Enter on the header row goes to the first
        ' input, and on or past the last row it goes to the last row's input.
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If msfg1.Row <= 0 Then 'IF HEADER IS SELECTED THEN
                nextinputbox((msfg1), txtinput, 0, 1, False, False, False)
            Else
                If msfg1.Row >= msfg1.Rows - 1 Then
                    previousinputbox(msfg1, txtinput, msfg1.Rows - 1, 1)
                End If
            End If
        End If

        GoTo AfterErrHandling
ErrHandler:
        msglog(Err.Description & Space(10) & "txtdummy_KeyPress", False, True)
AfterErrHandling:
        ' Placed after the error label, so the key character is written back even when navigation
        ' failed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtdummy_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdummy.Leave
        On Error GoTo ErrHandler
        ' The dummy box hides itself as soon as it loses focus.
        txtdummy.Visible = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtdummy_LostFocus", False, True)
    End Sub

    Private Sub txtfildate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfildate.Enter
        On Error GoTo ErrHandler

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtfildate_GotFocus", False, True)
    End Sub

    Private Sub txtfildate_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtfildate.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        pictooltip.Visible = False
        lbltooltip.Visible = False
        ' The context-menu key opens the text-box popup and returns before the file is marked as
        ' edited.
        If KeyCode = System.Windows.Forms.Keys.Apps Then
            ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtfildate, 0, 0, True, True, False)
            Exit Sub
        End If

        ' Every other key, arrows included, updates the file-edit flags.
        setflags_forfile_edit(False)

        If KeyCode = System.Windows.Forms.Keys.Down Then 'DOWN ARROW
            ' Down and Up send Tab and Shift+Tab, so focus moves to the next or previous field in
            ' tab order.
            Call SendKeysNew("{tab}", False)
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 'UP ARROW
            Call SendKeysNew("+{tab}", False)
        End If
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtfildate_KeyDown", False, True)
    End Sub


End Class
