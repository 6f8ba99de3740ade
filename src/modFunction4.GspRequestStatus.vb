' Drives the GSP side of the GST e-return flow: enabling API access through a browser process,
' reading the stored request key and ID, and reacting to upload and status responses. Status
' values and keys are kept through SetAndGetGST_EreturnStatus, where "R" reads and "W" writes,
' keyed by form name. A save-type code of 1, 3 or 9 chooses between the plain, AFTER_SAVE and
' OFFSET variants of those keys. Each step that sends a request through GST_Getrequest then sets
' cmdGSTnext.Tag to a marker, invokes cmdGSTnext_Click and clears the tag, so the same step is
' skipped while its marker is set. Every routine traps errors with On Error and logs its own name
' through msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.File
Imports System.Security.AccessControl
Partial Module modFunction4

    ''' <summary>
    ''' Returns True only when the helper's reply carries GST_CHROME_MANAGE_API_SUCCESS as YES
    ''' within the polling window. A No answer to the prompt, a missing success flag or any trapped
    ''' error leaves the default False.
    ''' </summary>
    Public Function gsp_check_API_enabled() As Boolean
        On Error GoTo error2

        show_response_GSP("API Access is not enabled for this GSTIN.")

        frmblankforms.Visible = False
        Dim iResponse As Integer
        Dim imsgwin_resp As Integer
        Dim I As Integer
        Dim p_id As String
        Dim l_id As String = ""
        Dim msgstr As String = ""
        Dim str As String
        p_id = "2215"
        str = ""
        ' Declining the prompt closes the blank form if it is loaded and returns False without
        ' starting the enable step.
        imsgwin_resp = MsgWelrezo(p_id, str, "", msgstr)
        If imsgwin_resp = vbNo Then 'no button clicked X button
            msgstr = "frmblankforms"
            l_id = ""
            If IsFormLoaded(msgstr, l_id) = True Then
                If frmblankforms.IsHandleCreated = False Then
                    frmblankforms.Select()
                End If
                frmblankforms.Close()
            End If
            Exit Function
        End If

        ' The status window is shown before GST_Enable_API_Access is called, so the user sees
        ' progress while the enable work runs.
        frmblankforms.showGST_Upload_StatusWindow(0)
        Call GST_Enable_API_Access(False)

        ' A zero process ID means no browser process is tracked, so the wait is skipped and only
        ' the short polling below runs.
        If ChromeBrowserExe_ProcesseID <> 0 Then
            Dim lprocesshandle As Integer
            lprocesshandle = OpenProcess(&H100000, -1, ChromeBrowserExe_ProcesseID)
            iResponse = WaitForSingleObject(lprocesshandle, 100)
            ' WaitForSingleObject returns 258 each time its 100 ms wait times out. The loop
            ' therefore keeps going until the process ends or a reply appears in
            ' DetailsFromReqSendExe, and DoEvents keeps the UI responsive in the meantime.
            Do While iResponse = 258
                iResponse = WaitForSingleObject(lprocesshandle, 100)
                Application.DoEvents()
                If Trim(frmmain.DetailsFromReqSendExe) <> "" Then
                    Exit Do
                End If
            Loop
            ' The handle is closed however the loop ended, whether by the process finishing or by
            ' an early reply.
            CloseHandle(lprocesshandle)
        End If

        ' Three checks 100 ms apart give the reply about 300 ms more to arrive after the wait. On
        ' success the reply is cleared, so a later call cannot read a stale YES.
        For I = 0 To 2
            Call Sleep(100)
            str = "GST_CHROME_MANAGE_API_SUCCESS"
            If UCase(Trim(getArgColVal(str, frmmain.DetailsFromReqSendExe))) = "YES" Then
                show_response_GSP("API Access enabled.")
                frmmain.DetailsFromReqSendExe = ""
                Return True
            End If
        Next

        Exit Function
error2:
        str = Err.Description & Space(10) & "gsp_check_API_enabled"
        msglog((str))
    End Function

    ''' <summary>
    ''' Fills ReqUnqkey and ReqID by reference. Type 1 reads the plain stored keys, 3 reads the
    ''' AFTER_SAVE copies, and 9 reads the OFFSET keys, with ReqID not split by return part. Any
    ''' other type parses grid row columns 35 and 27. On a trapped error the outputs keep whatever
    ''' the caller passed in.
    ''' </summary>
    Private Sub get_req_id_key(ByVal isSaveType As Byte, ByRef ReqID As String, ByRef ReqUnqkey As String, ByVal returnpart As Byte, ByVal FormName As String, ByVal row As Integer)
        On Error GoTo error2
        If isSaveType = 1 Then
            ReqUnqkey = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQUNQKEY")
            ReqID = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQID", returnPart:=returnpart)
        ElseIf isSaveType = 3 Then
            ReqUnqkey = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQUNQKEY", CallFrom:="AFTER_SAVE")
            ReqID = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQID", CallFrom:="AFTER_SAVE", returnPart:=returnpart)
        ElseIf isSaveType = 9 Then
            ReqUnqkey = SetAndGetGST_EreturnStatus("R", FormName, "OFFSETJSONREQUNQKEY", CallFrom:="AFTER_SAVE")
            ReqID = SetAndGetGST_EreturnStatus("R", FormName, "OFFSETJSONREQID", CallFrom:="AFTER_SAVE")
        Else
            ' Column 35 holds the unique key under GETUNQKEY and column 27 the request ID under
            ' JSONREQID. Each is picked by returnpart and trimmed.
            ReqUnqkey = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 35, "", ""), "GETUNQKEY", return_part:=returnpart))
            ReqID = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 27, "", ""), "JSONREQID", return_part:=returnpart))
        End If
        Exit Sub
error2:
        msglog((Err.Description & Space(10) & "get_req_id_key"))
    End Sub

    ''' <summary>
    ''' Returns True when an "IP" status already has a stored reference ID, telling the caller to
    ''' wait rather than start anew. True is returned whether or not the status request was sent or
    ''' succeeded. The result is False when the status is not IP, when the reference ID is empty, or
    ''' on error.
    ''' </summary>
    Private Function check_status_IP(ByVal isSaveType As Byte _
                    , ByVal FormName As String _
                    , ByVal returnpart As Byte _
                    , ByVal ReqID As String _
                    , ByVal GSTIN As String) As Boolean
        On Error GoTo error2

        If isSaveType = 1 Then
            If UCase(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS")) = "IP" Then
                ' The empty Then branch makes an IP status without a reference ID fall through to
                ' False.
                If SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID") = "" Then
                Else
                    ' The click below runs with the tag set to JSONSTATUS, so a re-entry skips a
                    ' second status request unless prgbar_GST.Tag is non-blank.
                    If frmblankforms.cmdGSTnext.Tag <> "JSONSTATUS" _
                    Or Trim(frmblankforms.prgbar_GST.Tag) <> "" Then
                        If GST_Getrequest("", 0, 2, FormName, SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID") _
                                        , frmblankforms.lblGSTuploadStatus.Tag, "", "" _
                                        , returnPart:=returnpart) = True Then

                            ' The status is rewritten only after GST_Getrequest succeeds. On
                            ' failure it is left untouched, so a later check finds the same IP
                            ' state again.
                            SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS")
                            show_response_GSP("E-return upload is under process.")
                            GSTEreturnLog(GSTIN, ReqID, "Get Ereturn Status request done.", "check_status_IP")
                            frmblankforms.prgbar_GST.Visible = False

                            If IsFormLoaded("frmblankforms") = True Then
                                frmblankforms.cmdGSTnext.Tag = "JSONSTATUS"
                                frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
                            End If
                            ' The form is checked again after the click, since it may no longer be
                            ' loaded, before the tag is cleared.
                            If IsFormLoaded("frmblankforms") = True Then
                                frmblankforms.cmdGSTnext.Tag = ""
                            End If
                        Else
                            GSTEreturnLog(GSTIN, ReqID, "IP case Function 'GST_Getrequest' for All - Get Return Status has returned false", "check_status_IP")
                        End If
                    End If
                    Return True
                End If
            End If
        ElseIf isSaveType = 3 Or isSaveType = xlFilterNoFill Then
            If UCase(SetAndGetGST_EreturnStatus("R", FormName, "PROCDFILE_STATUS", CallFrom:="AFTER_SAVE")) = "IP" Then
                If SetAndGetGST_EreturnStatus("R", FormName, "PROCDFILE_REFID", CallFrom:="AFTER_SAVE") = "" Then
                Else
                    If frmblankforms.cmdGSTnext.Tag <> "PROCDFILESTS" Then
                        If GST_Getrequest("", 0, 2, FormName, SetAndGetGST_EreturnStatus("R", FormName, "PROCDFILE_REFID", CallFrom:="AFTER_SAVE") _
                                        , frmblankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "" _
                                        , returnPart:=returnpart) = True Then

                            SetAndGetGST_EreturnStatus("W", FormName, "PROCDFILE_STATUS", CallFrom:="AFTER_SAVE")
                            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GST_PROCDFILE_RETSTATUS", _
                                                        CallFrom:="AFTER_SAVE")
                            show_response_GSP("Summary generation is under process.")
                            GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status request done", "check_status_IP")
                            frmblankforms.prgbar_GST.Visible = False

                            If IsFormLoaded("frmblankforms") = True Then
                                frmblankforms.cmdGSTnext.Tag = "PROCDFILESTS"
                                frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
                            End If
                            If IsFormLoaded("frmblankforms") = True Then
                                frmblankforms.cmdGSTnext.Tag = ""
                            End If
                        Else
                            GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for 'All - Get Return Status' has returned false", "check_status_IP")
                        End If
                    End If
                    ' GSTSave runs for every IP case with a reference ID, even when the request
                    ' was skipped or failed.
                    GSTSave()
                    Return True
                End If
            End If
        End If
        Exit Function
error2:
        msglog((Err.Description & Space(10) & "check_status_IP"))
    End Function

    ''' <summary>
    ''' Returns True when the downloaded response for the current key reports status_cd "0" and has
    ''' been handled as an error. Only types 1, 3 and 9 with a non-empty key are examined. Otherwise
    ''' the result is False.
    ''' </summary>
    Private Function gsp_is_status_err(ByVal isSaveType As Byte _
                     , ByVal FormName As String _
                     , ByVal ReqUnqkey As String _
                     , ByVal ReqID As String _
                     , ByVal GSTIN As String _
                     , ByVal jsondownload_folder As String _
                     , ByVal returnpart As Byte _
                     , ByVal GroupRow As Integer) As Boolean
        On Error GoTo error2

        Dim ErrCd As String
        Dim Errmsg As String
        Dim Json_Downloadfile As String
        Dim fsofolder As New Scripting.FileSystemObject
        Dim StatusCd As String
        If isSaveType = 1 _
        Or isSaveType = 3 _
        Or isSaveType = 9 Then
            ' For example, key "K1" and ID "77" give "K1_77.json". The folder is joined by plain
            ' concatenation, so it must already end with a path separator.
            Json_Downloadfile = ReqUnqkey & "_" & ReqID & ".json"

            If ReqUnqkey <> "" Then

                ' The stored key and ID are rewritten before the file check, so this happens even
                ' when no response file exists yet.
                If isSaveType = 1 Then
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", returnPart:=returnpart)
                ElseIf isSaveType = 3 Then
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", CallFrom:="AFTER_SAVE")
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", CallFrom:="AFTER_SAVE", returnPart:=returnpart)
                ElseIf isSaveType = 9 Then
                    SetAndGetGST_EreturnStatus("W", FormName, "OFFSETJSONREQUNQKEY" _
                                                , CallFrom:="AFTER_SAVE")
                    SetAndGetGST_EreturnStatus("W", FormName, "OFFSETJSONREQID" _
                                                , CallFrom:="AFTER_SAVE")
                End If

                If fsofolder.FileExists(jsondownload_folder & Json_Downloadfile) = True Then
                    GSTEreturnLog(GSTIN, ReqID, "'Json_Downloadfile' file exists", "gsp_is_status_err")
                    ' Values are read by matching the quoted JSON tag text with its colon, trimmed
                    ' here, so status_cd "0" marks a failed request.
                    StatusCd = Trim(ReadJsonFile_TagValue(jsondownload_folder & Json_Downloadfile, """status_cd"":"))
                    If StatusCd = "0" Then
                        Errmsg = ReadJsonFile_TagValue(jsondownload_folder & Json_Downloadfile, """message"":")
                        ErrCd = ReadJsonFile_TagValue(jsondownload_folder & Json_Downloadfile, """error_cd"":")

                        GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Errmsg & " ErrCode:" & ErrCd, "gsp_is_status_err")

                        show_response_GSP("Error: " & GetResponseText(ErrCd, Errmsg) & ". Error Code: " & ErrCd, True)

                        frmblankforms.prgbar_GST.Visible = False
                        frmblankforms.cmdGSTnext.Visible = False
                        ' "already filed" is matched case-insensitively. GSTR1 and GSTR3B go
                        ' through gsp_alreadyfiledcase, and other forms through
                        ' web_file_status_received for the group row.
                        If InStr(1, Errmsg, "already filed", vbTextCompare) > 0 Then
                            If UCase(Trim(FormName)) = "GSTR1" _
                            Or UCase(Trim(FormName)) = "GSTR3B" Then
                                gsp_alreadyfiledcase(FormName)
                            Else
                                web_file_status_received("", FormName, GroupRow, 0, "", "GSP")
                            End If
                            gsp_is_status_err = True
                        ElseIf (UCase(Trim(FormName)) = "GSTR1" _
                        And (InStr(1, Errmsg, "already submitted", vbTextCompare) > 0 _
                        Or InStr(1, Errmsg, "either been filed or submitted", vbTextCompare) > 0)) Then
                            If InStr(1, Errmsg, "either been filed or submitted", vbTextCompare) > 0 Then
                                gsp_alreadyfiledcase(FormName)
                            Else
                                web_submit_status_received(FormName, 0, GroupRow, "GSP")
                            End If
                            gsp_is_status_err = True
                        Else
                            ' Any other error on a type 1 save releases the file lock and e-return
                            ' identification, rechecks the file count for the current month and
                            ' refreshes the count label. For any form but GSTR3B it also rewrites
                            ' JSONSTATUS and JSONUPLOAD.
                            If isSaveType = 1 Then
                                UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, , True)
                                UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, Nothing, True _
                                                                    , FormName)
                                ValidateGSTFileCount(VB.Replace(frmmain.txtname(11).Text, " ", ""), get_result_from_formula(frmmain.msfg1, _
                                                 GetGlobalConstantValue("GetGSTCurMonth")))
                                Setdemotempcounttolbl()
                                If UCase(Trim(FormName)) <> UCase("GSTR3B") Then
                                    SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS")
                                    SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", CallFrom:="AFTER_SAVE")
                                End If
                            End If
                        End If
                    End If
                    ' GSTSave and the edit-flag reset run whenever the response file exists,
                    ' including non-zero statuses.
                    GSTSave()
                    setflags_forfile_edit(False)

                    ' And and AndAlso share one precedence and read left to right, so all three
                    ' conditions must hold. A "0" status with JSONUPLOAD set to either
                    ' proceed-to-file marker returns False unless an earlier branch already set
                    ' True. A status_cd of "1" always gives False.
                    If (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", CallFrom:="AFTER_SAVE"))) <> "GST_PROCDFILE_RETSTATUS" And _
                          UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONUPLOAD", CallFrom:="AFTER_SAVE"))) <> "GST_PROCEDTOFILE_RESP" AndAlso _
                          StatusCd = "0") Then
                        gsp_is_status_err = True
                    End If
                End If
            End If
        End If
        fsofolder = Nothing
        Exit Function

error2:
        msglog((Err.Description & Space(10) & "gsp_is_status_err"))

    End Function
    ''' <summary>
    ''' Sends the upload request, kind 1, with the JSON file. The form name is taken from FrmXML.Tag
    ''' with "FORM" removed case-insensitively, so "FormGSTR1" becomes "GSTR1". The step is skipped
    ''' while the tag is "Upload".
    ''' </summary>
    Private Sub gsp_save_req(ByVal jsonfilepath As String, ByVal FormName As String _
                            , ByVal GSTIN As String, ByVal ReqID As String)
        On Error GoTo error2
        If frmblankforms.cmdGSTnext.Tag <> "Upload" Then
            If GST_Getrequest(jsonfilepath, 0, 1 _
                            , VB.Replace(frmmain.FrmXML.Tag, "FORM", "", 1, , CompareMethod.Text), "" _
                            , frmblankforms.lblGSTuploadStatus.Tag) = True Then
                ' The reference ID and status are rewritten only after the upload request is
                ' accepted. A failure is just logged.
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREFID")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS")
                show_response_GSP("E-return upload is under process.")
                GSTEreturnLog(GSTIN, ReqID, "Upload request done.", "gsp_save_req")
                frmblankforms.prgbar_GST.Visible = False
                If IsFormLoaded("frmblankforms") = True Then
                    frmblankforms.cmdGSTnext.Tag = "Upload"
                    frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
                End If
                If IsFormLoaded("frmblankforms") = True Then
                    frmblankforms.cmdGSTnext.Tag = ""
                End If
            Else
                GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for 'GSTR1 - Save GSTR1 data' has returned false", "gsp_save_req")
            End If
        End If
        Exit Sub
error2:
        msglog((Err.Description & Space(10) & "gsp_save_req"))
    End Sub

    ''' <summary>
    ''' Runs once an upload reference ID has arrived: it records the ID through
    ''' web_save_status_recived and then requests the return status, kind 2, for it. Returns True
    ''' even when the request is skipped or fails. It returns False only when an error is trapped.
    ''' </summary>
    Private Function gsp_save_refid_recived(ByVal refid As String, ByVal FormName As String _
                                            , ByVal jsonfilepath As String, ByVal ReqID As String _
                                            , ByVal GSTIN As String, ByVal Json_Downloadfile As String) As Boolean
        On Error GoTo error2
        show_response_GSP("E-return upload is under process.")
        GSTEreturnLog(GSTIN, ReqID, "Upload reference ID downloaded.", "gsp_save_refid_recived")
        web_save_status_recived(FormName, jsonfilepath, refid, "", 0, "", "GSP")
        If frmblankforms.cmdGSTnext.Tag <> "request done" Then
            If GST_Getrequest("", 0, 2 _
                            , VB.Replace(frmmain.FrmXML.Tag, "FORM", "", 1, , CompareMethod.Text), refid _
                            , frmblankforms.lblGSTuploadStatus.Tag) = True Then
                ' The response file is moved only after the status request succeeds, so a failed
                ' request leaves it in place.
                MoveToImportedFldr(Json_Downloadfile, False)
                show_response_GSP("Get Return Status request done.")
                GSTEreturnLog(GSTIN, ReqID, "Get Return Status request done", "gsp_save_refid_recived")
                frmblankforms.prgbar_GST.Visible = False
                If IsFormLoaded("frmblankforms") = True Then
                    frmblankforms.cmdGSTnext.Tag = "request done"
                    frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
                End If
                If IsFormLoaded("frmblankforms") = True Then
                    frmblankforms.cmdGSTnext.Tag = ""
                End If
            Else
                GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for All - Get Return Status has returned false", "gsp_save_refid_recived")
            End If
        End If
        Return True
error2:
        msglog((Err.Description & Space(10) & "gsp_save_refid_recived"))
    End Function

    ''' <summary>
    ''' Passes the saved status to web_save_status with "YES" and "GSP", then moves the response
    ''' file to the imported folder. An error raised by web_save_status jumps to the handler and
    ''' skips the move.
    ''' </summary>
    Private Sub gsp_save_status_recived(ByVal Status_Save As String, ByVal FormName As String _
                                    , ByVal GroupRow As Integer, ByVal Json_Downloadfile As String, _
                                        ByVal returnpart As Byte)
        On Error GoTo error2
        web_save_status(Status_Save, FormName, GroupRow, Json_Downloadfile, returnpart, "YES", "GSP")

        MoveToImportedFldr(Json_Downloadfile, False)

        Exit Sub
error2:
        msglog((Err.Description & Space(10) & "gsp_save_status_recived"))
    End Sub

End Module
