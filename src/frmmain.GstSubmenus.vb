' Handles clicks on the GST-related submenus of the main form. Each menu is a control array, and
' the Tag of the clicked item, usually trimmed and upper-cased, picks the action. Several handlers
' first try to make FRMFBT the active form through picNext_Click(1, ...) and stop if it still is
' not. They then pass a return type and the tag to shared routines such as
' mnuGSTRereturnArr_Click_Event, mnuPaperReturn_Click_Event, gst_mass_download_and_import or the
' online login helpers. Every handler logs runtime errors through msglog, with its own name after
' the error text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Fetches GST data for the return named by the clicked item's tag: GETDATAALL, GETDATAGSTR1,
    ''' GETDATAGSTR3B or GETDATAGSTR2A. Tags that match none of these do nothing.
    ''' </summary>
    Public Sub mnusubGetData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGetData.Click
        ' The position of the clicked item in the control array; its Tag decides the branch.
        Dim Index As Integer = mnusubGetData.GetIndex(eventSender)
        On Error GoTo ER
        ' With no current file, message 1329 is shown and nothing is fetched.
        If curfile = "" Then
            Dim arg1 As String = "1329"
            Dim arg2 As String = ""
            Dim arg3 As String = ""
            Dim arg4 As String = ""
            MsgWelrezo(arg1, arg2, arg3, arg4)
            Exit Sub
        End If
        Select Case VB.UCase(VB.Trim(mnusubGetData(Index).Tag))
            Case "GETDATAALL"
                Dim arg15 As String = "ALL"
                Dim arg5 As String = "GSTR9_getdata_block"
                Dim arg6 As String = ""
                ' GSTR9_getdata_block holds one flag per return key ("ALL", "1", "3B", "2A" in
                ' this method). When the flag for this branch's key reads "1", message 1905 is
                ' shown and the fetch stops.
                If getArgColVal(arg15, GetGlobalConstantValue(arg5, arg6)) = "1" Then
                    Dim arg7 As String = "1905"
                    Dim arg8 As String = ""
                    Dim arg9 As String = ""
                    Dim arg10 As String = ""
                    MsgWelrezo(arg7, arg8, arg9, arg10)
                    Exit Sub
                End If
                ' If FRMFBT is not active, mass_web_get_import is set on frmfbt before
                ' picNext_Click is asked to move to it.
                If CurActiveForm <> "FRMFBT" Then
                    ' Avoidformloadforvarref is 1 only while frmfbt's field is assigned; the
                    ' handler at ER also resets it, so an error cannot leave it at 1.
                    Avoidformloadforvarref = 1
                    frmfbt.mass_web_get_import = 1
                    Avoidformloadforvarref = 0
                    picNext_Click(1, New System.EventArgs())
                    ' If the move did not reach FRMFBT, the import flag is cleared again so it
                    ' does not stay set on frmfbt.
                    If CurActiveForm <> "FRMFBT" Then
                        frmfbt.mass_web_get_import = 0
                        Exit Sub
                    End If
                End If
            Case "GETDATAGSTR1"

                Dim arg16 As String = "1"
                Dim arg11 As String = "GSTR9_getdata_block"
                Dim arg12 As String = ""
                If getArgColVal(arg16, GetGlobalConstantValue(arg11, arg12)) = "1" Then
                    Dim arg17 As String = "1905"
                    Dim arg13 As String = ""
                    Dim arg14 As String = ""
                    Dim arg18 As String = ""
                    MsgWelrezo(arg17, arg13, arg14, arg18)
                    Exit Sub
                End If
                If CurActiveForm <> "FRMFBT" Then
                    Avoidformloadforvarref = 1
                    frmfbt.mass_web_get_import = 1
                    Avoidformloadforvarref = 0
                    picNext_Click(1, New System.EventArgs())
                    If CurActiveForm <> "FRMFBT" Then
                        frmfbt.mass_web_get_import = 0
                        Exit Sub
                    End If
                End If
                ' Starts the mass download and import for GSTR1, with "MENU" as the second
                ' argument.
                gst_mass_download_and_import("GSTR1", "MENU")
            Case "GETDATAGSTR3B"

                Dim arg19 As String = "3B"
                Dim arg20 As String = "GSTR9_getdata_block"
                Dim arg21 As String = ""
                If getArgColVal(arg19, GetGlobalConstantValue(arg20, arg21)) = "1" Then
                    Dim arg22 As String = "1905"
                    Dim arg23 As String = ""
                    Dim arg24 As String = ""
                    Dim arg25 As String = ""
                    MsgWelrezo(arg22, arg23, arg24, arg25)
                    Exit Sub
                End If
                If CurActiveForm <> "FRMFBT" Then
                    Avoidformloadforvarref = 1
                    frmfbt.mass_web_get_import = 1
                    Avoidformloadforvarref = 0
                    picNext_Click(1, New System.EventArgs())
                    If CurActiveForm <> "FRMFBT" Then
                        frmfbt.mass_web_get_import = 0
                        Exit Sub
                    End If
                End If
                ' The 3B branch passes the normalised tag, here always "GETDATAGSTR3B", to
                ' getgstr3b_taxpaid_clckevnt.
                getgstr3b_taxpaid_clckevnt(VB.UCase(VB.Trim(mnusubGetData(Index).Tag)))
            Case "GETDATAGSTR2A"
                Dim arg26 As String = "2A"
                Dim arg27 As String = "GSTR9_getdata_block"
                Dim arg28 As String = ""
                If getArgColVal(arg26, GetGlobalConstantValue(arg27, arg28)) = "1" Then
                    Dim arg29 As String = "1905"
                    Dim arg30 As String = ""
                    Dim arg31 As String = ""
                    Dim arg32 As String = ""
                    MsgWelrezo(arg29, arg30, arg31, arg32)
                    Exit Sub
                End If
                ' GSTR2A needs both FRMFBT as the active form and special_sw_name equal to
                ' "GSTANNUAL". If either is missing, the navigation is tried, and the same pair is
                ' checked again afterwards.
                If CurActiveForm <> "FRMFBT" Or special_sw_name <> "GSTANNUAL" Then
                    Avoidformloadforvarref = 1
                    frmfbt.mass_web_get_import = 1
                    Avoidformloadforvarref = 0
                    picNext_Click(1, New System.EventArgs())
                    If CurActiveForm <> "FRMFBT" Or special_sw_name <> "GSTANNUAL" Then
                        frmfbt.mass_web_get_import = 0
                        Exit Sub
                    End If
                End If
                gst_mass_download_and_import("GSTR2A", "MENU")
        End Select
        Exit Sub
ER:
        ' Clears the load flag in case the error came between setting and resetting it.
        Avoidformloadforvarref = 0
        Call msglog(Err.Description & Space(10) & "mnusubGetData_Click", False, True)
    End Sub
    ''' <summary>
    ''' Opens the e-return action for the clicked tag, always in "SAVE" mode, after making FRMFBT
    ''' active.
    ''' </summary>
    Public Sub mnusubGSTErtrn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTErtrn.Click
        Dim tagval As String
        Dim Index As Integer = mnusubGSTErtrn.GetIndex(eventSender)
        On Error GoTo ER
        Dim othertagval As String = ""
        If CurActiveForm <> "FRMFBT" Then
            Call picNext_Click(1, New System.EventArgs())
            If CurActiveForm <> "FRMFBT" Then
                Exit Sub
            End If
        End If
        tagval = mnusubGSTErtrn(Index).Tag
        ' A tag holding "GSTRCMP" is split in two. For example, "GSTR1GSTRCMP" gives othertagval
        ' "GSTR1" and tagval "GSTRCMP". Tags without it pass unchanged with othertagval "".
        If InStr(1, tagval, "GSTRCMP", CompareMethod.Text) > 0 Then
            othertagval = Replace(tagval, "GSTRCMP", "")
            tagval = Replace(tagval, othertagval, "")
        End If
        mnuGSTRereturnArr_Click_Event(tagval, "SAVE", othertagval, False)

        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGSTErtrn_Click", False, True)
    End Sub
    ''' <summary>
    ''' Runs the GSTR3B web action named by the tag.
    ''' </summary>
    Public Sub mnuGST3B_Web_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGST3B_Web.Click
        Dim Index As Integer = mnuGST3B_Web.GetIndex(eventSender)
        On Error GoTo ER
        Dim tagid As String = VB.UCase(VB.Trim(mnuGST3B_Web(Index).Tag))
        ' The item stays disabled while the action runs so it cannot be clicked again meanwhile.
        ' The error handler re-enables it too, so a failure does not leave it greyed out.
        mnuGST3B_Web(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTR3B", tagid, "", False)
        mnuGST3B_Web(Index).Enabled = True
        Exit Sub
ER:
        mnuGST3B_Web(Index).Enabled = True
        Call msglog(Err.Description & Space(10) & "mnuGST3B_Web_Click", False, True)
    End Sub


    ''' <summary>
    ''' Dispatches the GST forms menu. Most tags are first checked with BlockOnlineFeatures, then
    ''' login details are built and an online session is opened under a feature id. Unmatched tags
    ''' do nothing.
    ''' </summary>
    Public Sub mnusubGstForms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGstForms.Click
        Dim Index As Integer = mnusubGstForms.GetIndex(eventSender)
        On Error GoTo ER
        Dim tagid As String
        Dim ret As String
        Dim ret1 As Boolean
        Dim ArrReturns() As String
        tagid = VB.UCase(VB.Trim(mnusubGstForms(Index).Tag))
        If tagid = "GSTR1E_ERET_WEB" Then
            If CurActiveForm <> "FRMFBT" Then
                Call picNext_Click(1, New System.EventArgs())
                If CurActiveForm <> "FRMFBT" Then
                    Exit Sub
                End If
            End If
            ' Reads the e-return status for the row found in frmfbt.msfg1 by searching for the
            ' GSTR1_EXPORTS_ROW constant. ret1 is passed to searchforindex as a by-reference flag.
            ret = SetAndGetGST_EreturnStatus("R", "", "", "", searchforindex(frmfbt.msfg1, Trim(GetGlobalConstantValue("GSTR1_EXPORTS_ROW", "")), 0, 0, ret1, 0, ""), "", Nothing, 0, False)
            ' The FILESTS_1E field of the status decides the next step. Empty starts online GSTR1E
            ' filing, "P" shows message 1692, and any other value does nothing.
            If UCase(Trim(getSpaceColSpecialStringValues(ret, "FILESTS_1E", 0))) = "" Then
                ' The command string wraps each value between matching $KEY% markers: the form
                ' name, the GST data folder and the year from txtname(2).
                ArrReturns = New String() {"GSTR1E_FILE", "$GSTFORMNAME%GSTR1E$GSTFORMNAME%$GSTDP%" & GSTdata_folder_path & "$GSTDP%$Fyear%" & txtname(2).Text & "$Fyear%"}
                GST_OnlineMenuloginBasedonId(ArrReturns(0), ArrReturns(1), False, False)
            ElseIf UCase(Trim(getSpaceColSpecialStringValues(ret, "FILESTS_1E", 0))) = "P" Then
                Dim arg3 As String = "1692"
                Dim arg4 As String = ""
                Dim arg5 As String = ""
                Dim arg6 As String = ""
                MsgWelrezo(arg3, arg4, arg5, arg6)
            End If
        ElseIf tagid = "GST_DRC" Then

            ' GST_DRC goes straight to login without a BlockOnlineFeatures check, and opens under
            ' the id "GST_DRC03".
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            Call LoginToIT_Chrom("GST_DRC03", ret, True, False, "", False, "", False)
        ElseIf tagid = "GST_DRC01" Then
            If BlockOnlineFeatures("GST_DRC01B", "") Then Exit Sub
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            Call LoginToIT_Chrom("GST_DRC01B", ret, True, False, "", False, "", False)
        ElseIf tagid = "GST_DRC01C" Then
            If BlockOnlineFeatures("GST_DRC01C", "") Then Exit Sub
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            Call LoginToIT_Chrom("GST_DRC01C", ret, True, False, "", False, "", False)
        ElseIf tagid = "OPT_QUARTER" Then
            If BlockOnlineFeatures("OPT_QUARTER", "") Then Exit Sub
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            ' The menu tag OPT_QUARTER maps to the feature id GST_OPT_QUARTER.
            Call LoginToIT_Chrom("GST_OPT_QUARTER", ret, True, False, "", False, "", False)
        ElseIf tagid = "DOWNLOAD_GSTR2B_EXCEL" Then
            If BlockOnlineFeatures("DOWNLOAD_GSTR2B_EXCEL", "") Then Exit Sub
            ' The Excel download of GSTR2B goes through the id-based online menu helper instead of
            ' LoginToIT_Chrom.
            GST_OnlineMenuloginBasedonId("DOWNLOAD_GSTR2B_EXCEL", "$GSTDP%" & GSTdata_folder_path & "$GSTDP%$Fyear%" & txtname(2).Text & "$Fyear%", False, False)
        ElseIf tagid = "GSTR2A_INVOICE" Then
            If CurActiveForm <> "FRMFBT" Then
                Call picNext_Click(1, New System.EventArgs())
                If CurActiveForm <> "FRMFBT" Then
                    Exit Sub
                End If
            End If
            ' Exporting GSTR2A invoices needs FRMFBT active, like the return handlers.
            Call Export_gstr2a_invoices()
        ElseIf tagid = "UPDATE_ITC" Then
            If BlockOnlineFeatures("GST_UPDATE_ITC", "") Then Exit Sub
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            Call LoginToIT_Chrom("GST_UPDATE_ITC", ret, True, False, "", False, "", False)
        ElseIf tagid = "TDS_TCS_CREDITFILE" Then
            If BlockOnlineFeatures("TDS_TCS_CREDITFILE", "") Then Exit Sub
            ' Only this branch passes False as the first argument of
            ' GST_GetBasicDetailsForCmdLine.
            ret = GST_GetBasicDetailsForCmdLine(False, False)
            Call LoginToIT_Chrom("TDS_TCS_CREDITFILE", ret, True, False, "", False, "", False)
        ElseIf tagid = "ITC_FILEONLINE" Then
            If BlockOnlineFeatures("ITC_FILEONLINE", "") Then Exit Sub
            ret = GST_GetBasicDetailsForCmdLine(True, False)
            Call LoginToIT_Chrom("ITC_FILEONLINE", ret, True, False, "", False, "", False)
        End If


        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGstForms_Click", False, True)
    End Sub
    ''' <summary>
    ''' Opens a paper return. The return type, a full/partial flag and any comparison suffix are all
    ''' taken from the tag, after FRMFBT is made active.
    ''' </summary>
    Public Sub mnusubGSTPapertrn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTPapertrn.Click
        Dim IsFullFlag As Boolean
        Dim RetType As String
        Dim Index As Integer = mnusubGSTPapertrn.GetIndex(eventSender)
        On Error GoTo ER
        Dim othertagval As String = ""
        If CurActiveForm <> "FRMFBT" Then
            Call picNext_Click(1, New System.EventArgs())
            If CurActiveForm <> "FRMFBT" Then
                Exit Sub
            End If
        End If

        ' The match ignores case, so "_full" in the tag also sets the full flag.
        If InStr(1, mnusubGSTPapertrn(Index).Tag, "_FULL", CompareMethod.Text) > 0 Then
            IsFullFlag = True
        Else
            IsFullFlag = False
        End If
        If InStr(1, mnusubGSTPapertrn(Index).Tag, "GSTRCMP", CompareMethod.Text) > 0 Then
            ' Removes "GSTRCMP_FULL" from the whole tag, so "GSTR1GSTRCMP_FULL" gives othertagval
            ' "GSTR1".
            othertagval = Replace(mnusubGSTPapertrn(Index).Tag, "GSTRCMP_FULL", "")
        End If
        ' The return type is the text before the first underscore: "GSTR3B_FULL" gives "GSTR3B",
        ' and "GSTR1GSTRCMP_FULL" gives "GSTR1GSTRCMP". A tag with no underscore gives a length of
        ' -1, which Mid rejects, so control goes to ER.
        RetType = Mid(mnusubGSTPapertrn(Index).Tag, 1, InStr(1, mnusubGSTPapertrn(Index).Tag, "_") - 1)
        mnuPaperReturn_Click_Event(RetType, IsFullFlag, othertagval)

        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGSTPapertrn_Click", False, True)
    End Sub
    ''' <summary>
    ''' For GSTR4 annual items, GETDATAGSTN either leaves the fetch to the web method check or
    ''' starts a GSTR4A invoice Excel download for all quarters. Every other tag goes to the GSTR4
    ''' return event, and only this caller passes True as its last argument.
    ''' </summary>
    Public Sub mnusubGSTR4Annual_Arr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTR4Annual_Arr.Click
        Dim retget As Boolean
        Dim tagval As String
        Dim Index As Integer = mnusubGSTR4Annual_Arr.GetIndex(eventSender)
        On Error GoTo ER
        tagval = ""
        If VB.UCase(VB.Trim(mnusubGSTR4Annual_Arr(Index).Tag)) = "GETDATAGSTN" Then
            ' retget is set by reference; when it comes back True, this handler does nothing more.
            CheckMethodtypefromweb(retget, "GETDATAGSTN", "GSTR4", "WEB")
            If retget Then
            Else
                Dim strperi As String
                ' The four quarters of the financial year, separated by pipes, are passed under
                ' the GST_PERIOD_ALL key.
                strperi = "Apr-Jun|Jul-Sep|Oct-Dec|Jan-Mar"
                ' Each ChromeCmdlineformat call adds one keyed value to the command string, in the
                ' order form name, data folder, year, periods.
                tagval = tagval & ChromeCmdlineformat("GSTR4A", "GSTFORMNAME", "")
                tagval = tagval & ChromeCmdlineformat(GSTdata_folder_path, "GSTDP", "")
                tagval = tagval & ChromeCmdlineformat(txtname(2).Text, "Fyear", "")
                tagval = tagval & ChromeCmdlineformat(strperi, "GST_PERIOD_ALL", "")
                GST_OnlineMenuloginBasedonId("GSTR4A_INVOICE_EXCEL_DOWNLOADALL", tagval, False, False)
            End If
        Else
            mnuGSTRereturnArr_Click_Event("GSTR4", mnusubGSTR4Annual_Arr(Index).Tag, "", True)
        End If
        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGSTR4Annual_Arr_Click", False, True)
    End Sub
    ''' <summary>
    ''' Runs a GSTR9 annual-return action. Whether it is GSTR9 or GSTR9A depends on the caption
    ''' formula evaluated on msfg1.
    ''' </summary>
    Public Sub mnusubGSTR9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTR9.Click
        Dim Index As Integer = mnusubGSTR9.GetIndex(eventSender)
        On Error GoTo ER
        Dim ret As String
        Dim tagval As String
        Dim formname As String = ""
        tagval = CStr(mnusubGSTR9(Index).Tag)
        ' These three tags are ignored here and return without any action.
        If VB.UCase(VB.Trim(tagval)) = "GSTR9SUM_RET" Or VB.UCase(VB.Trim(tagval)) = "GSTR9GETDATA" Or VB.UCase(VB.Trim(tagval)) = "GSTRSUM_13B" Then
            Exit Sub
        End If
        ret = get_result_from_formula(Me.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))

        ' "GSTR-9/9C" selects GSTR9, and "GSTR-9A" selects GSTR9A. For any other caption, formname
        ' stays "" and that empty name is still passed on.
        If ret = "GSTR-9/9C" Then
            formname = "GSTR9"
        ElseIf get_result_from_formula(Me.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
            formname = "GSTR9A"
        End If
        mnuGSTRereturnArr_Click_Event(formname, tagval, "", False)
        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGSTR9_Click", False, True)
    End Sub
    ''' <summary>
    ''' Runs a GSTR9C action from the tag, ignoring GSTR9CDOWNDATA. The item is disabled during the
    ''' call and re-enabled both on success and at ER.
    ''' </summary>
    Public Sub mnusubGSTR9C_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTR9C.Click
        Dim Index As Integer = mnusubGSTR9C.GetIndex(eventSender)
        On Error GoTo ER
        If VB.UCase(VB.Trim(mnusubGSTR9C(Index).Tag)) = "GSTR9CDOWNDATA" Then
            Exit Sub
        End If
        mnusubGSTR9C(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTR9C", VB.UCase(VB.Trim(mnusubGSTR9C(Index).Tag)), "", False)
        mnusubGSTR9C(Index).Enabled = True
        Exit Sub
ER:
        mnusubGSTR9C(Index).Enabled = True
        Call msglog(Err.Description & Space(10) & "mnusubGSTR9C_Click", False, True)
    End Sub
    Public Sub mnusubGstr9exp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGstr9exp.Click
        Dim Index As Integer = mnusubGstr9exp.GetIndex(eventSender)
        On Error GoTo ER
        ' The whole GSTR9 export is handled by GSTR9Annualreturn, using the normalised tag.
        GSTR9Annualreturn(VB.UCase(VB.Trim(mnusubGstr9exp(Index).Tag)))

        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubGstr9exp_Click", False, True)
    End Sub
    Public Sub mnusubsummary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubsummary.Click
        Dim Index As Integer = mnusubsummary.GetIndex(eventSender)
        On Error GoTo ER
        Dim stagid As String
        stagid = CStr(mnusubsummary(Index).Tag)
        ' Summary items always target GSTR9, and the tag is passed as it stands, without trimming
        ' or upper-casing.
        mnuGSTRereturnArr_Click_Event("GSTR9", stagid, "", False)

        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnusubsummary_Click", False, True)
    End Sub
    ''' <summary>
    ''' Switches the open file to an updated return. This needs a passing compulsory() check, a file
    ''' not already marked "Updated Return" in msfg1 cell (2, 3), and approval from
    ''' can_change_filetype.
    ''' </summary>
    Public Sub mnuupdatedReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuupdatedReturn.Click
        Dim chck As Boolean
        On Error GoTo ER
        If compulsory() = 0 Then
            Exit Sub
        End If
        If Trim(msfg1.get_TextMatrix(2, 3)) = "Updated Return" Then
            MsgWelrezo("2548", "", "", "")
            Exit Sub
        End If
        Newfileonmenuclick = 0
        ' Adds ">ax" to the procedure trail before the file-type change is attempted.
        proc_stack = proc_stack & ">ax"
        ' can_change_filetype also sets chck by reference; a False result ends the switch here.
        If Not can_change_filetype("Updated return", chck) Then
            Exit Sub
        End If
        ' The cell is read again after can_change_filetype. The switch goes ahead if the cell
        ' still differs from "Updated Return" or chck came back True. It then removes the finalise
        ' identity and sets ForupdatedReturn to 1.
        If Trim(msfg1.get_TextMatrix(2, 3)) <> "Updated Return" Or chck Then
            Call DeleteFinaliseIdentity(True, False)
            ForupdatedReturn = 1
        Else
            MsgWelrezo("2548", "", "", "")
            Exit Sub
        End If
        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnuupdatedReturn_Click", False, True)
    End Sub

    ''' <summary>
    ''' Clears msfg1 cell (5, 17), resets the file-edit flags with False, then shows message 1443.
    ''' </summary>
    Public Sub mnuWarnings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWarnings.Click
        On Error GoTo ER
        msfg1.set_TextMatrix(5, 17, "")
        setflags_forfile_edit(False)
        MsgWelrezo("1443", "", "", "")
        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnuWarnings_Click", False, True)
    End Sub

    Public Sub mnuWealthtaxchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWealthtaxchallan.Click
        On Error GoTo ER
        ' Delegates fully to the wealth-tax challan routine, passing False.
        mnuWealthtaxchallan_Click_event(False)
        Exit Sub
ER:
        Call msglog(Err.Description & Space(10) & "mnuWealthtaxchallan_Click", False, True)
    End Sub


End Class
