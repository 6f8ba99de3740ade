' Runs the main form's one-time startup sequence the first time the form is shown, then lays out
' the grid and closes the splash screen. The steps run in a fixed order and read and set shared
' flags. OneTimeProc and its per-edition variants, GST_Software, UnRegister, IsServerLic and
' bAppOTPRunning decide which steps run. Prompts, dialogs and external programs are gated on
' ExeRunningInHiddenMode = 0 and RecreateMISAutoContinue = False, so hidden or automatic runs skip
' them. bAppOTPRunning is read by several steps and then cleared partway through. Closing the
' splash, sizing the grid and setting allowfrmmainresize come last, and the error handler repeats
' them so an early failure still leaves the form usable.
#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

#End Region


Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles Me.Shown. The two calls before the main_already_activated check run on every Shown
    ''' event. Everything after the check runs only while that flag is not yet 1.
    ''' </summary>
    Public Sub frmmain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Any runtime error jumps to the handler, which logs and clears NWERR_reopen. Every later
        ' step is skipped, except closing the splash, the grid layout and allowfrmmainresize.
        On Error GoTo error_handler
        ' Used only for existence checks: PendingRenewal.txt, the RecreateMIS list file, the data
        ' folder and its Commondp.txt.
        Dim objfs As Scripting.FileSystemObject
        Dim ff As Integer
        Dim sstr_2_p1 As String
        ' Set to 1 only when IsRenewal_applicable(True) returns 1. Near the end it chooses between
        ' showing the auto-registration form and the unregistered or registered follow-up path.
        Dim updateStatus As Byte
        Dim bIE_OLD As Boolean
        Dim bValueReturned As Boolean
        Dim sstr_22 As String
        Dim byteVal_1 As Byte
        Dim byteVal_1_minor As Byte
        Dim sstr_11 As String
        Dim isReportToWebRedirect As Boolean

        Dim strUpdateStatus As String = ""
        Dim strFirstYearMsg As String = ""
        Dim strOS_Version As String

        SetTxtlinkhandleForUpdate()
        frmSplash.loadingmainform()
        If main_already_activated = 1 Then Exit Sub
        main_already_activated = 1

        objfs = New Scripting.FileSystemObject

        ' BringToFront puts each control above all others, so call order decides stacking:
        ' Toolbar(4), raised last, ends above 5 and 3. picdummy is then given the same vertical
        ' extent as Toolbar(1).
        Toolbar(3).BringToFront()
        picdummy.Top = Toolbar(1).Top
        picdummy.Height = Toolbar(1).Height

        Toolbar(5).BringToFront() ' Details
        Toolbar(4).BringToFront() 'some toolbar starting "<", without which<> key, would not work

        ' The shortcut panel's visibility follows the checked state of the SHORTC item in the
        ' views submenu.
        panelvisible(MDIItax.mnusubviews.Item(menu_index(MDIItax.mnusubviews, "SHORTC")).Checked)


        ' One-time border migration: a saved BORDERCOL of BLACK (trimmed, any case) becomes GREY.
        ' Every form is recoloured with the progress frame shown, and Label4's text is saved first
        ' and restored afterwards.
        If bAppOTPRunning = 1 And InstalledSetupOption = 1 Then
            sstr_22 = GetCurSetting(MsfgInter(0), "BORDERCOL", False)
            If UCase(Trim(sstr_22)) = "BLACK" Then
                sstr_22 = "GREY"

                sstr_11 = Label4.Text
                Label4.Text = "Changing colour of the borders for all forms...please wait..."
                Label2.Item(2).Visible = False

                ' Centres the frame in twips and converts back. Example at 15 twips per pixel:
                ' form Height 600 px and frame 100 px give (9000/2 − 1500/2) = 3750 twips, so Top
                ' = 250 px.
                fraprogress.Top = (twipsToPixelsY(PixelsToTwipsY(Height) / 2 - PixelsToTwipsY(fraprogress.Height) / 2))
                fraprogress.Left = (twipsToPixelsX(PixelsToTwipsX(Width) / 2 - PixelsToTwipsX(fraprogress.Width) / 2))

                fraprogress.Visible = True
                fraprogress.Refresh()
                BorderColorSettings(sstr_22, ProgressBar2)
                Label4.Text = sstr_11
                fraprogress.Visible = False

                ' GREY is saved only after BorderColorSettings returns. If it fails, control jumps
                ' to the handler, BLACK stays stored, and the migration is tried again on the next
                ' start.
                GetCurSetting(MsfgInter(0), "BORDERCOL", 1, True, sstr_22)
            End If
        End If

        ' Runs only when OneTimeProc = 1 and the DEFAULT_BROWSER setting is not yet the value
        ' written at the end of this block. Once that write happens, later starts skip the whole
        ' block.
        If OneTimeProc = 1 Then
            If UCase(Trim(GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", False))) <> "CHROME" Then

                strOS_Version = get_OS_Version()
                ' InStr with CompareMethod.Text matches in any case. Any XP version string marks
                ' the browser as old. A Windows 7 string with no "Service pack" text does so only
                ' when GetIEVersion returns 8 or less.
                If InStr(1, strOS_Version, "Windows XP", CompareMethod.Text) > 0 Then
                    bIE_OLD = True
                ElseIf InStr(1, strOS_Version, "Windows 7", CompareMethod.Text) > 0 And InStr(1, strOS_Version, "Service pack", CompareMethod.Text) = 0 Then
                    If GetIEVersion() <= 8 Then
                        bIE_OLD = True
                    End If
                End If

                If bIE_OLD Then
                    ' The setting is switched only when ChromeVersionValid returns True; otherwise
                    ' nothing is saved and the check repeats on a later start. The OS-specific
                    ' message appears only for non-GST builds.
                    If ChromeVersionValid(1, False, False, False, "", False, True, True) Then
                        If GST_Software = 0 Then
                            If InStr(1, strOS_Version, "Windows XP", CompareMethod.Text) > 0 Then
                                MsgWelrezo("1850")
                            ElseIf InStr(1, strOS_Version, "Windows 7", CompareMethod.Text) > 0 Then
                                MsgWelrezo("1851")
                            End If
                        End If
                        GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Chrome")
                    End If
                End If
            End If ' For  If GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", False) <> "CHROME" Then
        End If ' For If OneTimeProc = 1 Then


        strFirstYearMsg = ""

        sstr_2_p1 = ""


        If GST_Software = 0 Then

            ' The non-GST first-start dialog needs OneTimeProc_saral above 9, an interactive run
            ' and the first open instance. A TIPOFDAY value that is empty or non-numeric gives Val
            ' = 0, so the dialog is shown.
            If OneTimeProc_saral > 9 And ExeRunningInHiddenMode = 0 _
                And RecreateMISAutoContinue = False Then

                If IsFirtsCopyOpen_saral = 1 Then
                    'we are showing this msg only in the case of first instance
                    GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", strFirstYearMsg)

                    If Val(strFirstYearMsg) = 0 Then
                        ' impcon is assigned before the modal call. ShowDialog returns only after
                        ' frmblankforms closes.
                        impcon = 3
                        frmblankforms.ShowDialog()

                        ' If the dialog instance is no longer counted as loaded after it closes,
                        ' the default instance is passed to Disposeforms.
                        If Not IsFormLoaded("frmblankforms") Then
                            With My.Forms
                                Disposeforms(.frmblankforms)
                            End With
                        End If
                    End If
                End If
            End If
        End If

        ' Integer bounds make this OneTimeProc 4 to 9 inclusive. CanShowMessage("DOCMAP", 0) gates
        ' the message, and the same key goes to ShowMsgBox. Only the text and title differ between
        ' the GST and non-GST branches.
        If OneTimeProc > 3 And OneTimeProc < 10 And ExeRunningInHiddenMode = 0 _
            And RecreateMISAutoContinue = False Then
            If IsFirtsCopyOpen = 1 Then
                If CanShowMessage("DOCMAP", 0) Then

                    If GST_Software <> 1 Then
                        Dim sstr_Inner As String
                        sstr_Inner = "In every ITR Form generated by the Welrezo CA-ERP, a list of schedules will be shown on the left side panel." & _
                            " You can click on any item in the list and the selected schedule will be displayed instantly." & vbCrLf & _
                                     vbCrLf & _
                                     "To activate, after generating the ITR Form, go to 'View' menu in MS word and" & vbCrLf & _
                                     "in 'MS Word 2003' --> go to 'Document Map' (shortcut  Alt + v + d)" & vbCrLf & _
                                     "in 'MS Word 2007' --> go to 'Document Map' (shortcut  Alt + w -> vm)" & vbCrLf & _
                                     "in 'MS Word 2010' --> go to 'Navigation pane' (shortcut  Alt + w + k)" & vbCrLf & _
                                    "(If you do not want to view 'Document Map', click the same menu again)."

                        Call ShowMsgBox(sstr_Inner, "DOCMAP", 0, 0, "Welrezo's Document Map for filled-up ITRs")
                    Else

                        Dim sstr_Inner As String
                        sstr_Inner = "In every GSTR Form generated by the Welrezo software, a list of table names will be shown on the" & _
                                     " left side panel. You can click on any item in the list and the selected table will be displayed instantly." & vbCrLf & _
                                                         vbCrLf & _
                                                        "To activate, after generating the GSTR Form, go to 'View' menu in MS word and" & vbCrLf & _
                                                         "in 'MS Word 2003' --> go to 'Document Map ' (shortcut  Alt + v + d)" & vbCrLf & _
                                                         "in 'MS Word 2007' --> go to 'Document Map' (shortcut  Alt + w -> vm)" & vbCrLf & _
                                                         "in 'MS Word 2010' --> go to 'Navigation pane' (shortcut  Alt + w + k)" & vbCrLf & _
                                                        "(If you do not want to view 'Document Map', click the same menu again)."

                        Call ShowMsgBox(sstr_Inner, "DOCMAP", 0, 0, "Welrezo's Document Map for filled-up GSTRs")
                    End If

                End If
            End If
        End If

        ' OneTimeProc = 2 also triggers OTP_Repair (when BigFirmLic = 0) and
        ' CheckandinstallDotnetFull further down.
        If OneTimeProc = 2 Then
            Second_Time_Process()
        End If

        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            CheckSysDate()
        End If

        ' Non-GST builds hide the REGONLINE help item when the current registration option is 4,
        ' or when it is 0 and the previous year's option is 4.
        If False Or (GST_Software = 0 And (CommonObj.get_reg_option_fromDll = 4 Or (CommonObj.get_reg_option_fromDll = 0 And CommonObj.get_PrevYearReg_Option_fromDll = 4))) Then
            MDIItax.mnuHelpArray.Item(menu_index(MDIItax.mnuHelpArray, "REGONLINE")).Visible = False
        End If


        strUpdateStatus = ""

        If UnRegister = False Then

            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then


                ' IsRenewal_applicable is called with True first. Only when that call does not
                ' return 1 is it called again without arguments and tested for 2. In that case an
                ' existing PendingRenewal.txt triggers autoreg, but only from the first open copy
                ' of the running edition.
                If IsRenewal_applicable(True) = 1 Then
                    ShowMessage((Label1.Item(13).Text), bValueReturned, strUpdateStatus)
                    updateStatus = 1
                Else
                    If IsRenewal_applicable() = 2 Then
                        If objfs.FileExists(curdir1 + "\PendingRenewal.txt") Then
                            If (GST_Software = 1 And IsFirtsCopyOpen_gst = 1) Or (GST_Software = 0 And IsFirtsCopyOpen_saral = 1) Then
                                CommonObj.autoreg_fromDll("frmmain_Activate-pendingchk" & Space(2) & "bWebIndex:" & bWebIndex)
                            End If
                        End If
                    End If
                End If
            End If


        End If

        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            ShowNewFeatureORRenewalLabel()
        End If

        ' The new-features PDF uses the edition's own counter, which must equal 2, and runs only
        ' in the first open copy. NewinstallationCheck(2) follows whenever these outer conditions
        ' hold, even if no PDF opened.
        If ((GST_Software = 1 And OneTimeProc_gst = 2) Or (GST_Software = 0 And OneTimeProc_saral = 2)) And (ExeRunningInHiddenMode = 0) And RecreateMISAutoContinue = False Then
            If (GST_Software = 0 And IsFirtsCopyOpen_saral = 1) Or (GST_Software = 1 And IsFirtsCopyOpen_gst = 1) Then

                If GST_Software = 1 Then
                    ' Val of an empty constant is 0. A value above 255 cannot fit a Byte, so the
                    ' assignment raises an overflow and control goes to the error handler.
                    byteVal_1 = Val(GetGlobalConstantValue("NewfeatPdf_GST"))
                Else
                    byteVal_1 = Val(GetGlobalConstantValue("NewfeatPdf"))
                End If

                If GST_Software = 1 Then
                    byteVal_1_minor = Val(GetGlobalConstantValue("NewfeatPdf_Minor_GST"))
                Else
                    byteVal_1_minor = Val(GetGlobalConstantValue("NewfeatPdf_Minor"))
                End If

                ' A PDF opens only when both major and minor constants are 0 and
                ' NewinstallationCheck(1) is False. With InstalledSetupOption = 2,
                ' ChkFeatureAvailable for OTHERS must also pass.
                If byteVal_1 = 0 And byteVal_1_minor = 0 Then
                    If NewinstallationCheck(1) = False Then
                        If InstalledSetupOption = 2 Then
                            If ChkFeatureAvailable(Me, "OTHERS", True, False) Then
                                ' An unregistered copy with no renewal text gets Majfeat; every
                                ' other case gets Newfeatures. Example: a registered GST copy
                                ' opens Price\Newfeatures_GST.pdf.
                                If UnRegister = True And Label1.Item(13).Text = "" Then 'If renewal msg is shown then we are not showing new features 
                                    If GST_Software = 1 Then
                                        Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Majfeat_GST.pdf"), "", "", 1)
                                    Else
                                        Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Majfeat.pdf"), "", "", 1)
                                    End If
                                Else
                                    If GST_Software = 1 Then
                                        Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Newfeatures_GST.pdf"), "", "", 1)
                                    Else
                                        Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Newfeatures.pdf"), "", "", 1)
                                    End If
                                End If
                            End If
                        Else
                            If UnRegister = True And Label1.Item(13).Text = "" Then 'If renewal msg is shown then we are not showing new features 
                                If GST_Software = 1 Then
                                    Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Majfeat_GST.pdf"), "", "", 1)
                                Else
                                    Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Majfeat.pdf"), "", "", 1)
                                End If
                            Else
                                If GST_Software = 1 Then
                                    Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Newfeatures_GST.pdf"), "", "", 1)
                                Else
                                    Call CheckAndShellExecute(Me, "open", (curdir1 & "\Price\Newfeatures.pdf"), "", "", 1)
                                End If
                            End If
                        End If 'for InstalledSetupOption = 2 Then
                    End If
                End If ' for "If byteVal_1 = 0 And byteVal_1_minor = 0 Then"
            End If

            Call NewinstallationCheck(2)
        End If

        If OneTimeProc = 2 And BigFirmLic = 0 Then
            OTP_Repair(True)
        End If
        If OneTimeProc = 2 Then CheckandinstallDotnetFull()

        ChkandCallSystemOTP()
        ChkandCallPincodeDwnld()

        ' With a file open, cell (0,30) not "TRUE" and EDIT not applicable, the file is flagged
        ' and locking_file is called. When that cell is "TRUE", only the flag is set. With no file
        ' open, a missing NEW feature locks instead.
        If curfile <> "" Then
            LockedFile = False
            If UCase(Trim(msfg1.get_TextMatrix(0, 30))) <> "TRUE" Then
                If Not ThisFeatureApplicable("EDIT", True) Then
                    LockedFile = True
                    locking_file(True)
                End If
            Else
                If Not ThisFeatureApplicable("EDIT", True) Then
                    LockedFile = True
                End If
            End If
        Else
            If Not ThisFeatureApplicable("NEW", True) Then
                LockedFile = True
                locking_file(True)
            End If
        End If

        ' Server details are fetched only for a server licence whose SERVERTYPE setting is blank.
        If IsServerLic > 0 Then
            If Trim(GetCurSetting(MsfgInter(0), "SERVERTYPE", False)) = "" Then
                UpdateServerDetails()
            End If
        End If

        ' formtogrid runs before either view opens, so msfg1 holds the current form values. The
        ' pending flag is cleared on both branches, so the deferred view opens at most once.
        If PrevYear_PermInfo_Loaded = 1 And BigFirmLic <> 1 Then
            formtogrid(Me, msfg1)

            mnusubviews_Click_event("PERMANENT INFO")
            permInfo_VC_Pending = 0
        Else
            If permInfo_VC_Pending = 1 Then
                formtogrid(Me, msfg1)
                Open_Permenentinfo("PERMANENT INFO", True)
            End If
            permInfo_VC_Pending = 0
        End If

        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            If SettingsChanged(MsfgInter(0)) = True Then 'If there is some change in settings they is to be shown on the active MDI form
                mnuSettings_Click_Event(-1, "", True)
            End If
        End If



        Form3CDToolBarImageLoad()

        ' The IT sheet opens automatically only for a loaded file outside fullmode whose ITSHEET
        ' argument in cell (1,10) is "TRUE". For assessment year "2050" in an interactive non-GST
        ' session with no import or export running, it opens only if Check_PincodeMsgShown(False)
        ' returns True; otherwise it opens directly.
        If Trim(curfile) <> "" And fullmode = False Then
            If getArgColVal("ITSHEET", msfg1.get_TextMatrix(1, 10)) = "TRUE" Then
                If ay_First_part = "2050" And ExeRunningInHiddenMode = 0 And GST_Software = 0 And RecreateMISAutoContinue = False And importall = 0 And ExportDataToTDS = 0 Then
                    If Check_PincodeMsgShown(False) Then
                        Toolbar4_ButtonClick(Toolbar(4).Items.Item(toolbar_index(Toolbar(4), "IT")), False)
                    End If
                Else

                    Toolbar4_ButtonClick(Toolbar(4).Items.Item(toolbar_index(Toolbar(4), "IT")), False)
                End If
            Else

                ' When ITSHEET is not "TRUE", the same year and session conditions still run the
                ' pincode check, using its default arguments.
                If ay_First_part = "2050" And ExeRunningInHiddenMode = 0 And GST_Software = 0 And RecreateMISAutoContinue = False And importall = 0 And ExportDataToTDS = 0 Then
                    Check_PincodeMsgShown()
                End If
            End If
        End If

        ' For GST builds, a non-blank cell (7,29) is passed to menu_sw_save.
        If GST_Software = 1 Then
            If Trim(msfg1.get_TextMatrix(7, 29)) <> "" Then
                menu_sw_save(msfg1.get_TextMatrix(7, 29))
            End If
        End If

        ' After the confirmation message returns Yes, AutoRepair.exe runs with the
        ' RegionalAdvanceTab argument.
        If AdvanceTab_SettingsError = 1 And ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            If MsgWelrezo("1016") = MsgBoxResult.Yes Then
                CheckAndShell(curdir1 & "\AutoRepair.exe", "41#NO$RegionalAdvanceTab", False, AppWinStyle.NormalFocus)
            End If
        End If

        CommonUpdate.ReadUpdateStatus()
        WriteOTPCompletionStatus2File()


        If bAppOTPRunning = 1 Then
            UpdateRegistration_DetailsToFile()
        End If


        ' delete_checkupdateservice runs only for a registered standalone copy: not running on the
        ' network and no server licence.
        If (bAppOTPRunning = 1 Or bAppOTPRunning_saral = 1) Then
            If STaxRunInNW = False And IsServerLic = 0 And UnRegister = False Then
                Call delete_checkupdateservice()
            End If
        End If

        ' With a server licence outside network mode, a run where bAppOTPRunning = 1 checks for
        ' updates and then calls endProg with a tag naming this spot. ExeRunningInHiddenMode = 8
        ' calls endProg below as well.
        If (IsServerLic > 0) And STaxRunInNW = False Then
            If bAppOTPRunning = 1 Then
                Call CommonUpdate.CheckForUpdate(1)
                endProg("frmMain_Form_Activate2")
            End If
        End If

        If ExeRunningInHiddenMode = 8 Then
            endProg("frmMain_Form_Activate3")
        End If

        If bAppOTPRunning = 1 Then
            CommonUpdate.UpdateDownloadStatus()
        End If


        ' The report is sent when the stored REPORT_TO_WEB id is below the reportTowebID constant.
        ' Example: stored 4 and constant 5 sends and stores 5, so 5 < 5 skips it next time. With
        ' no internet the id is not saved, so a later start with OneTimeProc = 3 tries again.
        If OneTimeProc = 3 And BigFirmLic = 0 Then
            GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "REPORT_TO_WEB", sstr_2_p1)

            If Val(sstr_2_p1) < Val(GetGlobalConstantValue("reportTowebID")) Then

                If CheckWebfeatureBlocked_new("AVOID_REPORTTOWEB", "AUTO-GlobconstNew", isReportToWebRedirect) = False Then
                    If IsInternetAvailable() Then
                        sstr_2_p1 = Val(GetGlobalConstantValue("reportTowebID"))
                        'Send reportToWebID to webserver
                        If IsFormLoaded("frmAbout") = False Then
                            frmAbout.form_load_manual()
                        End If
                        frmAbout.imgicon_DblClick_Event(False)
                        frmAbout.PrepareUserReport(True, True, False, , , , "Registration", , , , "AUTO-Globconst", isReportToWebRedirect)
                        If IsFormLoaded("frmAbout") Then
                            If frmAbout.IsHandleCreated = False Then
                                frmAbout.Select()
                            End If
                            frmAbout.Close()
                        End If
                        SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "REPORT_TO_WEB", sstr_2_p1)
                    End If
                End If
            End If
        End If

        ' Cleared after every step above that reads it, so no later code in this method sees 1.
        bAppOTPRunning = 0


        ' The pop-up helper runs once per data folder: only when COMMON_DP is YES, the folder
        ' exists and Commondp.txt is not yet in it. The folder path is embedded in the argument
        ' string.
        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            If UCase(Trim(GetCurSetting(MsfgInter(0), "COMMON_DP", False))) = "YES" Then
                If Trim(data_folder_path) <> "" Then
                    If objfs.FolderExists(data_folder_path) Then
                        If objfs.FileExists(data_folder_path & "\Commondp.txt") = False Then
                            CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`18`I``R`Commondp`R``L`" & data_folder_path & "`L`")
                        End If
                    End If
                End If
            End If
        End If

        If IsServerLic = 1 Then
            launch_backgroundprocess()
        End If

        ' updateStatus = 1 (renewal message shown) opens the auto-registration form from the first
        ' open copy of an interactive run. Otherwise an unregistered, non-big-firm first copy
        ' tries ChkAndAutoRegister, and a registered non-GST first copy with OneTimeProc_saral = 5
        ' shows the profile form.
        If updateStatus = 1 Then

            If IsFirtsCopyOpen = 1 Then
                If ExeRunningInHiddenMode = 0 Then
                    msglog("frmmain_Activate,renewalreg" & Space(2) & "bWebIndex:" & bWebIndex)
                    CommonObj.ShowfrmAutoRegistration_fromDll()
                End If
            End If

        Else

            If UnRegister Then
                If BigFirmLic = 0 And BigFirmType = 0 Then
                    If IsFirtsCopyOpen_saral = 1 Then
                        If ExeRunningInHiddenMode = 0 Then
                            ChkAndAutoRegister()
                            If UnRegister Then 'If the license is still "UnRegister" after AutoRegister then we are asking the user to activate the license
                                If GST_Software <> 1 Then
                                    CommonObj.set_auto_regType_fromDll(1)
                                    CommonObj.ShowfrmAutoRegistration_fromDll()
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                If GST_Software <> 1 Then
                    If IsFirtsCopyOpen_saral = 1 And OneTimeProc_saral = 5 Then
                        show_myprofile_oncein_FiveYrs()
                    End If
                End If
            End If
        End If 'update status

        ' Resumes recreating MIS when the auto-continue flag is set or the list file named by
        ' GST_saral_Variables exists. proc_stack records ">ct" first.
        If RecreateMISAutoContinue Or (objfs.FileExists(curdir1 & GST_saral_Variables("RecreateMISList"))) Then
            proc_stack = proc_stack & ">" & "ct"
            Resume_RecreateMIS()
        End If

        ' SelectionStart = 0 on all seven combo boxes makes each one show its text from the start.
        cmbarray.Item(0).SelectionStart = 0
        cmbarray.Item(6).SelectionStart = 0  'Customer Name
        cmbarray.Item(1).SelectionStart = 0 'Doc id
        cmbarray.Item(2).SelectionStart = 0  'Assessment year
        cmbarray.Item(3).SelectionStart = 0
        cmbarray.Item(4).SelectionStart = 0  'Pan
        cmbarray.Item(5).SelectionStart = 0 'User name

        If GST_Software = 1 Then
            CheckGSPverificationvalid()
        End If

        ' Cleared here only on success; the error handler clears it too, so it is False after this
        ' method on both paths.
        NWERR_reopen = False


        check_trainingicon_condition()   'to check or add training icon based on FY, if it is going to end

        Setdemotempcounttolbl(False, False, "", Nothing)

        call_upgradeExcelMsg()

        If strchildcellval <> "" Then
            saveparentfile()
        End If

        ' The doubt-icon message needs a non-GST build, year 2022 or later, a file opened without
        ' error and not read-only, an interactive normal run, no import, export or sample click,
        ' and a loaded file.
        If GST_Software = 0 Then
            If ay_First_part >= 2022 Then
                If FileLockedByError = 0 And ReadOnlyFile = "" Then
                    If RecreateMISAutoContinue = False Then
                        If ExeRunningInHiddenMode = 0 Then
                            If importall = 0 Then
                                If ExportDataToTDS = 0 Then
                                    If sampleclick = False Then
                                        If Trim(curfile) <> "" Then
                                            Call showmsgfordoubticon()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Select is called first when no window handle has been created yet, then the splash is
        ' closed.
        If frmSplash.IsHandleCreated = False Then frmSplash.Select()
        frmSplash.Close()

        ' The grid starts 30 twips below Toolbar(1) and reaches 20 twips past frapanel's bottom.
        ' Example at 15 twips per pixel: toolbar Top 0 and Height 30 px give (0 + 450 + 30) twips
        ' = 32 px.
        msfg1.Top = (twipsToPixelsY(PixelsToTwipsY(Toolbar(1).Top) + PixelsToTwipsY(Toolbar(1).Height) + 30))

        msfg1.Height = (twipsToPixelsY(PixelsToTwipsY(frapanel.Top) - PixelsToTwipsY(msfg1.Top) + _
                    PixelsToTwipsY(frapanel.Height) + 20))

        ' Set only after the grid layout, here and in the handler, so it is 1 when Shown finishes
        ' on either path.
        allowfrmmainresize = 1

        If GST_Software = 0 Then
            efilingstatusresume()
        End If

        show_itr_amount_error_msg_to_cust()

        Exit Sub
' Logs the error with this method's name. On Error GoTo -1 clears the active error so the new
' Resume Next can take effect; the cleanup below then ignores any further errors.
error_handler:
        NWERR_reopen = False
        msglog(Err.Description & Space(10) & "frmmain_Shown")
        On Error GoTo -1
        On Error Resume Next
        If frmSplash.IsHandleCreated = False Then frmSplash.Select()
        frmSplash.Close()
        msfg1.Top = (twipsToPixelsY(PixelsToTwipsY(Toolbar(1).Top) + PixelsToTwipsY(Toolbar(1).Height) + 30))
        msfg1.Height = (twipsToPixelsY(PixelsToTwipsY(frapanel.Top) - PixelsToTwipsY(msfg1.Top) + _
                    PixelsToTwipsY(frapanel.Height) + 20))
        allowfrmmainresize = 1

        If ff Then
            FileClose(ff)
        End If
    End Sub

End Class
