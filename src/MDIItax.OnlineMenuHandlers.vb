Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Members of the main frame that only its own pieces call, and the handlers of its menu items.
' As in MDIItax.MenuClicks.vb, a click hands its work on by index or Tag and an
' error is logged with the handler's name.
Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form

    ''' <summary>The whole text of a report file left by a helper program; "" when it can't be read.</summary>
    Private Function ReadNetstatResult(ByVal FilePath As String) As String
        On Error GoTo ErrHandler
        Return My.Computer.FileSystem.ReadAllText(FilePath)
ErrHandler:
        msglog(Err.Description & Space(10) & "ReadNetstatResult", False, True)
        Return ""
    End Function

    ''' <summary>
    ''' The e-Way Bill menu and its Password submenu, by Tag: login and registration on the portal,
    ''' export, reset and deletion of the stored e-Way Bill passwords.
    ''' </summary>
    Private Sub mnu_gst_e_way_all_Click(ByVal Tag As String)
        On Error GoTo ErrHandler
        Select Case UCase(Trim(Tag))
            Case "E_WAY_LOGIN", "E_WAY_REGISTER"
                If BlockOnlineFeatures(UCase(Trim(Tag))) Then Exit Sub
                GST_OnlineMenuloginBasedonId(UCase(Trim(Tag)), "")
            Case "E_WAY_FORGOT"
                GST_OnlineMenuloginBasedonId("E_WAY_FORGOT", "", 1)
            Case "E_WAY_EXPORT"
                GST_PassworExportToXl(True, False)
            Case "E_WAY_DELETE"
                If CanEditInserverCopy("DELETEPASSWORD") Then frmmain.DeleteEfilingPassword(True, False)
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_gst_e_way_all_Click")
    End Sub

    ''' <summary>
    ''' The e-Invoice menu and its Cancel IRN and Password submenus, by Tag: the portal tasks go
    ''' to the browser under their tag, the stored e-Invoice passwords are exported or deleted,
    ''' and Help opens at its bookmark.
    ''' </summary>
    Private Sub mnu_einvce_online(ByVal Tag As String)
        On Error GoTo ErrHandler
        Select Case UCase(Trim(Tag))
            Case "MNUEINVOICELOGIN", "MNUEINVOICEUPLOAD", "MNUEINVOICEVIEW", "DOWNLOADEINVOICEPDF", "CANCELIRNONLINE", "CANCELIRNBULK"
                If BlockOnlineFeatures(UCase(Trim(Tag))) Then Exit Sub
                GST_OnlineMenuloginBasedonId(UCase(Trim(Tag)), "")
            Case "PASSWORDEXPORTTOEXCEL"
                GST_PassworExportToXl(False, True)
            Case "PASSWORDDELETE"
                If CanEditInserverCopy("DELETEPASSWORD") Then frmmain.DeleteEfilingPassword(False, True)
            Case "MNUEINVOICEHELP"
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("EInvoice_Help_Bookmark", ""))
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_einvce_online")
    End Sub

    ''' <summary>Once the frame is on screen, the error logs that helper programs wrote since the last run are opened.</summary>
    Private Sub MDIItax_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        ShowErrLogsOfSupportingExes()
    End Sub

    Public Sub mnuOnlineArrayAis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArrayAis.Click
        Dim Index As Integer = mnuOnlineArrayAis.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArrayAis_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArrayAis_Click")
    End Sub

    Public Sub mnu3cdJSONimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu3cdJSONimport.Click
        Dim Index As Integer = mnu3cdJSONimport.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnu3cdJSONimport_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu3cdJSONimport_Click")
    End Sub

    Public Sub mnu_sub_gst_udin_arr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_sub_gst_udin_arr.Click
        Dim Index As Integer = mnu_sub_gst_udin_arr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuHelpArray_Click_event(UCase(mnu_sub_gst_udin_arr(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_sub_gst_udin_arr_Click")
    End Sub

    ''' <summary>
    ''' Import of the tax paid shown in AIS: _4 advance tax, _5 self-assessment tax. The AIS data
    ''' is asked for as for the other AIS items (a request made earlier may be reused); the reply
    ''' is imported into the return under AIS_ADVANCE_TAX or AIS_SELFASSESMNT_TAX.
    ''' </summary>
    Public Sub mnuOnlineArrayAisChallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuOnlineArrayAis_4.Click, _mnuOnlineArrayAis_5.Click
        Dim strtag, task As String, cmdline As String = "", usemethod As String = ""
        On Error GoTo ErrHandler
        If eventSender Is _mnuOnlineArrayAis_4 Then strtag = "ADVANCE TAX" : task = "AIS_ADVANCE_TAX" Else strtag = "SELF-ASSESSMENT TAX PAID" : task = "AIS_SELFASSESMNT_TAX"
        If BlockOnlineFeatures("AIS_EXCEL") Then Exit Sub
        If Trim(frmmain.txtname(3).Text) = "" Then MsgWelrezo("1857", "", "", "") : Exit Sub
        If Not GetMethodForAutomation(usemethod, "DEFAULT_METHOD_AIS", False) Then Exit Sub
        If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "AISEXCELIMPORT", False, usemethod) Then Exit Sub
        If usemethod = "WEB" AndAlso Not ChromeVersionValid(1, False, False) Then Exit Sub
        cmdline = ChromeCmdlineformat(AssYear, "AY", "")
        frmmain.CheckReqAisDownload(strtag, cmdline)
        cmdline = cmdline & ChromeCmdlineformat(frmmain.CreatePathForChrom26asDown(), "ZIPPATH", "") & ChromeCmdlineformat(task, "AIS_OR_TIS", "") & ChromeCmdlineformat(usemethod, "AUTOMATION_METHOD", "")
        LoginToIT_Chrom("AIS_PDF", cmdline)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArrayAisChallan_Click")
    End Sub

    ''' <summary>
    ''' The e-Proceedings submenu, by Tag: download for all assessees (mass download through the
    ''' Data Manager) or for the current one, the report (the Data Manager, which holds the
    ''' downloaded proceedings) and the response on the portal (as under Online - Others).
    ''' </summary>
    Public Sub mnueproceeding_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnueproceeding_0.Click, _mnueproceeding_1.Click, _mnueproceeding_2.Click, _mnueproceeding_3.Click
        Dim dmexe As String
        On Error GoTo ErrHandler
        Select Case UCase(CType(eventSender, System.Windows.Forms.ToolStripMenuItem).Tag)
            Case "DWNLDALLEPROCEED"
                If BlockOnlineFeatures("E_PROCEEDINGS") Then Exit Sub
                If CheckFileLock(6, False, False, "e-Proceedings download") Then Exit Sub
                mass_eproceeding_download()
            Case "DWNLDCURREPROCEED"
                If CheckEproceedingGoingOn() Then Exit Sub
                If BlockOnlineFeatures("E_PROCEEDINGS_CURRENT") Then Exit Sub
                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "EPROCEEDINGS_CURRENT", False, "") Then Exit Sub
                dmexe = GetDmExepath(True, False, True)
                If dmexe <> "" Then LoginToIT_Chrom("EPROCEEDINGS_CURRENT", get_eprocedding_dmexe_cmdline(dmexe))
            Case "VIEWEPROCEED"
                dmexe = GetDmExepath(True, False, True)
                If dmexe <> "" Then CheckAndShell(dmexe, "")
            Case "E_PROCEEDINGS"
                frmmain.mnuOnlineArray_Others_Click(menu_index(mnuOnlineArray_Others, "E_PROCEEDINGS"))
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnueproceeding_Click")
    End Sub

    ''' <summary>Views - Deferred Tax Calculator: the calculator of the income-tax site in the browser.</summary>
    Public Sub mnuDefTaxCalculator_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnusubviews_40.Click
        Dim url As String
        On Error GoTo ErrHandler
        url = GetHTTPpart("") & GC_DefrdTaxCal
        If CheckIncometaxwebsiteBlocked(url) Then Exit Sub
        ShellExecute(Me.Handle.ToInt32, "Open", url, "", "", 1)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuDefTaxCalculator_Click")
    End Sub

    ''' <summary>
    ''' Online - Processing status - Others - Check status of ITRs not uploaded through this
    ''' program: the status check of every assessee whose return was filed elsewhere.
    ''' </summary>
    Public Sub mnu_ITRStatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_ITRStatus.Click
        On Error GoTo ErrHandler
        If BlockOnlineFeatures("NONEFILINGSTATUS") Then Exit Sub
        mass_nonefiling_check_chrome()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_ITRStatus_Click")
    End Sub

    ''' <summary>
    ''' Online - Processing status - Others - Re-download: the processing status of all assessees
    ''' again, including those already checked. The date is kept (REDOWNLOAD_PROCESING_STATUS) for
    ''' the reminder that the all-assessees download gives after 90 days.
    ''' </summary>
    Public Sub mnu_processingStatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_processingStatus.Click
        On Error GoTo ErrHandler
        If Not CanEditInserverCopy("EFILINGSTATUSALL", False) Then Exit Sub
        If BlockOnlineFeatures("EFILINGSTATUSALL") Then Exit Sub
        frmmain.ChkAndUnload_frmEreturnSubmitform()
        SaveCompInfoToGrid(Msfg_UserInfo, "REDOWNLOAD_PROCESING_STATUS", VB6.Format(Today, "dd-MMM-yyyy"), "", Nothing, False, False, False)
        mass_Efiling_Check_chrome(False, False, "", True)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_processingStatus_Click")
    End Sub

End Class
