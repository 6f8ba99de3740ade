' Routes one GST return menu action, chosen by MenuTag for the return named by GSTRtag, to the
' routine that carries it out. It first makes sure the right form is active and the framework is
' present. It then resolves whether the return goes by the web (browser automation) or by GSP, and
' runs shared block and date checks. Finally it enters the branch for the tag. Most branches read
' the stored e-return status (FILESTS, SUBMITSTS, OFFSETSTS) to decide whether to go on. They then
' launch a browser command with "$KEY%value$KEY%" parameters, start an eSign or import, or show a
' numbered message. Module-level state shared with the grids and forms is read and set along the
' way.
Partial Module modFunction4

    Public Sub mnuGSTRereturnArr_Click_Event(ByVal GSTRtag As String, ByVal MenuTag As String, Optional ByVal quarter_index As String = "", Optional ByRef is_gstr4annual_return As Boolean = False)
        ' Any runtime error jumps to ERR1, which only logs it, so a failure inside any branch ends
        ' the call quietly rather than reaching the caller.
        On Error GoTo ERR1
        Dim actionval As String
        Dim ChromeCmd As String
        Dim Chrom_Help As String
        Dim File_System As Scripting.FileSystemObject
        Dim ay_str As String
        Dim ayval As Integer
        Dim param1 As String
        Dim SearchText As String
        Dim annexuresampleFile, fullquatersam As String
        Dim GSTR1summaryfilepth As String
        Dim webreturn, ExcelReturn As Boolean
        Dim MethodType As String
        Dim close_sw As Boolean
        ' Starts empty and is filled only where a branch calls SetAndGetGST_EreturnStatus("R",
        ' ...). In SUBMIT it is filled only when GST_Software is 1; otherwise the later status
        ' lookups read from this empty string.
        Dim ertn_sts As String = ""
        ChromeCmd = ""
        Dim propertyform As String
        Dim result_prop, ewayresult_prop As String
        Dim gstr9sub_query As String
        Dim gstr3b_offset_applicable As String
        Dim webval As String
        Dim oTarget As Object
        Dim topmval As String
        Dim offsetvalobj, webreq_date As Object
        Dim ackval As String = ""
        Dim strdiv As String
        Dim strgrp As String, isNil, onlyquartesValchk As String
        Dim gstr3b_printopt As String
        Dim is_reg_user As Boolean = False
        Dim web_based_on As String
        Dim obj_gstr3b As Object
        Dim divcd, grpcd, i_ctr As Integer
        Dim can_block, exist_gstr9_data As Object
        Dim gstr3b_formcd As String
        Dim Sh_scr As Object
        Dim gstr9_finyear As String
        Dim ay_frt As Integer
        Dim fy_god As String, fy_gstr9_query As String
        Dim GstRrtn As String
        Dim ONLINE_ERTN As Boolean
        Dim GSTRtag_for_data_sync As String
        Dim ChromeCmd_param As String
        Dim row_number As Integer
        Dim islock As Boolean
        Dim autofill_const As Boolean
        Dim chrome_block As Boolean
        Dim tdate, jsonpart As Object
        ' Handed to CheckMethodtypefromweb and tested right after it. Starting at False means the
        ' flow goes on unless that call raises it.
        close_sw = False

        Dim str As String

        ' Used only by the DWNLDPDF9C branch, to test whether a downloaded PDF already exists.
        File_System = New Scripting.FileSystemObjectClass
        ' And binds tighter than Or, so this reads: not on FRMFBT, Or (annual mode not active And
        ' tag is GETDATA2A_ANNUAL). When it holds, the code first tries to move to the right form
        ' and only goes on if the state then passes.
        If CurActiveForm <> "FRMFBT" Or special_sw_name <> "GSTANNUAL" And UCase(Trim(MenuTag)) = "GETDATA2A_ANNUAL" Then
            If UCase(Trim(MenuTag)) = "GSTR4_GETDATA" Or UCase(Trim(MenuTag)) = "GETDATAGSTR1" Or UCase(Trim(MenuTag)) = "GETDATA2A_ANNUAL" Then
                ' For the three bulk-import tags, mass_web_get_import is raised before navigation,
                ' with Avoidformloadforvarref set to 1 around the assignment and back to 0 after
                ' it.
                Avoidformloadforvarref = 1
                frmfbt.mass_web_get_import = 1
                Avoidformloadforvarref = 0
            End If
            ' Advances the main form, which can change CurActiveForm and special_sw_name. The same
            ' test is therefore repeated below instead of assuming it now passes.
            Call frmmain.picNext_Click(Nothing, New System.EventArgs())
            ' Still in the wrong state after navigating: the import flag is lowered again and the
            ' call ends. If the state now passes, the flag stays raised and the flow continues.
            If CurActiveForm <> "FRMFBT" Or special_sw_name <> "GSTANNUAL" And UCase(Trim(MenuTag)) = "GETDATA2A_ANNUAL" Then
                If UCase(Trim(MenuTag)) = "GSTR4_GETDATA" Or UCase(Trim(MenuTag)) = "GETDATAGSTR1" Or UCase(Trim(MenuTag)) = "GETDATA2A_ANNUAL" Then
                    Avoidformloadforvarref = 1
                    frmfbt.mass_web_get_import = 0
                    Avoidformloadforvarref = 0
                End If
                Exit Sub
            End If
        End If
        ' A result of 0 means the required framework was not found. The download offer is made and
        ' nothing else runs, whatever the tag.
        If CheckDotnetFrameworkVersion() = 0 Then
            Call CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full")
            Exit Sub
        End If
        ' Reset here and set again to 1 (web) or 2 (any other method) once MethodType is final, so
        ' it never keeps a value from an earlier call.
        Iswebmethod = 0
        ' Quarterly composition tags carry the quarter in the key used for method lookup and
        ' blocking. For example GSTRtag "GSTRCMP" with quarter_index "2" gives "GSTRCMP2"; every
        ' other tag is used unchanged.
        If InStr(1, GSTRtag, "GSTRCMP", vbTextCompare) > 0 Then
            onlyquartesValchk = GSTRtag + quarter_index
        Else
            onlyquartesValchk = GSTRtag
        End If
        ' The method is forced to GSP only when the return is GSTR3B, the tag is GETDATAGSTN or
        ' GET_PAPRRTN, and ay_First_part is 2021 or later. For example GSTR3B GETDATAGSTN for 2020
        ' still goes through the menu-table lookup.
        If (UCase(Trim(MenuTag)) <> "GETDATAGSTN" And UCase(Trim(MenuTag)) <> "GET_PAPRRTN") Or UCase(Trim(onlyquartesValchk)) <> "GSTR3B" Or ay_First_part <= 2020 Then
            MethodType = Get_MethdTypeFrmMnuTbl(onlyquartesValchk, MenuTag)
            ' GSPONLY resolves to GSP when the upload setting is GSP; otherwise message 1793 ends
            ' the call.
            If UCase(Trim(MethodType)) = "GSPONLY" Then
                If UCase(Trim(GST_EretrunUploadMethod())) = "GSP" Then
                    MethodType = "GSP"
                Else
                    Call MsgWelrezo(1793)
                    Exit Sub
                End If
            ElseIf UCase(Trim(MethodType)) = "GSP" Then
                ' For GSTR3B save, file or offset, the method is resolved again from the upload
                ' setting. ONLINE_ERTN is True only for FILE, so filing can resolve differently
                ' from saving or offsetting.
                If onlyquartesValchk = "GSTR3B" And (MenuTag = "SAVE" Or MenuTag = "FILE" Or MenuTag = "OFFSET") Then
                    GstRrtn = "GSTR3B"
                    If MenuTag = "FILE" Then
                        ONLINE_ERTN = True
                    End If
                    MethodType = GST_EretrunUploadMethod(GstRrtn, ONLINE_ERTN)
                End If
            End If
        Else
            MethodType = "GSP"
        End If
        ' Only these tags may run without an open return file. For all other tags webreq_date
        ' stays unset, which compares equal to False, so the curfile check below applies.
        If MenuTag = "GETDATAGSTN" Or MenuTag = "RECONCILE" Or MenuTag = "GSTR9ONLINE" Or MenuTag = "2BGETDATAGSTN" Or MenuTag = "2BQRTR_GETDATAGSTN" Or MenuTag = "TAX_LIABILITY_BREAKUP" Or MenuTag = "GSTR2A_INVOICE" Then
            webreq_date = True
        End If
        ' GSTR2B import through GETDATAGSTN is taken back out of that exemption and needs an open
        ' file like the rest.
        If MenuTag = "GETDATAGSTN" And UCase(Trim(onlyquartesValchk)) = "GSTR2B" Then
            webreq_date = False
        End If
        If webreq_date = False Then
            ' With no file open, the two GSTR9C tags show message 1329 and every other tag shows
            ' 1694. Either way nothing further runs.
            If curfile = "" Then
                If UCase(Trim(MenuTag)) = "DWNLDPDF9C" Or UCase(Trim(MenuTag)) = "IMPORT_PY_9C_JSON" Then
                    MsgWelrezo(1329)
                Else
                    MsgWelrezo(1694)
                End If
                Exit Sub
            End If
        End If
        ' Checked with the quarter-qualified key, so one quarter of a composition return can be
        ' blocked while others are allowed.
        If BlockFeature_onQuertrcase(onlyquartesValchk, MenuTag) Then
            Exit Sub
        End If
        If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
            ' In composition software a given quarter selects its row in the grid before any
            ' branch reads grid values.
            If quarter_index <> "" Then
                SetQuarterIndex_grid(quarter_index)
            End If
        End If
        ' May replace the method resolved above and may raise close_sw. A raised flag ends the
        ' call before any branch runs.
        MethodType = CheckMethodtypefromweb(close_sw, MenuTag, onlyquartesValchk, MethodType)
        If close_sw Then
            Exit Sub
        End If
        If UCase(Trim(MethodType)) = "WEB" Then
            Iswebmethod = 1
            ' webreturn stays False for every non-web method. It is passed to the import routine
            ' in the data-fetch branches.
            webreturn = True
        Else
            Iswebmethod = 2
        End If
        If UCase(Trim(MenuTag)) = "SAVE" Or UCase(Trim(MenuTag)) = "PREPAREONLINE" Then
            ' Save and online preparation stop if either blocking check reports the return
            ' blocked. Only then is the upload handed to Ereturn_Basd_On_Setting with the resolved
            ' method.
            If BlockFeatures("GSTRERETURN", onlyquartesValchk, True) Then
                Exit Sub
            End If
            If IsEreturn_blocked(onlyquartesValchk) Then
                Exit Sub
            End If
            Ereturn_Basd_On_Setting(GSTRtag, MethodType)
        ElseIf UCase(Trim(MenuTag)) = "SUBMIT" Then
            ' Annual returns never submit from here. The block flag for "9", "9A" or "9C" (GSTRtag
            ' with "GSTR" removed) only decides whether message 1905 is shown before leaving.
            If GSTRtag = "GSTR9" Or GSTRtag = "GSTR9A" Or GSTRtag = "GSTR9C" Then
                If getArgColVal(Trim(Replace(GSTRtag, "GSTR", "")), GetGlobalConstantValue("GSTR9_sub_block")) = "1" Then
                    MsgWelrezo(1905)
                End If
                Exit Sub
            ElseIf BlockGSTR1_1A(GSTRtag) Then
                Exit Sub
            End If
            If GST_Software = 1 Then
                ' A FILESTS of "P" in the stored status stops submission. A list of subwindows
                ' modified after upload also stops it, with message 1754 if the return was never
                ' uploaded and 1616 if it was.
                ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                    MsgWelrezo(1692)
                    Exit Sub
                End If
                GSTRtag_for_data_sync = frmfbt.GST_GetModifiedSWAfterUpload(GSTRtag)
                If Trim(GSTRtag_for_data_sync) <> "" Then
                    If Not frmfbt.IsGSTRAlreadyUploaded(GSTRtag) Then
                        MsgWelrezo(1754, "ModifiedSubwindows", GSTRtag_for_data_sync)
                    Else
                        MsgWelrezo(1616, "ModifiedSubwindows", GSTRtag_for_data_sync)
                    End If
                    Exit Sub
                End If
            End If
            If checkForBlockMonthYearvalidity(GSTRtag, False, True) Then Exit Sub
            ' Submission goes ahead only while SUBMITSTS is empty and FILESTS is not "P".
            ' Otherwise the user is told which step holds it: 1691 when submit is "P", else 1697
            ' when offset is "P".
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "" And _
            UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) <> "P" Then
                ' A False result from the due-date check ends the call. True lets submission
                ' continue.
                If Not Blck_Ertn_BasdOnWeb_Duedate(GSTRtag, True, True) Then
                    Exit Sub
                End If
                ' GSTR4 has no submit step here; message 1880 is shown instead.
                If UCase(Trim(GSTRtag)) = "GSTR4" Then
                    MsgWelrezo(1880)
                    Exit Sub
                End If
                If MethodType = "WEB" Then
                    ' Web submission launches "<tag>_SUBMIT" with a parameter string in which each
                    ' value is wrapped by its key on both sides. For GSTR1 that gives
                    ' "$GSTFORMNAME%GSTR1$GSTFORMNAME%$GSTDP%<data
                    ' folder>$GSTDP%$Fyear%<txtname(2)>$Fyear%". Any other method goes to the
                    ' eSign routine.
                    ChromeCmd = GSTRtag + "_SUBMIT" ' "GSTR1_SUBMIT"
                    ChromeCmd_param = "$GSTFORMNAME%" + GSTRtag + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%"
                    GST_OnlineMenuloginBasedonId(ChromeCmd, ChromeCmd_param, False)
                Else
                    mnuGSPEsign_Click_Event(GSTRtag, "SUBMIT")
                End If
            Else
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "P" Then
                    MsgWelrezo(1691)
                Else
                    If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) = "P" Then
                        MsgWelrezo(1697)
                    End If
                End If
            End If
        ElseIf UCase(Trim(MenuTag)) = "FILE" Then
            ' Annual returns may file unless their GSTR9_file_block flag is "1". Unlike SUBMIT,
            ' they continue when the flag is clear.
            If GSTRtag = "GSTR9" Or GSTRtag = "GSTR9A" Or GSTRtag = "GSTR9C" Then
                If getArgColVal(Trim(Replace(GSTRtag, "GSTR", "")), GetGlobalConstantValue("GSTR9_file_block")) = "1" Then
                    MsgWelrezo(1905)
                    Exit Sub
                End If
            End If
            If checkForBlockMonthYearvalidity(GSTRtag, False, False) Then Exit Sub
            ' Filing proceeds only when FILESTS is still empty. A "P" value ends in message 1692
            ' at the Else below, and any other value ends silently.
            ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "" Then
                ' GSTR1 needs every modified subwindow to be uploaded again before filing.
                ' Messages 2502 and 2505 tell the two cases apart. With none modified, the JSON
                ' status check can still stop it.
                If GSTRtag = "GSTR1" Then
                    GSTRtag_for_data_sync = frmfbt.GST_GetModifiedSWAfterUpload(GSTRtag)
                    If Trim(GSTRtag_for_data_sync) <> "" Then
                        If Not frmfbt.IsGSTRAlreadyUploaded(GSTRtag) Then
                            MsgWelrezo(2502, "ModifiedSubwindows", GSTRtag_for_data_sync)
                        Else
                            MsgWelrezo(2505, "ModifiedSubwindows", GSTRtag_for_data_sync)
                        End If
                        Exit Sub
                    Else
                        If GST_chk_jsonstatus(GSTRtag) Then Exit Sub
                    End If
                ElseIf GSTRtag = "GSTR9" Or GSTRtag = "GSTR9C" Then
                    If GST_chk_jsonstatus(GSTRtag) Then Exit Sub
                End If
                ' When offset applies to GSTR3B, filing is refused until OFFSETSTS is "P". The
                ' message names the OFFSET_GSP menu when that item is available, else the OFFSET
                ' menu.
                If GSTRtag = "GSTR3B" Then
                    If get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue(GSTRtag + "_OFFSET_APPLICABLE")) = "Y" Then
                        If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) <> "P" Then
                            If frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Available Then
                                MsgWelrezo(1715, "menuname", frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Text)
                            Else
                                MsgWelrezo(1715, "menuname", frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "OFFSET")).Text)
                            End If
                            Exit Sub
                        End If
                    End If
                End If
                If MethodType = "WEB" Then
                    If GSTRtag = "GSTR3B" Then
                        ' The nil-return flag is read only from 2021. For earlier years str stays
                        ' empty, so no confirmation is asked.
                        If ay_First_part >= 2021 Then
                            str = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR3B_NIL_RETURN"))
                        End If
                        If UCase(Trim(str)) = "YES" Then
                            If MsgWelrezo(2556) = vbNo Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ' The annual GSTR4 form uses the "_ANNUAL_FILE" command; all other returns use
                    ' "<tag>_FILE".
                    If is_gstr4annual_return Then
                        ChromeCmd = UCase(Trim(GSTRtag)) & "_ANNUAL_FILE"
                    Else
                        ChromeCmd = UCase(Trim(GSTRtag)) & "_FILE" ' "GSTR1_FILE"
                    End If
                    ChromeCmd_param = "$GSTFORMNAME%" + GSTRtag + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%"
                    If GSTRtag = "GSTR1" Then
                        ' From 2022 a nil GSTR1 may need the nil checkbox. In 2022 this applies
                        ' only to months 1-3 and 7-12: month 5 gives ayval 5, which is neither
                        ' above 6 nor at most 3, so it is skipped, while month 8 qualifies. Later
                        ' years always qualify.
                        If ay_First_part >= 2022 Then
                            str = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR1_NIL_RETURN"))
                            If UCase(Trim(str)) = "YES" Then
                                If ay_First_part = 2022 Then
                                    ayval = CInt(Val(RetrunMonthNumber(gst_get_monthname_or_annual())))
                                    If ayval > 6 Or ayval <= 3 Then
                                        offsetvalobj = "NIL_CHKBOX_REQ"
                                    End If
                                Else
                                    offsetvalobj = "NIL_CHKBOX_REQ"
                                End If
                                ' offsetvalobj is reused as a marker string. It is handed to
                                ' is_gstr1_or_iff_for_chrome and then searched for the
                                ' $IS_GSTR1_OR_IFF% value. Only when that value is not IFF is the
                                ' nil parameter YES added and the nil-file block checked.
                                If offsetvalobj = "NIL_CHKBOX_REQ" Then
                                    is_gstr1_or_iff_for_chrome(ChromeCmd, offsetvalobj)
                                    If UCase(GetSplArgVal(offsetvalobj, "$IS_GSTR1_OR_IFF%")) <> "IFF" Then
                                        ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat("YES", "ISNIL_RETURN_LOGIC")
                                        offsetvalobj = "ISNIL_RETURN_LOGIC"
                                        If CheckWebfeatureBlocked_new("GST_FILE_BLOCK", "GSTR1_NIL_FILE") Then
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                            ' A GSTR1 not treated as nil checks the non-nil filing block instead,
                            ' so exactly one of the two blocks applies from 2022 on.
                            If offsetvalobj <> "ISNIL_RETURN_LOGIC" Then
                                If CheckWebfeatureBlocked_new("GST_FILE_BLOCK", "GSTR1_NONNIL_FILE") Then
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' Before 2022 the marker is never set, so every GSTR1 filing sends
                        ' ISNIL_RETURN_LOGIC as NO. Only the nil path above sends YES.
                        If offsetvalobj <> "ISNIL_RETURN_LOGIC" Then
                            ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat("NO", "ISNIL_RETURN_LOGIC")
                        End If
                    End If
                    GST_OnlineMenuloginBasedonId(ChromeCmd, ChromeCmd_param)
                Else
                    Call mnuGSPEsign_Click_Event(GSTRtag, "FILE")
                End If
            Else
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                    MsgWelrezo(1692)
                End If
            End If
        ElseIf UCase(Trim(MenuTag)) = "PAPR_RTRN_FULL" Then
            ' Both paper-return tags use one routine. The full version passes True; the
            ' changes-only version uses the default.
            Call mnuPaperReturn_Click_Event(UCase(Trim(GSTRtag)), True)
        ElseIf UCase(Trim(MenuTag)) = "PAPR_RTRN_CHANGS" Then
            Call mnuPaperReturn_Click_Event(UCase(Trim(GSTRtag)))
        ElseIf UCase(Trim(MenuTag)) = "UPLD_STATS" Then
            Call GST_CheckEreturnStatusweb("MENU", UCase(Trim(GSTRtag)), , is_gstr4annual_return)
        ElseIf UCase(Trim(MenuTag)) = "EDTSAVDRTN" Then
            ' Editing a saved return and generating the web summary or PDF are web-only. With GSP
            ' these tags do nothing.
            If MethodType = "WEB" Then
                Call GST_EditInvoiceOnline(UCase(Trim(GSTRtag)), is_gstr4annual_return)
            End If
        ElseIf UCase(Trim(MenuTag)) = "GEN_SUM_WEB" Or UCase(Trim(MenuTag)) = "PERPDF" Then
            If MethodType = "WEB" Then
                If is_gstr4annual_return Then
                    ChromeCmd = UCase(Trim(GSTRtag)) & "_ANNUAL_SUMMARY"
                Else
                    ChromeCmd = UCase(Trim(GSTRtag)) & "_SUMMARY"
                End If

                GST_OnlineMenuloginBasedonId(ChromeCmd, "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")

            End If
            '--------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "PAYMENT" Then
            ' For annual returns payment only checks the e-pay block. Web payment for other
            ' returns picks the challan command: annual or regular GSTR4, quarterly GSTRCMP, or
            ' the generic GST_CREATECHALLAN with no parameters.
            If GSTRtag = "GSTR9" Or GSTRtag = "GSTR9A" Or GSTRtag = "GSTR9C" Then
                If getArgColVal(Trim(Replace(GSTRtag, "GSTR", "")), GetGlobalConstantValue("GSTR9_epay_block")) = "1" Then
                    MsgWelrezo(1905)
                    Exit Sub
                End If
            Else
                If MethodType = "WEB" Then
                    If UCase(Trim(GSTRtag)) = "GSTR4" Then
                        ChromeCmd = ""
                        If is_gstr4annual_return Then
                            ChromeCmd = UCase(Trim(GSTRtag)) & "_ANNUAL_CREATECHALLAN"
                        Else
                            ChromeCmd = UCase(Trim(GSTRtag)) & "_CREATECHALLAN"
                        End If
                        GST_OnlineMenuloginBasedonId(ChromeCmd, "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
                    Else
                        If UCase(Trim(GSTRtag)) = "GSTRCMP" Then
                            GST_OnlineMenuloginBasedonId("GSTRCMP_CREATECHALLAN", "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
                        Else
                            GST_OnlineMenuloginBasedonId("GST_CREATECHALLAN", "")
                        End If
                    End If
                End If
            End If
        ElseIf UCase(Trim(MenuTag)) = "GST_SYSTEM_COMP_SUM" Then
            ' Runs for any method type, unlike the summary tags above.
            ChromeCmd = UCase(Trim(GSTRtag)) & "_PDFDWNLD"
            GST_OnlineMenuloginBasedonId(ChromeCmd, "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")

                '--------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "VIEW_PAY_AMT" Then
            If MethodType = "WEB" Then
                ' Only the form name is passed; no data folder or year is sent for this command.
                GST_OnlineMenuloginBasedonId(UCase(Trim(GSTRtag)) & "_VIEW_PAY_AMT", "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%")
            End If
        ElseIf UCase(Trim(MenuTag)) = "GEN_SUM_SFTWARE" Then
            ' The software summary form name is built from the tag. For example GSTR1 gives
            ' "FormGSTR1summary".
            Call frmfbt.formGenCommon(0, "Form" + GSTRtag + "summary", , , True)
        ElseIf UCase(Trim(MenuTag)) = "GSTR9SUM3B" Then
            Call frmfbt.formGenCommon(2, "FORMGSTR9SUMMARY3B", , , True)
        ElseIf UCase(Trim(MenuTag)) = "COMPARE_SUM" Then
            Call GST_Download_and_Compare_Summary(GSTRtag)
        ElseIf UCase(Trim(MenuTag)) = "OFFSET" Or UCase(Trim(MenuTag)) = "OFFSET_GSP" Or UCase(Trim(MenuTag)) = "OFFSET_WEB" Then
            ' Offset applies only to GSTR3B. Every other return matches the tag but does nothing.
            ' The month and year validity check runs only for the web method.
            If GSTRtag = "GSTR3B" Then
                If MethodType = "WEB" Then
                    If checkForBlockMonthYearvalidity(GSTRtag, False, False) Then Exit Sub
                End If
                If ay_First_part >= 2022 Then
                    ' From 2022 the JSON status check applies to OFFSET and OFFSET_GSP but not to
                    ' OFFSET_WEB.
                    If MenuTag = "OFFSET" Or MenuTag = "OFFSET_GSP" Then
                        If GST_chk_jsonstatus(GSTRtag, MenuTag) Then
                            Exit Sub
                        End If
                    End If
                End If
                ' A filed ("P") return or an offset already done stops here. Offset starts only
                ' when OFFSETSTS is empty or "NIL", so a return earlier marked NIL can be offset
                ' later.
                ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                    MsgWelrezo(1692)
                    Exit Sub
                End If
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) = "P" Then
                    MsgWelrezo(1697)
                    Exit Sub
                ElseIf UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) = "" Or UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) = "NIL" Then
                    webval = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue(GSTRtag + "_OFFSET_APPLICABLE"))

                    ' When offset applies, or the return is marked not nil, the offset process
                    ' runs at once. A nil return with GSP ends with message 2423. Before 2021 str
                    ' stays empty, so this also takes the nil path.
                    If UCase(webval) = "Y" Then
                        gstr3b_offset_process(MethodType, GSTRtag)
                    Else
                        If ay_First_part >= 2021 Then
                            str = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR3B_NIL_RETURN"))
                        End If
                        If UCase(Trim(str)) = "NO" Then
                            gstr3b_offset_process(MethodType, GSTRtag)
                        Else
                            If MethodType = "GSP" Then
                                MsgWelrezo(2423)
                                Exit Sub
                            End If
                            ' On a nil return the user may still offset. Declining records
                            ' OFFSETSTS as "NIL", which the check above accepts on a later try.
                            If MsgWelrezo(1714) = vbYes Then
                                gstr3b_offset_process(MethodType, GSTRtag)
                            Else
                                SetAndGetGST_EreturnStatus("W", GSTRtag, "OFFSETSTS", "NIL")
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf UCase(Trim(MenuTag)) = "GETDATAGSTN" Or UCase(Trim(MenuTag)) = "GET_BALC" Or UCase(Trim(MenuTag)) = "2BGETDATAGSTN" Or UCase(Trim(MenuTag)) = "GSTR3BCASH_GET" _
        Or UCase(Trim(MenuTag)) = "2BQRTR_GETDATAGSTN" Then
            ' Cash import is refused after offset or filing ("P"). Otherwise GSTRtag is renamed to
            ' GSTR3BCASH, so the row lookup and import below work on that key.
            If UCase(Trim(MenuTag)) = "GSTR3BCASH_GET" Then
                ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
                If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "OFFSETSTS", 0))) = "P" Or UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                    MsgWelrezo(2213)
                    Exit Sub
                Else
                    GSTRtag = "GSTR3BCASH"
                    If UCase(Trim(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("SHOWMSG_GSTR3BIMPORTCASH")))) = "YES" Then
                        If MsgWelrezo(2202) = vbNo Then
                            Exit Sub
                        End If
                    End If
                End If

            ElseIf (UCase(Trim(MenuTag)) = "GETDATAGSTN") Or (UCase(Trim(MenuTag)) = "2BGETDATAGSTN") Or (UCase(Trim(MenuTag)) = "2BQRTR_GETDATAGSTN") Then
                ' In 2021 GSTR2 data fetches may be blocked by a grid formula flag, which shows
                ' message 2443.
                If ay_First_part = 2021 Then
                    If UCase(Trim(GSTRtag)) = "GSTR2" Then
                        If UCase(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR2A2B_BLOCK"))) = "YES" Then
                            MsgWelrezo(2443)
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' A result of -1 means the return has no grid row, so the whole import below is
            ' skipped without a message.
            row_number = GETRowNum_Group(GSTRtag)
            If row_number <> -1 Then
                frmfbt.msfg1.Row = row_number
                ' A return that is not completed but has a locked subwindow is normally refused:
                ' annual GSTR4 and unlocked subwindows get 1746, locked ones get 1772.
                If Not is_gst_return_completed(GSTRtag, True) Then
                    If frmfbt.IsAnySWLockedInGSTR(GSTRtag, , row_number, islock) Then
                        If special_sw_name = "GSTANNUAL" And UCase(Trim(GSTRtag)) = "GSTR4" Then
                            MsgWelrezo(1746)
                        Else
                            If Not islock Then
                                Dim Ret_CurrentYear As String
                                If UCase(Trim(GSTRtag)) = "GSTR1" Or UCase(Trim(GSTRtag)) = "GSTR3B" Then
                                    ' For GSTR1 and GSTR3B the per-month statuses are read from
                                    ' cell (7,31) of the main grid under "<TAG>_RETURN_STATUSES".
                                    ' The current month is found as "#<MONTH>$" in a "|"-delimited
                                    ' list. If it is COMPLETED, the user may confirm to go on
                                    ' anyway.
                                    Ret_CurrentYear = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(GSTRtag)) + "_RETURN_STATUSES", 0)
                                    If GetOrSetArgValue(Ret_CurrentYear, "#" + UCase(Trim(gst_get_monthname_or_annual())) + "$", "|") = "COMPLETED" Then
                                        ' The tag is shown with a hyphen: "GSTR3B" becomes
                                        ' "GSTR-3B".
                                        If MsgWelrezo(3117, "GSTRtag", Replace(GSTRtag, "GSTR", "GSTR-", , , CompareMethod.Text)) = vbNo Then
                                            Exit Sub
                                        End If
                                        autofill_const = True
                                    End If
                                End If

                                If autofill_const = False Then
                                    MsgWelrezo(1746)
                                End If
                            Else
                                MsgWelrezo(1772)
                            End If
                        End If
                        ' autofill_const is True only after that confirmation, so every other
                        ' refused case ends here.
                        If autofill_const = False Then Exit Sub
                    End If
                End If

                ' In annual mode GSTR2 and GSTR2B go through bulk import: 2B without a request, 2
                ' as GSTR2A. In 2021 the annual block flag can stop this first.
                If special_sw_name = "GSTANNUAL" And (UCase(Trim(GSTRtag)) = "GSTR2" Or UCase(Trim(GSTRtag)) = "GSTR2B") Then
                    If ay_First_part = 2021 Then
                        If UCase(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTRANNUAL_BLOCK"))) = "YES" Then
                            MsgWelrezo(2504)
                            Exit Sub
                        End If
                    End If
                    If UCase(Trim(GSTRtag)) = "GSTR2B" Then
                        gst_mass_download_and_import_without_request(Trim(GSTRtag))
                    Else
                        gst_mass_download_and_import("GSTR2A", "MENU")
                    End If
                Else
                    If special_sw_name = "GSTANNUAL" And UCase(Trim(GSTRtag)) = "GSTR4" Then
                        gst_mass_download_and_import("GSTR4A", "MENU")
                    Else
                        ' The 2B tags always import GSTR2B whatever GSTRtag holds. The quarterly
                        ' one is first checked against the online feature block and passes an
                        ' extra True. Other tags import their own return and pass MenuTag on.
                        If UCase(Trim(MenuTag)) = "2BGETDATAGSTN" Then
                            JSONREQ_ImportVAldtn(row_number, , , , "GSTR2B", , , , , webreturn, , , , , , , True)
                        ElseIf UCase(Trim(MenuTag)) = "2BQRTR_GETDATAGSTN" Then
                            If BlockOnlineFeatures("2BQRTR_GETDATAGSTN") Then
                                Exit Sub
                            End If
                            JSONREQ_ImportVAldtn(row_number, , , , "GSTR2B", , , , , webreturn, , , , , , , True, , , True)
                        Else

                            JSONREQ_ImportVAldtn(row_number, , , , GSTRtag, , , , , webreturn, , , , , , , , MenuTag)
                        End If
                    End If
                End If
                frmfbt.msfg1.Focus()
            End If
        ElseIf UCase(Trim(MenuTag)) = "RECONCILE" Then
            If Show_NewFAQ() = True Then
                Chrom_Help = Trim(GetGlobalConstantValue("ReconcileCommonHelp_New"))
            Else
                Chrom_Help = Trim(GetGlobalConstantValue("ReconcileCommonHelp"))
            End If
            ' A help value starting with "[" is a grid formula, evaluated first to get the topic.
            ' Otherwise the constant is passed to WinHelp.exe as it stands.
            If Mid(Chrom_Help, 1, 1) = "[" Then
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", get_result_from_formula(frmfbt.msfg1, Chrom_Help), , vbNormalFocus, -1)
            Else
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", Chrom_Help, , vbNormalFocus, -1)
            End If
        ElseIf UCase(Trim(MenuTag)) = "GET_PAPRRTN" Then
                row_number = GETRowNum_Group(GSTRtag)
                If row_number <> -1 Then
                    ' Paper-return import passes True for the paper flag. GSTR2 also sets the next
                    ' flag.
                    If UCase(Trim(GSTRtag)) = "GSTR2" Then
                        JSONREQ_ImportVAldtn(row_number, , , , GSTRtag, , , , , webreturn, , , True, True)
                    Else
                        JSONREQ_ImportVAldtn(row_number, , , , GSTRtag, , , , , webreturn, , , True)
                    End If
                    frmfbt.msfg1.Focus()
                End If
            ElseIf UCase(Trim(MenuTag)) = "4AGET_PAPRRTN" Then
            row_number = GETRowNum_Group("GSTR4A")
            If row_number <> -1 Then
                JSONREQ_ImportVAldtn(row_number, , , , "GSTR4A", , , , , webreturn, , , True)
                frmfbt.msfg1.Focus()
            End If
        ElseIf UCase(Trim(MenuTag)) = "4AGET_PAPRRTN_EXCEL" Then
            ' ChromeCmd_param starts empty here, so the parameters are exactly these four keys in
            ' this order.
            ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat("GSTR4A", "GSTFORMNAME")
            ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat("YES", "SHOWINPAPERRETURN")
            ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat(GSTdata_folder_path, "GSTDP")
            ChromeCmd_param = ChromeCmd_param + ChromeCmdlineformat(frmmain.txtname(2).Text, "Fyear")
            GST_OnlineMenuloginBasedonId("GSTR4A_INVOICE_EXCEL", ChromeCmd_param)
        ElseIf UCase(Trim(MenuTag)) = "4AGETDATAGSTN" Then
            ' The current month name becomes a number, and January to March are counted in the
            ' following year. For example ay_First_part 2018 with month 2 gives ay_frt 2019.
            str = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))
            str = RetrunMonthNumber(str)
            ay_frt = ay_First_part
            If str < 4 Then
                ay_frt = ay_frt + 1
            End If
            ' And binds tighter than Or, so this refuses every ay_frt of 2017, and 2018 only for
            ' months below 7. For example ay_First_part 2018 with month 8 passes.
            If ay_frt = 2017 Or ay_frt = 2018 And str < 7 Then
                MsgWelrezo(1863)
                Exit Sub
            End If

            row_number = GETRowNum_Group("GSTR4A")
            If row_number <> -1 Then
                frmfbt.msfg1.Row = row_number
                ' Any locked subwindow stops the import: 1746 when not locked by the flag
                ' returned, 1772 when locked.
                If frmfbt.IsAnySWLockedInGSTR(GSTRtag, , row_number, islock) Then
                    If Not islock Then
                        MsgWelrezo(1746)
                    Else
                        MsgWelrezo(1772)
                    End If
                    Exit Sub
                End If
                JSONREQ_ImportVAldtn(row_number, , , , "GSTR4A", , , , , webreturn)
                frmfbt.msfg1.Focus()
            End If
        ElseIf UCase(Trim(MenuTag)) = "RESET" Then
            If UCase(Trim(GSTRtag)) = "GSTR4" Then
                Call MsgWelrezo(1881)
                Exit Sub
            End If
            ' chrome_block is filled by the version check. When raised, the reset does not start.
            ChromeVersionValid(1, False, chrome_block)
            If chrome_block Then Exit Sub
            ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                MsgWelrezo(1692)
                Exit Sub
            End If
            ' Reset after submission needs SUBMITSTS "P". It then logs in with "<TAG>_RESET" and
            ' the basic details. Empty SUBMITSTS means nothing was submitted (1788), and other
            ' values do nothing.
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "P" Then
                ChromeCmd = GST_GetBasicDetailsForCmdLine()
                Call LoginToIT_Chrom(UCase(Trim(GSTRtag)) & "_RESET", "$GSTFORMNAME%" & UCase(Trim(GSTRtag)) & "$GSTFORMNAME%" & ChromeCmd)
            ElseIf UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "" Then
                MsgWelrezo(1788)
                Exit Sub
            End If
        ElseIf UCase(Trim(MenuTag)) = "RESET_DELETE_DATA" Then
            ChromeVersionValid(1, False, chrome_block)
            If chrome_block Then Exit Sub
            ertn_sts = SetAndGetGST_EreturnStatus("R", GSTRtag)
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "FILESTS", 0))) = "P" Then
                MsgWelrezo(1692)
                Exit Sub
            End If
            ' This reset is the reverse: it is only for returns not yet submitted. A "P" submit
            ' status is refused, and only an empty one starts "<TAG>_PRE_SUBMIT_RESET" with the
            ' progress frame shown.
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "P" Then
                MsgWelrezo(1788)
                Exit Sub
            End If
            If UCase(Trim(getSpaceColSpecialStringValues(ertn_sts, "SUBMITSTS", 0))) = "" Then
                ChromeCmd = GST_GetBasicDetailsForCmdLine()
                Call display_chrome_automation_frame()
                frmfbt.lbl_gstgetImport.Text = "Chrome automation process is in progress. Please wait......"
                Call LoginToIT_Chrom(UCase(Trim(GSTRtag)) & "_PRE_SUBMIT_RESET", "$GSTFORMNAME%" & UCase(Trim(GSTRtag)) & "$GSTFORMNAME%" & ChromeCmd)
            End If
        ElseIf UCase(Trim(MenuTag)) = "GSTR9DWDTWORD" Then
        ElseIf UCase(Trim(MenuTag)) = "GSTR9DWDTPDF" Then
        ElseIf UCase(Trim(MenuTag)) = "DWNLDPDF9C" Then

            ' The year folder name comes from a grid formula when cell (7,24) reads GSTIN, else
            ' from the text box indexed by xlFilterNoFill. All spaces are removed because the
            ' value becomes a path segment.
            If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
                fy_god = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
            Else
                fy_god = frmmain.txtname(xlFilterNoFill).Text
            End If

            ' Expected location: <data
            ' folder>\E-returns\<txtname(2)>\downloaded\<year>\Annual\GSTR9C\Summary\GSTR9C_DERVIVEDFRM9.pdf.
            GSTR1summaryfilepth = Trim(GSTdata_folder_path) & "\E-returns\" & Trim(frmmain.txtname(2).Text) & "\downloaded\" & fy_god & "\Annual\GSTR9C\Summary\GSTR9C_DERVIVEDFRM9.pdf"
            If File_System.FileExists(GSTR1summaryfilepth) Then
                ' With the file present, 6 (Yes) opens it and 2 (Cancel) stops. Any other answer,
                ' such as 7 (No), falls through and downloads it again.
                actionval = MsgWelrezo(2012)
                If actionval = 6 Then
                    Call CheckAndShellExecute(frmmain, "Open", GSTR1summaryfilepth, , , 1, True)
                    File_System = Nothing
                    Exit Sub
                ElseIf actionval = 2 Then
                    File_System = Nothing
                    Exit Sub
                End If
            End If
            ChromeCmd_param = "$GSTFORMNAME%GSTR9C$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%" + GST_GetBasicDetailsForCmdLine()
            Call LoginToIT_Chrom("GSTR9C_DWNLDPDF", ChromeCmd_param)
            '-------------------------------------------------------------------------------------------------------------
            File_System = Nothing
        ElseIf UCase(Trim(MenuTag)) = "GSTR9CDWDTPDF" Then
            gst_summary_download_spl(GSTRtag)

        ElseIf UCase(Trim(MenuTag)) = "SUMMARY" Then

            ' Here the basic details come first, then form name, data folder and year, sent
            ' through LoginToIT_Chrom with "<TAG>_SUMMARY".
            ChromeCmd = GST_GetBasicDetailsForCmdLine()
            ChromeCmd = ChromeCmd + "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%"
            ChromeCmd = ChromeCmd + "$GSTDP%" + GSTdata_folder_path + "$GSTDP%"
            ChromeCmd = ChromeCmd + "$Fyear%" + frmmain.txtname(2).Text + "$Fyear%"
            Call LoginToIT_Chrom(UCase(Trim(GSTRtag)) & "_SUMMARY", ChromeCmd)
            '-------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "GSTR4_GETDATA" Then
            ' The GSTR4 annual fetch is gated by the "4A" column of the get-data block flags;
            ' GSTR1 below uses "1".
            If getArgColVal("4A", GetGlobalConstantValue("GSTR9_getdata_block")) = "1" Then
                MsgWelrezo(1905)
                Exit Sub
            End If
            gst_mass_download_and_import("GSTR4", "MENU")
            '-------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "GETPOPDATA" Then
            '-------------------------------------------------------------------------------------------------------------

        ElseIf UCase(Trim(MenuTag)) = "GSTR9ONLINE" Or UCase(Trim(MenuTag)) = "EDITONLINE" Then
            ' The first four characters of the constant are the highest enabled year. Up to that
            ' year the return's own year is used, as ay_First_part & "-" & two characters of
            ' AssYear from position 8. Past it, the whole constant is sent. For example constant
            ' "2022-23" with ay_First_part 2024 sends "2022-23". An empty constant always uses the
            ' own year.
            ay_str = GetGlobalConstantValue("GSTR9_HIGHEST_ENABLED_FY_WEB")
            fy_gstr9_query = Trim(Mid(Trim(ay_str), 1, 4))
            If Trim(fy_gstr9_query) <> "" Then
                If ay_First_part <= Val(fy_gstr9_query) Then
                    fy_god = ay_First_part & "-" & Mid(AssYear, 8, 2)

                Else
                    fy_god = Trim(GetGlobalConstantValue("GSTR9_HIGHEST_ENABLED_FY_WEB"))
                End If
            Else
                fy_god = ay_First_part & "-" & Mid(AssYear, 8, 2)

            End If
            fy_god = "$GST_FINYEAR%" & fy_god & "$GST_FINYEAR%"
            ' A composition supplier, by the main form label, prepares GSTR9A; everyone else
            ' prepares GSTR9.
            If UCase(Trim(frmmain.Label1(28).Text)) = "COMPOSITION SUPPLIER" Then

                GST_OnlineMenuloginBasedonId("GSTR9A_PREPAREONLINE", fy_god + "$GSTFORMNAME%GSTR9A$GSTFORMNAME%", , True)
            Else
                GST_OnlineMenuloginBasedonId("GSTR9_PREPAREONLINE", fy_god + "$GSTFORMNAME%GSTR9$GSTFORMNAME%", , True)
            End If
        ElseIf UCase(Trim(MenuTag)) = "COMPUTE_SUM" Then
            ' Unlike the fixed summary tags below, the command name is built from GSTRtag.
            GST_OnlineMenuloginBasedonId(GSTRtag + "_COMP_SUMMARY", "$GSTFORMNAME%" + GSTRtag + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "9ASUM" Then
            GST_OnlineMenuloginBasedonId("GSTR9A_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9A")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "4SUM" Then
            GST_OnlineMenuloginBasedonId("GSTR9A_4ANNUAL_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9A")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "3BSUM" Then
            GST_OnlineMenuloginBasedonId("GSTR9_3B_ANNUAL_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "1SUM" Then
            GST_OnlineMenuloginBasedonId("GSTR9_1_ANNUAL_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "9SUM" Then
            GST_OnlineMenuloginBasedonId("GSTR9_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "9EXCEL" Then
            GST_OnlineMenuloginBasedonId("GSTR9_ANNUAL_EXCEL_SUMMARY", "$GSTFORMNAME%" + UCase(Trim("GSTR9")) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "GETDATAGSTR1" Then
            If getArgColVal("1", GetGlobalConstantValue("GSTR9_getdata_block")) = "1" Then
                MsgWelrezo(1905)
                Exit Sub
            End If
            gst_mass_download_and_import("GSTR1", "MENU")
            '------------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "GETDATA2A_ANNUAL" Then
            ' From 2020 the 2A download first checks the annual block (2021, GSTR9) and asks
            ' before replacing data already entered in GSTR2 subwindows. A 7 (No) cancels. Earlier
            ' years download straight away.
            If ay_First_part >= 2020 Then
                If ay_First_part = 2021 Then
                    If special_sw_name = "GSTANNUAL" Then
                        If GSTRtag = "GSTR9" Then
                            If UCase(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTRANNUAL_BLOCK"))) = "YES" Then
                                MsgWelrezo(2504)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                row_number = GETRowNum_Group("GSTR2")
                If Not row_number = -1 Then
                    If frmfbt.IsAnySubwindowEntered(row_number) Then

                        If ay_First_part >= 2021 Then
                            actionval = MsgWelrezo(2521)
                        Else
                            actionval = MsgWelrezo(2115)
                        End If

                        If actionval = 7 Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            gst_mass_download_and_import("GSTR2A", "MENU")
        ElseIf UCase(Trim(MenuTag)) = "GETDATA2B_ANNUAL" Then
            row_number = GETRowNum_Group("GSTR2")
            ' row_number is looked up but the download does not receive it.
            gst_mass_download_and_import_without_request("GSTR2B")
            '------------------------------------------------------------------------------------------------------------------
        ElseIf UCase(Trim(MenuTag)) = "GSTR9CSAVERETURN" Then
        ElseIf UCase(Trim(MenuTag)) = "GSTR9CSETLIABLE" Then
            ' Only the liable-setting block is checked here; a clear flag leaves the branch with
            ' nothing else done.
            If getArgColVal("9C", GetGlobalConstantValue("GSTR9_liable_block")) = "1" Then
                MsgWelrezo(1905)
                Exit Sub
            End If
        ElseIf UCase(Trim(MenuTag)) = "IMPORT_PY_9C_JSON" Then
            import_gstr9c_data_from_py_jsonfile()
        ElseIf UCase(Trim(MenuTag)) = "GEN_DATA_EXCEL" Then
            ' The annual GSTR4 form gets "_ANNUAL_EXCEL_SUMMARY"; others get
            ' "<tag>_EXCEL_SUMMARY".
            If is_gstr4annual_return Then
                ChromeCmd = UCase(Trim(GSTRtag)) & "_ANNUAL_EXCEL_SUMMARY"
            Else
                ChromeCmd = UCase(Trim(GSTRtag)) & "_EXCEL_SUMMARY"
            End If
            GST_OnlineMenuloginBasedonId(ChromeCmd, "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")

        ElseIf UCase(Trim(MenuTag)) = "PMT_MONTHPAY" Then
            ' Each of these online tags is first checked against the online feature block under
            ' its own name and ends the call when blocked.
            If BlockOnlineFeatures("PMT_MONTHPAY") Then
                Exit Sub
            End If
            GST_OnlineMenuloginBasedonId("GST_PMT_MONTHPAY", "", True, False)
        ElseIf UCase(Trim(MenuTag)) = "DOWNLOAD_GSTR2B_EXCEL" Then
            If BlockOnlineFeatures("DOWNLOAD_GSTR2B_EXCEL") Then
                Exit Sub
            End If
            GST_OnlineMenuloginBasedonId("DOWNLOAD_GSTR2B_EXCEL", "$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "DOWNLOAD_GSTR2B_QRTR_EXCEL" Then
            If BlockOnlineFeatures("DOWNLOAD_GSTR2B_QRTR_EXCEL") Then
                Exit Sub
            End If
            GST_OnlineMenuloginBasedonId("DOWNLOAD_GSTR2B_QRTR_EXCEL", "$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "REQUEST_DOWNLOAD_GSTR2A_EXCEL" Then
            If BlockOnlineFeatures("REQUEST_DOWNLOAD_GSTR2A_EXCEL") Then
                Exit Sub
            End If
            row_number = GETRowNum_Group(GSTRtag)
            ' The group id in column 27 picks the GSTR2 JSON part. The web request date is then
            ' read for that part from column 35. Without a row there is no recorded date.
            tdate = ""
            If row_number <> -1 Then
                tdate = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(row_number, 27), "JSONGRPID", 3)
                jsonpart = return_part_value(tdate, "GSTR2")
                tdate = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row_number, 35), "WEB_REQ_DT", jsonpart))
                webreq_date = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row_number, 35), "WEB_REQ_DT_ORG", jsonpart))
            End If
            ' With a recorded request date the command also asks for the Excel download and passes
            ' the data folder. Without one it sends only the form name.
            If Not Trim(tdate) = "" Then
                ChromeCmd = "GSTR2A_INVOICE_EXCEL_REQUEST"
                ChromeCmd_param = "$GSTFORMNAME%" + "GSTR2" + "$GSTFORMNAME%" + "$GSTR_EXCEL_DOWNLOAD%" + "YES" + "$GSTR_EXCEL_DOWNLOAD%" + "$GSTDP%" + GSTdata_folder_path + "$GSTDP%"
                GST_OnlineMenuloginBasedonId(ChromeCmd, ChromeCmd_param)

            Else
                ChromeCmd = "GSTR2A_INVOICE_EXCEL_REQUEST"
                ChromeCmd_param = "$GSTFORMNAME%" + "GSTR2" + "$GSTFORMNAME%"
                GST_OnlineMenuloginBasedonId(ChromeCmd, ChromeCmd_param)
            End If
        ElseIf UCase(Trim(MenuTag)) = "GSTR9_DOWNLOAD8A" Then
            If BlockOnlineFeatures("GSTR9_DOWNLOAD8A") Then
                Exit Sub
            End If
            GST_OnlineMenuloginBasedonId("GSTR9_DOWNLOAD8A", "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        ElseIf UCase(Trim(MenuTag)) = "TAX_LIABILITY_BREAKUP" Then
            If BlockOnlineFeatures("TAX_LIABILITY_BREAKUP") Then
                Exit Sub
            End If
            row_number = GETRowNum_Group(GSTRtag)
            ' Column 4 of the return's row holds its stage text. Only a return at "File" may
            ' launch the breakdown, after confirmation. Upload or save stages get 2466, completed
            ' ones 2467, and any other text gets no message.
            If UCase(Trim(frmfbt.msfg1.TextMatrix(row_number, 4))) = UCase("File") Then
                If MsgWelrezo(2465) = vbNo Then
                    Exit Sub
                End If
                GST_OnlineMenuloginBasedonId("GSTR3B_TAXLIABILITY_BREAKUP", "", False)
            ElseIf UCase(Trim(frmfbt.msfg1.TextMatrix(row_number, 4))) = UCase("e-Return Upload") Or UCase(Trim(frmfbt.msfg1.TextMatrix(row_number, 4))) = UCase("Save/ e-Pay/ Set-off/ File") Then
                MsgWelrezo(2466)
            ElseIf UCase(Trim(frmfbt.msfg1.TextMatrix(row_number, 4))) = UCase("Completed") Then
                MsgWelrezo(2467)
            End If
        ElseIf UCase(Trim(MenuTag)) = "GSTR2A_INVOICE" Then
            ' This tag only shows a message.
            MsgWelrezo(3135)
        ElseIf UCase(Trim(MenuTag)) = "EINVCEXCEL" Then
            If BlockOnlineFeatures("GSTR1_EINVOICE_EXCEL") Then
                Exit Sub
            End If
            GST_OnlineMenuloginBasedonId("GSTR1_EINVOICE_EXCEL", "$GSTFORMNAME%" + UCase(Trim(GSTRtag)) + "$GSTFORMNAME%$GSTDP%" + GSTdata_folder_path + "$GSTDP%$Fyear%" + frmmain.txtname(2).Text + "$Fyear%")
        End If
        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
ERR1:
        ' The message pads the error text with ten spaces and adds the method name. It is logged
        ' and not raised again, so callers see a normal return.
        str = Err.Description & Space(10) & "mnuGSTRereturnArr_Click_Event"
        Call msglog(str, False, True)
    End Sub

End Module
