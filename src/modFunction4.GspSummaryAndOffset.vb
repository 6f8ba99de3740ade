' Handles what happens after GST return requests sent through GSP: reading a downloaded
' return-summary JSON, sending and checking a set-off liability request, and importing or
' requesting JSON for a sub-window row. Progress is kept in the e-return status store under keys
' such as JSONUPLOAD, JSONREQUNQKEY and JSONREQID. These are written with
' SetAndGetGST_EreturnStatus and persisted by GSTSave, and outcomes are logged through
' GSTEreturnLog. A response file is judged by its status_cd tag, where "0" marks an error whose
' message and error_cd are shown or logged. On continue paths, the stage written to JSONUPLOAD
' (GETRET or OFFSET) and a direct call to frmblankforms.cmdGSTnext_Click move the flow on.
' Gsp_subwindow_inside_json_download can hand back to JSONREQ_ImportVAldtn with a raised try
' count.
Partial Module modFunction4
	''' <summary>
	''' Reads the summary response saved at Json_Downloadfile and, from its status and content,
	''' either stops with the stored request reset or builds the paper-return output and, on a Yes
	''' answer, advances to the next step. FormName picks the branch: GSTR3B gets a late-fee check
	''' and an offset choice, while other forms get a nil-return check. returnpart is passed only
	''' with the JSONREQID write.
	''' </summary>
	Private Sub Gsp_summary_after_download(Json_Downloadfile As String, FormName As String, returnpart As Integer, GSTIN As String, ReqID As String)
        On Error GoTo err
        Dim Errmsg, errcd, StatusCode, OffsetSts As String
        Dim FS As New Scripting.FileSystemObject
        Dim strReturnSts As String
        Dim iReturnSts As Integer
        OffsetSts = ""
        ' A missing response file goes to the final Else branch. There the stored request is
        ' reset, the window is closed and the missing path is logged, with no message to the user.
        If FS.FileExists(Json_Downloadfile) Then
            ' status_cd "0" marks a failed request; any other value is taken as a usable summary.
            StatusCode = Trim(ReadJsonFile_TagValue(Json_Downloadfile, """status_cd"":", False, False, False))
            If Trim(StatusCode) = "0" Then
                Errmsg = ReadJsonFile_TagValue(Json_Downloadfile, """message"":", False, False, False)
                errcd = ReadJsonFile_TagValue(Json_Downloadfile, """error_cd"":", False, False, False)
                GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Errmsg & " ErrCode:" & errcd, "Gsp_summary_after_download", "-")
                ' The no-document reply is not shown as an error: the window is closed and message
                ' 2171 is shown instead. Other errors show the text built by GetResponseText
                ' together with the code.
                If InStr(1, Errmsg, "No document found for the provided Inputs", vbTextCompare) > 0 Then
                    If IsFormLoaded("frmblankforms", "") Then
                        If frmblankforms.IsHandleCreated = False Then
                            frmblankforms.Select()
                        End If
                        frmblankforms.Close()
                    End If
                    MsgWelrezo("2171", "", "", "")
                Else
                    show_response_GSP("Error: " & GetResponseText(errcd, Errmsg) & ". Error Code: " & errcd, True)
                End If
                ' Empty values for the upload stage, request key and request ID are written and
                ' saved; every stop path of this routine uses this same reset.
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart, False)
                GSTSave()
                FS = Nothing
                Exit Sub
            Else
                ' The window is hidden rather than closed here, because on a Yes answer it is
                ' reused to show the upload status and its next button is clicked.
                frmblankforms.Visible = False
                If FormName = "GSTR3B" Then
                    ' When latefee_amt_notproper flags the downloaded GSTR3B data, the flow resets
                    ' and stops before any output is generated or the file is moved.
                    If latefee_amt_notproper(Json_Downloadfile) Then
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart, False)
                        GSTSave()
                        FS = Nothing
                        If IsFormLoaded("frmblankforms", "") Then
                            If frmblankforms.IsHandleCreated = False Then
                                frmblankforms.Select()
                            End If
                            frmblankforms.Close()
                        End If
                        GSTEreturnLog(GSTIN, ReqID, "latefee_amt_notproper", "Gsp_summary_after_download", "-")
                        Exit Sub
                    Else
                        ' The global constant FormName_OFFSET_APPLICABLE holds a formula evaluated
                        ' on frmfbt.msfg1. A trimmed, upper-cased result of "N" selects message
                        ' 2169 and later the GETRET stage. Any other result, including empty,
                        ' selects 2166 and the OFFSET stage.
                        OffsetSts = UCase(Trim((get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue(FormName & "_OFFSET_APPLICABLE", "")))))
                        If OffsetSts = "N" Then
                            strReturnSts = "2169" 'GSTR3B Summary Offset Getret
                        Else
                            strReturnSts = "2166" 'GSTR3B Summary 
                        End If
                        ' The output file name takes characters 3-4 and 8-9 of AssYear; an AssYear
                        ' of "ABCDEFGHI" would give Form_GSTR3B_GET3B_CDHI.DAT.
                        GeneratePaperRetrunForJSON("Form" & FormName & "summary", Json_Downloadfile, "Form_" & FormName & "_GET3B_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT", "", "", True, False, "", "", "FORM" & FormName & "summary", True)
                    End If
                Else
                    ' A nil return (isnil "Y") skips output generation and only shows message
                    ' 2513. Otherwise message 2165 is used and the summary output is built with
                    ' its own XML name.
                    If UCase(Trim(ReadJsonFile_TagValue(Json_Downloadfile, """isnil"":", False, False, False))) = "Y" Then
                        strReturnSts = "2513" 'no record submitted...
                    Else
                        strReturnSts = "2165" 'GSTR Summary Retrieve 
                        GeneratePaperRetrunForJSON("Form" & FormName & "summary", Json_Downloadfile, "Form_" & FormName & "summary_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT", "", "", True, False, "", "XML_" & FormName & "_summary", "FORM" & FormName, True)
                    End If
                End If
                
                ' The response file is moved on every success path, before the user is asked,
                ' whatever the answer turns out to be.
                MoveToImportedFldr(Json_Downloadfile, True, False)
                ' The answer to the message decides the rest: Yes continues to the next step, and
                ' any other answer resets the request and closes the window.
                iReturnSts = MsgWelrezo(strReturnSts, "", "", "")
                If iReturnSts = vbYes Then
                    frmblankforms.showGST_Upload_StatusWindow(0)
                    ' JSONUPLOAD is set to GETRET when the form is not GSTR3B or offset is not
                    ' applicable, and to OFFSET otherwise, before the next button is triggered.
                    If FormName = "GSTR3B" Then
                        If OffsetSts = "N" Then
                            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                        Else
                            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "OFFSET", -1, "AFTER_SAVE", Nothing, 0, False)
                        End If
                    Else
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                    End If
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart, False)
                    GSTSave()
                    setflags_forfile_edit(False)
                    frmblankforms.prgbar_GST.Visible = False
                    ' Clearing the next button's Tag and calling its click handler directly moves
                    ' the flow on without a user click; this is skipped if the window is no longer
                    ' loaded.
                    If IsFormLoaded("frmblankforms", "") Then
                        frmblankforms.cmdGSTnext.Tag = ""
                        frmblankforms.cmdGSTnext_Click(Nothing, New EventArgs())
                    End If
                Else
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart, False)
                    GSTSave()
                    If IsFormLoaded("frmblankforms", "") Then
                        If frmblankforms.IsHandleCreated = False Then
                            frmblankforms.Select()
                        End If
                        frmblankforms.Close()
                    End If
                    GSTEreturnLog(GSTIN, ReqID, "after summary word doc open-for msg given NO", "Gsp_summary_after_download", "-")
                End If
            End If
        Else
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart, False)
            GSTSave()
            If IsFormLoaded("frmblankforms", "") Then
                If frmblankforms.IsHandleCreated = False Then
                    frmblankforms.Select()
                End If
                frmblankforms.Close()
            End If
            GSTEreturnLog(GSTIN, ReqID, "file not found:" & Json_Downloadfile, "JSONREQ_ImportVAldtn", "-")
        End If
        FS = Nothing : Exit Sub
' Any runtime error jumps here and is logged with the routine name. Status already written before
' the failure stays as it was.
err:    msglog(Err.Description & Space(10) & "Gsp_summary_after_download", False, True)
	End Sub
    ''' <summary>
    ''' Sends the set-off liability request for FormName unless a fixed formula on frmmain.msfg1
    ''' evaluates to TRUE, in which case message 2167 is shown. After a sent request, it reads the
    ''' response named by the stored offset key and ID. On a successful payment reply, it moves the
    ''' upload stage to GETRET and reports the offset status for GroupRow.
    ''' </summary>
    Private Sub Gsp_offset_req(FormName As String, jsonfilepath As String, GSTIN As String, ReqID As String, Json_downloadfolder As String, GroupRow As Integer)
        On Error GoTo err
        Dim Json_downloadfile, ReqUnqkey, errcd, Errmsg, Filename, StatusCode As String
        Dim FS As New Scripting.FileSystemObject
        ' Only a result of TRUE, after trimming and upper-casing, blocks the request; any other
        ' result, including empty, lets it be sent.
        If UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([ADD([CHILDVALF([MWIND()],@7.56.53.00.00.00IN37,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.55.00.00.00IN37,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.57.00.00.00IN37,1.03.25.00.00.00)])]>0)?true:" &
                    "[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.27.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.29.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN3,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN3,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN3,1.03.25.00.00.00)])?true:" &
                    "[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.27.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN4,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN4,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN4,1.03.25.00.00.00)])?true:" &
                    "[IF([ADD([CHILDVALF([MWIND()],@7.56.25.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.29.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.32.00.00.00IN5,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN5,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN5,1.03.25.00.00.00)])?true:" &
                    "[IF([ADD([CHILDVALF([MWIND()],@7.56.31.00.00.00IN36,1.03.25.00.00.00)],[CHILDVALF([MWIND()],@7.56.33.00.00.00IN36,1.03.25.00.00.00)])]>[CHILDVALF([MWIND()],@7.56.21.00.00.00IN36,1.03.25.00.00.00)])?true:]]]]]"))) = "TRUE" Then
            If IsFormLoaded("frmblankforms", "") Then
                If frmblankforms.IsHandleCreated = False Then
                    frmblankforms.Select()
                End If
                frmblankforms.Close()
            End If
            ' Only the upload stage is reset on this path; the stored request key and ID are left
            ' untouched.
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
            GSTSave()
            MsgWelrezo("2167", "", "", "")
            GSTEreturnLog(GSTIN, ReqID, "GC_Shortfall_Excesspay:TRUE", "Gsp_offset_req", "-")
        Else
            GSTEreturnLog(GSTIN, ReqID, "Gsp_offset_req start", "GST_Getrequest", "-")
            ' A False result from GST_Getrequest ends with a failure message and log, leaving the
            ' stored status as it was.
            If GST_Getrequest(jsonfilepath, 0, 9, FormName, "", "", "", "", -1, "", 0, 0) Then
                ' When the next button's Tag is "OFFSET", nothing further is done: the response is
                ' neither read nor its stored key cleared.
                If frmblankforms.cmdGSTnext.Tag <> "OFFSET" Then
                    show_response_GSP("Set-off Liability request is processed.", False)
                    GSTEreturnLog(GSTIN, ReqID, "Offset Liability request done.", "JSONREQ_ImportVAldtn", "-")
                    frmblankforms.prgbar_GST.Visible = False
                    ReqUnqkey = SetAndGetGST_EreturnStatus("R", FormName, "OFFSETJSONREQUNQKEY", "", -1, "", Nothing, 0, False)
                    ' ReqID is overwritten with the stored offset request ID, so every later log
                    ' line in this routine carries that ID rather than the one passed in.
                    ReqID = SetAndGetGST_EreturnStatus("R", FormName, "OFFSETJSONREQID", "", -1, "", Nothing, 0, False)
                    Filename = ReqUnqkey & "_" & ReqID & ".json"
                    ' Folder and file name are joined with no separator, so Json_downloadfolder
                    ' must already end with one; key "K" and ID "7" give the folder followed by
                    ' "K_7.json".
                    Json_downloadfile = Json_downloadfolder & Filename
                    frmblankforms.cmdGSTnext.Tag = ""
                    If FS.FileExists(Json_downloadfile) Then
                        ' The stored offset key and ID are emptied as soon as the response file is
                        ' found, before its content is checked.
                        SetAndGetGST_EreturnStatus("W", FormName, "OFFSETJSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
                        SetAndGetGST_EreturnStatus("W", FormName, "OFFSETJSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False)
                        Errmsg = ReadJsonFile_TagValue(Json_downloadfile, """message"":", False, False, False)
                        StatusCode = Trim(ReadJsonFile_TagValue(Json_downloadfile, """status_cd"":", False, False, False))
                        ' On an error status, the partial or excess payment reply closes the
                        ' window with message 2168, while other errors show their text and code.
                        ' Both cases then reset the upload stage.
                        If Trim(StatusCode) = "0" Then
                            If InStr(1, Errmsg, "PARTIAL/EXCESS payment is not allowed", vbTextCompare) > 0 Then
                                If IsFormLoaded("frmblankforms", "") Then
                                    If frmblankforms.IsHandleCreated = False Then
                                        frmblankforms.Select()
                                    End If
                                    frmblankforms.Close()
                                End If
                                MsgWelrezo("2168", "", "", "")
                                GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Errmsg, "Gsp_offset_req", "-")
                            Else
                                errcd = ReadJsonFile_TagValue(Json_downloadfile, """error_cd"":", False, False, False)
                                show_response_GSP("Error: " & GetResponseText(errcd, Errmsg) & ". Error Code: " & errcd, True)
                                GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Errmsg & " ErrCode:" & errcd, "Gsp_offset_req", "-")
                            End If
                            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE", Nothing, 0, False)
                            GSTSave()
                        Else
                            ' A non-error status counts as paid only when the message contains the
                            ' payment-success text. Any other message is only logged, and the
                            ' upload stage is left as it was.
                            If InStr(1, Errmsg, "Payment of tax successfully done", vbTextCompare) > 0 Then
                                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                                web_offset_status_received(FormName, 0, GroupRow, "GSP")
                                show_response_GSP("Set-off Liability is completed successfully.", False)
                                GSTEreturnLog(GSTIN, ReqID, "Set-off Liability is completed successfully.", "Gsp_offset_req", "-")
                            Else
                                GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Errmsg & " StatusCode:" & StatusCode, "Gsp_offset_req", "-")
                            End If
                        End If
                    Else
                        show_response_GSP("Set-off Liability process is failed! Please try after sometime.", False)
                        GSTEreturnLog(GSTIN, ReqID, "Set-off Liability process is failed! Please try after sometime.", "Gsp_offset_req", "-")
                    End If
                End If
            Else
                show_response_GSP("Set-off Liability process is failed! Please try after sometime.", False)
                GSTEreturnLog(GSTIN, ReqID, "Set-off Liability process is failed! GST_Getrequest false.", "Gsp_offset_req", "-")
            End If
        End If
        FS = Nothing : Exit Sub
err:    msglog(Err.Description & Space(10) & "Gsp_offset_req", False, True)
    End Sub
    ''' <summary>
    ''' Handles one sub-window row of frmfbt.msfg1 in two modes. With a ReqUnqkey, the JSON already
    ''' downloaded for the row's parent group is merged and imported into the row's group. Without
    ''' one, it checks the lock and confirmations, then calls GST_Getrequest and hands back to
    ''' JSONREQ_ImportVAldtn.
    ''' </summary>
    Private Sub Gsp_subwindow_inside_json_download(row As Integer, GroupRow As Integer, returnpart As Byte, msg_asked As Boolean, ReqUnqkey As String,
                        FormName As String, tryCount As Byte, jsonfilepath As String, isSaveType As Byte, Web_referenceid As String, web_status As String, Curtask As String,
                        GST_DatFile As String, FromChromeweb As Boolean, ackNo As String, ShowInPaperReturn As Boolean, Get2APR As Boolean, GSTIN As String, ReqID As String)
        On Error GoTo err
        Dim BkupOthergrid As Boolean
        Dim returnform, GrpID, imported_file_str, ParentGrpID As String
        Dim TempFile As String = ""
        Dim WORK_FILE_TO_BE_REPLACED_FILEPATH As String = ""
        ' The group ID read from column 8 for this row is the target of the import below.
        GrpID = readwrite_GSTcomp("R", row, 8, "", "", "", 0, Nothing, "")
        If ReqUnqkey <> "" Then
            GSTEreturnLog(GSTIN, ReqID, "json merge started", "Gsp_subwindow_inside_json_download", "-")
            ' The parent group ID comes from the PARENTGRPID entry in column 27 of the row and
            ' selects the JSON to merge.
            ParentGrpID = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(row, 27), "PARENTGRPID", returnpart)
            imported_file_str = merge_downloaded_json_through_gsp(row, ParentGrpID, ReqUnqkey, ShowInPaperReturn, 1)
            ' An empty merge result ends the routine without importing, marking the row or saving.
            If Trim(imported_file_str) = "" Then
                frmfbt.fraprogress.Visible = False : Exit Sub
            Else
                ' Removing "GSTR" in any letter case leaves the form part; for example, a parent
                ' group of GSTR3BCASH gives 3BCASH.
                returnform = Replace(ParentGrpID, "GSTR", "", , , vbTextCompare)
                ' A fresh hidden grid with no rows and two columns is created for the import to
                ' fill and is released right after, so each call starts from an empty grid.
                frmmain.msfg_importedSWDAta = New winhidegrid
                frmmain.msfg_importedSWDAta.Rows = 0
                frmmain.msfg_importedSWDAta.Cols = 2
                importGSTRSubtable_FromJson(GrpID, True, returnform, imported_file_str, WORK_FILE_TO_BE_REPLACED_FILEPATH, frmmain.msfg_importedSWDAta, False, False, Nothing, "", "", BkupOthergrid, "", False, False, False)
                frmfbt.fraprogress.Visible = False
                frmmain.msfg_importedSWDAta = Nothing
                ' Column 35 is marked GETUNQKEY once the import has run, whatever its result.
                readwrite_GSTcomp("W", row, 35, "GETUNQKEY", "", "", 0, Nothing, FormName)
                GSTSave()
                MoveToImportedFldr(imported_file_str, False, False)
            End If
        Else
            ' The lock check uses the grid's current row, not the row argument. A submitted or
            ' filed return shows the lock message and stops before any request.
            If IsGStSubmittedOrFiled(frmfbt.msfg1, "", "", frmfbt.msfg1.Row, "SUBMITTED_OR_FILED", False) Then
                gst_lock_msg(FormName)
                Exit Sub
            End If
            ' Confirmation is asked only when the caller has not asked already and the current
            ' row's sub-window already has entries.
            If msg_asked = False And frmfbt.IsAnySubwindowEntered(-1, frmfbt.msfg1.Row) Then
                If InStr(1, getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(row, 27), "PARENTGRPID", 3), "GSTR3BCASH") > 0 Then
                    ' For the GSTR3BCASH group, an offset or filing status of "P" in the stored
                    ' GSTR3B status blocks the download with message 2213.
                    If UCase(Trim(SetAndGetGST_EreturnStatus("R", "GSTR3B", "OFFSETSTS", "", -1, "", Nothing, returnpart, False))) = "P" Or UCase(Trim(SetAndGetGST_EreturnStatus("R", "GSTR3B", "FILESTS", "", -1, "", Nothing, returnpart, False))) = "P" Then
                        MsgWelrezo("2213", "", "", "")
                        Exit Sub
                    End If
                    ' The extra confirmation 2206 appears only when the global constant's formula
                    ' evaluates to YES, while other groups always ask 1726. A No answer stops
                    ' before any request.
                    If UCase(Trim(get_result_from_formula(frmfbt.msfg_fbt, GetGlobalConstantValue("SHOWMSG_GSTR3BIMPORTCASH_INSIDETABLE", "")))) = "YES" Then
                        If MsgWelrezo("2206", "", "", "") = vbNo Then
                            Exit Sub
                        End If
                    End If
                Else
                    If MsgWelrezo("1726", "", "", "") = vbNo Then
                        Exit Sub
                    End If
                End If
            End If
            display_chrome_automation_frame(True, "")
            GSTEreturnLog(GSTIN, ReqID, "ReqUnqkey is empty", "Gsp_subwindow_inside_json_download", "-")
            ' A successful GST_Getrequest on the first try hands over to JSONREQ_ImportVAldtn with
            ' 1 as its third argument. On failure or a later try, only the import frame is hidden.
            If GST_Getrequest("", 1, 0, "", "", "", "", "", -1, "", 0, 0) Then
                ' Re-entry happens only on the first try and passes tryCount + 1, so there is
                ' at most one retry.
                If tryCount = 0 Then
                    frmfbt.fragetimport.Visible = False
                    JSONREQ_ImportVAldtn(row, jsonfilepath, 1, isSaveType, FormName, Web_referenceid, web_status, Curtask, GST_DatFile, FromChromeweb, ackNo, tryCount + 1, ShowInPaperReturn, Get2APR, "", "", False, "", False, False, "")
                    Exit Sub
                End If
            End If
            frmfbt.fragetimport.Visible = False
        End If
        Exit Sub
' The error handler also hides the import frame, so an error does not leave it on screen.
err:    frmfbt.fragetimport.Visible = False
        msglog(Err.Description & Space(10) & "Gsp_subwindow_inside_json_download", False, True)
    End Sub
End Module
