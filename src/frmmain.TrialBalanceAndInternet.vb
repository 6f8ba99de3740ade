' Collects licence, company, user and machine details into a pipe-delimited command line for the
' message and automation web window, and handles the trial balance and ITR-V menu entries. The
' trial balance path runs from the menu handlers through LoadTrailBalance, which reads and
' rewrites the flag text in msfg1 row 1 column 23 that ShowTBsubMenu also reads. The internet
' check shares the form-level Internet_Found_flag: CheckAndCallInternetRelatedProcess seeds it
' from a stored same-day date, and IsInternetAvailable advances it one probe per call through a
' list of three servers and two probe methods until a probe succeeds or the list runs out.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Windows.Forms.ToolStripDropDownItem
Imports System.Windows.Forms.Control

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds cmdLine as a prefix ("SARAL*", or "GST*" when GST_Software = 1), then a request
    ''' token, then "#key$value|" pairs; for example a menu call starts "SARAL*#MENU|#CompKey$...|".
    ''' Only one request token is used, chosen in the order fromMenu, flgEmrgncChk, a non-blank
    ''' RequestToWeb, then AUTOCHECK. When callmanager is True the caller gets the raw text in
    ''' cmdLine and the view name in CmdFileNameforQM, and no file is written.
    ''' </summary>
    Public Sub retCmndLineForWINWEBMSG(ByRef cmdLine As String, fromMenu As Boolean, Optional ByRef callmanager As Boolean = False, Optional ByRef RequestToWeb As String = "", Optional ByVal flgEmrgncChk As Boolean = False, Optional ByRef CmdFileNameforQM As String = "")

        On Error GoTo Errorhandler

        Dim viewTxt As String
        Dim COMPKEY, bn1 As String
        Dim ar(25) As String

        If fromMenu Then
            If GST_Software <> 1 Then
                cmdLine = "SARAL*" & "#MENU|"
            Else
                cmdLine = "GST*" & "#MENU|"
            End If
            viewTxt = "WinMessage"
        ElseIf flgEmrgncChk Then
            If GST_Software <> 1 Then
                cmdLine = "SARAL*" & "#EMRGNC_CHK|"
            Else
                cmdLine = "GST*" & "#EMRGNC_CHK|"
            End If
            viewTxt = "EMRGNC_CHK"

        ElseIf Trim(RequestToWeb) <> "" Then
            If GST_Software <> 1 Then
                cmdLine = "SARAL*" & "#" & Trim(RequestToWeb) & "|"
            Else
                cmdLine = "GST*" & "#" & Trim(RequestToWeb) & "|"
            End If
            viewTxt = Trim(RequestToWeb)
        Else
            If GST_Software <> 1 Then
                cmdLine = "SARAL*" & "#AUTOCHECK|"
            Else
                cmdLine = "GST*" & "#AUTOCHECK|"
            End If
            viewTxt = "AUTOCHECK"
        End If

        ' Whole seconds since midnight are appended, so a menu call at 10:00:05 gives
        ' "WinMessage36005".
        viewTxt = viewTxt & Int(VB.DateAndTime.Timer)
        If callmanager = True Then
            CmdFileNameforQM = viewTxt
        End If
        Dim CompNameCaps As String
        COMPKEY = return_CompKey("", "", "", 0, "", Label1(13).Text, 0, "")

        cmdLine = cmdLine & "#CompKey$" & COMPKEY & "|"
        cmdLine = cmdLine & "#batchno$" & batchno & "|"
        If callmanager = True Then
            cmdLine = cmdLine & "#pcname$" & pcname() & "|"
        Else
            cmdLine = cmdLine & "#pcname$" & GetAppPCName() & "|"
        End If
        cmdLine = cmdLine & "#YourInfoFilePath$" & data_folder_path & "\OtherData\Your_Info.txt|"

        cmdLine = cmdLine & "#Bigfirm_type$" & BigFirmLic & "|"

        bn1 = GetFileOriginalPath("QryPending.txt", False)
        ' Strips the application folder (case-insensitive) and then the file name
        ' (case-sensitive), leaving the relative folder; with curdir1 "C:\App" and
        ' "C:\App\Co1\QryPending.txt" this gives "\Co1".
        CompNameCaps = Replace(bn1, curdir1, "", , , CompareMethod.Text)
        CompNameCaps = Replace(CompNameCaps, "\QryPending.txt", "")
        cmdLine = cmdLine & "#UF$" & CompNameCaps & "|"
        cmdLine = cmdLine & "#ActualUsrPath$" & Replace(CurUserAPPpath, curdir1, "", , , CompareMethod.Text) & "|"

        cmdLine = cmdLine & "#Internet_Found_flag$" & Internet_Found_flag & "|"
        ' The hard disk key is sent only for BigFirmLic = 0; the PC user name is sent in both
        ' cases.
        If BigFirmLic = 0 Then
            cmdLine = cmdLine & "#HDKEYS$" & RetHD_SlNo(1, 0, "") & "|" & "#PCUser$" & Get_PC_UserName() & "|"
        Else
            cmdLine = cmdLine & "#PCUser$" & Get_PC_UserName() & "|"
        End If

        Dim tmpSno As String
        tmpSno = Trim(Label1(13).Text)
        ' Any blank identifier reloads the customer details before they are written, so the
        ' CUSTINFOROWID, TDSCUSTINFOROWID and Sl_No values below are filled from
        ' GetYourInfoDetails when first needed.
        If ((Trim(custinforowid) = "" Or tmpSno = "" Or (Tdscustinforowid = ""))) Then
            GetYourInfoDetails(tmpSno, "", True, "")
        End If

        cmdLine = cmdLine & "#CUSTINFOROWID$" & custinforowid & "|"
        cmdLine = cmdLine & "#TDSCUSTINFOROWID$" & Tdscustinforowid & "|" & "#Sl_No$" & tmpSno & "|"

        If BigFirmLic = 0 Then
            cmdLine = cmdLine & "#PINFO_Details$" & Ret_PINFO_for_RptWeb() & "|"
        End If

        ' This is a second Bigfirm_type pair, carrying BigFirmType after the BigFirmLic value
        ' written earlier.
        cmdLine = cmdLine & "#Bigfirm_type$" & BigFirmType & "|"
        cmdLine = cmdLine & "#No_of_license$" & CommonObj.get_ServerLicCount_InDll & "|"

        cmdLine = cmdLine & "#App_Path$" & curdir1 & "|"

        If UnRegister = True Then
            cmdLine = cmdLine & "#UnRegister$" & "YES" & "|"
        Else
            cmdLine = cmdLine & "#UnRegister$" & "NO" & "|"
        End If
        If BigFirmLic = 0 Then
            If callmanager = True Then
                cmdLine = cmdLine & "#Installed_Programs$" & Split_java_AntiVirus_And_Report(1, "") & "|"
                cmdLine = cmdLine & "#sql_server$" & Report_SQL_Installed() & "|"
            End If
        End If
        ' Passes the window handle of txtname(10) as an integer so the receiving process can
        ' address that text box.
        cmdLine = cmdLine & "#SARALTDSTXTHWND$" & txtname(10).Handle.ToInt32 & "|"
        ' For the normal path the browser versions are added, and cmdLine is then replaced by what
        ' Create_CmdTxtFile_ForWinWeb returns for the text and the viewTxt name.
        If callmanager = False Then
            cmdLine = cmdLine & "#IE_VERSION_LOCAL$" & GetIEVersion() & "|" & "#CHROME_VERSION_LOCAL$" & GetChromeVersion(False, False, "") & "|"
            cmdLine = Create_CmdTxtFile_ForWinWeb(cmdLine, viewTxt)

            WritePriceArgToFile("")
        End If
        Exit Sub
Errorhandler:
        msglog(Err.Description & Space(10) & "retCmndLineForWINWEBMSG", False, True)
    End Sub
    ''' <summary>
    ''' OptionIndex 1 is the manual entry path; it may rewrite the flags in msfg1 row 1 column 23
    ''' before frmTB is shown.
    ''' </summary>
    Private Sub LoadTrailBalance(ByRef OptionIndex As Int32)
        On Error GoTo bye
        Dim ResultResizeComp As Integer
        ' When compulsory() returns 0, the plflag and ITR_To_TB flags are reset so no trial
        ' balance state carries over.
        If compulsory() = 0 Then
            plflag = 0
            ITR_To_TB = 0
            Exit Sub
        End If

        ClearUndoGrid(Me, False, Nothing)
        Dim ShowManualTBFromHere As Boolean
        ShowManualTBFromHere = False
        If (Trim(AssYear) = "2024-2025" And Val(GetGlobalConstantValue("TrialBalance_Block", "")) = 1) Then
            ' The year text is cut into two-digit parts, so "2024-2025" becomes "24-25" for the
            ' message.
            MsgWelrezo("3136", "AsstYr", Mid("2024-2025", 3, 2) & "-" & Mid("2024-2025", 8, 2), "")
            Exit Sub
        End If
        If OptionIndex = 1 Then
            ' With PREVYEAR set and column 15 not marked MANUALTB, PREVONCE is appended once so
            ' the previous-year flag survives the next step.
            If InStr(1, msfg1.get_TextMatrix(1, 23), "#PREVYEAR$YES|", CompareMethod.Text) > 0 Then
                If msfg1.get_TextMatrix(1, 15) <> "#MANUALTB$YES|" Then
                    If InStr(1, msfg1.get_TextMatrix(1, 23), "#PREVONCE$YES|", CompareMethod.Text) = 0 Then
                        msfg1.set_TextMatrix(1, 23, msfg1.get_TextMatrix(1, 23) & "#PREVONCE$YES|")
                    End If
                End If
            End If
            ' Without PREVONCE the whole column is overwritten with the MANUALTB flag, which drops
            ' any PREVYEAR flag, so the check below then finds nothing.
            If InStr(1, msfg1.get_TextMatrix(1, 23), "#PREVONCE$YES|", CompareMethod.Text) = 0 Then
                msfg1.set_TextMatrix(1, 23, "#MANUALTB$YES|")
            End If
        End If
        If InStr(1, msfg1.get_TextMatrix(1, 23), "#PREVYEAR$YES|", CompareMethod.Text) > 0 Then
            ShowManualTBFromHere = True
        End If
        frmTB.Show()
        If ShowManualTBFromHere = False Then

            If OptionIndex = 1 Then
                If IsTBvertical() = False Then
                    If ay_First_part >= 2024 Then
                        ' The check runs after frmTB.Show(), so it looks at the trial balance form
                        ' that was just shown.
                        If IsFormLoaded("frmtb", "") = True Then
                            ResultResizeComp = 1
                        Else
                            ResultResizeComp = 0
                        End If
                        If ResultResizeComp = 1 Then
                            MsgWelrezo("3161", "", "", "")
                        End If
                    End If
                End If
            End If
        End If

        Exit Sub
bye:
        msglog(Err.Description & VB.Space(10) & "LoadTrailBalance", False, True)
    End Sub
	Public Sub mnuTrialBalanceMainSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTrialBalanceMainSub.Click
		' The menu item's position in the control array is passed on as the trial balance option.
		Dim index As Integer = mnuTrialBalanceMainSub.GetIndex(eventSender)
        On Error GoTo hell
        LoadTrailBalance(index)
        Exit Sub
hell:
        msglog(Err.Description & VB.Space(10) & "mnuTrialBalanceMainSub_Click", False, True)
    End Sub
	Public Sub MnuTrialBalanceView_Click(ByRef Index As Integer)
        On Error GoTo Hell
        Dim ManualTBblock As Boolean

        ' Stops before loading when ThisFeatureApplicable reports the TRIALBAL feature as not
        ' applicable.
        If ThisFeatureApplicable("TRIALBAL", ManualTBblock, "") = False Then
            Exit Sub
        End If

        LoadTrailBalance(Index)

        Exit Sub
Hell:
        msglog(Err.Description & VB.Space(10) & "MnuTrialBalanceView_Click", False, True)
    End Sub

    ''' <summary>
    ''' Returns True when the main trial balance grid has at most 8 rows and PREVYEAR is not "YES".
    ''' From the view menu it also returns True when PREVYEAR is set and column 15 is not marked
    ''' MANUALTB. Errors are logged and the result stays False.
    ''' </summary>
    Private Function ShowTBsubMenu(Optional ByVal fromViewMnu As Boolean = False) As Boolean
        On Error GoTo Hell
        ShowTBsubMenu = False

        If MDIItax.GrdTrBalMain(0).Rows <= 8 And UCase(getArgColVal("PREVYEAR", Trim(msfg1.get_TextMatrix(1, 23)))) <> "YES" Then
            ShowTBsubMenu = True
        End If

        If ShowTBsubMenu = False And fromViewMnu = True Then
            If InStr(1, msfg1.get_TextMatrix(1, 23), "#PREVYEAR$YES|", CompareMethod.Text) > 0 Then
                If msfg1.get_TextMatrix(1, 15) <> "#MANUALTB$YES|" Then
                    ShowTBsubMenu = True
                End If
            End If
        End If
        Exit Function
Hell:
        msglog(Err.Description & VB.Space(10) & "ShowTBsubMenu", False, True)
    End Function
    ''' <summary>
    ''' Starts at 0 and adds the count from cmbArray(6) when ChkArray(1) is ticked and the year is
    ''' 2020 or later. For earlier years a ticked ChkArray(1) counts as 1. The count from
    ''' cmbArray(1) is then added when ChkArray(2) is ticked; for example, for year 2021 with "2"
    ''' and "1" the result is 3.
    ''' </summary>
    Public Function GetTotalHouseProperty() As Integer
        On Error GoTo Hell
        If ChkArray(1).CheckState = CheckState.Checked Then
            If ay_First_part >= 2020 Then
                GetTotalHouseProperty = GetTotalHouseProperty + Val(cmbArray(6).Text)
            Else
                GetTotalHouseProperty = 1
            End If
        End If

        If ChkArray(2).CheckState = CheckState.Checked Then
            GetTotalHouseProperty = GetTotalHouseProperty + Val(cmbArray(1).Text)

        End If
        Exit Function
Hell:
        msglog(Err.Description & VB.Space(10) & "GetTotalHouseProperty", False, True)
    End Function

    Private Function SubwindowPresent(ByRef SwName As String) As Boolean
        On Error GoTo Hell
        Dim x As String
        Dim BeginRow As Integer
        Dim EndRow As Integer
        Dim i, ctr As Integer
        SubwindowPresent = False
        ' "B/Flosses" is searched only between the rows stored in arrindexposition(7) and (8); any
        ' other name is searched from row 20 to the last grid row.
        If UCase(SwName) = UCase("B/Flosses") Then
            BeginRow = arrindexposition(7)
            EndRow = arrindexposition(8)
        Else
            BeginRow = 20
            EndRow = msfg1.Rows - 1

        End If
        For ctr = BeginRow To EndRow
            ' Column 17 holds entries of the form "NAME+..."; only the text before the first "+"
            ' is compared, ignoring case and spaces, and rows without "+" are skipped.
            x = UCase(Trim(msfg1.get_TextMatrix(ctr, 17)))
            i = InStr(1, x, "+")
            If i > 0 Then
                If Trim(Mid(x, 1, i - 1)) = UCase(Trim(SwName)) Then
                    SubwindowPresent = True
                    Exit Function
                End If
            End If
            i = 0
        Next
        Exit Function
Hell:
        msglog(Err.Description & VB.Space(10) & "SubwindowPresent", False, True)
    End Function
    Private Function GetDefaultAsstYear() As String
        'If we calling any website from SARAL, then send
        'current AY as default AY Parameter to avoid autofilling of previous year on every call
        'from SARAL to website.
        On Error GoTo bye
        Dim objFS As New Scripting.FileSystemObject
        Dim Ay_defined_now As String
        Ay_defined_now = defeault_ay_current_product()
        ' The database file name uses the two-digit parts of the year, so "2025-2026" looks for
        ' main2526.mdb.
        If objFS.FileExists(curdir1 & "\dbmain\main" & Mid(Ay_defined_now, 3, 2) _
                 & Mid(Ay_defined_now, 8, 2) & ".mdb") = False Then

            ' Without that database the year before is used: "2025-2026" gives 2024 & "-" & "2025"
            ' = "2024-2025".
            GetDefaultAsstYear = Val(Mid(Trim(Ay_defined_now), 1, 4) - 1) & "-" & Mid(Trim(Ay_defined_now), 1, 4)
        Else
            GetDefaultAsstYear = Ay_defined_now

        End If
        objFS = Nothing
        Exit Function
bye:
        msglog(Err.Description & VB.Space(10) & "GetDefaultAsstYear", False, True)
    End Function
    Public Sub mnuITRArray_Click(ByRef Index As Integer)
        Dim objFS As New Scripting.FileSystemObject
        On Error GoTo bye
        Dim packageid As String
        Dim methodStr As String
        methodStr = ""
        ' The clicked menu item's Tag selects the action, so items are matched by tag rather than
        ' by index.
        Select Case UCase(MDIItax.mnuITRArray(Index).Tag)
            Case "FORMV"
                If msfg1.get_TextMatrix(2, 19) <> "" Then
                    ' Column 19 of row 2 holds the saved ITR-V path with a $DataPath$ token that
                    ' is replaced by the data folder before the existence check.
                    If objFS.FileExists(Replace(msfg1.get_TextMatrix(2, 19), "$DataPath$", data_folder_path, , , CompareMethod.Text)) Then
                        If MsgWelrezo("1054", "", "", "") = MsgBoxResult.No Then
                            objFS = Nothing
                            ' Avoidformloadforvarref is raised only while the popup form's
                            ' property is reset and lowered straight after, and the error handler
                            ' also lowers it.
                            Avoidformloadforvarref = 1
                            frmVbBrowserPopUp.ERI_ITRV_Download_ID_Blank = 0
                            Avoidformloadforvarref = 0
                            Exit Sub
                        End If
                    End If
                End If
                If BlockOnlineFeatures("FORMV", "") Then
                    Avoidformloadforvarref = 1
                    frmVbBrowserPopUp.ERI_ITRV_Download_ID_Blank = 0
                    Avoidformloadforvarref = 0
                    Exit Sub
                End If

                packageid = ""

                If Not GetMethodForAutomation(methodStr, "DEFAULT_AUTOMATION_METHOD_ITRV", False) Then
                    Exit Sub
                End If

                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "ITRV", False, methodStr) Then
                    Exit Sub
                End If


                If methodStr = "API" Then
                    ' For the API method the package id is the last folder of the user path, so
                    ' "C:\Users\A\Pkg1" gives "Pkg1".
                    packageid = Mid(CurUserAPPpath, InStrRev(CurUserAPPpath, "\") + 1)
                End If

                LoginToIT_Chrom("ITRVDOWNLOAD", "$AY%" & AssYear & "$AY%" & ChromeCmdlineformat("ITR-", "GC_ITRROWIDENTITYINWEB", "") & ChromeCmdlineformat(methodStr, "AUTOMATION_METHOD", "") & ChromeCmdlineformat(packageid, "userdataname", "") & ChromeCmdlineformat("2024-2025", "H_AY", ""), False, False, "", False, "", False)

            Case "OPENITRVFOLDER"
                openSavedITRV(False)
        End Select

        Exit Sub
bye:
        Avoidformloadforvarref = 0
        msglog(Err.Description & VB.Space(10) & "mnuITRArray_Click", False, True)
    End Sub
    ''' <summary>
    ''' Internet_Found_flag = 1 means internet was already found, so nothing is repeated. A flag of
    ''' 0 is resolved from the stored date: a date equal to today sets 1 without probing, and any
    ''' other or missing date sets 2 to start the probe sequence. AvoidCheck True marks the
    ''' connection as found without a probe.
    ''' </summary>
    Public Sub CheckAndCallInternetRelatedProcess(Optional ByRef AvoidCheck As Boolean = False)
        On Error GoTo ErrHandler
        Dim OldDateval As String

        If Internet_Found_flag = 1 Then
            Exit Sub
        End If
        If Internet_Found_flag = 0 Then

            OldDateval = Getsetting_Value("TelvaNix", "PCWiseSetting", "INTERNETFOUNDDATE", "", "")
            ' datevalidity cleans the stored text; a blank result is treated like a missing date.
            OldDateval = datevalidity(OldDateval, 0, 0)

            If Trim(OldDateval) <> "" Then
                If VB.DateAndTime.DateDiff(VB.DateInterval.Day, CDate(VB6.Format(OldDateval, "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) = 0 Then
                    Internet_Found_flag = 1
                    Exit Sub
                Else
                    Internet_Found_flag = 2
                End If
            Else
                Internet_Found_flag = 2
            End If
        End If
        If AvoidCheck = False Then
            ' On failure the flag is left where IsInternetAvailable advanced it, so the next call
            ' tries the next server.
            If Not IsInternetAvailable(False) Then
                Exit Sub
            End If
        End If
        Internet_Found_flag = 1
        NetConnNow = 1
        Exit Sub
ErrHandler:
        msglog(Err.Description & VB.Space(10) & "CheckAndCallInternetRelatedProcess", False, True)
    End Sub
    ''' <summary>
    ''' Unless Compulsorychk is True, flags 1 (found) and 5 (all probes failed) return without
    ''' probing.
    ''' </summary>
    Public Function IsInternetAvailable(Optional ByVal Compulsorychk As Boolean = False) As Boolean
        Dim arrmiscd(25) As String
        On Error GoTo ErrHandler

        If Compulsorychk = False Then
            If Internet_Found_flag = 1 Or Internet_Found_flag = 5 Then
                Exit Function
            End If
        End If

        Dim ist_Internet As String
        Dim Nd_Internet As String
        Dim rd_Internet As String

        ' Servers 1 to 3 of the SERVERLIST section in MiscData.txt are used; the three built-in
        ' addresses apply only when the file read fails.
        If FileReadWrite(curdir1 & "\MiscDb\MiscData.txt", True, 25, "SERVERLIST", "R", arrmiscd, "", Nothing, 0, "", False, False, "IsInternetAvailable", False, Nothing) = True Then
            ist_Internet = arrmiscd(1)
            Nd_Internet = arrmiscd(2)
            rd_Internet = arrmiscd(3)
        Else
            ist_Internet = "http://www.google.com"
            Nd_Internet = "http://www.microsoft.com"
            rd_Internet = "http://www.winmansoftware.com"
        End If

        ' A compulsory check tries all three servers with CheckForInternet and then all three with
        ' CheckForInternet2, stopping at the first success, and never changes Internet_Found_flag.
        If Compulsorychk = True Then
            IsInternetAvailable = CheckForInternet(ist_Internet)
            If IsInternetAvailable = False Then
                IsInternetAvailable = CheckForInternet(Nd_Internet)
                If IsInternetAvailable = False Then
                    IsInternetAvailable = CheckForInternet(rd_Internet)
                End If
            End If
            If IsInternetAvailable = False Then
                IsInternetAvailable = CheckForInternet2(ist_Internet)
                If IsInternetAvailable = False Then
                    IsInternetAvailable = CheckForInternet2(Nd_Internet)
                    If IsInternetAvailable = False Then
                        IsInternetAvailable = CheckForInternet2(rd_Internet)
                    End If
                End If
            End If
            Exit Function
        End If
        ' Otherwise each call makes one probe and, on failure, moves the flag 2 → 3 → 4 → 7 → 8 →
        ' 9 → 5, so a run of failing calls covers both methods against every server.
        If Internet_Found_flag = 2 Then
            IsInternetAvailable = CheckForInternet(ist_Internet)
            If IsInternetAvailable = False Then
                Internet_Found_flag = 3
            End If

        ElseIf Internet_Found_flag = 3 Then
            IsInternetAvailable = CheckForInternet(Nd_Internet)
            If IsInternetAvailable = False Then
                Internet_Found_flag = 4
            End If

        ElseIf Internet_Found_flag = 4 Then
            IsInternetAvailable = CheckForInternet(rd_Internet)
            If IsInternetAvailable = False Then
                Internet_Found_flag = 7
            End If
        ElseIf Internet_Found_flag = 7 Then
            IsInternetAvailable = CheckForInternet2(ist_Internet)
            If IsInternetAvailable = False Then
                Internet_Found_flag = 8
            End If
        ElseIf Internet_Found_flag = 8 Then
            IsInternetAvailable = CheckForInternet2(Nd_Internet)
            If IsInternetAvailable = False Then
                Internet_Found_flag = 9
            End If
        ElseIf Internet_Found_flag = 9 Then
            IsInternetAvailable = CheckForInternet2(rd_Internet)
            If IsInternetAvailable = False Then
                ' After the last probe fails, the flag is set to 5 only if
                ' CheckAndUpdateNewServerFromWeb does not report True.
                If CheckAndUpdateNewServerFromWeb() = True Then
                    IsInternetAvailable = True

                    Exit Function
                End If
                Internet_Found_flag = 5
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & VB.Space(10) & "IsInternetAvailable", False, True)
    End Function
    Private Function CheckAndUpdateNewServerFromWeb() As Boolean
        On Error GoTo ErrHandler
        msglog("All 3 Servers not responding" & VB.Space(10) & "CheckAndUpdateNewServerFromWeb", False, True)
        Exit Function
ErrHandler:
        msglog(Err.Description & VB.Space(10) & "CheckAndUpdateNewServerFromWeb", False, True)
    End Function
    ''' <summary>
    ''' Calls the WinINet InternetCheckConnectionA with flag 1, which forces a connection attempt to
    ''' the given URL, and treats only a return value of 1 as reachable.
    ''' </summary>
    Private Function CheckForInternet(ByVal ServerIP As String) As Boolean
        On Error GoTo ErrHandler
        If InternetCheckConnectionA(ServerIP, 1, 0) = 1 Then
            CheckForInternet = True
            Exit Function
        End If
        CheckForInternet = False
        Exit Function
ErrHandler:
        msglog(Err.Description & VB.Space(10) & "CheckForInternet", False, True)
    End Function

End Class
