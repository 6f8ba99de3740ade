' Click handlers for the MDI parent's menu control arrays. Each handler gets the position of the
' clicked item from the sender with GetIndex. It then either passes that index to the same-named
' method on frmmain, or reads the item's Tag to choose an action in place. Every handler catches
' runtime errors with On Error GoTo and reports them through msglog, appending ten spaces and the
' handler's name; nothing is rethrown, so a failed click only logs. Shared state touched here is
' limited to proc_stack, frm26_import_clk_avoid, curfile and mnutbform26as.Tag.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form
#Region "mnu click event starts here"
    Public Sub mnucancelirn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucancelirn.Click
        ' GetIndex maps the sender back to its slot in the control array. It runs before On Error
        ' is set, so an exception from it reaches the caller instead of ErrHandler; the same order
        ' holds in every indexed handler below.
        Dim Index As Integer = mnucancelirn.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The item's Tag text, not its index, goes to mnu_einvce_online, so the callee picks the
        ' action by that text and reordering the array does not change behaviour.
        Call mnu_einvce_online(CStr(mnucancelirn(Index).Tag))
        Exit Sub
ErrHandler:
        ' Unlike its siblings, this handler passes False as msglog's second argument instead of
        ' leaving it to the default.
        Call msglog(Err.Description & Space(10) & "mnucancelirn_Click", False)
    End Sub

    Public Sub mnupswd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupswd.Click
        Dim Index As Integer = mnupswd.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' This handler goes to the same procedure as mnucancelirn_Click; the two arrays differ
        ' only in the Tag values their items carry and in how errors are logged.
        Call mnu_einvce_online(CStr(mnupswd(Index).Tag))
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnupswd_Click")
    End Sub

    Public Sub Mnu_everifyReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mnu_everifyReturn.Click
        Dim Index As Integer = Mnu_everifyReturn.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The raw index goes to frmmain, which decides what each position means, so items added to
        ' this array must match frmmain's expected order.
        frmmain.Mnu_everifyReturn_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Mnu_everifyReturn_Click")
    End Sub

    Public Sub mnu_GST_array_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_GST_array.Click
        Dim Index As Integer = mnu_GST_array.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnu_GST_array_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_GST_array_Click")
    End Sub

    Public Sub mnu_gst_e_way_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_gst_e_way.Click
        Dim Index As Integer = mnu_gst_e_way.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The target is mnu_gst_e_way_all_Click on this form, not frmmain, and it is chosen by Tag
        ' text like the e-invoice handlers.
        Call mnu_gst_e_way_all_Click(CStr(mnu_gst_e_way(Index).Tag))
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnu_gst_e_way_Click")
    End Sub

    Public Sub mnu_Representative_Array_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_Representative_Array.Click
        Dim Index As Integer = mnu_Representative_Array.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnu_Representative_Array_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_Representative_Array_Click")
    End Sub

    Public Sub mnuGSTLedgers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTLedgers.Click
        Dim Index As Integer = mnuGSTLedgers.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuGSTLedgers_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTLedgers_Click")
    End Sub

    Public Sub mnuGSTotherreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTotherreg.Click
        Dim Index As Integer = mnuGSTotherreg.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuGSTotherreg_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTotherreg_Click")
    End Sub

    Public Sub mnuGSTpasswrdSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTpasswrdSub.Click
        Dim Index As Integer = mnuGSTpasswrdSub.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' UCase makes the Tag match case-insensitive. A Tag matching none of the four cases falls
        ' through with no action and no message.
        Select Case UCase(mnuGSTpasswrdSub(Index).Tag)
            Case "CHANGEPW"
                ' CHANGEPW and FORGOTPW share one login entry point and differ only in the id
                ' string; FORGOTPW also passes a third argument of 1.
                GST_OnlineMenuloginBasedonId("GST_CHANGEPW", "")
            Case "DELETEPW"
                ' Deletion runs only when CanEditInserverCopy("DELETEPASSWORD") returns True;
                ' otherwise the click ends silently.
                If CanEditInserverCopy("DELETEPASSWORD") Then frmmain.DeleteEfilingPassword()
            Case "EXPORTPW"
                GST_PassworExportToXl()
            Case "FORGOTPW"
                GST_OnlineMenuloginBasedonId("GST_FORGOTPW", "", 1)
        End Select


        Exit Sub
ErrHandler:
        ' The third argument 1 is passed here and in mnu_gstereturnfiledstatus_Click, but not in
        ' the plain delegating handlers.
        msglog(Err.Description & Space(10) & "mnuGSTpasswrdSub_Click", , 1)
    End Sub

    Public Sub mnuGSTpayment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTpayment.Click
        Dim Index As Integer = mnuGSTpayment.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuGSTpayment_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTpayment_Click")
    End Sub

    Public Sub mnuGSTService_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTService.Click
        Dim Index As Integer = mnuGSTService.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuGSTService_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTService_Click")
    End Sub

    Public Sub mnuGSTusrsrvcs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTusrsrvcs.Click
        Dim Index As Integer = mnuGSTusrsrvcs.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuGSTusrsrvcs_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTusrsrvcs_Click")
    End Sub

    Public Sub mnuhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuhelp.Click
        On Error GoTo ErrHandler
        ' mnuhelp is a single menu item, not an array, so there is no index to pass.
        frmmain.mnuHelp_Click()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuhelp_Click")
    End Sub

    Public Sub mnuHelpArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpArray.Click
        Dim Index As Integer = mnuHelpArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The marker is appended before the delegate runs, so it stays in proc_stack even if
        ' frmmain raises. Starting from an empty proc_stack, two clicks leave ">eg>eg"; nothing in
        ' this file trims it.
        proc_stack = proc_stack & ">eg"
        frmmain.mnuHelpArray_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuHelpArray_Click")
    End Sub

    Public Sub mnuintimations_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuintimations.Click
        Dim Index As Integer = mnuintimations.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuintimations_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuintimations_Click")
    End Sub

    Public Sub mnuITRArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITRArray.Click
        Dim Index As Integer = mnuITRArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuITRArray_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuITRArray_Click")
    End Sub

    Public Sub mnuITRMIS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITRMIS.Click
        Dim Index As Integer = mnuITRMIS.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Each delegating handler that writes to proc_stack uses its own marker (">eh" here), so
        ' the trail shows which menu path was taken.
        proc_stack = proc_stack & ">eh"
        frmmain.mnuITRMIS_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuITRMIS_Click")
    End Sub

    Public Sub mnuItrXMLimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrXMLimport.Click
        Dim Index As Integer = mnuItrXMLimport.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuItrXMLimport_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuItrXMLimport_Click")
    End Sub

    Public Sub mnuOnlineArray_CA_addca_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_CA_addca.Click
        Dim Index As Integer = mnuOnlineArray_CA_addca.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ' Tags are upper-cased before matching. The "/" in the 3CA/3CB tag is not in the feature
        ' key passed on, which uses "_" instead.
        Select Case UCase(mnuOnlineArray_CA_addca(Index).Tag)
            Case "ADDCA_3CA/3CB"
                ' Either result of online_feature_in_chrome ends the handler, since the Select is
                ' followed directly by Exit Sub.
                If online_feature_in_chrome("ADDCA_3CA_3CB") = True Then Exit Sub
            Case "ADDCA_OTHERS"
                If online_feature_in_chrome("ADDCA_OTHERS") = True Then Exit Sub

        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_CA_addca_Click")
    End Sub

    Public Sub mnuOnlineArray_CA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_CA.Click
        Dim Index As Integer = mnuOnlineArray_CA.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Marker ">ei" is appended before delegating. The lowercase "index" on the next line
        ' refers to Index, because Visual Basic names are case-insensitive.
        proc_stack = proc_stack & ">ei"
        frmmain.mnuOnlineArray_CA_Click(index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_CA_Click")
    End Sub

    Public Sub mnuOnlineArray_Chrome_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_Chrome.Click
        Dim Index As Integer = mnuOnlineArray_Chrome.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray_Chrome_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Chrome_Click")
    End Sub

    Public Sub mnuOnlineArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray.Click
        Dim Index As Integer = mnuOnlineArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Click")
    End Sub


    Public Sub mnuOnlineArray_download_XML_PDF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_download_XML_PDF.Click
        Dim Index As Integer = mnuOnlineArray_download_XML_PDF.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray_download_XML_PDF_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_download_XML_PDF_Click")
    End Sub

    Public Sub mnuOnlineArray_Others_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_Others.Click
        Dim Index As Integer = mnuOnlineArray_Others.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray_Others_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Others_Click")
    End Sub

    Public Sub mnuOnlineArray_Password_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray_Password.Click
        Dim Index As Integer = mnuOnlineArray_Password.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray_Password_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Password_Click")
    End Sub

    Public Sub mnuOnlineArray26AS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray26AS.Click
        Dim Index As Integer = mnuOnlineArray26AS.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOnlineArray26AS_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray26AS_Click")
    End Sub

    Public Sub mnuOnlineArray26ASNxtYr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineArray26ASNxtYr.Click
        Dim Index As Integer = mnuOnlineArray26ASNxtYr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The global flag is set before the call and is not cleared here, so it stays True for any
        ' later code that reads it.
        frm26_import_clk_avoid = True
        ' This array does not pass its index. It reuses frmmain's help-array dispatcher with the
        ' upper-cased Tag, so that dispatcher must recognise these Tag strings.
        frmmain.mnuHelpArray_Click_event(UCase(mnuOnlineArray26ASNxtYr(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray26ASNxtYr_Click")
    End Sub


    Public Sub mnuOnlineCA_UDIN_Array_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineCA_UDIN_Array.Click
        Dim Index As Integer = mnuOnlineCA_UDIN_Array.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Marker ">ej" identifies the UDIN path in proc_stack.
        proc_stack = proc_stack & ">ej"
        frmmain.mnuOnlineCA_UDIN_Array_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineCA_UDIN_Array_Click")
    End Sub

    Public Sub mnuOtherArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOtherArray.Click
        Dim Index As Integer = mnuOtherArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuOtherArray_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOtherArray_Click")
    End Sub

    Public Sub mnuPermission_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPermission.Click
        Dim Index As Integer = mnuPermission.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ' There is no UCase here, so the match is case-sensitive. "PERMISSION_MANUAL" passes True
        ' and "PERMISSION_AUTO" passes False; any other Tag does nothing.
        Select Case mnuPermission(Index).Tag
            Case "PERMISSION_MANUAL"
                SetPermissionFor_WelrezoFolders(True)
            Case "PERMISSION_AUTO"
                SetPermissionFor_WelrezoFolders(False)
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuPermission_Click")
    End Sub

    Public Sub mnuProcessingStatusArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProcessingStatusArray.Click
        Dim Index As Integer = mnuProcessingStatusArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.mnuProcessingStatusArray_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuProcessingStatusArray_Click")
    End Sub


    Public Sub mnusharefolders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusharefolders.Click

        Dim Index As Integer = mnusharefolders.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' As with mnuPermission_Click, the Tag match is case-sensitive. SHARE_MANUAL passes True
        ' and SHARE_AUTO passes False; other Tags are ignored.
        Select Case mnusharefolders(Index).Tag
            Case "SHARE_MANUAL"
                ShareWelrezoFolders(True)
            Case "SHARE_AUTO"
                ShareWelrezoFolders(False)
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnusharefolders_Click")
    End Sub

    Public Sub mnusubtools_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubtools.Click
        Dim Index As Integer = mnusubtools.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Marker ">ek" is appended before frmmain handles the tools submenu.
        proc_stack = proc_stack & ">ek"
        frmmain.mnusubtools_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnusubtools_Click")
    End Sub

    Public Sub mnusubviews_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubviews.Click
        Dim Index As Integer = mnusubviews.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Lowercase "index" is the same local as Index.
        frmmain.mnusubviews_Click(index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & " mnusubviews_Click")
    End Sub

    Public Sub mnutbform26asarray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnutbform26asarray.Click
        Dim Index As Integer = mnutbform26asarray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' No action runs on click. The chosen item's Tag is copied onto the parent mnutbform26as
        ' item, which records the selection for code that reads that Tag later.
        mnutbform26as.Tag = mnutbform26asarray(Index).Tag
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & " mnutbform26asarray_Click")
    End Sub


    Public Sub mnuToolsOthers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToolsOthers.Click
        Dim Index As Integer = mnuToolsOthers.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Marker ">el" identifies the other-tools path in proc_stack.
        proc_stack = proc_stack & ">el"
        frmmain.mnuToolsOthers_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuToolsOthers_Click")
    End Sub
    Public Sub MnuTrialBalanceView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuTrialBalanceView.Click
        Dim Index As Integer = MnuTrialBalanceView.GetIndex(eventSender)
        On Error GoTo ErrHandler
        frmmain.MnuTrialBalanceView_Click(Index)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MnuTrialBalanceView_Click")
    End Sub
    
    Public Sub mnu_gstereturnfiledstatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_gstereturnfiledstatus.Click
        Dim GSTRformslist As String
        Dim Index As Integer = mnu_gstereturnfiledstatus.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The Tag match is case-sensitive; Tags other than the two listed produce no action.
        Select Case mnu_gstereturnfiledstatus(Index).Tag
            Case "GST_DWNLD_CURR"
                ' The current-period download needs an open file. A curfile that is empty or only
                ' spaces shows message "1329" and exits before any login. The colon puts both
                ' statements under the If, so Exit Sub runs only when the check fails.
                If Trim(curfile) = "" Then MsgWelrezo("1329", "", "", "") : Exit Sub

                ' The list of applicable return forms is built from the taxpayer type. It is then
                ' wrapped by ChromeCmdlineformat under the key "GC_gstreturnformslist" and passed
                ' to the login call as its second argument.
                GSTRformslist = gst_getapplformsbasedontaxpayertype()
                GST_OnlineMenuloginBasedonId("GSTR_ERET_FILED_STATUS", ChromeCmdlineformat(GSTRformslist, "GC_gstreturnformslist"), 1)

            Case "GST_FILED_REPORT"
                ' The filed-status report needs no open file, so this branch skips the curfile
                ' check.
                frmmain.efilingStatusExporToExcel()
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnu_gstereturnfiledstatus_Click", , 1)
    End Sub

#End Region
End Class
