Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.ServiceModel
Partial Module modFunction4
    Public Sub DDEeventExcecute(ByVal DDEstring As String)
        On Error GoTo L3
        Dim ExpStage As String
        Dim tmpstr As String
        Dim mpan As String
        Dim fso As Scripting.FileSystemObject
        Dim path As String
        Dim i As String
        Dim argval As String
        Dim MemshipNo_form_str As String
        Dim pos As Integer
        Dim specialbool As Boolean
        Dim curCell As String
        Dim TypeVal As Byte
        Dim argtextval As String
        Dim fail_folder2 As String
        Dim gridfocus_cur As Boolean
        Dim revise_execute As Boolean
        Dim legalname As String
        Dim tmpstr3gst As String
        Dim str_3cd_spl As String
        Dim act_groupnum As Integer
        Dim grp_num As Integer
        Dim grp_str As String
        Dim GSTar_value As Byte
        Dim is_quaterly_monthwise_attachment As Boolean
        Dim httpfilename As String
        Dim panname As String
        Dim from_import As Boolean
        Dim str_avail_month() As String
        Dim i_start As Integer
        Dim str_tmp As String
        Dim GroupFrm As String
        Dim gst_month As String
        Dim pth3cdjson As String
        panname = ""
        fso = New Scripting.FileSystemObject
        GroupFrm = ""
        argval = ""
        gridfocus_cur = Gridfocus
        legalname = ""
        Dim gsttmp As String
        If GST_Software = 0 Then
            DDEstring_var = "Start: " & DDEstring & "," & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
        End If
        If UCase(Trim(getArgColVal("PAYSCUCESS_DO_MAINREG", DDEstring))) = "YES" Then
            RegKeyAllot_For_NewCust(DDEstring)
        End If
        If UCase(Trim(getArgColVal("ERETURN_SUCCESS", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("ERETURN_STAGE", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("ERETURN_STAGELIST", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("RECHECK_RETURN_STAGE", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("PDF_RECIPT_ACK_INVALID", DDEstring))) = "YES" Then
            If is_same_taxfile(DDEstring) Then
                ereturn_after_upload_process(DDEstring)
            End If
        End If
        If UCase(Trim(getArgColVal("ASK_FINALIZE_MSG", DDEstring))) = "YES" Then
            If is_same_taxfile(DDEstring) Then
                UncheckCurDate(1, False)
            End If
        End If
        If UCase(Trim(getArgColVal("DOWNLOAD_FEATUREBLOCK_TXT", DDEstring))) = "YES" Then
            Call DownloadWebconfig_Blocktxt()
        End If
        If UCase(Trim(getArgColVal("DOTNETINSTALLED", DDEstring))) = "YES" Then
            gsttmp = UCase(Trim(getArgColVal("FEATURE_NAME", DDEstring)))
            Call checkSystemCompatiblityForAPI(gsttmp, True)
        End If
        If UCase(Trim(getArgColVal("ISCA_ALREADY_ADDED", DDEstring))) = "YES" Then
            If Replace(UCase(frmmain.txtname(6).Text), " ", "") = UCase(Trim(getArgColVal("PAN", DDEstring))) Then
                frmmain.msfg1.set_TextMatrix(5, 6, UCase(Trim(getArgColVal("MEMSHIPNO_FORM_TAXFILE", DDEstring))))
                If Trim(getArgColVal("SKIPPED_FORM_NAME", DDEstring)) <> "" Then
                    frmmain.msfg1.set_TextMatrix(5, 23, frmmain.msfg1.get_TextMatrix(5, 23) & "," & UCase(Trim(getArgColVal("SKIPPED_FORM_NAME", DDEstring))))
                End If
                Call setflags_forfile_edit()
            End If
        End If
        If UCase(Trim(getArgColVal("ISCA_NOTYET_ADDED", DDEstring))) = "YES" Then
            If Replace(UCase(frmmain.txtname(6).Text), " ", "") = UCase(Trim(getArgColVal("PAN", DDEstring))) Then
                If Trim(getArgColVal("MEMSHIPNO_FORM_TAXFILE", DDEstring)) <> "" Then
                    MemshipNo_form_str = frmmain.msfg1.get_TextMatrix(5, 6)
                    MemshipNo_form_str = Replace("," & MemshipNo_form_str & ",", "," & Trim(getArgColVal("MEMSHIPNO_FORM_TAXFILE", DDEstring)) & ",", ",", , , vbTextCompare)
                    If Mid(MemshipNo_form_str, 1, 1) = "," Then
                        MemshipNo_form_str = Mid(MemshipNo_form_str, 2)
                    End If
                    If VB.Right(MemshipNo_form_str, 1) = "," Then
                        MemshipNo_form_str = VB.Left(MemshipNo_form_str, Len(MemshipNo_form_str) - 1)
                    End If
                    frmmain.msfg1.set_TextMatrix(5, 6, MemshipNo_form_str)
                    Call setflags_forfile_edit()
                End If
                If Trim(getArgColVal("SKIPPED_FORM_NAME", DDEstring)) <> "" Then
                    frmmain.msfg1.set_TextMatrix(5, 23, Replace(frmmain.msfg1.get_TextMatrix(5, 23), "," & Trim(getArgColVal("SKIPPED_FORM_NAME", DDEstring)), "", , , vbTextCompare))
                    Call setflags_forfile_edit()
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("SAVETRANSID_CHROME", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("DIFFASSESSEUPDATE", DDEstring))) = "TRUE" Then
                revise_execute = True
            End If
            If UCase(Trim(getArgColVal("REVISEDFILE_OTHER_FORMS", DDEstring))) = "TRUE" Then
                from_import = True
            End If
            Call SaveTransID_Chrome(revise_execute, from_import, getArgColVal("SAVESTR", DDEstring), getArgColVal("SFORMNAME", DDEstring), getArgColVal("FORMNAMENAVGRID", DDEstring), getArgColVal("ASSESSEPANNAVGRD", DDEstring), getArgColVal("ASSESSE_NAME", DDEstring))
            If ay_First_part >= 2021 Then
                Updateuploadtime_toprowcell(getArgColVal("SFORMNAME", DDEstring), False, "")
            End If
        End If

        If UCase(Trim(getArgColVal("ITR_XML_PDF_DOWNLOAD", DDEstring))) = "YES" Then
            Call MoveFileToOrgPath_XMLorPDF(getArgColVal("ITR_XML_PDF_FILEPATH", DDEstring), LCase(Replace(UCase(frmmain.txtname(6).Text), " ", "")) & get_required_format(frmmain.txtname(3).Text & ",ddmmyyyy)"))
        End If

        If UCase(Trim(getArgColVal("XMLDOWNLOAD_IMPORT_SINGLE", DDEstring))) = "YES" Then
            frmmain.fraonlinefeature.Visible = False
            If Trim(getArgColVal("ITR_XML_PDF_FILEPATH", DDEstring)) <> "" Then
                Call MoveMassXML_ToOrginalPath(getArgColVal("ITR_XML_PDF_FILEPATH", DDEstring), getArgColVal("DOWNLOADAY", DDEstring))
                If CDbl(Trim(Mid(getArgColVal("DOWNLOADAY", DDEstring), 1, 4))) < CDbl("2022") Then
                    frmmain.mnuconverterdatabase_Click(0, data_folder_path & "\XML\" & getArgColVal("DOWNLOADAY", DDEstring) & "\Downloads", getArgColVal("IMPORTAY", DDEstring), False)
                Else
                    frmmain.mnuconverterdatabase_Click(0, data_folder_path & "\JSON\" & getArgColVal("DOWNLOADAY", DDEstring) & "\Downloads", getArgColVal("IMPORTAY", DDEstring), False)
                End If
            End If
        End If


        If UCase(Trim(getArgColVal("3CD_JSON_DWNLOD_IMPRT", DDEstring))) = "YES" Then
            panname = Replace(frmmain.txtname(6).Text, " ", "")
            If Trim(panname) <> "" And Trim(Trim(UCase(panname))) = Trim(UCase(Replace(getArgColVal("PANSTR", DDEstring), " ", ""))) And Trim(getArgColVal("DOWNLOADAY", DDEstring)) = AssYear Then
                pth3cdjson = getArgColVal("3CD_JSON_DWNLOD_IMPRT_FILEPATH", DDEstring)
                Move3CDJson_ToOrginalPath(pth3cdjson, getArgColVal("DOWNLOADAY", DDEstring))
                frmmain.mnuconverterdatabase_Click(0, data_folder_path & "\3CD_JSON\" & getArgColVal("DOWNLOADAY", DDEstring) & "\Downloads" & Mid(pth3cdjson, InStrRev(pth3cdjson, "\")), getArgColVal("IMPORTAY", DDEstring), True)
            End If
        End If

        If UCase(Trim(getArgColVal("XMLDOWNLOAD_IMPORT_MASS", DDEstring))) = "YES" Then
            frmmain.fraonlinefeature.Visible = False
            Call MultiXML_Import(UCase(Trim(getArgColVal("DOWNLOADAY", DDEstring))), getArgColVal("DOWNLOAD_COMPLETED", DDEstring))
        End If
        If UCase(Trim(getArgColVal("PAN_VALIDATED_NAME_CHROME", DDEstring))) = "YES" Then
            Call pan_validated_in_chrome(getArgColVal("FULL_NAME", DDEstring))
        End If
        If UCase(Trim(getArgColVal("UPDATE_NAME_FROM_PREFILLJSON", DDEstring))) = "YES" Then
            panname = Replace(frmmain.txtname(6).Text, " ", "")
            If Trim(panname) <> "" And Trim(Trim(UCase(panname))) = Trim(UCase(Replace(getArgColVal("PANSTR", DDEstring), " ", ""))) And (Trim(getArgColVal("AY", DDEstring)) = AssYear Or (UCase(Trim(getArgColVal("UPDATENAMEONLY", DDEstring))) = "YES" And Trim(getArgColVal("AY", DDEstring)) = ay_First_part & "-" & Mid(AssYear, 8, 2))) Then
                frmmain.msfg1.set_TextMatrix(3, 24, "1")
                frmmain.msfg1.set_TextMatrix(8, 26, "#NAME_FILLED_FROM_JSON$YES|" & "#OLD_FIRST_NAME$" & Trim(frmmain.msfg1.get_TextMatrix(3, 21)) & "|" & "#OLD_MIDDLE_NAME$" & Trim(frmmain.msfg1.get_TextMatrix(3, 22)) & "|" & "#OLD_LAST_NAME$" & Trim(frmmain.msfg1.get_TextMatrix(3, 23)) & "|" & "#IMP_DT$" & Format(Now(), FullDateFormat) & "|")
                frmmain.msfg1.set_TextMatrix(3, 21, StrConv(Trim(getArgColVal("FIRSTNAME", DDEstring)), vbProperCase))
                frmmain.msfg1.set_TextMatrix(3, 22, StrConv(Trim(getArgColVal("MIDDLENAME", DDEstring)), vbProperCase))
                frmmain.msfg1.set_TextMatrix(3, 23, StrConv(Trim(getArgColVal("LASTNAME", DDEstring)), vbProperCase))
                Call setflags_forfile_edit()
                If Trim(frmmain.msfg1.get_TextMatrix(3, 21)) <> "" Then
                    legalname = StrConv(Trim(frmmain.msfg1.get_TextMatrix(3, 21)), vbProperCase)
                End If
                If Trim(frmmain.msfg1.get_TextMatrix(3, 22)) <> "" Then
                    legalname = legalname & " " & StrConv(Trim(frmmain.msfg1.get_TextMatrix(3, 22)), vbProperCase)
                End If
                If Trim(frmmain.msfg1.get_TextMatrix(3, 23)) <> "" Then
                    legalname = legalname & " " & StrConv(Trim(frmmain.msfg1.get_TextMatrix(3, 23)), vbProperCase)
                End If

                If UCase(Trim(getArgColVal("UPDATENAMEONLY", DDEstring))) = "YES" Then
                    If IsFormLoaded("frmblankforms") Then
                        If impcon = 22 Then
                            frmblankforms.TxtMainName(0).Text = frmmain.msfg1.get_TextMatrix(3, 21)
                            frmblankforms.TxtMainName(1).Text = frmmain.msfg1.get_TextMatrix(3, 22)
                            frmblankforms.TxtMainName(2).Text = frmmain.msfg1.get_TextMatrix(3, 23)
                        End If
                    End If
                    Call MsgWelrezo("2226", "IT_SITE_NAME", legalname)
                Else
                    Call MsgWelrezo("2224", "IT_SITE_NAME", legalname)

                End If
            End If
        End If


        'for itr load
        If UCase(Trim(getArgColVal("READPDF_DWNLD_LATEST_PROCESS_STATUS", DDEstring))) = "YES" Then
            If ChromeVersionValid(1) Then
                tmpstr3gst = "$AY%" & getArgColVal("AY", DDEstring) & "$AY%" & ChromeCmdlineformat("2024-2025", "HIGHEST_AY") & ChromeCmdlineformat("YES", "DOWNLOAD_INTIMATION") & ChromeCmdlineformat("YES", "UPDATE_ACKNO_INTIMATIONREPORT") & ChromeCmdlineformat(getArgColVal("ACKNUM", DDEstring), "ACKNUM") & ChromeCmdlineformat(getArgColVal("READPDF_HANDLE", DDEstring), "READPDF_HANDLE")
                Call LoginToIT_Chrom("EFILINGSTATUS", tmpstr3gst, False, False, getArgColVal("PAN", DDEstring))
            End If
        End If

        If UCase(Trim(getArgColVal("DISABLE_RECHECK_RETURN", DDEstring))) = "YES" Then
            If is_same_taxfile(DDEstring) Then
                Call save_ereturn_stage_and_browser("DIGEST_MISMATCH#" & Format(Now(), "dd-MMM-yyyy hh:mm:ss"), frmmain.msfg1.get_TextMatrix(8, 13), False, True)
                If Trim(Trim(frmmain.msfg1.get_TextMatrix(5, 26))) <> "" Or InStr(1, Trim(frmmain.msfg1.get_TextMatrix(8, 9)), "/SUCC_STR_FOUND", vbTextCompare) > 0 Then
                    SpecialErrorMsgLog("Ereturn upload stage-Digest mismatch", "DDEeventExcecute", "pan= " & Replace(frmmain.txtname(6).Text, " ", "") & ",  stage= " & frmmain.msfg1.get_TextMatrix(8, 9), , True)
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("SPECIALERROR_MSGLOG", DDEstring))) = "YES" Then
            If Trim(frmmain.Label1(13).Text) <> "" Then
                pos = Val(Mid(frmmain.Label1(13).Text, Len(frmmain.Label1(13).Text)))
            End If
            If pos = "1" Then
                TypeVal = 1
            ElseIf UCase(Trim(getArgColVal("SPECIALERROR_MAINDESC", DDEstring))) <> "ERETURN UPLOAD ERROR IN EVERIFY_OPTION_SELECT PROCEDURE" AndAlso UCase(Trim(getArgColVal("SPECIALERROR_MAINDESC", DDEstring))) <> "CHROME ERROR DUE TO SITE CHANGES IN" Then
                TypeVal = 1
            End If
            If TypeVal = 1 Then
                specialbool = caniE
                caniE = False
                If UCase(Trim(getArgColVal("IMMEDIATE_REPORTOWEB", DDEstring))) = "YES" Then
                    Call SpecialErrorMsgLog(getArgColVal("SPECIALERROR_MAINDESC", DDEstring), getArgColVal("SPECIALERROR_PROCNAME", DDEstring), getArgColVal("SPECIALERROR_EXTRADESC", DDEstring), , True, , , True)
                Else
                    Call SpecialErrorMsgLog(getArgColVal("SPECIALERROR_MAINDESC", DDEstring), getArgColVal("SPECIALERROR_PROCNAME", DDEstring), getArgColVal("SPECIALERROR_EXTRADESC", DDEstring), , True)
                End If
                caniE = specialbool
            End If
        End If
        If UCase(Trim(getArgColVal("FROMCRYSTALRPT", DDEstring))) = "YES" Then
            Call saral_repair(getArgColVal("#repairnum$", DDEstring), frmmain, getArgColVal("#saral_desc$", DDEstring), getArgColVal("#show_saral$", DDEstring))
        End If

        If UCase(Trim(getArgColVal("GST_UPLOAD", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR9A" Or UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR9" Or UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR9C" Then
                If IsFormLoaded("frmfbt") Then
                    frmfbt.fragetimport.Visible = False
                End If
            End If
            If (Trim(getArgColVal("GST_REFERENCENUM", DDEstring)) <> "" OrElse Trim(getArgColVal("GST_SITE_CHANGES", DDEstring)) = "YES") And UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        JSONREQ_ImportVAldtn(0, Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), 0, 1, getArgColVal("GST_FORMNAME", DDEstring), getArgColVal("GST_REFERENCENUM", DDEstring), getArgColVal("GST_STATUS", DDEstring), "GST_UPLOAD", getArgColVal("GST_DATFILE", DDEstring), True, "", 0, False, False, getArgColVal("GST_SHOW_MSG", DDEstring), "", False, "", False, False, getArgColVal("GST_SITE_CHANGES", DDEstring))
                    End If
                End If
            End If
            If UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR1" AndAlso ay_First_part = 2023 Then
                If SimplfyJsonstatus(getArgColVal("GST_STATUS", DDEstring)) = "IP" Then
                    ReportB2BEretCountMismatchErr(DDEstring)
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_GETSTATUS", DDEstring))) = "YES" Then
            If Trim(getArgColVal("GST_STATUS", DDEstring)) <> "" And UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then


                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        If IsFormLoaded("frmfbt") Then
                            If frmfbt.fragetimport.Visible = True Then
                                frmfbt.fragetimport.Visible = False
                            End If
                        End If
                        JSONREQ_ImportVAldtn(0, Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), 0, 1, getArgColVal("GST_FORMNAME", DDEstring), "", getArgColVal("GST_STATUS", DDEstring), "GST_STATUS", "", True, "", 0, False, False, getArgColVal("GST_SHOW_MSG", DDEstring), "", False, "", False, False)
                    End If
                End If
            End If
        End If


        If UCase(Trim(getArgColVal("GST_SUBMIT_SUCCESS", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        JSONREQ_ImportVAldtn(0, "", 0, 3, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), "", "", "SUBMIT", "", True, "", 0, False, False, "")
                    End If
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_FILE_SUCCESS", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        JSONREQ_ImportVAldtn(0, "", 0, 3, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), "", "", "FILE", "", True, UCase(Trim(getArgColVal("GST_AckNo", DDEstring))), 0, False, False, "")
                    End If
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_RETURN_COMPLETED_IN_WEBSITE", DDEstring))) = "YES" Then
            gst_return_stageupdate(DDEstring)
        End If

        If UCase(Trim(getArgColVal("HIDE_CHROME_AUTOMATION_WINDOW_IN_CAERP", DDEstring))) = "YES" Then
            If IsFormLoaded("frmfbt") Then
                frmfbt.fragetimport.Visible = False
            End If
        End If
        If UCase(Trim(getArgColVal("GST_SUBMIT_ERROR", DDEstring))) = "YES" Then
            gst_submit_error(DDEstring)
        End If

        If UCase(Trim(getArgColVal("GST_RESET_SUCCESS", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        If UCase(Trim(getArgColVal("IS_PRE_SUBMIT_RESET", DDEstring))) = "YES" Then
                            JSONREQ_ImportVAldtn(0, "", 0, 3, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), "", "", "PRE_SUBMIT_RESET", "", True, UCase(Trim(getArgColVal("GST_AckNo", DDEstring))), 0, False, False, "")
                        Else
                            JSONREQ_ImportVAldtn(0, "", 0, 3, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), "", "", "RESET", "", True, UCase(Trim(getArgColVal("GST_AckNo", DDEstring))), 0, False, False, "")
                        End If
                    End If
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_FILED_STATUS", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    add_gst_filed_status(Trim(getArgColVal("GST_FILEDSTS_STR", DDEstring)), get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), Trim(getArgColVal("GST_ASSESSEENAME", DDEstring)), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), UCase(Trim(getArgColVal("GST_MONTH", DDEstring))))
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_PREFERENCE_SAVE", DDEstring))) = "YES" Then
            GST_PREFERENCE_SAVE(DDEstring)
        End If


        If UCase(Trim(getArgColVal("GST_OPT_QUARTERLY_RETURN_PROCESS", DDEstring))) = "YES" Then 'quarterly calendar
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If ay_First_part >= 2021 Then
                        For grp_num = 1 To 4
                            If Trim(getArgColVal("Q" & grp_num & "_FREQUENCY_STR", DDEstring)) = "MONTHLY" Then
                                frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & grp_num & "_FREQUENCY$", "|", "", True, "MONTHLY"))
                                gridfocus_cur = Gridfocus
                                Gridfocus = True
                                If frmmain.lst_qrmp.GetItemChecked(grp_num - 1) = True Then
                                    frmmain.lst_qrmp.SetItemChecked(grp_num - 1, False)
                                End If
                                Gridfocus = gridfocus_cur
                                Call formtogrid(frmmain, frmmain.msfg1)
                            ElseIf Trim(getArgColVal("Q" & grp_num & "_FREQUENCY_STR", DDEstring)) = "QUARTERLY" Then
                                frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & grp_num & "_FREQUENCY$", "|", "", True, "QUARTERLY"))
                                gridfocus_cur = Gridfocus
                                Gridfocus = True
                                If frmmain.ChkArray(10).CheckState = CheckState.Unchecked Then
                                    frmmain.ChkArray(10).CheckState = CheckState.Checked
                                End If
                                If frmmain.lst_qrmp.GetItemChecked(grp_num - 1) = False Then
                                    frmmain.lst_qrmp.SetItemChecked(grp_num - 1, True)
                                End If
                                Gridfocus = gridfocus_cur
                                Call formtogrid(frmmain, frmmain.msfg1)
                            ElseIf Trim(getArgColVal("Q" & grp_num & "_FREQUENCY_STR", DDEstring)) = "" Then
                                frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q" & grp_num & "_FREQUENCY$", "|", "", True, ""))
                            End If
                        Next
                        Call set_qrmp_controls_visibility()
                        If IsFormLoaded("frmfbt") Then
                            Call processformulasub(frmfbt.msfg1, 0)
                        End If
                        GSTSave()
                    Else
                        If Trim(getArgColVal("FREQUENCY_STR", DDEstring)) = "MONTHLY" Then
                            If Trim(getArgColVal("QUARTER_STR", DDEstring)) = "Q4" Then
                                frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$", "|", "", True, "MONTHLY"))
                                gridfocus_cur = Gridfocus
                                Gridfocus = True
                                frmmain.ChkArray(10).CheckState = CheckState.Unchecked
                                Gridfocus = gridfocus_cur
                                Call formtogrid(frmmain, frmmain.msfg1)
                                If IsFormLoaded("frmfbt") Then
                                    Call processformulasub(frmfbt.msfg1, 0)
                                End If
                                If Trim(getArgColVal("ISGSP", DDEstring)) = "YES" Then
                                    If IsFormLoaded("frmblankforms") Then
                                        show_response_GSP("This taxpayer has not opted 'Quarterly Return and Monthly Payment (QRMP)' option in GST website. Therefore, 'Invoice furnishing facility (IFF)' for the selected month is not applicable for this taxpayer.")
                                    Else
                                        MsgBoxvb6("This taxpayer has not opted 'Quarterly Return and Monthly Payment (QRMP)' option in GST website. Therefore, 'Invoice furnishing facility (IFF)' for the selected month is not applicable for this taxpayer. ", MsgBoxStyle.OkOnly, "Welrezo GST")
                                    End If
                                End If
                            End If
                            GSTSave()
                        ElseIf Trim(getArgColVal("FREQUENCY_STR", DDEstring)) = "QUARTERLY" Then
                            If Trim(getArgColVal("QUARTER_STR", DDEstring)) = "Q4" Then
                                frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$", "|", "", True, "QUARTERLY"))
                                gridfocus_cur = Gridfocus
                                Gridfocus = True
                                frmmain.ChkArray(10).CheckState = CheckState.Checked
                                Gridfocus = gridfocus_cur
                                Call formtogrid(frmmain, frmmain.msfg1)
                                If IsFormLoaded("frmfbt") Then
                                    Call processformulasub(frmfbt.msfg1, 0)
                                End If
                                If Trim(getArgColVal("ISGSP", DDEstring)) = "YES" Then
                                    If IsFormLoaded("frmblankforms") Then
                                        show_response_GSP("This taxpayer has opted 'Quarterly Return and Monthly Payment (QRMP)' option in GST website. Therefore, GSTR-1 is not applicable for the selected month.")
                                    Else
                                        MsgBoxvb6("This taxpayer has opted 'Quarterly Return and Monthly Payment (QRMP)' option in GST website. Therefore, GSTR-1 is not applicable for the selected month.", MsgBoxStyle.OkOnly, "Welrezo GST")
                                    End If
                                End If
                            End If
                            GSTSave()
                        End If
                    End If
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("GST_LOGINDETAILS", DDEstring))) = "YES" Then
            If avoid_password_save(False) = False Then
                If UCase(Trim(getArgColVal("SAVE_IN_FILE_ONLY", DDEstring))) <> "YES" Then
                    Call Add_to_GST_MIS(getArgColVal("GST_GSTIN", DDEstring), getArgColVal("GST_ASSESSEENAME", DDEstring), getArgColVal("GST_USERNAME", DDEstring), getArgColVal("GST_PASSWORD", DDEstring))
                End If
                Call SaveEfilingPWinFile(getArgColVal("GST_PASSWORD", DDEstring), getArgColVal("GST_GSTIN", DDEstring), getArgColVal("GST_USERNAME", DDEstring))
            End If
        End If

        If UCase(Trim(getArgColVal("GST_EINVOICE_LOGINDETAILS", DDEstring))) = "YES" Then
            If avoid_password_save(False) = False Then
                If UCase(Trim(getArgColVal("SAVE_IN_FILE_ONLY", DDEstring))) <> "YES" Then
                    Call Add_to_GST_MIS(getArgColVal("GST_ENVOICE_GSTIN", DDEstring), "", getArgColVal("GST_EINVOICE_ENTRD_USERNAME", DDEstring), getArgColVal("GST_EINVOICE_ENTRD_PASSWORD", DDEstring), , True)
                End If
                Call SaveEfilingPWinFile(getArgColVal("GST_EINVOICE_ENTRD_PASSWORD", DDEstring), getArgColVal("GST_ENVOICE_GSTIN", DDEstring), getArgColVal("GST_EINVOICE_ENTRD_USERNAME", DDEstring), , True)
            End If
        End If
        If UCase(Trim(getArgColVal("EINVOICE_BULK_UP_DWN", DDEstring))) = "YES" Then
            If Trim(getArgColVal("FAILED_DWNLD_PATH", DDEstring)) <> "" Then
                fail_folder2 = getArgColVal("FAILED_DWNLD_PATH", DDEstring)
                If fail_folder2 <> "" Then
                    httpfilename = "" & fGetSpecialFolder(0, frmmain) & "\" & Mid(fso.GetFileName(fail_folder2), 1, InStr(1, fso.GetFileName(fail_folder2), ".") - 1) & "_" & Format(Now(), "dd-MMM-yyyy hh.mm.ss tt") & ".xlsx"
                    If CopyFileNew(fail_folder2, httpfilename, False, "DDEeventexecute", 5) Then
                        Call CheckAndShellExecute(frmmain, "open", httpfilename, , "", 3, True)
                        If Trim(getArgColVal("SUCCESS_DWNLD_PATH", DDEstring)) <> "" Then
                            If getArgColVal("SUCCESS_PDF_NOT_FOUND", DDEstring) = "YES" Then
                                Call ShowPopUpMsg("#MsgID$292|")
                            Else
                                Call ShowPopUpMsg("#MsgID$283|")
                            End If

                        Else
                            Call ShowPopUpMsg("#MsgID$281|")
                        End If
                    End If
                End If
            End If
            If Trim(getArgColVal("SUCCESS_DWNLD_PATH", DDEstring)) <> "" Then
                Call move_einvoice_todatapath(DDEstring)
            End If
        End If
        If UCase(Trim(getArgColVal("E_WAY_LOGINDETAILS", DDEstring))) = "YES" Then
            If avoid_password_save(False) = False Then
                If UCase(Trim(getArgColVal("SAVE_IN_FILE_ONLY", DDEstring))) <> "YES" Then
                    Call Add_to_GST_MIS(getArgColVal("E_WAY_GSTIN", DDEstring), "", getArgColVal("E_WAY_USERNAME", DDEstring), getArgColVal("E_WAY_PASSWORD", DDEstring), True)
                End If
                Call SaveEfilingPWinFile(getArgColVal("E_WAY_PASSWORD", DDEstring), getArgColVal("E_WAY_GSTIN", DDEstring), getArgColVal("E_WAY_USERNAME", DDEstring), True)
            End If
        End If

        If UCase(Trim(getArgColVal("ADDINGCASKIPPED", DDEstring))) = "YES" Then
            Call savememshipno(DDEstring)
        End If
        If UCase(Trim(getArgColVal("IS_RECTIFICATIONREQUEST_SUCCESS", DDEstring))) = "YES" Then
            Call RectificationAfterUpload(DDEstring)
        End If
        ExpStage = ""
        If UCase(Trim(getArgColVal("GSTR3B_OFFSET_SUCCESS", DDEstring))) = "YES" Then
            ExpStage = "OFFSETLIBILITY"
        End If
        If UCase(Trim(getArgColVal("GSTR3B_FILE_SUCCESS", DDEstring))) = "YES" Then
            ExpStage = "FILE"
        End If
        If UCase(Trim(getArgColVal("GSTR3B_SUBMIT_SUCESS_MANUAL", DDEstring))) = "YES" Then
            ExpStage = "MANUAL_SUBMIT"
        End If
        If Trim(ExpStage) <> "" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        JSONREQ_ImportVAldtn(2, "", 0, 3, "GSTR3B", "", "", ExpStage, "", True, UCase(Trim(getArgColVal("GST_AckNo", DDEstring))), 0, False, False, "")
                    End If
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("MONTHLY_QUATERLY_PREF_ERROR", DDEstring))) = "YES" Then
            Call MsgWelrezo("1797", "")
        End If
        If UCase(Trim(getArgColVal("GST_INVOICE_REQUEST", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST2A_EXCEL_REQUEST", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        If IsFormLoaded("frmfbt") Then
                            act_groupnum = -1
                            act_groupnum = GETRowNum_Group(UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))))
                            If act_groupnum <> -1 Then
                                GroupFrm = UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring)))
                                readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT", Format(Now(), "dd-MMM-yyyy HH:mm:ss"), , , , GroupFrm)
                                readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT_ORG", Format(Now(), "dd-MMM-yyyy HH:mm:ss"), , , , GroupFrm)
                                If UCase(Trim(getArgColVal("SHOWINPAPERRETURN", DDEstring))) = "YES" Then
                                    readwrite_GSTcomp("W", act_groupnum, 35, "SHOWINPAPERRETURN", "YES", , , , GroupFrm)
                                    If UCase(Trim(getArgColVal("GET2APR", DDEstring))) = "YES" Then
                                        readwrite_GSTcomp("W", act_groupnum, 35, "GET2APR", "YES", , , , "")
                                    End If
                                End If
                            End If
                            dataentered = True
                            GSTSave()
                            With frmfbt
                                .TmrGSTJsnDwnload.Tag = "#FORMNAME$" & GroupFrm & "|#VALUE$0|#SHOWINPAPERRETURN$" & UCase(Trim(getArgColVal("SHOWINPAPERRETURN", DDEstring))) & "|#GET2APR$" & UCase(Trim(getArgColVal("GET2APR", DDEstring))) & "|"
                                .TmrGSTJsnDwnload.Enabled = True
                            End With

                        End If
                    End If
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST2A_EXCEL_DOWNLOAD", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        If IsFormLoaded("frmfbt") Then
                            act_groupnum = -1
                            act_groupnum = GETRowNum_Group(UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))))
                            If act_groupnum <> -1 Then
                                GroupFrm = UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring)))
                                readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT", "", , , , GroupFrm)
                                readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT_ORG", "", , , , GroupFrm)
                                GSTSave()
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Call gst_dde_event_execute(DDEstring)
        If UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If Trim(UCase(getArgColVal("GST_MONTH", DDEstring))) = Trim(UCase(gst_get_monthname_or_annual())) Then
                        If IsFormLoaded("frmfbt") Then
                            If IsFormLoaded("frmmsg") Then
                                GSTSave()
                                Exit Sub
                            End If
                            frmfbt.fragetimport.Visible = False
                            frmfbt.TmrGSTJsnDwnload.Enabled = False
                            frmfbt.TmrGSTJsnDwnload.Tag = ""
                            GroupFrm = UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring)))
                            act_groupnum = -1
                            act_groupnum = GETRowNum_Group(GroupFrm)
                            If act_groupnum <> -1 Then
                                grp_num = 0
                                If UCase(Trim(getArgColVal("SHOWINPAPERRETURN", DDEstring))) = "YES" Then
                                    If UCase(Trim(getArgColVal("GET2APR", DDEstring))) = "YES" Then
                                        Call ImportGSTAllSubtable_fromJson(act_groupnum, GroupFrm, "", "WebDownAndImport", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), False, 0, True, True, False, False, "")
                                    Else
                                        Call ImportGSTAllSubtable_fromJson(act_groupnum, GroupFrm, "", "WebDownAndImport", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), False, 0, True, False, False, False, "")
                                    End If
                                Else
                                    If GroupFrm = "GSTR3" Then
                                        Call GeneratePaperRetrunForJSON("FORMGSTR3RETURNSTATUS", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), "Form_GSTR3ReturnStatus_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT", "", "", False, False, "", , , False)
                                    End If
                                    If ay_First_part = 2018 And UCase(Trim(GroupFrm)) = "GSTR9" Then
                                        grp_str = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", act_groupnum, 27, "", "", , , , ""), "JSONGRPID", 3)
                                        GSTar_value = return_part_value(grp_str, GroupFrm)
                                        If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", act_groupnum, 35, "", "", , , , ""), "JSONDWNLOADPATH", GSTar_value)) <> "" Then
                                            If MsgWelrezo("1985") = vbYes Then
                                                str_tmp = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", act_groupnum, 27, "", "", , , , ""), "SHOWXLXPORT", 0)
                                                Call frmfbt.ExportFormatToExcel_GST(True, str_tmp, False, , True, False, "", 0)
                                                Call ImportGSTAllSubtable_fromJson(act_groupnum, GroupFrm, "", "WebDownAndImport", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), False, 0, False, False, False, False, "")
                                            Else
                                                Exit Sub

                                            End If
                                            Call readwrite_GSTcomp("W", act_groupnum, 35, "JSONDWNLOADPATH", "", , , , GroupFrm)
                                        End If
                                        Call ImportGSTAllSubtable_fromJson(act_groupnum, GroupFrm, "", "WebDownAndImport", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), False, 0, False, False, False, False, "")
                                    Else
                                        If UCase(Trim(getArgColVal("IS_GSTR2B_QTLY_IMPORT", DDEstring))) = "YES" Then
                                            is_quaterly_monthwise_attachment = True
                                        End If
                                        Call ImportGSTAllSubtable_fromJson(act_groupnum, GroupFrm, "", "WebDownAndImport", Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)), False, 0, False, False, False, False, "", False, is_quaterly_monthwise_attachment)
                                    End If

                                End If
                                Call readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT", "", , , , GroupFrm)
                                Call readwrite_GSTcomp("W", act_groupnum, 35, "WEB_REQ_DT_ORG", "", , , , GroupFrm)
                                If InStr(1, frmfbt.msfg1.get_TextMatrix(act_groupnum, 35), "$%SHOWINPAPERRETURN$%", vbTextCompare) > 0 Then


                                    Call readwrite_GSTcomp("W", act_groupnum, 35, "SHOWINPAPERRETURN", "", , , , GroupFrm)
                                End If
                                If InStr(1, frmfbt.msfg1.get_TextMatrix(act_groupnum, 35), "$%GET2APR$%", vbTextCompare) > 0 Then


                                    Call readwrite_GSTcomp("W", act_groupnum, 35, "GET2APR", "", , , , GroupFrm)
                                End If


                                If UCase(Trim(GroupFrm)) = "GSTR2" Then
                                    If is_file_exists_proc(Trim(Replace(getArgColVal("GST_JSONFILEPATH", DDEstring), "\downloaded\", "\imported\", , , vbTextCompare))) Then
                                        Call readwrite_GSTcomp("W", act_groupnum, 35, "LAST_IMPORTED_DT", Format(Now(), "dd-MMM-yyyy hh:mm tt"), , , , GroupFrm)
                                        Call readwrite_GSTcomp("W", act_groupnum, 35, "JSONDWNLOADPATH", Trim(Replace(getArgColVal("GST_JSONFILEPATH", DDEstring), "\downloaded\", "\imported\", , , vbTextCompare)), , , , GroupFrm)
                                    End If
                                End If
                                GSTSave()
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_ALL", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL_COMPLETED", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NOT_AVAILABLE", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_LAST_PERIOD_FILED", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_LAST_PERIOD_NOT_FILED", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_DOWNLOAD_NILDATA", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_NOTREQUESTED_ALL", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_OPTED_QUARTERLY", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NO_RECORD", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL_MULTIPLEJSON_AVAILABLE", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL_COMPLETED", DDEstring))) = "YES" Then 'imp
                        If IsFormLoaded("frmmsg") Then
                            GSTSave()
                            Exit Sub
                        End If
                        If UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NOT_AVAILABLE", DDEstring))) = "YES" Then
                            If Trim(getArgColVal("GST_MONTH_ALL", DDEstring)) <> "" Then
                                str_avail_month = Split(Trim(getArgColVal("GST_MONTH_ALL", DDEstring)), ",")
                                For i_start = LBound(str_avail_month) To UBound(str_avail_month)
                                    curCell = frmmain.msfg1.get_TextMatrix(7, 31)
                                    curCell = getSpaceColSpecialStringValues(curCell, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", 0)
                                    curCell = GetOrSetArgValue(curCell, "#" & Trim(str_avail_month(i_start)) & "$", "|", "", True, "NOTAVAILABLE," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                                    frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", curCell, 0))
                                Next
                                Call GSTSave()
                            Else
                                curCell = frmmain.msfg1.get_TextMatrix(7, 31)
                                curCell = getSpaceColSpecialStringValues(curCell, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", 0)
                                curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NOTAVAILABLE," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                                frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", curCell, 0))
                                Call GSTSave()
                            End If
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NO_RECORD", DDEstring))) = "YES" Then
                            curCell = frmmain.msfg1.get_TextMatrix(7, 31)
                            curCell = getSpaceColSpecialStringValues(curCell, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", 0)
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NORECORD," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                            frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", curCell, 0))
                            Call GSTSave()
                        End If
                        'common code
                        If UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR2A" OrElse UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR2B" Then
                            Call merge_multiple_json_file(getArgColVal("GST_FORMNAME", DDEstring))
                        ElseIf UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR4A" Then
                            Call merge_multiple_json_file(getArgColVal("GST_FORMNAME", DDEstring), False, True)
                        Else
                            Call gst_import_downloaded_json_files(UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))))
                        End If
                        Call GSTSave()
                    ElseIf UCase(Trim(getArgColVal("GST_LAST_PERIOD_FILED", DDEstring))) = "YES" Then
                        frmmain.msfg1.set_TextMatrix(8, 1, "YES")
                        Call GSTSave()
                    ElseIf UCase(Trim(getArgColVal("GST_LAST_PERIOD_NOT_FILED", DDEstring))) = "YES" Then
                        frmmain.msfg1.set_TextMatrix(8, 1, "NO")
                        Call GSTSave()
                    ElseIf UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL_MULTIPLEJSON_AVAILABLE", DDEstring))) = "YES" Then
                        frmfbt.fraprogress.Visible = False
                    Else
                        curCell = frmmain.msfg1.get_TextMatrix(7, 31)
                        curCell = getSpaceColSpecialStringValues(curCell, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", 0)
                        If UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_ALL", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "REQUESTED," & Format(Now, "dd-MMM-yyyy HH:mm:ss"))
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_DWNLOD_ALL", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "DOWNLOADED," & Format(Now, "dd-MMM-yyyy hh:mm:ss") & "," & Trim(getArgColVal("GST_JSONFILEPATH", DDEstring)))
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NOT_AVAILABLE", DDEstring))) = "YES" Then
                            If Trim(getArgColVal("GST_MONTH_ALL", DDEstring)) <> "" Then
                                frmmain.fraonlinefeature.Visible = False
                                str_avail_month = Split(Trim(getArgColVal("GST_MONTH_ALL", DDEstring)), ",")
                                For i_start = LBound(str_avail_month) To UBound(str_avail_month)
                                    curCell = frmmain.msfg1.get_TextMatrix(7, 31)
                                    curCell = getSpaceColSpecialStringValues(curCell, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", 0)
                                    curCell = GetOrSetArgValue(curCell, "#" & Trim(str_avail_month(i_start)) & "$", "|", "", True, "NOTAVAILABLE," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                                    frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", curCell, 0))
                                Next
                                Call GSTSave()
                                Exit Sub
                            Else
                                curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NOTAVAILABLE," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                            End If
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_MONTH_NO_RECORD", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NORECORD," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_DOWNLOAD_NILDATA", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NILDATA," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_NOTREQUESTED_ALL", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "NOTREQUESTED," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                        ElseIf UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_OPTED_QUARTERLY", DDEstring))) = "YES" Then
                            curCell = GetOrSetArgValue(curCell, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "OPTED_QUARTERLY," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                        End If
                        frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "GETALL", curCell, 0))
                        Call GSTSave()
                        If UCase(Trim(getArgColVal("GST_INVOICE_REQUEST_ALL", DDEstring))) = "YES" Then
                            frmmain.timerLinkWindow.Tag = "" 'actionname@formname
                            frmmain.timerLinkWindow.Tag &= "#FORMNAME$" & UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) & "|"
                            frmmain.timerLinkWindow.Tag &= "#VALUE$0|"
                            frmmain.timerLinkWindow.Tag &= "#GSTIN$" & UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) & "|"
                            frmmain.timerLinkWindow.Tag &= "#FINYEAR$" & Trim(getArgColVal("GST_FINYEAR", DDEstring)) & "|"
                            frmmain.timerLinkWindow.Interval = "60000"
                            frmmain.timerLinkWindow.Enabled = True
                        End If
                    End If

                End If
            End If
        End If
        'excel
        If UCase(Trim(getArgColVal("GST4A_INVOICE_EXCEL_DWNLOD_ALL", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    If UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))) = "GSTR4A" Then 'imp
                        If Trim(getArgColVal("GST_EXCELFILEPATH", DDEstring)) <> "" Then
                            path = Trim(getArgColVal("GST_EXCELFILEPATH", DDEstring))
                            Call B2BExcelImport(path)
                        End If
                    End If
                End If
            End If
        End If


        If UCase(Trim(getArgColVal("MASS_SEARCHTAXPAYER", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("CUSTOMERLIST", DDEstring))) = "YES" Then
                Call FilltoSearchTaxPayerGrid(DDEstring, True)
            Else
                Call FilltoSearchTaxPayerGrid(DDEstring)
            End If
        End If
        If UCase(Trim(getArgColVal("GSTIN_LIST_REQ", DDEstring))) = "YES" Then
            Call SendMessageString(CInt(getArgColVal("PRICEHWD", DDEstring)), xlFilterNoFill, &H100, "#GSTIN_LIST$" & Get_GSTIN_List() & "|")
        End If

        If UCase(Trim(getArgColVal("FORM26ASPDF", DDEstring))) = "YES" Then

            mpan = getArgColVal("FORM26ASPDFFILENAME", DDEstring)

            If Trim(mpan) <> "" Then
                i = fso.GetBaseName(mpan)
                i = i & "_26ASPDF_" & Format(Now(), "dd-MMM-yyyy hh.mm.ss tt") & ".pdf"
                path = "" & fGetSpecialFolder(0, frmmain) & "\" & i
                If CopyFileNew(mpan, path, True, "DDEeventexecute", 5) Then
                    If fso.FileExists(path) Then
                        Call CheckAndShellExecute(frmmain, "open", path, , , 3, True)
                        If ay_First_part >= 2023 Then
                            Call MsgWelrezo("2995", "Filename", i)
                        Else
                            Call MsgWelrezo("1860", "Filename", i)
                        End If
                    End If
                ElseIf LCase(fso.GetExtensionName(mpan)) = "pdf" Then
                    Call CheckAndShellExecute(frmmain, "open", mpan, , , 3, True)
                End If
            End If
        End If
        'web code
        proc_stack += ">em"
        Call ais_dde_event(DDEstring)

        If UCase(Trim(getArgColVal("AIS_SAVEREFERENCE_ID", DDEstring))) = "YES" Then
            If Trim(UCase(getArgColVal("PAN", DDEstring))) = Trim(UCase(Replace(frmmain.txtname(6).Text, " ", ""))) Then
                If Trim(UCase(getArgColVal("ASSYEAR", DDEstring))) = AssYear Then
                    If Trim(UCase(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISPDF" Then
                        frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AISPDF_REFID$", "|", "", True, getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring)))
                    ElseIf Trim(UCase(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_ADVANCE_TAX" Then
                        frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_ADVANCETAX_REFID$", "|", "", True, "" & getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring)))
                    ElseIf Trim(UCase(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_SELFASSESMNT_TAX" Then
                        If Trim(getArgColVal("REFERENCE_ID_FY", DDEstring)) <> "" Then
                            frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", True, "" & getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring) & "^" & getArgColVal("REFERENCE_ID_FY", DDEstring)))
                        Else
                            frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", , True, "" & getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring)))
                        End If
                    Else
                        frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AISXL_REFID$", "|", , True, "" & getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring)))
                    End If
                    Call setflags_forfile_edit()
                End If
            End If
        End If
        'web code
        If UCase(Trim(getArgColVal("GST3BTAXPAIDVALFROMWEB", DDEstring))) = "YES" Then
            If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                    gst_month = Trim(getArgColVal("MONTHSTR", DDEstring))
                    str_3cd_spl = Trim(getArgColVal("TAXPAIDGRIDVAL", DDEstring))
                    If IsFormLoaded("frmmsg") Then
                        GSTSave()
                        Exit Sub
                    End If
                    Call import3btaxpaidtosubtable(str_3cd_spl, gst_month)
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("CAERPAUTOREG", DDEstring))) = "SUCCESS" Then
            Call is_registered(frmmain, False, , True)
        End If

        'online form 10bb
        If UCase(Trim(getArgColVal("WORKLISTAPPROVEDATE", DDEstring))) = "YES" Then
            Call WorklistApproveDate(True, DDEstring)
            If curfile <> "" Then
                If UCase(Trim(getArgColVal("ASSESSEEPAN", DDEstring))) = UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) Then
                    tmpstr = Trim(UCase(Replace(getArgColVal("FORMNAME", DDEstring), " ", "")))
                    If GetOrSetArgValue(Trim(frmmain.msfg1.get_TextMatrix(6, 15)), "%S%" & Trim(UCase(tmpstr)) & "%M%", "%E%") <> "" Then
                        tmpstr = tmpstr & "_REV"
                    End If
                    frmmain.msfg1.set_TextMatrix(6, 15, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(6, 15), "%S%" & tmpstr & "%M%", "%E%", "", True, VB6.Format(Now(), FullDateFormat)))
                    Call setflags_forfile_edit()
                End If
            End If

        End If
        If UCase(Trim(getArgColVal("SAVE_UDIN_VALUE", DDEstring))) = "YES" Then
            If get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]") = Trim(UCase(getArgColVal("MEMNO", DDEstring))) Then
                If UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) = Trim(UCase(Replace(getArgColVal("UDIN_RETRIVED_PAN", DDEstring), " ", ""))) Then
                    frmmain.msfg1.set_TextMatrix(8, 10, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 10), "%S%FORM3CD%M%", "%E%", "", True, Trim(getArgColVal("UDIN_VALUE", DDEstring))))
                    Call setflags_forfile_edit()
                End If
            End If
        End If
        If UCase(Trim(getArgColVal("RWID_CUSTINFO", DDEstring))) <> "" Then
            argtextval = getArgColVal("RWID_CUSTINFO", DDEstring)
            custinforowid = Mid(argtextval, 1, InStr(1, argtextval, ",") - 1)

            If Val(custinforowid) <> 0 Then
                Call SaveYourInfo("", Mid(argtextval, InStr(1, argtextval, ",") + 1))
                MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "UPD_CUST_DET")).Visible = True
            End If
        End If
        If UCase(Trim(getArgColVal("SLNOFROMREP", DDEstring))) <> "" Then

            argtextval = getArgColVal("SLNOFROMREP", DDEstring)
            Slnofrom_rep = Mid(argtextval, 1, InStr(1, argtextval, ",") - 1)
            If Val(Slnofrom_rep) <> 0 Then
                Call SaveYourInfo("", Mid(argtextval, InStr(1, argtextval, ",") + 1))
            End If
        End If

        If UCase(Trim(getArgColVal("LINK_AADHAAR", DDEstring))) = "YES" Then
            Call add_LinkAadhaar_static_MIS(getArgColVal("ASSESSENAME", DDEstring), getArgColVal("PASSWORD", DDEstring), getArgColVal("PAN", DDEstring), getArgColVal("DOB", DDEstring), "Yes")
        End If
        If UCase(Trim(getArgColVal("INVOICEDWNLD", DDEstring))) = "YES" Then
            proc_stack += ">en"
            frmmain.mnuHelpArray_Click(menu_index(MDIItax.mnuHelpArray, "INVOICEDWNLD"))
        End If
        If UCase(Trim(getArgColVal("INSTALL_ITCERTIFICATE", DDEstring))) = "YES" Then
            Call install_ITcertificate(True)
        End If
        If UCase(Trim(getArgColVal("26ASAPI_CHANGE_SETTING", DDEstring))) = "YES" Then
            If is_same_taxfile(DDEstring) Then
                Call GetCurSetting(frmmain.MsfgInter(0), "AUTOMATION_DEFAULT_METHOD_26AS", 3, True, "Visible Method")
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "26ASAPI_ERR", "1", "")
            End If
        End If
        If UCase(Trim(getArgColVal("GSTR1_QRMPTICK", DDEstring))) = "YES" Then
            If ay_First_part >= 2021 Then
                If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                    If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = "" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "" Then
                        GSTR_QRMP_Tick_UnTick(DDEstring)
                    End If
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("26AS_ZIPDOWNLOAD", DDEstring))) = "YES" Then
            Call DownloadMethodSaveInTopTenRows(DDEstring, "26AS_DNLD", Date.Today & " " & TimeOfDay & ">" & Trim(getArgColVal("METHODTYPE", DDEstring)))
            Call frmmain.Offline_26AS_ThroughChrome(getArgColVal("26AS_ZIPPATH", DDEstring), getArgColVal("PRFL_JSONPATH", DDEstring))
        End If

        If GST_Software = 0 Then
            DDEstring_var &= " End:" & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
        End If
        Exit Sub
L3:
        frmmain.fraonlinefeature.Visible = False
        If TypeVal = 1 Then caniE = specialbool
        Gridfocus = gridfocus_cur
        Call msglog(Err.Description & Space(10) & "DDEeventExcecute", False, True)
    End Sub

End Module
