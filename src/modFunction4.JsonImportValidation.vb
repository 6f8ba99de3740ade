' Routes a GST e-return JSON result for one form to its next step. The step depends on the save
' type, on whether the request came through the web channel or the GSP channel, and on the status
' stored for the form. JSONREQ_ImportVAldtn reads the form's grid rows and gathers the part value,
' the group row number, the acknowledgement value and the GSTIN. It then builds the imported and
' downloaded folder paths. After that it either hands off to a status-specific routine and exits,
' or falls through to a due-date check and a group or sub-window JSON download. GSTEreturnLog
' appends one stage line to a shared log file, and Block_ReconcilePending and
' Get_SubTblDescription scan a grid to find a group header row or a sub-table caption.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

Partial Module modFunction4

    'THIS JSON FILE IMPORT SUB IS USED ONLY FOR CONFIRGN CASE FOR CASE TO CASE VALIDATION OF DATA.
    Public Sub JSONREQ_ImportVAldtn(Optional ByVal row As Integer = 0, Optional _
                                               ByVal jsonfilepath As String = "", Optional _
                                                ByRef SubwindowClk As Byte = 0, _
                             Optional ByRef isSaveType As Byte = 0, _
                             Optional ByRef FormName As String = "", _
                             Optional ByRef Web_referenceid As String = "", _
                             Optional ByRef web_status As String = "", _
                             Optional ByRef Curtask As String = "", _
                             Optional ByRef GST_DatFile As String = "", _
                             Optional ByRef FromChromeweb As Boolean = False, _
                             Optional ByVal ackNo As String = "", _
                             Optional ByRef tryCount As Byte = 0, _
                             Optional ByVal ShowInPaperReturn As Boolean = False, _
                             Optional ByVal Get2APR As Boolean = False, _
                             Optional ByRef gst_show_msg As String = "", _
                             Optional ByVal filing_date_str As String = "", _
                             Optional ByVal downloadwithoutrequestcase As Boolean = False, _
                             Optional ByVal MenuTag As String = "", _
                             Optional ByVal msg_asked As Boolean = False, _
                             Optional ByVal Is_qrtr As Boolean = False, _
                             Optional ByVal Gst_site_changes As String = "")

        ' Any runtime error jumps to errHandler, which only logs the description with the routine
        ' name, so the caller gets no exception and no sign that the work stopped partway.
        On Error GoTo errHandler

        ' Entry log with empty GSTIN and request id, because neither has been worked out yet.
        GSTEreturnLog("", "", "called", "JSONREQ_ImportVAldtn")

        Dim ereturndownloadFlbrwr As String = ""
        Dim e_returnFolder As Scripting.FileSystemObject
        Dim RowNum As Integer
        Dim ackno_gstr As String, gstinNo As String
        Dim jsonfullpath As String = "", GSTR_filepath As String
        Dim subwindowGroupid As String
        Dim reference_id As String = "", status As String = ""
        Dim FromChrome As String
        Dim part_val As Byte
        Dim monthnum As Integer
        Dim status_cd As String, refID As String, monthnum_3B As String

        ' With no current file open, message 1329 is shown and nothing else runs.
        If curfile = "" Then
            MsgWelrezo("1329", "", "", "") : Exit Sub
        End If

        ' FromChrome is the channel label, "WEB" or "GSP"; the GSTR3B block below can force it to
        ' "GSP" even when FromChromeweb is True, while later branches still test FromChromeweb
        ' itself.
        If FromChromeweb = True Then
            FromChrome = "WEB"
        Else
            FromChrome = "GSP"
        End If

        ' Only save type 0 can prompt; a YES in DEL_SUBTABLE_DONE marks the question as already
        ' asked, which suppresses the month confirmation.
        If isSaveType = 0 Then 'Delete Sub Table not required WEB/GSP, However code is for legcy MSG
            If UCase(getArgColVal("DEL_SUBTABLE_DONE", qrmp_del_allsubtable)) = "YES" Then msg_asked = True
            If msg_asked = False And UCase(FormName) = "GSTR3B" Then
                ' Column 27 of the selected row holds a delimited special string; part 0 of its
                ' JSONGRPID must be GSTR3B and the assessment year 2020 or later for the prompt
                ' and the forced GSP channel.
                If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(row, 27), "JSONGRPID", 0) = "GSTR3B" And ay_First_part >= 2020 Then
                    If ShowInPaperReturn = False Then
                        If is_currmonth_selectd_forQRMP("", True, False) Then 'Not asking for other two month as they are available in PR forms
                            ' The current GST month name is turned into a number and the prompt
                            ' lists the quarter ending there, e.g. monthnum 6 passes months 4, 5
                            ' and 6 joined as "m4, m5 && m6".
                            monthnum = CShort(RetrunMonthNumber(UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))))
                            ' Answering No abandons the whole import before anything is read or
                            ' written.
                            If MsgWelrezo("2175", "monthval", getmonthfromnumber(monthnum - 2, True) & ", " & getmonthfromnumber(monthnum - 1, True) & " && " & getmonthfromnumber(monthnum, True), "") = vbNo Then
                                Exit Sub
                            End If
                            msg_asked = True
                        End If
                    End If
                    FromChrome = "GSP"
                End If
            End If
        End If

        If FormName <> "" Then
            ' Part value comes from part 3 of JSONGRPID together with the form name; with no form
            ' name it stays 0.
            subwindowGroupid = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(row, 27), "JSONGRPID", 3)
            part_val = return_part_value(subwindowGroupid, FormName)
        End If

        ' Sub-window clicks read rowselsub rather than row, and a parent group containing
        ' GSTR3BCASH recomputes the part value against GSTR3BCASH from the stored column 27 value.
        If SubwindowClk = 1 Then
            If InStr(1, getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 3), "GSTR3BCASH") > 0 Then
                part_val = return_part_value(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27, "", "", "", 0, Nothing, ""), "PARENTGRPID", 3), "GSTR3BCASH")
            End If
        End If

        ' GSTR2B has no group row of its own and uses the GSTR2 row.
        If FormName = "GSTR2B" Then
            RowNum = GETRowNum_Group("GSTR2", Nothing, "", Nothing)
        Else
            RowNum = GETRowNum_Group(FormName, Nothing, "", Nothing)
        End If

        ' Formula result with spaces stripped and upper-cased; every GSTEreturnLog call below
        ' passes it as the GSTIN field.
        ackno_gstr = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")))

        ' Raw current-month formula result, used unchanged as a folder name in the downloaded
        ' path.
        monthnum_3B = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        e_returnFolder = New Scripting.FileSystemObject
        GSTR_filepath = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\"
        If e_returnFolder.FolderExists(GSTR_filepath) = False Then
            CreateFolderRecursive(GSTR_filepath)
        End If

        ' When row 7 column 24 is captioned GSTIN, the number comes from text box 11 with spaces
        ' removed; otherwise text box 12 is used as typed.
        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
            gstinNo = Replace(frmmain.txtname(11).Text, " ", "")
        Else
            gstinNo = frmmain.txtname(12).Text
        End If

        ' With GSTuploadFinalise 2 and a stored JSONSTATUS of P, the save type becomes 3 and is
        ' handled by the type 3 branch; isSaveType is ByRef, so the caller also sees 3.
        If GSTuploadFinalise = 2 Then
            If UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "P" Then  ' 'For GSTR9 & GSTR4-- status is partially saved
                isSaveType = 3
            End If
        End If

        ' reference_id and status start empty and nothing else in this routine assigns them, so
        ' every later test of them depends on this call.
        get_req_id_key(isSaveType, reference_id, status, part_val, FormName, row)

        ' check_status_IP returning True stops the GSP path here.
        If FromChrome = "GSP" Then
            If check_status_IP(isSaveType, FormName, part_val, reference_id, ackno_gstr) Then Exit Sub

            If isSaveType = 1 Or isSaveType = 3 Or isSaveType = 9 Then
                ' Download folder is ...\downloaded\<GSTIN>\<month>\<form>\ and the expected file
                ' is <status>_<reference_id>.json, e.g. status S and id R give S_R.json.
                ereturndownloadFlbrwr = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & gstinNo & "\" & monthnum_3B & "\" & FormName & "\"
                If gsp_is_status_err(isSaveType, FormName, status, reference_id, ackno_gstr, ereturndownloadFlbrwr, part_val, RowNum) Then Exit Sub
                jsonfullpath = ereturndownloadFlbrwr & status & "_" & reference_id & ".json"
            End If
        End If

        ' Save type 1 never falls through: the GSP desktop branch and the web branch each end with
        ' Exit Sub.
        If isSaveType = 1 Then 'save type type 1
            If FromChrome = "GSP" And FromChromeweb = False Then
                If RowNum >= 0 Then
                    If Trim(frmfbt.msfg1.TextMatrix(RowNum, 4)) = "" Then
                        ' Column 4 of the group row is labelled only when blank, so an existing
                        ' caption is kept.
                        frmfbt.msfg1.TextMatrix(RowNum, 4) = "e-Return Upload"
                    End If
                End If

                If status <> "" Then
                    jsonfullpath = ereturndownloadFlbrwr & status & "_" & reference_id & ".json"
                    If e_returnFolder.FileExists(jsonfullpath) Then
                        ' The tag is passed with its quotes and trailing colon, so only the exact
                        ' JSON key matches.
                        refID = ReadJsonFile_TagValue(jsonfullpath, """reference_id"":", False, False, False)
                        status_cd = ReadJsonFile_TagValue(jsonfullpath, """status_cd"":", False, False, False)

                        ' A reference_id in the file takes precedence over status_cd; if both are
                        ' empty nothing is recorded.
                        If Trim(refID) <> "" Then
                            gsp_save_refid_recived(Trim(refID), FormName, jsonfilepath, reference_id, ackno_gstr, jsonfullpath)
                        Else
                            If Trim(status_cd) <> "" Then
                                gsp_save_status_recived(status_cd, FormName, RowNum, jsonfullpath, part_val)
                                GSTEreturnLog(ackno_gstr, reference_id, "ereturn status recevied-Status_Save:" & status_cd, "JSONREQ_ImportVAldtn")
                            End If
                        End If
                    Else
                        If IsFormLoaded("frmblankforms", "") Then
                            ' The form's handle is created by selecting it before Close is called.
                            If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()

                            frmblankforms.Close()
                        End If

                    End If
                Else
                    ' No status yet means no request is outstanding, so a fresh save request is
                    ' sent.
                    gsp_save_req(jsonfilepath, FormName, ackno_gstr, reference_id)
                End If
                Exit Sub
            Else
                If FromChromeweb = True Then
                    If RowNum >= 0 Then
                        If Trim(frmfbt.msfg1.TextMatrix(RowNum, 4)) = "" Then
                            frmfbt.msfg1.TextMatrix(RowNum, 4) = "e-Return Upload"
                        End If
                    End If
                    If UCase(Trim(Curtask)) = "GST_UPLOAD" Then
                        ' Forwards only when web_status is non-empty and either a reference id
                        ' exists or Gst_site_changes is YES; e.g. id "", changes "YES", status "X"
                        ' gives Not(False Or False), so the handler runs.
                        If Not ((Trim(Web_referenceid) = "" And Trim(Gst_site_changes) <> "YES") Or (Trim(web_status) = "")) Then 'This if used for web2 ie offset only
                            web_save_status_recived(FormName, jsonfilepath, Web_referenceid, web_status, RowNum, gst_show_msg, "WEB")
                        End If
                    ElseIf UCase(Trim(Curtask)) = "GST_STATUS" Then
                        If Trim(web_status) <> "" Then
                            web_save_status(web_status, FormName, RowNum, jsonfilepath, part_val, gst_show_msg, "WEB")
                        End If
                    End If
                    Exit Sub
                End If
            End If
        ElseIf isSaveType = 3 Then 'save type type 3
            If FromChromeweb = True Then
                ' Dispatches on the web task name; an unmatched task does nothing, and
                ' OFFSETLIBILITY is compared without trimming.
                If UCase(Trim(Curtask)) = "SUBMIT" Then
                    web_submit_status_received(FormName, row, RowNum, "WEB")
                ElseIf UCase(Trim(Curtask)) = "FILE" Then
                    web_file_status_received(ackNo, FormName, RowNum, row, filing_date_str, "WEB")
                ElseIf UCase(Curtask) = "OFFSETLIBILITY" Then
                    web_offset_status_received(FormName, row, RowNum, "WEB")
                ElseIf UCase(Trim(Curtask)) = "SUBMIT_ERROR" Or UCase(Trim(Curtask)) = "RESET" Then
                    web_submiterr_reset(FormName, RowNum, Curtask) 'Used for Reset and error form webgst
                ElseIf UCase(Trim(Curtask)) = "PRE_SUBMIT_RESET" Then
                    gstr1_pre_submit_reset(RowNum, FormName)
                ElseIf UCase(Trim(Curtask)) = "MANUAL_SUBMIT" Then
                    web_manual_submit_status_received(FormName, row, RowNum, "WEB")
                End If
                Exit Sub 'Exit sub as work already dome by web request web case
            ElseIf FromChromeweb = False Then
                ' The AFTER_SAVE upload stage drives the GSP type 3 chain; an empty stage starts
                ' it, and each named stage below calls the handler for the next step.
                If Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)) = "" Then

                    ' When offset or submit is already done, the return data is fetched directly
                    ' instead of requesting again.
                    If is_offset_submit_alreadydn(FormName) Then 'gsp gstr1 file condition is within requestModule.vb
                        GSTEreturnLog(ackno_gstr, reference_id, "Offset or submit already done", "JSONREQ_ImportVAldtn")
                        Json_File(FormName, part_val, RowNum, ackno_gstr)
                        Exit Sub
                    End If

                    ' GSTR1 goes to proceed-to-file, while every other form asks for a summary
                    ' first.
                    If UCase(FormName) = "GSTR1" Then
                        Gsp_proceesto_file_req(FormName, ackno_gstr, reference_id)
                    Else
                        Gsp_summary_req(FormName, ackno_gstr, reference_id)
                    End If

                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "GST_PROCEDTOFILE_RESP" Then
                    ' jsonfullpath here is the <status>_<reference_id>.json path built above for
                    ' save type 3.
                    gsp_proceedtofile_refid_recived(FormName, reference_id, ackno_gstr, jsonfullpath, part_val)
                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "GST_PROCDFILE_RETSTATUS" Then
                    gsp_proceedtofile_returnstaus_recived(FormName, reference_id, ackno_gstr, jsonfullpath, part_val)
                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "GSTSUM_REQ" Then
                    Gsp_summary_req(FormName, ackno_gstr, reference_id)
                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "GSTSUM" Then
                    Gsp_summary_after_download(jsonfullpath, FormName, part_val, ackno_gstr, reference_id)
                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "OFFSET" Then
                    ' Same downloaded-folder path as above, rebuilt for the offset request.
                    ereturndownloadFlbrwr = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & gstinNo & "\" & monthnum_3B & "\" & FormName & "\"
                    Gsp_offset_req(FormName, jsonfilepath, ackno_gstr, reference_id, ereturndownloadFlbrwr, RowNum)
                ElseIf UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "GETRET" Then
                    ' An unrecognised stage matches no branch and the routine simply exits.
                    Json_File(FormName, part_val, RowNum, ackno_gstr)
                End If
                Exit Sub
            End If
        End If

        ' Save types 1 and 3 never reach here, and the due-date block runs only when no status is
        ' known.
        If status = "" Then
            ' Group name is the DATFILE File argument with a case-insensitive Form_ prefix
            ' removed, e.g. "Form_GSTR3B" becomes "GSTR3B".
            Dim duedate_check As String = UCase(Trim(Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(row, 27)), "DATFILE", part_val)), "Form_", "", Compare:=CompareMethod.Text)))
            If Blck_Ertn_BasdOnWeb_Duedate(duedate_check, True, True) = False Then
                Exit Sub
            End If
        End If

        ' Sub-window clicks download into the sub-window, while other calls download the whole
        ' group with the extra menu and quarter arguments.
        If SubwindowClk = 1 Then
            Gsp_subwindow_inside_json_download(row, RowNum, part_val, msg_asked, status, FormName, tryCount, jsonfilepath, isSaveType, Web_referenceid, web_status, Curtask, GST_DatFile, FromChromeweb, ackNo, ShowInPaperReturn, Get2APR, ackno_gstr, reference_id)
        Else
            Gsp_group_json_download(FormName, isSaveType, FromChromeweb, ackNo, Web_referenceid, web_status, Curtask, GST_DatFile, FromChrome, jsonfilepath, row, RowNum, part_val, msg_asked, status, tryCount, ShowInPaperReturn, Get2APR, ackno_gstr, reference_id, downloadwithoutrequestcase, MenuTag, Is_qrtr)
        End If

        e_returnFolder = Nothing

        Exit Sub
errHandler:
        ' Errors are logged only; nothing is rolled back.
        msglog(Err.Description & Space(10) & "JSONREQ_ImportVAldtn", False, True)
    End Sub 'JSONREQ_ImportVAldtn

    ''' <summary>
    ''' Appends one line per call to GSTEreturn.log in the misc folder, and RenameGSTEreturnLogFile
    ''' is called on the path before each append.
    ''' </summary>
    Public Sub GSTEreturnLog(ByVal GSTIN As String, ByVal RequestID As String, ByVal stage As String, ByVal ProcedureName As String, Optional ByVal GroupID As String = "-")
        On Error GoTo errHandler

        Dim Reqfilename As String
        Dim FilNum As Integer, errfilnum As Integer
        Dim lineHeader As String

        ' GroupID defaults to "-", so a line reads "GSTIN: x   RequestID: y   GroupID: -   stage:
        ' ...", then the procedure name, the fixed exe name and a 12-hour timestamp.
        lineHeader = "GSTIN: " & GSTIN & "   RequestID: " & RequestID & "   GroupID: " & GroupID & "   stage: " & stage & "   ProcedureName: " & ProcedureName & "   ExeName: WELREZO_GST   " & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")

        Reqfilename = Miscdb_Folder_Path & "\GSTEreturn.log"
        RenameGSTEreturnLogFile(Reqfilename)
        FilNum = FreeFile()
        FileOpen(FilNum, Reqfilename, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' errfilnum remembers the open handle so the handler can close it, and is reset to 0 after
        ' a normal close to avoid closing twice.
        errfilnum = FilNum
        PrintLine(FilNum, lineHeader)
        FileClose(FilNum)
        errfilnum = 0
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "GSTEreturnLog", False, True)
        ' Clears the active error so Resume Next takes effect while the handle is closed.
        On Error GoTo -1
        On Error Resume Next
        If errfilnum <> 0 Then FileClose(errfilnum)
    End Sub ' For GSTIN log

    ''' <summary>
    ''' Returns True and shows message 1676 when a GSTR2 group header has no JSONIMPDT mark in
    ''' column 35; every other group returns False.
    ''' </summary>
    Public Function Block_ReconcilePending(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal GSTRGroupID As String, ByVal Ereturnmode As Byte, Optional ByRef subwindowindexrow As Integer = -1) As Boolean
        On Error GoTo errHandler

        Dim rownum As Integer, CateGory As String
        Dim Groupid As String, DatFileStr As String
        Dim Is_GSTRHeader_EditReqd As Boolean
        Dim MsgWelrezoID As String, MsgWelrezoString As String, MsgWelrezoReply As String
        Dim tmp_str As String, EreturnmthdStr As String
        Dim headerrow As Integer

        ' With no sub-window row, the grid is scanned top-down for the first DATFILE row whose
        ' File argument, minus Form_, matches the group id.
        If subwindowindexrow = -1 Then
            For rownum = 0 To msfg.Rows - 1
                If InStr(1, msfg.TextMatrix(rownum, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                    DatFileStr = getSpaceColSpecialStringValues((Trim(msfg.TextMatrix(rownum, 27))), "DATFILE", 0)
                    Groupid = getArgColVal("File", DatFileStr)
                    If UCase(Trim(Replace(Groupid, "Form_", "", Compare:=CompareMethod.Text))) = UCase(GSTRGroupID) Then
                        CateGory = getArgColVal("Category", DatFileStr)
                        headerrow = rownum
                        rownum = searchforcategory(msfg, CateGory, rownum, 0, "")
                        Exit For
                    End If
                End If
            Next
        Else
            ' With a sub-window row, the scan runs upward from it to the nearest matching header.
            For rownum = subwindowindexrow To 0 Step -1
                If InStr(1, msfg.TextMatrix(rownum, 27), "$%DATFILE$%", Compare:=CompareMethod.Text) > 0 Then
                    DatFileStr = getSpaceColSpecialStringValues((Trim(msfg.TextMatrix(rownum, 27))), "DATFILE", 0)
                    Groupid = getArgColVal("File", DatFileStr)
                    If UCase(Trim(Replace(Groupid, "Form_", "", Compare:=CompareMethod.Text))) = UCase(GSTRGroupID) Then
                        headerrow = rownum
                        CateGory = getArgColVal("Category", DatFileStr)
                        Exit For
                    End If
                End If
            Next
        End If

        If UCase(GSTRGroupID) = "GSTR2" Then
            ' If no header matched, headerrow is still 0 and row 0 is the one tested.
            If InStr(1, msfg.TextMatrix(headerrow, 35), "JSONIMPDT", Compare:=CompareMethod.Text) = 0 Then
                Is_GSTRHeader_EditReqd = True 'For recnsle pending case whether to edit grp header or NOT
            End If
        End If

        'Case of Header Edit In Recnsle case
        If Ereturnmode = 1 Then
            ' Ereturnmode 1 names the mode "e-Return"; any other value gives "Paper Return".
            EreturnmthdStr = "e-Return"
        Else
            EreturnmthdStr = "Paper Return"
        End If
        If Is_GSTRHeader_EditReqd = True Then
            Block_ReconcilePending = True
            ' Ampersands in the header caption are doubled before it is handed to the message.
            tmp_str = Replace(Trim(msfg.TextMatrix(headerrow, 1)), "&", "&&")
            MsgWelrezoID = "1676"
            MsgWelrezoString = "returnType|GSTRHeader"
            ' Values are pipe-joined in the same order as the pipe-joined names returnType and
            ' GSTRHeader.
            MsgWelrezoReply = EreturnmthdStr & "|" & tmp_str ' Parameter value should be passed After group selection and before message id
            MsgWelrezo(MsgWelrezoID, MsgWelrezoString, MsgWelrezoReply, "")
        End If

        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "Block_ReconcilePending", False, True)
        ' On error the function returns whatever value was already set, which stays False unless
        ' the blocking branch ran.
        Return Block_ReconcilePending

    End Function

    ''' <summary>
    ''' Returns the trimmed column 1 text of the first row whose column 17 matches the name,
    ''' ignoring case and spaces, and "" when no row matches.
    ''' </summary>
    Public Function Get_SubTblDescription(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal subwindownamestr As String) As String
        On Error GoTo errHandler

        Dim i As Integer
        Get_SubTblDescription = ""

        For i = 0 To msfg.Rows - 1
            If UCase(Trim(msfg.TextMatrix(i, 17))) = UCase(Trim(subwindownamestr)) Then
                Return Trim(msfg.TextMatrix(i, 1))
            End If
        Next

        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "Get_SubTblDescription", False, True)
        Get_SubTblDescription = ""
    End Function
End Module
