' Routes one menu command, named by a tag string, to its action: dialogs, external programs,
' settings updates, and logins to online portals through LoginToIT_Chrom or GST helpers. Most
' online cases run in the same order: a BlockOnlineFeatures gate, then a browser choice or
' ChromeVersionValid check, then a command line built from $KEY%value$KEY% pairs or
' ChromeCmdlineformat calls, then the login call. Cases share the locals declared at the top, and
' several names (fy, fy2, onlineind, usemethod, paneno) hold different kinds of data in different
' cases. Any runtime error jumps to one handler that logs it and closes the recordset.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' The tag is upper-cased before matching, so callers may pass any letter case. The tag itself
	''' is not changed.
	''' </summary>
	Public Sub mnuHelpArray_Click_event(ByRef strtag As String) 'Not to be Converted Manually
        ' Every runtime error in any case goes to L1. Cases that return through Exit Sub skip that
        ' handler.
        On Error GoTo L1
        Dim paneno As String
        Dim dll_param, cmdline As String
        Dim flag As Boolean
        Dim onlineind As String
        Dim OnlineIndex As String
        Dim cur_time_stamp As String
        Dim tis_folder_path, fy, fy2, ay As String
        Dim rs1 As ADODB.Recordset
        Dim cmdPan As ADODB.Command
        Dim panValue As String
        Dim only_after_proxy_check, proxy_net_dummy As Boolean
        Dim strAddOnInstLoc As String
        Dim usemethod As String
        Dim ay_beg_part As String
        Dim LoginPageName, LoginAct As String
        Dim BrowserExe As String
        Dim Usewebview, CheckwebviewUrl, ChkHTTPSForWebview As Boolean
        ' Only one case runs per call, so these start values are what each case sees. In
        ' particular, flag and only_after_proxy_check begin False and Usewebview begins True.
        fy2 = ""
        usemethod = ""
        cmdline = ""
        fy = ""
        ' This settings key is only read in the non-GST branch of ERETURNSUBMIT.
        If GST_Software = 1 Then
            OnlineIndex = "GST_EFILING_WINDOW"
        Else
            OnlineIndex = "EFILING_WINDOW"
        End If
        onlineind = ""
        ay = ""
        Usewebview = True
        ' rs1 starts as Nothing, so the error handler and COPY_TTRV_PASSWORD pass Nothing to
        ' close_recordsetcommon unless PANREGISTRATION has opened a recordset.
        rs1 = Nothing
        dll_param = ""
        CheckwebviewUrl = False
        LoginPageName = ""
        ChkHTTPSForWebview = False
        BrowserExe = ""
        Select Case UCase(strtag)
            Case "ERETURNSUBMIT"
                If GST_Software <> 1 Then
                    ' Both settings are upper-cased and trimmed, so a value of "no" with stray
                    ' spaces still counts as NO.
                    paneno = UCase(Trim(GetCurSetting(MsfgInter(0), OnlineIndex, 0, False, "", False)))
                    usemethod = UCase(Trim(GetCurSetting(MsfgInter(0), "AUTO_FILLPATH", 0, False, "", False)))
                    ' If either setting is NO, the user is asked with message 16, otherwise with
                    ' message 17. Answering No ends the command before any online check.
                    If usemethod = "NO" Or Trim(paneno) = "NO" Then
                        If (MsgWelrezo("16", "", "", "") = MsgBoxResult.No) Then Exit Sub
                    Else
                        If (MsgWelrezo("17", "", "", "") = MsgBoxResult.No) Then Exit Sub
                    End If
                    If BlockOnlineFeatures("MENU", "") Then Exit Sub
                    ' Only a valid Chrome opens the submit page. Otherwise the case ends with no
                    ' further action.
                    If ChromeVersionValid(2, False, proxy_net_dummy, False, "", False, False, False) Then
                        LoginToIT_Chrom("ERETURNSUBMIT_PAGE", "", False, False, "", False, "", False)
                        Exit Sub
                    End If
                Else
                    ' The GST build does not offer this command; it only shows message 1604.
                    Call MsgWelrezo(1604, "", "", "")
                    Exit Sub
                End If
            Case "HELPTOPIC"
                ' Setup option 2 requires the named feature before the help program starts. The
                ' same gate protects WINWEBMSG, TRAININGVIDEO and TEAM_VIEWER under their own
                ' feature keys.
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then Exit Sub
                End If
                Call CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", "", False, AppWinStyle.NormalFocus, -1, "")
            Case "CLARIFICATION"
                Call mnudebate_issues_Click()
            Case "ULTRAVNC"
                Call mnuUltraVNC_Click()
            Case "DOWNUPDATE"
                ' The internet-related check runs after the update menu handler returns.
                Call mnuUpDate_click() : CheckAndCallInternetRelatedProcess(False)
            Case "WINMANWEB"
                Call mnuWelrezo_Click()
            Case "REGISTER"
                Call mnuregcopy_Click()
            Case "KEYBOARD"
                Call mnukeyboard_Click()
            Case "TERMS"
                Call mnupayment_Click()
            Case "SAMPLE"
                ' ">t1" is appended to proc_stack before the handler runs; UPDATE_UDIN appends
                ' ">t2" the same way. Nothing here removes these markers.
                proc_stack = proc_stack & ">" & "t1" : Call mnusampledata_Click()
            Case "USERGUIDEPPT"
                Call mnuuserguide_Click()
            Case "TIP"
                Call mnutips_Click()
            Case "ABOUT"
                Call mnuabout_Click()
            Case "FORM26AS"
                ' Both text boxes must hold text; otherwise message 2524 is shown and the 26AS
                ' routine is not called.
                If Trim(txtname(3).Text) = "" Or Trim(txtname(6).Text) = "" Then
                    Call MsgWelrezo("2524", "", "", "")
                Else
                    ' FromToolbar26AS is reset to 0 before every Form26AS call. The byte argument
                    ' picks the mode: 0 here, 1 for VIEW_FORM26AS, 2 for VIEW_FORM26AS_NXTAY and 3
                    ' for the next-year export.
                    FromToolbar26AS = 0 : Call Form26AS(CByte(0))
                End If
            Case "REFUNDSTATUS"
                If BlockOnlineFeatures("REFUNDSTATUS", "") = True Then Exit Sub
                ' From the threshold year on, the user confirms message 3126 and the
                ' REFUNDSTATUS_IT page opens with no command line. Earlier years pass the PAN
                ' instead. For example, "abc de1234f" becomes "$UI%ABCDE1234F$UI%".
                If ay_First_part >= 2023 Then
                    If (MsgWelrezo("3126", "", "", "") = MsgBoxResult.No) Then Exit Sub
                    If ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) Then
                        LoginToIT_Chrom("REFUNDSTATUS_IT", "", False, False, "", False, "", False)
                    End If
                Else
                    If ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) Then
                        LoginToIT_Chrom("REFUNDSTATUS", "$UI%" & UCase(Replace(txtname(6).Text, " ", "")) & "$UI%", True, False, "", False, "", False)
                    End If
                End If
            Case "UPLOADPAYMENTDET"
                ' PriceCalExe is set just before each RunPriceCalculator call: 3 here, 1 for BUY
                ' and RENEWALPRICE, 4 for LOGINONLINEPAY. RENEWALPRICE differs from BUY only in
                ' the second argument, True.
                PriceCalExe = 3
                Call RunPriceCalculator(False, False)
                CheckAndCallInternetRelatedProcess(False)
            Case "REGONLINE", "REGONLINE_AUTO"
                ' A flag of 1 or 2 only shows message 500 or 1440, and registration does not
                ' start.
                If frmAutoRegistration_flag = 1 Then
                    Call MsgWelrezo("500", "", "", "")
                ElseIf frmAutoRegistration_flag = 2 Then
                    Call MsgWelrezo("1440", "", "", "")
                Else
                    ' The automatic variant skips the payment-status check. A non-blank status
                    ' text is shown before registration continues.
                    If Not UCase(strtag) = "REGONLINE_AUTO" Then
                        onlineind = CheckPaystatus()
                        If Trim(onlineind) <> "" Then MsgBoxvb6(onlineind, MsgBoxStyle.OkOnly, ProductTitle)
                    End If
                    Call RenwalOnlineRegistrationClick(False, True)
                End If
            Case "BUY"
                PriceCalExe = 1
                Call RunPriceCalculator(False, False)
                CheckAndCallInternetRelatedProcess(False)
            Case "RENEWALPRICE"
                PriceCalExe = 1
                Call RunPriceCalculator(False, True)
                CheckAndCallInternetRelatedProcess(False)
            Case "PANREGISTRATION"
                rs1 = New ADODB.Recordset
                ' Spaces are removed so the PAN matches as stored. For example, "ABCDE 1234F"
                ' becomes "ABCDE1234F".
                panValue = Replace(Trim(txtname(6).Text), " ", "")
                cmdPan = New ADODB.Command
                cmdPan.ActiveConnection = ConStaticMIS
                ' A row matches only when the PAN has a non-empty encrypted password, so EOF means
                ' this PAN has no saved login yet.
                cmdPan.CommandText = "select * from static_MIS where PAN=? and PAN<>'' and PAN is not null and password_enc<>'' and password_enc is not null"
                ' The parameter size is the PAN length plus one; a 10-character PAN gives 11.
                cmdPan.Parameters.Append(cmdPan.CreateParameter("PAN", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(panValue) + 1, panValue))
                rs1.Open(cmdPan, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                ' With no saved login the registration flow runs. With a saved login, message 266
                ' shows the PAN and nothing is opened.
                If rs1.EOF Then
                    ' Every early exit in this case closes rs1 first; paths that do not exit close
                    ' it after the If block.
                    If BlockOnlineFeatures("PANREGISTRATION", "") = True Then rs1.Close() : rs1 = Nothing : Exit Sub
                    ' The secondary-contact step runs only while the SEC_CONTACT menu item is
                    ' visible.
                    If MDIItax.mnuOnlineArray_Others(menu_index(MDIItax.mnuOnlineArray_Others, "SEC_CONTACT")).Visible = True Then
                        ' fy2 receives the stored SEC_EMAILID_REG entry. From it, usemethod takes
                        ' the ChkBox value and fy takes the Email value, while onlineind takes the
                        ' e-mail list.
                        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "SEC_EMAILID_REG", fy2, "", Nothing)
                        If Trim(fy2) <> "" Then usemethod = getArgColVal("ChkBox", fy2)
                        onlineind = Trim(Get_PermInfo_EmailList(False, ""))
                        fy = getArgColVal("Email", fy2)
                        ' ITREMAIL always sets flag. BLANKEMAIL sets it only when ChkBox is not
                        ' TRUE. Any other address sets it, unless ChkBox is TRUE and the address
                        ' is already in the list.
                        If Trim(UCase(fy)) = "ITREMAIL" Then
                            flag = True
                        ElseIf Trim(UCase(fy)) = "BLANKEMAIL" Then
                            If UCase(Trim(usemethod)) <> "TRUE" Then flag = True
                        Else
                            flag = True
                            If UCase(Trim(usemethod)) = "TRUE" Then
                                ' Both sides are wrapped in carets so that a match needs caret
                                ' boundaries. For example, "a@x" becomes "^a@x^", which is found
                                ' in "^b@y^a@x^" but not inside "^ba@xy^". The comparison ignores
                                ' case.
                                fy = "^" & Trim(fy) & "^"
                                If Trim(onlineind) <> "" Then onlineind = "^" & onlineind & "^"
                                ' An empty list stays empty, so InStr returns 0. The stored
                                ' SEC_EMAILID_REG entry is then cleared and flag stays True.
                                If InStr(1, onlineind, fy, CompareMethod.Text) > 0 Then
                                    flag = False
                                Else
                                    Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "SEC_EMAILID_REG", "", "", Nothing, False, False, False)
                                End If
                            End If
                        End If
                        If flag Then
                            ' The form opens when the formula yields a blank result or the e-mail
                            ' list is non-empty.
                            If Trim(get_result_from_formula(msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?[IF([GETSTR(IO,[FORM1GETVALF(@6.25.13.00.00.00IN20)]IN2)]=I)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:]:[FORM1GETVALF(@6.25.13.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.00.00.00IN2)]]]")) = "" Or Trim(onlineind) <> "" Then
                                ' impcon is set before the shared blank form opens modally. The
                                ' cases use 27 here, 12 for CUSTOMERCARE and 21 for
                                ' QUERY_ESCALATION.
                                impcon = 27
                                frmblankforms.ShowDialog()
                                ' The form object is disposed only when IsFormLoaded reports it is
                                ' no longer loaded after the dialog closes.
                                If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
                            End If
                        End If
                    End If
                    ' proxy_net_dummy is read after the check; when it is set, the case closes
                    ' the recordset and stops.
                    If ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) Then
                        ' The registration command line is built only after Chrome is confirmed,
                        ' and rs1 is closed before the portal opens.
                        cmdline = CmdlineForNewUserRegChrome()
                        rs1.Close() : rs1 = Nothing
                        LoginToIT_Chrom("PANREGISTRATION", cmdline, True, False, "", False, "", False)
                        Exit Sub
                    ElseIf proxy_net_dummy Then
                        rs1.Close() : rs1 = Nothing
                        Exit Sub
                    End If
                Else
                    Call MsgWelrezo("266", "PANno", Replace(Trim(txtname(6).Text), " ", ""), "")
                End If
                rs1.Close() : rs1 = Nothing
            Case "USERGUIDE"
                If GST_Software = 1 Then
                    Call CheckAndShellExecute(Me, "open", curdir1 & "\Price\Majfeat_GST.pdf", "", "", 1, True, 0)
                Else
                    Call CheckAndShellExecute(Me, "open", curdir1 & "\Price\Majfeat.pdf", "", "", 1, True, 0)
                End If
            Case "CUSTOMERCARE"
                impcon = 12
                frmblankforms.ShowDialog()
                If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
            Case "WINWEBMSG"
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "REF1", True, False) = False Then Exit Sub
                End If
                ' dll_param is filled by retCmndLineForWINWEBMSG and then passed as the program's
                ' argument string.
                Call retCmndLineForWINWEBMSG(dll_param, True, False, "", False, "")
                Call CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", dll_param, False, AppWinStyle.NormalFocus, -1, "")
                CheckAndCallInternetRelatedProcess(False)
            Case "ITWEBSITELOGIN"
                If GST_Software <> 1 Then
                    If BlockOnlineFeatures("LOGIN", "") = True Then Exit Sub
                    If InstalledSetupOption = 2 Then
                        If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
                    End If
                    ' A True result means the browser choice blocked the action. Otherwise
                    ' BrowserExe names the chosen browser.
                    If decide_browser_or_block("DEFAULT_LOGIN_BROWSER_NEW", "LOGIN", BrowserExe) = True Then Exit Sub
                    ' Usewebview stays True unless Chrome is valid or the embedded-browser path is
                    ' taken. The embedded path also turns on URL and HTTPS checking against the
                    ' login page name.
                    If BrowserExe = "CHROME" Then
                        If ChromeVersionValid(1, False, False, False, "", False, False, False) Then
                            Usewebview = False
                        End If
                    ElseIf BrowserExe = "WELREZO BROWSER 2.0" Then
                        If can_continue_in_Webview() = True Then
                            Usewebview = False : CheckwebviewUrl = True : LoginPageName = "incometax.gov.in" : ChkHTTPSForWebview = True
                        ElseIf ChromeVersionValid(1, False, False, False, "", False, False, False) Then
                            Usewebview = False
                        End If
                    End If
                    ' The login runs even when neither browser check succeeded; in that case
                    ' Usewebview is still True.
                    Call LoginToIT_Chrom("LOGIN", "$AY%" & AssYear & "$AY%", False, Usewebview, "", CheckwebviewUrl, LoginPageName, ChkHTTPSForWebview)
                Else
                    If BlockOnlineFeatures("GST_LOGIN", "") = True Then Exit Sub
                    ' GST builds open their own login window, guarded by the GST_LOGIN block key.
                    Call GSTShowLoginWindow(33)
                End If
            Case "UPDATECERTIFICATE"
                If BlockOnlineFeatures("UPDATECERTIFICATE", "") = True Then Exit Sub
                ' A failed RunEmudhra check stops the command before any browser is chosen.
                If RunEmudhra() = False Then Exit Sub
                If decide_browser_or_block("DEFAULT_LOGIN_BROWSER_NEW", "UPDATECERTIFICATE", BrowserExe) = True Then Exit Sub
                ' only_after_proxy_check records that the embedded-browser path was chosen. flag
                ' means either that path or a valid Chrome is available; with neither, the case
                ' ends quietly.
                If BrowserExe = "WELREZO BROWSER 2.0" AndAlso can_continue_in_Webview() = True Then
                    flag = True
                    only_after_proxy_check = True
                ElseIf ChromeVersionValid(1, False, False, False, "", False, False, False) Then
                    flag = True
                End If
                If flag Then
                    If only_after_proxy_check Then
                        CheckwebviewUrl = True : LoginPageName = "incometax.gov.in" : ChkHTTPSForWebview = True
                    End If
                    ' Each value is wrapped in $NAME% markers on both sides, e.g.
                    ' $CURSTATUS_CHAR%x$CURSTATUS_CHAR%.
                    cmdline = "$CURSTATUS_CHAR%" & CurStatus_Char & "$CURSTATUS_CHAR%"
                    ' The verifier PAN comes from a formula evaluated on msfg1, with spaces
                    ' removed.
                    cmdline = cmdline & "$GC_VERIFIERPAN_ITR%" & Replace(Trim(get_result_from_formula(msfg1, "S#$X={[FORM1GETVALF(@1.00.05.02.00.00IN4)]},$Y={[GETVALF(!@0.01.00.00.00.00IN9)]},$Z={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.01.00.00.00IN20)]IN2)]=O)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?$Y:$Z]:$Z]:[IF([INSTR(1,[FORM1GETVALF(@6.30.01.00.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?$Y:$Z]:$Z]]:$Z]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:$Y]:$Z]]:[IF(@0.01.00.00.00.00IN14=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@1.00.17.12.00.00IN20)],,±C±,,±C±,,0)],,^4|,,^,,0)]=1)?$X:[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],4)]>0)?$Y:$X]:$X]]:$X]]")), " ", "") & "$GC_VERIFIERPAN_ITR%"
                    ' The same formula is evaluated again here, and its result is passed to
                    ' GetlatestLoginPW to get the password for that PAN.
                    cmdline = cmdline & "$GC_VERIFIERPANPASSWORD_ITR%" & GetlatestLoginPW(Replace(Trim(get_result_from_formula(msfg1, "S#$X={[FORM1GETVALF(@1.00.05.02.00.00IN4)]},$Y={[GETVALF(!@0.01.00.00.00.00IN9)]},$Z={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.01.00.00.00IN20)]IN2)]=O)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?$Y:$Z]:$Z]:[IF([INSTR(1,[FORM1GETVALF(@6.30.01.00.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?$Y:$Z]:$Z]]:$Z]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:$Y]:$Z]]:[IF(@0.01.00.00.00.00IN14=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@1.00.17.12.00.00IN20)],,±C±,,±C±,,0)],,^4|,,^,,0)]=1)?$X:[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],4)]>0)?$Y:$X]:$X]]:$X]]")), " ", ""), "", 1, "", True, False, False, False) & "$GC_VERIFIERPANPASSWORD_ITR%"
                    LoginToIT_Chrom("REGISTERDSC", cmdline, False, False, "", CheckwebviewUrl, LoginPageName, ChkHTTPSForWebview)
                    Exit Sub
                End If
            Case "RECTIFICATIONSTATUSCHECK"
                'TDS-4 New Browser
                If BlockOnlineFeatures("RECTIFICATIONSTATUSCHECK", "") = True Then Exit Sub
                ' Only a DEFAULT_BROWSER of CHROME tries the portal page. A browser problem that
                ' sets proxy_net_dummy ends the command; any other outcome falls back to the
                ' built-in submit form.
                If UCase(Trim(GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", 0, False, "", False))) = "CHROME" Then
                    If ChromeVersionValid(2, False, proxy_net_dummy, False, "", False, False, False) Then
                        LoginToIT_Chrom("RECTIFICATIONSTATUSCHECK", "", False, False, "", False, "", False)
                        Exit Sub
                    ElseIf proxy_net_dummy Then
                        Exit Sub
                    End If
                End If
                ' Any open submit form is unloaded first, then xml_submit_cur_task is set before
                ' Show so the new form starts with this task.
                ChkAndUnload_frmEreturnSubmitform() : xml_submit_cur_task = "RECTIFICATIONSTATUSCHECK" : frmEreturnSubmit.Show()
            Case "CALLMANAGER"
                Call MsgWelrezo("1404", "", "", "")
                Call mnuWelrezoService_clickEvent(True, "", "", True, Nothing, False, "", False, "")
            Case "OPENZOHOEXE"
                ' The downloader takes pipe-separated #Key$Value| pairs; TRAININGVIDEO uses the
                ' same format.
                Call CheckAndShell(curdir1 & "\WebDownload.exe", "#Identity$HiddendownloadZoho|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False, AppWinStyle.NormalFocus, -1, "")
            Case "TRAININGVIDEO"
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "BLANKS", True, False) = False Then Exit Sub
                End If
                If GST_Software = 1 Then
                    Call CheckAndShell(curdir1 & "\WebDownload.exe", "#Menu$Training Videos|#Identity$GST_Video|#GST_software$1|", False, AppWinStyle.NormalFocus, -1, "")
                Else
                    Call CheckAndShell(curdir1 & "\WebDownload.exe", "#Menu$Training Videos|#Identity$Video|", False, AppWinStyle.NormalFocus, -1, "")
                End If
                ' Today is formatted as dd-mmm-yyyy, parsed back, and moved back six days. That
                ' earlier date is saved as TRAINING_TLTP_SHOWN before the training icon is
                ' refreshed.
                cur_time_stamp = VB6.Format(DateAdd(DateInterval.Day, -6, CDate(VB6.Format(Today, "dd-mmm-yyyy"))), "dd-mmm-yyyy")
                Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TRAINING_TLTP_SHOWN", cur_time_stamp, "", Nothing, False, False, False)
                Call showtraining_icon(False)
            Case "GST_RECKONER" 'SIPL-166 Reckoner from GSTN link
                ' The address is read from the global constant GST_ReckonerURL at call time.
                Call CheckAndShellExecute(Me, "open", GetGlobalConstantValue("GST_ReckonerURL", ""), "", "", 3, True, 0)
            Case "26ASTXTIMPORT" 'form-26as import direct txt
                Call ChkAndUnload_frmEreturnSubmitform()
                xml_submit_cur_task = "Form26ASDirectImport"
                ' The import flag and task name are set before the pop-up is shown.
                Form26asTxtImprt = 1
                frmVbBrowserPopUp.Show()
            Case "QUERY_ESCALATION"
                impcon = 21
                frmblankforms.ShowDialog()
                If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
            Case "UPD_CUST_DET"
                Call EditPfofilePageNavigate(-1, False, False, 0)
            Case "IT_ACT"
                ' GetHTTPpart supplies the scheme prefix joined to the host path.
                Call ShellExecute(Me.Handle.ToInt32, "Open", GetHTTPpart("") & "www.incometaxindia.gov.in/pages/acts/income-tax-act.aspx", "", "", 1)
            Case "IT_RULES"
                Call ShellExecute(Me.Handle.ToInt32, "Open", GetHTTPpart("") & "www.incometaxindia.gov.in/pages/rules/income-tax-rules-1962.aspx", "", "", 1)
            ' The tag is matched as spelled here, while the block key and login action use
            ' COMPLIANCE_SUBMIT.
            Case "COMPLIANE_SUBMIT"
                If BlockOnlineFeatures("COMPLIANCE_SUBMIT", "") = True Then Exit Sub
                ' A valid Chrome opens the page. If proxy_net_dummy is set the command stops;
                ' otherwise the case ends with no action.
                If ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) Then
                    LoginToIT_Chrom("COMPLIANCE_SUBMIT", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
                    Exit Sub
                ElseIf proxy_net_dummy Then
                    Exit Sub
                End If
            Case "TEAM_VIEWER"
                'Launch an application file
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "REF1", True, False) = False Then Exit Sub
                End If
                Call CheckAndShellExecute(Me, "Open", curdir1 & "\ref\TeamviewerQS.exe", "", "", 1, True, 0)
            Case "VIEW_FORM26AS"
                FromToolbar26AS = 0 : Call Form26AS(CByte(1))
            Case "PDF_FORM26AS"
                If BlockOnlineFeatures("FORM26AS", "") = True Then Exit Sub
                ' Same browser choice as UPDATECERTIFICATE, but read from the 26AS view setting.
                ' The command line adds a PDF=YES marker and an HTML type field after the AY
                ' marker.
                If decide_browser_or_block("26ASVIEW_DEFAULT_BROWSER_NEW", "FORM26AS_PDF", BrowserExe) = True Then Exit Sub
                If BrowserExe = "WELREZO BROWSER 2.0" AndAlso can_continue_in_Webview() = True Then
                    flag = True
                    only_after_proxy_check = True
                ElseIf ChromeVersionValid(1, False, False, False, "", False, False, False) Then
                    flag = True
                End If
                If flag Then
                    If only_after_proxy_check Then
                        CheckwebviewUrl = True : LoginPageName = "incometax.gov.in" : ChkHTTPSForWebview = True
                    End If
                    LoginToIT_Chrom("FORM26AS_PDF", "$AY%" & AssYear & "$AY% & $PDF%YES$PDF%" & ChromeCmdlineformat("HTML", "TYPE", ""), False, False, "", CheckwebviewUrl, LoginPageName, ChkHTTPSForWebview)
                    Exit Sub
                End If
            Case "LINK_AADHAAR"
                If BlockOnlineFeatures("LINK_AADHAAR", "") = True Then Exit Sub
                ' Chrome must be valid before the command line is built from the full name, mobile
                ' number and Aadhaar number. The last two come from formulas stored as global
                ' constants.
                If ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) = False Then Exit Sub
                cmdline = cmdline & ChromeCmdlineformat(Trim(txtname(0).Text), "FULLNAME", "")
                cmdline = cmdline & ChromeCmdlineformat(get_result_from_formula(msfg1, GetGlobalConstantValue("Mob_ContactNum", "")), "CONTACTMOBNO", "")
                cmdline = cmdline & ChromeCmdlineformat(get_result_from_formula(msfg1, GetGlobalConstantValue(" AADHAAR_NUMBER", "")), "AADHAARNO", "")
                ' When CheckLinkAadhaar returns YES, the user must confirm message 1575 before the
                ' page opens. Otherwise it opens directly.
                If UCase(CheckLinkAadhaar()) = "YES" Then
                    If MsgWelrezo("1575", "", "", "") = MsgBoxResult.Yes Then
                        LoginToIT_Chrom("LINK_AADHAAR", cmdline, False, False, "", False, "", False)
                    Else
                        Exit Sub
                    End If
                Else
                    LoginToIT_Chrom("LINK_AADHAAR", cmdline, False, False, "", False, "", False)
                End If
            Case "AADHAAR_REPORT"
                Call ExportAadhaarReportToXl()

            Case "COPY_TTRV_PASSWORD"
                If (txtname(6).Text <> "") And (txtname(3).Text <> "") Then
                    ' The clipboard text is the PAN text lower-cased without spaces, followed by
                    ' get_required_format's result for the date text with a ddmmyyyy format
                    ' request.
                    If CommonObj.SetClipboardText(LCase(Replace(UCase(txtname(6).Text), " ", "")) & get_required_format(txtname(3).Text & ",ddmmyyyy)")) = False Then
                        close_recordsetcommon(rs1, 0, 0, False)
                        Exit Sub
                    Else
                        Call MsgWelrezo("1587", "", "", "")
                    End If
                Else
                    Call MsgWelrezo("1588", "", "", "")
                End If
            Case "GSTNEWUSER"
                If BlockOnlineFeatures("GST_REG", "") = True Then Exit Sub
                ' The return value is ignored here: only proxy_net_dummy stops the command, so the
                ' registration page opens even when the Chrome check fails. SERACHTAXPAY follows
                ' the same rule.
                Call ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False)
                If proxy_net_dummy Then Exit Sub
                LoginToIT_Chrom("GST_Register", "", True, False, "", False, "", False)
            Case "REG_DSC"
                ' A framework check result of 0 starts the DOTNET4Full download routine and ends
                ' the command before GSTregDSC runs.
                If CheckDotnetFrameworkVersion(False, False) = 0 Then CheckAndDownloadOtherfeature(Me, "DOTNET4Full", False, False, False) : Exit Sub
                Call GSTregDSC(0)
            Case "MYPROFILE"
                Call GST_OnlineMenuloginBasedonId("GST_VIEWGSTPROFILE", "", True, False)
            Case "GSTR_CREDIT_STATEMENT"
                ' The GST data folder and the financial year from txtname(2) are passed as $GSTDP%
                ' and $Fyear% pairs.
                Call GST_OnlineMenuloginBasedonId("GSTR_CREDIT_STATEMENT", "$GSTDP%" & GSTdata_folder_path & "$GSTDP%$Fyear%" & txtname(2).Text & "$Fyear%", True, False)
            Case "REG_DSC_WEB"
                Call GST_OnlineMenuloginBasedonId("GST_REG_DSC_WEB", "", True, False)
            Case "SERACHTAXPAY"
                Call ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False)
                If proxy_net_dummy Then Exit Sub
                LoginToIT_Chrom("GST_SERACHTAXPAY", "", True, False, "", False, "", False)
            Case "VIEW_FORM26AS_NXTAY"
                FromToolbar26AS = 0 : Call Form26AS(CByte(2))
            Case "EXPORT2EXCEL_26AS_NXTAY"
                ' The export is allowed only when the following year (ay_First_part + 1) is at
                ' least the first four digits of the literal span. Otherwise message 3002 names
                ' that year. For an ay_First_part of N, the name is N+1, a hyphen, and the last
                ' two digits of N+2.
                If ((ay_First_part + 1) > Val(Mid("2024-2025", 1, 4))) Then
                    If Trim(txtname(3).Text) = "" Then
                        Call MsgWelrezo("1857", "", "", "")
                    Else
                        FromToolbar26AS = 0 : Call Form26AS(CByte(3))
                    End If
                Else
                    Call MsgWelrezo("3002", "AY", CStr(ay_First_part + 1) & "-" & Mid(CStr(ay_First_part + 2), 3, 2), "")
                End If
            Case "ADD_LICENSE"
                ' The menu item is shown checked for the duration of AutoRegAccessCode and cleared
                ' after it returns.
                MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "ADD_LICENSE")).Checked = True
                Call AutoRegAccessCode(Trim(Label1(13).Text), 0)
                MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "ADD_LICENSE")).Checked = False
            Case "UDIN_GEN_3CD"
                ' UDIN actions other than registration need an open file, signalled by a non-blank
                ' curfile; without one, message 1329 is shown.
                If Trim(curfile) = "" Then Call MsgWelrezo("1329", "", "", "") : Exit Sub
                ' The formula returns a message id when 3CD generation must not proceed. A
                ' non-blank id is shown and the command stops.
                paneno = Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("Show_msg_Generatefor3CD", "")))
                If paneno <> "" Then Call MsgWelrezo(paneno, "", "", "") : Exit Sub
                udin_online_feature("UDIN_GENERATE_3CD")
            Case "UDIN_GEN_OTH"
                If Trim(curfile) = "" Then Call MsgWelrezo("1329", "", "", "") : Exit Sub
                udin_online_feature("UDIN_GENERATE_OTHERS")
            Case "UDIN_VIEW"
                If Trim(curfile) = "" Then Call MsgWelrezo("1329", "", "", "") : Exit Sub
                udin_online_feature("UDIN_VIEW_LIST")
            Case "UDIN_LOGIN"
                If Trim(curfile) = "" Then Call MsgWelrezo("1329", "", "", "") : Exit Sub
                udin_online_feature("UDIN_LOGIN")
            Case "UDIN_REGISTER"
                udin_online_feature("UDIN_REGISTER")
            Case "UPDATE_UDIN"
                proc_stack = proc_stack & ">" & "t2" : Call CA_LoginToIncomeTax(CByte(46))
            Case "APPLICATION_REFUND"
                If BlockOnlineFeatures("APPLICATION_REFUND", "") = True Then Exit Sub
                Call GST_OnlineMenuloginBasedonId("APPLICATION_REFUND", "", False, False)
            Case "LOGINONLINEPAY"
                ' The server-copy check gates both branches. GST builds go to the login-account
                ' check instead of the price calculator.
                If CanEditInserverCopy("EWINMAN", False) Then
                    If GST_Software = 1 Then
                        Call Check_LoginAccount(True)
                        Exit Sub
                    End If
                    PriceCalExe = 4
                    Call RunPriceCalculator(False, False)
                    CheckAndCallInternetRelatedProcess(False)
                End If
            Case "INVOICEDWNLD"
                If CanEditInserverCopy("EWINMAN", False) Then
                    ' Unregistered copies, a blank serial in Label1(13) and no internet each stop
                    ' with their own message, in that order.
                    If UnRegister Then
                        MsgWelrezo("2038", "", "", "")
                        Exit Sub
                    End If
                    If Trim(Label1(13).Text) = "" Then
                        Call MsgWelrezo("2039", "", "", "")
                        Exit Sub
                    End If
                    If IsInternetAvailable(True) = False Then Call MsgWelrezo("131", "", "", "") : Exit Sub
                    ' The part after the hyphen, plus one more year, forms the first period. For a
                    ' span YYYY-ZZZZ this gives "ZZZZ-(ZZZZ+1)". The second period is
                    ' "(YYYY-1)-YYYY".
                    tis_folder_path = Mid("2024-2025", 6)
                    tis_folder_path = tis_folder_path & "-" & (Val(tis_folder_path) + 1)
                    ay_beg_part = Mid("2024-2025", 1, 4)
                    ay_beg_part = (Val(ay_beg_part) - 1) & "-" & ay_beg_part

                    ' onlineind and ay go in empty and are read afterwards as the registration
                    ' code and its year, beside the returned company key.
                    strAddOnInstLoc = CommonObj.GetInvDwnld_Compkey_fromDll(tis_folder_path, ay_beg_part, onlineind, ay)
                    ' Both the key and the registration code must be non-blank; otherwise message
                    ' 2074 is shown.
                    If Trim(strAddOnInstLoc) <> "" And Trim(onlineind) <> "" Then
                        dll_param = ChromeCmdlineformat(strAddOnInstLoc, "CompKey", "") & ChromeCmdlineformat(onlineind, "regcode", "") & ChromeCmdlineformat(ay, "reg_ay", "")
                        dll_param = dll_param & ChromeCmdlineformat(Label1(13).Text, "Serial", "")
                        dll_param = dll_param & ChromeCmdlineformat("SARAL", "APPCODE", "")
                        dll_param = dll_param & ChromeCmdlineformat(batchno, "batch_no", "")
                        dll_param = dll_param & ChromeCmdlineformat(data_folder_path, "DATA_FOLDER_PATH", "")
                        Call LoginToIT_Chrom("WIN_INVOICE_DOWNLOAD", dll_param, True, True, "", False, "", False)
                    Else
                        Call MsgWelrezo("2074", "", "", "")
                    End If
                End If
            Case "AIS_PDF", "TIS_SUMMARY", "AIS_EXCEL"
                ' The tag itself is the block key, but all three tags use the AIS_PDF action when
                ' the browser is chosen.
                If BlockOnlineFeatures(UCase(strtag), "") = True Then Exit Sub

                If decide_browser_or_block("PAN_VALIDATION_DEFAULT_BROWSER_NEW", "AIS_PDF", BrowserExe) = True Then Exit Sub

                If Trim(txtname(3).Text) = "" Then Call MsgWelrezo("1857", "", "", "") : Exit Sub

                ' LoginAct stays AIS_PDF for all three tags on the Chrome path; TIS_SUMMARY
                ' becomes TIS_PDF only on the embedded-browser path. The AIS_OR_TIS field tells
                ' the three apart.
                LoginAct = "AIS_PDF"
                If BrowserExe = "WELREZO BROWSER 2.0" AndAlso can_continue_in_Webview() = True Then
                    flag = True
                    only_after_proxy_check = True
                ElseIf ChromeVersionValid(1, False, proxy_net_dummy, False, "", False, False, False) Then
                    flag = True
                End If
                cmdline = cmdline & ChromeCmdlineformat(AssYear, "AY", "")
                ' For AIS tags, CheckReqAisDownload is called with the command line built so far.
                If UCase(strtag) <> "TIS_SUMMARY" Then CheckReqAisDownload(strtag, cmdline)
                If UCase(strtag) = "AIS_PDF" Then 'Need to tally AIS_PDF and AIS_Excel for Chrome in cmdline
                    cmdline = cmdline & ChromeCmdlineformat("AISPDF", "AIS_OR_TIS", "")
                    usemethod = "WEB"
                ElseIf UCase(strtag) = "AIS_EXCEL" Then 'AIS options has only web option and no offline option.Enforce  only excel web extract despite the setting. 
                    'DEFAULT_METHOD_AIS settings is set in first launc wizard for PC.
                    If Not GetMethodForAutomation(usemethod, "DEFAULT_METHOD_AIS", False) Then Exit Sub
                    If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "AISEXCELIMPORT", False, usemethod) = True Then Exit Sub
                    fy = CreatePathForChrom26asDown()
                    cmdline = cmdline & ChromeCmdlineformat(fy, "ZIPPATH", "") : cmdline = cmdline & ChromeCmdlineformat("AISEXCEL", "AIS_OR_TIS", "")
                Else
                    usemethod = "WEB" : cmdline = cmdline & ChromeCmdlineformat("TISSUMMARY", "AIS_OR_TIS", "")
                End If
                ' AIS_PDF and TIS_SUMMARY always use WEB, which needs a usable browser (flag).
                ' AIS_EXCEL takes its method from settings and, when that is not WEB, continues
                ' without the browser check.
                If usemethod = "WEB" Then
                    If Not flag Then Exit Sub
                    If only_after_proxy_check Then
                        If UCase(strtag) = "TIS_SUMMARY" Then LoginAct = "TIS_PDF"
                        CheckwebviewUrl = True : LoginPageName = "incometax.gov.in" : ChkHTTPSForWebview = True
                    End If
                End If
                ' The method is appended last, so the portal page sees the method actually chosen,
                ' even when it overrides a setting.
                cmdline = cmdline + ChromeCmdlineformat(usemethod, "AUTOMATION_METHOD", "")
                LoginToIT_Chrom(LoginAct, cmdline, False, False, "", CheckwebviewUrl, LoginPageName, ChkHTTPSForWebview)
            Case "AIS_OFFLINE"
                If Trim(txtname(3).Text) = "" Or Trim(txtname(6).Text) = "" Then Call MsgWelrezo("2578", "", "", "") : Exit Sub
                ' misdopload is 5 only while the modal form is open and is reset to 0 after it
                ' closes.
                misdopload = 5
                frmmisadop.ShowDialog()
                If IsFormLoaded("frmmisadop", "") = False Then frmmisadop.Dispose()
                misdopload = 0
        End Select
        ' Ends normal flow so successful commands do not run the error handler.
        Exit Sub
L1:
        ' The log line is the error text, ten spaces and this method's name. The recordset is then
        ' handed to close_recordsetcommon whether or not it was opened.
        Call msglog(Err.Description & Space(10) & "mnuHelpArray_Click_event", False, True)
        Call close_recordsetcommon(rs1, 0, 0, False)
	End Sub
End Class
