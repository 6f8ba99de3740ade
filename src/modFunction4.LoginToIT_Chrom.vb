' Builds a long tokenised argument string for a web-portal task and hands it to an external
' browser helper, or else opens the portal in the default browser when the task is blocked. Each
' value is appended as a "$NAME%value$NAME%" pair or through ChromeCmdlineformat. Values come from
' the main form's text boxes and grid, global constants, web-config values and the registry. The
' finished string is passed through AsciiEncrypt and written to ChromeCMDSaral.txt in the misc-db
' folder. The helper exe is then started with only that file's path, and its process id is kept in
' ChromeBrowserExe_ProcesseID.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Scripting
Partial Module modFunction4
	
	''' <summary>
	''' sWork names the task and is matched case-sensitively further down. DifferentPan overrides
	''' the PAN taken from the form. NotITwebsiteRelated skips all credential tokens. is_webview,
	''' website_type and login_reqd only matter when the webview flag ends up True, and the block
	''' handling below can force that.
	''' </summary>
	Public Sub LoginToIT_Chrom(ByVal sWork As String, Optional ByVal Extradetails As String = "", Optional ByVal NotITwebsiteRelated As Boolean = False, Optional ByVal is_cef_glue As Boolean = False, Optional ByVal DifferentPan As String = "", Optional ByVal is_webview As Boolean = False, Optional ByVal website_type As String = "", Optional ByVal login_reqd As Boolean = False)
        Dim use_webview As Boolean
        On Error GoTo ErrHand
        Dim sUipwd As String
        Dim requests As Integer
        Dim fld, WinDirPath As String
        Dim k, reg As String
        Dim i As Integer
        Dim Temp, PanTemp, encpw, securepw, UIpan As String
        Dim FSO3 As Scripting.FileSystemObject
        Dim bAlredyHavePassword As Boolean
        Dim return_msg As String = ""
        Dim block_incometax_login As Boolean = False

        ' UIpan starts empty, so the later "If Trim(UIpan) = """ checks always fill it from the
        ' form or from DifferentPan.
        UIpan = "" : securepw = "" : PanTemp = ""
        FSO3 = New Scripting.FileSystemObjectClass
        bAlredyHavePassword = False
        return_msg = ""
        block_incometax_login = False

        ' The block check runs only outside the GST build. The per-task key is queried only when
        ' the ALL_FEATURE key returned nothing. BLOCKALL always blocks. WEB_BLOCK blocks unless
        ' Extradetails carries AUTOMATION_METHOD API. API_BLOCK blocks only when it does.
        If GST_Software = 0 Then
            CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "ALL_FEATURE_BLOCKCHECK", False, return_msg)
            If Trim(return_msg) = "" Then CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", UCase(sWork) & "_BLOCKCHECK", False, return_msg)
            If Trim(return_msg) <> "" Then
                If UCase(return_msg) = "BLOCKALL" Then
                    block_incometax_login = True
                Else
                    If UCase(return_msg) = "WEB_BLOCK" Then
                        If UCase(GetSplArgVal(Extradetails, "$AUTOMATION_METHOD%", "")) <> "API" Then block_incometax_login = True
                    Else
                        If UCase(return_msg) = "API_BLOCK" Then
                            If UCase(GetSplArgVal(Extradetails, "$AUTOMATION_METHOD%", "")) = "API" Then block_incometax_login = True
                        End If
                    End If
                End If
            End If
        End If

120:
121:    If NotITwebsiteRelated = False Then
            ' With no DifferentPan, the PAN comes from txtname(6) and the grid cell (9,7) supplies
            ' a secure password. With DifferentPan, no SECURE_TEXT token is ever added.
            If Trim(DifferentPan) = "" Then
122:            encpw = GetlatestLoginPW(frmmain.txtname(6).Text, "", 1, PanTemp, True, False, False, bAlredyHavePassword)
                If Trim(frmmain.msfg1.TextMatrix(9, 7)) <> "" Then
                    securepw = password_encryption(frmmain.msfg1.TextMatrix(9, 7), 1)
                End If
123:
124:            If Trim(UIpan) = "" Then UIpan = UCase(Replace(frmmain.txtname(6).Text, " ", ""))
            Else
                encpw = GetlatestLoginPW(DifferentPan, "", 1, PanTemp, True, False, True, bAlredyHavePassword)
                If Trim(UIpan) = "" Then UIpan = UCase(Replace(DifferentPan, " ", ""))
            End If
125:
126:
127:        sUipwd = "$Work%" & sWork & "$Work%" & "$UI%" & UIpan & "$UI%" & "$PW%" & encpw & "$PW%" & "$DOB%" & PanTemp & "$DOB%"
            If Trim(securepw) <> "" Then
                sUipwd = sUipwd & ChromeCmdlineformat(securepw, "SECURE_TEXT", "")
            End If
128:        sUipwd = sUipwd & Extradetails

            ' The AY token joins ay_First_part with two characters of AssYear starting at position
            ' 8. For an AssYear shaped like "2024-2025", Mid gives "25".
            sUipwd = sUipwd & "$XML_AY%" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "$XML_AY%"
            If GST_Software = 0 Then

                ' When blocked, the webview fallback applies only if the web-config key is YES.
                ' use_webview is never set anywhere else, so it stays False otherwise.
                If block_incometax_login = True Then

                    If UCase(Trim(GetWebConfigValue("USE_WEB_VIEW_IF_ALL_FEATURE_BLOCK"))) = "YES" Then
                        use_webview = True
                    End If

                    If use_webview = True Then

                        ' The request is rewritten into a plain webview LOGIN, and the rest of the
                        ' method goes on to build the normal argument file.
                        sWork = "LOGIN"
                        is_cef_glue = False
                        is_webview = True
                        login_reqd = True
                        website_type = "incometax.gov.in"

                    Else

                        ' Otherwise the portal opens in the default browser. After a fixed
                        ' 2-second pause, the pop-up helper gets name, PAN, password and, for
                        ' return-upload tasks, the XML path as JSON. The method then returns
                        ' without writing the command file.
                        ShellExecute(frmmain.Handle.ToInt32, "Open", "https://eportal.incometax.gov.in/iec/foservices/#/login", "", "", SW_NORMAL)
                        Sleep(2000)
                        Temp = ""
                        Temp = Temp & ChromeCmdlineformat("ONLINE_UI", "TASK", "")

                        If Trim(frmmain.txtname(0).Text) <> "" Then Temp = Temp & ChromeCmdlineformat(Trim(frmmain.txtname(0).Text), "NAME", "")
                        If Trim(UIpan) <> "" Then Temp = Temp & ChromeCmdlineformat(Trim(UIpan), "PAN", "")
                        If Trim(encpw) <> "" Then Temp = Temp & ChromeCmdlineformat(encpw, "PW", "")
                        If UCase(sWork) = "ERETURNSUBMIT" OrElse UCase(sWork) = "ERETURNSUBMIT_OTHERSECTION" OrElse UCase(sWork) = "RECTIFICATION_RETURN" OrElse UCase(sWork) = "ERETURNSUBMIT_170A" OrElse UCase(sWork) = "DIS_ENGAGE_CA_3CD" OrElse UCase(sWork) = "3CD_ERETURN_UPLOAD" OrElse UCase(sWork) = "DIS_ENGAGE_CA_OTHERS" OrElse UCase(sWork) = "OTHERS_ERETURN_UPLOAD" Then

                            If Trim(GetSplArgVal(Extradetails, "$XMLPATH%", "")) <> "" Then Temp = Temp & ChromeCmdlineformat(Trim(GetSplArgVal(Extradetails, "$XMLPATH%", "")), "JSON", "")

                        End If

                        CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", Temp, False, AppWinStyle.NormalFocus, -1, "")
                        Exit Sub


                    End If
                End If
            End If
        Else
            ' Tasks for other sites carry only the work name and Extradetails, with no credentials
            ' and no block check.
            sUipwd = "$Work%" & sWork & "$Work%"
            sUipwd = sUipwd & Extradetails
        End If
        ' For ITR-V download and e-filing status on the form's own PAN, acknowledgement details
        ' come from the grid. If an upload date exists but no acknowledgement number, digest and
        ' upload date are sent with the blank-ack flag. If (8,28) is empty and an ack number
        ' exists, only the number is sent. The third case also marks ITR-V as verified.
        If Trim(DifferentPan) = "" AndAlso (sWork = "ITRVDOWNLOAD" Or sWork = "EFILINGSTATUS") Then
            If Trim(frmmain.msfg1.TextMatrix(5, 26)) <> "" And Trim(frmmain.msfg1.TextMatrix(1, 26)) = "" Then
                sUipwd = sUipwd & ChromeCmdlineformat(Trim(frmmain.msfg1.TextMatrix(8, xlFilterNoFill)), "DIGEST_STR", "")
                sUipwd = sUipwd & ChromeCmdlineformat("YES", "acknum_blank_intaxfile", "")
                sUipwd = sUipwd & ChromeCmdlineformat(Trim(frmmain.msfg1.TextMatrix(5, 26)), "DATEOF_UPLOAD", "")
            ElseIf Trim(frmmain.msfg1.TextMatrix(8, 28)) = "" And Trim(frmmain.msfg1.TextMatrix(1, 26)) <> "" Then
                sUipwd = sUipwd & ChromeCmdlineformat(Trim(frmmain.msfg1.TextMatrix(1, 26)), "ACKNUM_INTAXFILE", "")

            ElseIf Trim(frmmain.msfg1.TextMatrix(9, 6)) = "" Then
                sUipwd = sUipwd & ChromeCmdlineformat(Trim(frmmain.msfg1.TextMatrix(1, 26)), "ACKNUM_INTAXFILE", "")
                sUipwd = sUipwd & ChromeCmdlineformat("YES", "ITRV_VERIFIED", "")

            End If
        End If
        sUipwd = sUipwd & "$SARALTDSTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "$SARALTDSTXTHWND%"

        sUipwd = sUipwd & "$USERDATA_PATH%" & Miscdb_Folder_Path & "$USERDATA_PATH%"
        sUipwd = sUipwd & "$DATA_PATH%" & data_folder_path & "$DATA_PATH%"
        ' A formula result of "Y" marks a deceased assessee. PanTemp is reused here to hold the
        ' representative PAN from a second formula.
        If Trim(UCase(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?Y:N]:[GETSTR(CHECKBOX,4,[FORM1GETVALF(@1.00.17.12.00.00IN20)])]]"))) = "Y" Then
            sUipwd = sUipwd & "$DECESASEDASSESSE%YES$DECESASEDASSESSE%"
            PanTemp = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]:[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]")
            sUipwd = sUipwd & "$REP_PAN%" & PanTemp & "$REP_PAN%"
        End If

        '$UFN_KEY%
        sUipwd = sUipwd & "$UFN_KEY%" & Trim(frmmain.msfg1.TextMatrix(6, 5)) & "$UFN_KEY%"
        sUipwd = sUipwd & "$userdata%" & CurUserAPPpath & "$userdata%"
        If Trim(curfile) <> "" Then
            sUipwd = sUipwd & "$TAXFILEPATH%" & curfile & "$TAXFILEPATH%"
        End If

        ' k gathers global constants into one nested block that is appended later, wrapped in
        ' GLOBALCONSTANT_VALUE. The AY and FY tokens in between go straight into sUipwd and do not
        ' depend on k.
        k = "$EFILING%" & GetGlobalConstantValue("EFILING", "") & "$EFILING%"
        k = k & "$STATIC_MIS%" & GetGlobalConstantValue("STATIC_MIS", "") & "$STATIC_MIS%"
        k = k & "$TaskForUnblockingIT%" & GetGlobalConstantValue("TaskForUnblockingIT", "") & "$TaskForUnblockingIT%"

        ' The password-change and reset URLs are needed only by these two tasks.
        If sWork = "CHANGEITPW" Or sWork = "FORGOTPW" Then
            k = k & "$SUBMITNEWPASS_URL%" & GetGlobalConstantValue("SubmitNewPasswordURL", "") & "$SUBMITNEWPASS_URL%"
            k = k & "$RESETPASS_URL%" & GetGlobalConstantValue("ResetPasswordSuccessURL", "") & "$RESETPASS_URL%"
            k = k & "$CHANGEPASSERROR%" & GetGlobalConstantValue("ChangePWError", "") & "$CHANGEPASSERROR%"
            k = k & "$CHANGEPASSSUCCESS%" & GetGlobalConstantValue("ChangePWSuccess", "") & "$CHANGEPASSSUCCESS%"
        End If

        If sWork = "ONLINE_OTHER_FORMS_15CA" Then
            sUipwd = sUipwd & "$AY%" & (ay_First_part - 1) & "-" & Mid(AssYear, 3, 2) & "$AY%"
        End If

        If sWork = "AIS_PDF" OrElse sWork = "TIS_PDF" Then
            ' Both FY forms use the year before ay_First_part. For example, an ay_First_part of
            ' 2025 gives "2024-" followed by characters taken from AssYear.
            sUipwd = sUipwd & ChromeCmdlineformat((ay_First_part - 1) & "-" & Mid(AssYear, 3, 2), "FY", "")
            sUipwd = sUipwd & ChromeCmdlineformat((ay_First_part - 1) & "-" & Mid(AssYear, 1, 4), "FY_API", "")
        End If
        sUipwd = sUipwd & "$GLOBALCONSTANT_VALUE%" & Trim(k) & "$GLOBALCONSTANT_VALUE%"
        ' PanTemp is reused again, now for the key-field list picked by the formula, which changes
        ' for years before 2014.
        PanTemp = "$GC_OthersEfilingTblPrimary_Key%" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2014)?AssesseePAN|FormName:AssesseePAN|FormName|File_type]")) & "$GC_OthersEfilingTblPrimary_Key%"
        sUipwd = sUipwd & "$RESULTFROM_FORMULA%" & Trim(PanTemp) & "$RESULTFROM_FORMULA%"

        fld = "$Gc_AYColNameinWEb%A.Y.$Gc_AYColNameinWEb%"

        sUipwd = sUipwd & "$OS_CONSTANTVALUE%" & Trim(fld) & "$OS_CONSTANTVALUE%"

        ' The SQL flag needs both bit 1 of DatabaseType and a non-empty connection string from the
        ' settings.
        If (DatabaseType And 1) = 1 Then
            If GetSQLConstrFrmSettingValues("", False, Nothing, False) <> "" Then
                sUipwd = sUipwd & "$ISSQL%YES$ISSQL%"
            End If
        End If

        If bAlredyHavePassword = True Then
            sUipwd = sUipwd & "$COPY_PWTOSTATIC%YES$COPY_PWTOSTATIC%"
        End If

        ' For GST, the GST_Software token is put first in the string rather than appended.
        If GST_Software = 1 Then
            sUipwd = "$GST_Software%1$GST_Software%" & sUipwd
            sUipwd = sUipwd & ChromeCmdlineformat("Welrezo GST", "PARENT_PRODUCT", "")
            sUipwd = sUipwd & "$FILEDOWNLOAD_COMPLETE%YES$FILEDOWNLOAD_COMPLETE%"
        Else
            sUipwd = sUipwd & ChromeCmdlineformat("Welrezo CA ERP", "PARENT_PRODUCT", "")
            sUipwd = sUipwd & "$FILEDOWNLOAD_COMPLETE%YES$FILEDOWNLOAD_COMPLETE%"
        End If
        sUipwd = sUipwd & ChromeCmdlineformat(batchno, "BatchNo", "")
        If is_file_password_protected() = True Then
            sUipwd = sUipwd & ChromeCmdlineformat("TRUE", "IS_PW_PROTECTED_FILE", "")
        Else
            sUipwd = sUipwd & ChromeCmdlineformat("FALSE", "IS_PW_PROTECTED_FILE", "")
        End If
        If avoid_password_save(False) = True Then
            sUipwd = sUipwd & ChromeCmdlineformat("TRUE", "DONT_SAVE_PW", "")
        Else
            sUipwd = sUipwd & ChromeCmdlineformat("FALSE", "DONT_SAVE_PW", "")
        End If
        ' &H80000000 is HKEY_CLASSES_ROOT. The default value of the jarfile open command is passed
        ' on as the Java path.
        reg = CStr(regQuery_A_Key(&H80000000, "jarfile\shell\open\command", "", ""))
        sUipwd = sUipwd & ChromeCmdlineformat(reg, "JAVA_REGISTRY_PATH", "")
        WinDirPath = GetWindowsDir()
        sUipwd = sUipwd & ChromeCmdlineformat(WinDirPath, "GETWINDOWSDIR_STR", "")

        If is_cef_glue = True Then

            sUipwd = sUipwd & ChromeCmdlineformat("YES", "IS_CEF_GLUE", "")

        Else
            sUipwd = sUipwd & ChromeCmdlineformat("NO", "IS_CEF_GLUE", "")

        End If

        If is_webview = True Then

            sUipwd = sUipwd & ChromeCmdlineformat("YES", "IS_WEBVIEW", "")

            sUipwd = sUipwd & ChromeCmdlineformat(website_type, "WEBSITE_TYPE", "")

            ' The automation type is looked up first per task, then in the general webview key,
            ' and falls back to TYPE1 when both are empty.
            If GetWebConfigValue(sWork & "_AUTOMATION_TYPE") <> "" Then
                PanTemp = GetWebConfigValue(sWork & "_AUTOMATION_TYPE")
            Else
                PanTemp = GetWebConfigValue("WEBVIEW_AUTOMATION_TYPE")
            End If

            If Trim(PanTemp) = "" Then PanTemp = "TYPE1"

            sUipwd = sUipwd & ChromeCmdlineformat(PanTemp, "AUTOMATION_TYPE", "")

            If login_reqd Then

                sUipwd = sUipwd & ChromeCmdlineformat("YES", "LOGIN_REQD", "")

            Else

                sUipwd = sUipwd & ChromeCmdlineformat("NO", "LOGIN_REQD", "")

            End If


        Else
            sUipwd = sUipwd & ChromeCmdlineformat("NO", "IS_WEBVIEW", "")

        End If

        is_gstr1_or_iff_for_chrome(sWork, sUipwd, False)

        If GST_Software = 1 Then
            ' The GST forms list is added only if no earlier step, including the call just above,
            ' already put that token in the string.
            If InStr(1, sUipwd, "GC_gstreturnformslist", CompareMethod.Text) = 0 Then
                sUipwd = sUipwd & ChromeCmdlineformat(gst_getapplformsbasedontaxpayertype(), "GC_gstreturnformslist", "")
            End If
        End If
        sUipwd = sUipwd & ChromeCmdlineformat(frmmain.txtname(0).Text, "AssesseNameFromTaxFile", "")
        sUipwd = sUipwd & ChromeCmdlineformat(antivirus_installed_name, "antivirus", "")

129:    sUipwd = AsciiEncrypt(sUipwd, 0, "LoginToIT_Chrom")

        ' Every task except format validation first closes running browser-related processes. If
        ' that fails, the method returns before writing or launching anything.
        If UCase(Trim(sWork)) <> "AIS_FORMAT_VALIDATE" Then
130:        If KillChromeRelatedExes("", False) = False Then Exit Sub

        End If

        ' The intimation report is kept only for the two e-filing status tasks, so those can use
        ' an existing report.
        If sWork <> "EFILINGSTATUS" AndAlso sWork <> "EFILINGSTATUSALL" Then
            If FSO3.FileExists(CurUserAPPpath & "\IntimationReturnReport.txt") = True Then FSO3.DeleteFile(CurUserAPPpath & "\IntimationReturnReport.txt", False)
        End If

        ' The old command file is removed before the new one is written.
        If FSO3.FileExists(Miscdb_Folder_Path & "\ChromeCMDSaral.txt") = True Then
            DeleteFileNew(Miscdb_Folder_Path & "\ChromeCMDSaral.txt", "LoginToIT_Chrom", "")
        End If

        ' i mirrors the open file number so the error handler can close it. It is reset to 0 after
        ' closing so the handler does not close it twice.
        requests = FreeFile()
        FileOpen(requests, Miscdb_Folder_Path & "\ChromeCMDSaral.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        i = requests
        Print(requests, sUipwd)

        FileClose(requests) : i = 0
        ' The helper receives only the file path between ~*~ markers, not the encrypted argument
        ' string itself.
        sUipwd = "~*~" & Miscdb_Folder_Path & "\ChromeCMDSaral.txt~*~"

132:    ChromeBrowserExe_ProcesseID = CInt(CheckAndShell(curdir1 & "\SupportPrg\ChromeWebBrowser\ChromBrowser.exe", sUipwd, False, AppWinStyle.NormalFocus, -1, ""))
        FSO3 = Nothing

        Exit Sub
ErrHand:
        ' Errors are only logged, so the caller gets no sign that the launch failed.
        msglog(Err.Description & Space(10) & " Err Line :" & Erl() & "LoginToIT_Chrom", False, True)
        If i <> 0 Then FileClose(i)

    End Sub

End Module
