' Sends one GST request through the WinGST_SendReq helper program and acts on its reply. It first
' runs a chain of gate checks (framework version, copy permission, login, user name, form
' permission), and any failure ends the call early. It then launches the helper with this form's
' text box handle and waits for a handshake that returns the helper's own window handle. The
' request string is sent to that handle, and the function waits again for the reply in
' frmmain.DetailsFromReqSendExe. The reply can remove a user, trigger one retry, or save the auth
' token, user id and return stage.
Imports System.Runtime.Serialization.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel.Security
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports TelvaNix.GSTRS_Service

Partial Module modFunction4
    ''' <summary>
    ''' Returns True only when an accepted reply carries no error or retry flag and has a non-empty
    ''' ReqType. retry_cnt is ByRef, so recursive calls share it: starting from 0, the first retry
    ''' raises it to 1 and runs, and a second retry request raises it to 2 and stops.
    ''' </summary>
    Public Function GST_Getrequest(Optional ByVal jsonfilepath As String = "", Optional ByRef SubwindowClk As Byte = 0, Optional ByRef isSaveType As Byte = 0, Optional ByRef FormName As String = "", Optional ByVal refid As String = "", Optional ByRef popup As String = "", Optional ByRef EreturnStage As String = "", Optional ByRef token As String = "", Optional ByVal Rowsltmp As Integer = -1, Optional ByRef DownloadedJsonFile_Path As String = "", Optional ByVal returnpart As Byte = 0, Optional ByRef retry_cnt As Integer = 0) As Boolean
        ' Any runtime error jumps to dest, which clears the helper process id and logs the error.
        On Error GoTo dest
        Dim ret As Integer, res As String, ref_str As String = "", hProc As Integer, sts As Integer, st As Integer
        Dim process_token As String, gst_app_key As String, gst_token As String, Userid As String, gst_state As String
        Dim pubky As String = "", GSTIN As String = ""
        Dim gstr1response As String = "", result As Integer
        Dim str As String = "", Authstring As String = "", gst_UserName As String, MD5Sum As String
        Dim md5 As MD5Hash

' A version value below 2 starts the full framework download and aborts the request.
Dim chk_dotnet_vers As Byte = CheckDotnetFrameworkVersion(False, False)
If chk_dotnet_vers < 2 Then
    Call CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", False, False, False)
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If
frmmain.DetailsFromReqSendExe = ""
If isThisCopyAllowed(False, "") = False Then
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If
If Check_LoginAccount(False) = False Then
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If
' res is a tagged string of $Key%value$Key% pairs, and the user name and GSTIN are read from it.
res = GSTreq_CommandLine(isSaveType, 1, FormName, SubwindowClk, refid, Authstring, False, pubky, token, Rowsltmp, returnpart)
gst_UserName = GetSplArgVal(res, "$UserName%", "")
If Trim(gst_UserName) = "" Then
    Call MsgWelrezo("1610", "", "", "")
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If
If Trim(res) = "" Then
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If
GSTIN = GetSplArgVal(res, "$GSTIN%", "")
' On this path the blank form is closed only when impcon is 36.
If CheckUserHav_Permmision_forForm(Authstring, GSTIN, isSaveType, FormName) = False Then
    If IsFormLoaded("frmblankforms", "") AndAlso impcon = 36 Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    GSTuploadDetails = ""
    Exit Function
End If
process_token = GetGlobalConstantValue("GC_GSP_APP_ID", "")
' Each added value is wrapped by the same tag on both sides, matching the format GetSplArgVal
' reads.
res = res & "$FRMMAINTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "$FRMMAINTXTHWND%"
res = res & "$GSTIN_LEGAL%" & frmmain.msfg1.TextMatrix(7, 24) & "$GSTIN_LEGAL%"

' The helper receives the handle followed by "+" and an AsciiEncrypt copy of it. The returned
' value is used as the process id, and zero skips both waits.
ret = CInt(CheckAndShell(curdir1 & "\SupportPrg\" & "WinGST_SendReq\WinGST_SendReq.exe", "$FRMMAINTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "+" & AsciiEncrypt(CStr(frmmain.txtname(10).Handle.ToInt32), 0, "GST_Getrequest_1") & "$FRMMAINTXTHWND%", False, AppWinStyle.Hide, -1, ""))
Call GSTEreturnLog(GSTIN, Authstring, "WinGST_SendReq.exe shell done", "GST_Getrequest", "-")

If ret Then
    GSPsendreq_exe_processid = ret
    ' WaitForSingleObject returns 258 while the process is still alive. The loop polls every 100
    ' ms and pumps messages so the helper's reply can arrive, then leaves as soon as reply text
    ' appears.
    hProc = OpenProcess(&H100000, -1, ret)
    sts = WaitForSingleObject(hProc, 100)
    While sts = 258
        sts = WaitForSingleObject(hProc, 100)
        Application.DoEvents()
        increment_progreessbar_GSP(1)
        If Trim(frmmain.DetailsFromReqSendExe) <> "" Then
            Exit While
        End If
    End While
    Call CloseHandle(hProc)
End If
' Tries up to three times, 100 ms apart, to find GSTHANDSHAKE=YES. The buffer is then cleared so
' the next reply is not mixed with the handshake.
For st = 0 To 2
    Sleep(100)
    If UCase(Trim(getArgColVal("GSTHANDSHAKE", frmmain.DetailsFromReqSendExe))) = "YES" Then
        ref_str = Trim(getArgColVal("TXTGSTHWND", frmmain.DetailsFromReqSendExe))
        frmmain.DetailsFromReqSendExe = ""
        Exit For
    End If
Next

' ref_str has the form "handle+code". The code is decoded with mode 1 and must equal the handle
' text; for example, "1234+X" is accepted only if X decodes to "1234". result then holds the
' helper's window handle.
If InStr(1, ref_str, "+") > 0 Then
    str = Mid(ref_str, InStr(1, ref_str, "+") + 1)
    str = Trim(AsciiEncrypt(str, 1, "GST_Getrequest_2"))
    ref_str = Trim(Mid(ref_str, 1, InStr(1, ref_str, "+") - 1))
    If ref_str = str Then If Val(ref_str) > 0 Then result = Val(ref_str)
End If

' Without a verified handle the helper cannot be reached, so the call ends with False.
If result = 0 Then
    GSPsendreq_exe_processid = 0
    GSTuploadDetails = ""
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
    Exit Function
End If

res = res & "$JsonPayload%" & jsonfilepath & "$JsonPayload%"

If UCase(popup) = "DEMO" Then res = res & "$DUMPOPUP%Y$DUMPOPUP%"
' The keys are built in a separate string, encoded on their own, and joined to res with "|".
pubky = pubky & "$PubKy1%" & GetGlobalConstantValue("GC_PublicKey1", "") & "$PubKy1%"
pubky = pubky & "$PrvKy2%" & GetGlobalConstantValue("GC_PrivateKey2", "") & "$PrvKy2%"
md5 = New MD5Hash
' A checksum of the payload is added only when a path was given.
If Trim(jsonfilepath) <> "" Then
    MD5Sum = md5.GetCRC(jsonfilepath)
    md5 = Nothing
    res = res & "$CRCNO%" & MD5Sum & "$CRCNO%"
End If
res = res & "$GSTDP%" & GSTdata_folder_path & "$GSTDP%"
res = res & "$APP_ID%" & process_token & "$APP_ID%"
' Save type 6 also sends the sum file path and the configured verification method.
If isSaveType = 6 Then
    res = res & "$SumFile%" & jsonfilepath & "$SumFile%"
    res = res & "$SIGNTYPE%" & GetCurSetting(frmmain.MsfgInter(0), "GSPE_VERIFICATION_METHOD", 0, False, "", False) & "$SIGNTYPE%"
End If

' For save types 0 and 1 on GSTR1 or GSTR3B, res is passed to is_gstr1_or_iff_for_chrome and the
' CHK_PREF flag is added.
If (isSaveType = 1 Or isSaveType = 0) And (UCase(Trim(FormName)) = "GSTR1" Or UCase(Trim(FormName)) = "GSTR3B") Then
    Call is_gstr1_or_iff_for_chrome(FormName & "_", res, True)
    res = res & "$CHK_PREF%YES$CHK_PREF%"
End If

res = AsciiEncrypt(res, 0, "GST_Getrequest_3") & "|" & AsciiEncrypt(pubky, 0, "GST_Getrequest_4")
' The buffer is cleared first, so the wait below reads only the reply to this request.
frmmain.DetailsFromReqSendExe = ""
Call SendMessageAsString(result, xlFilterNoFill, 256, res)

' Waits on the helper a second time, in the same way as the handshake wait.
If ret Then
    hProc = OpenProcess(&H100000, -1, ret)
    sts = WaitForSingleObject(hProc, 100)
    While sts = 258
        sts = WaitForSingleObject(hProc, 100)
        Application.DoEvents()
        increment_progreessbar_GSP(1)
        If Trim(frmmain.DetailsFromReqSendExe) <> "" Then
            Exit While
        End If
    End While
    Call CloseHandle(hProc)
End If

' A reply is accepted only if it has GSTREQ=SENT, ERRUSR=Y or GST_ENABLE_API=YES. Otherwise
' gstr1response stays empty, and the final branch closes the form and returns False.
For st = 0 To 2
    Sleep(100)
    If UCase(Trim(getArgColVal("GSTREQ", frmmain.DetailsFromReqSendExe))) = "SENT" Or UCase(Trim(getArgColVal("ERRUSR", frmmain.DetailsFromReqSendExe))) = "Y" Or UCase(Trim(getArgColVal("GST_ENABLE_API", frmmain.DetailsFromReqSendExe))) = "YES" Then
        gstr1response = frmmain.DetailsFromReqSendExe
        frmmain.DetailsFromReqSendExe = ""
        Exit For
    End If
Next

GSPsendreq_exe_processid = 0
If Trim(gstr1response) <> "" Then
    ' The order of checks matters: user error first, then OTP expiry, then API enablement. Only a
    ' reply with none of these flags is saved as a sent request.
    If UCase(Trim(getArgColVal("ERRUSR", gstr1response))) = "Y" Then
        DeleteErrUsr(UCase(Trim(getArgColVal("GSTIN", gstr1response))))
    ElseIf UCase(Trim(getArgColVal("OTP_EXPIRY", gstr1response))) = "YES" Then
        retry_cnt = retry_cnt + 1
        If retry_cnt < 2 Then GST_Getrequest = GST_Getrequest(jsonfilepath, SubwindowClk, isSaveType, FormName, refid, popup, EreturnStage, token, Rowsltmp, DownloadedJsonFile_Path, returnpart, retry_cnt)
    ElseIf UCase(Trim(getArgColVal("GST_ENABLE_API", gstr1response))) = "YES" Then
        ' A retry happens only when gsp_check_API_enabled reports success.
        If gsp_check_API_enabled() Then
            retry_cnt = retry_cnt + 1
            If retry_cnt < 2 Then GST_Getrequest = GST_Getrequest(jsonfilepath, SubwindowClk, isSaveType, FormName, refid, popup, EreturnStage, token, Rowsltmp, DownloadedJsonFile_Path, returnpart, retry_cnt)
        End If
    Else
        Call SaveGST_ReqSent_Identity(gstr1response, SubwindowClk, EreturnStage, isSaveType, Rowsltmp, DownloadedJsonFile_Path)
        If UCase(Trim(getArgColVal("SAVE_GST_AUTH_DATA", gstr1response))) = "YES" Then
            ' The token, SEK and app key are decoded with mode 1 before they are compared or
            ' stored.
            gst_token = Trim(AsciiEncrypt(Trim(getArgColVal("GST_AUTHTOKEN", gstr1response)), 1, "GST_Getrequest_5"))
            gst_state = Trim(AsciiEncrypt(Trim(getArgColVal("GST_SEK", gstr1response)), 1, "GST_Getrequest_6"))
            gst_app_key = Trim(AsciiEncrypt(Trim(getArgColVal("GST_APPKEY", gstr1response)), 1, "GST_Getrequest_7"))
            If gst_token <> "" Then
                ' The data is stored only when the token differs from the one in cell (8,2). Cell
                ' (8,5) keeps a history with one entry per token, keyed by "$%token$%", and cell
                ' (8,2) is overwritten with the current triple.
                If UCase(gst_token) <> UCase(getArgColVal("GST_AUTHTOKEN", frmmain.msfg1.TextMatrix(8, 2))) Then
                    If InStr(1, frmmain.msfg1.TextMatrix(8, 5), "$%" & gst_token & "$%", CompareMethod.Text) = 0 Then
                        frmmain.msfg1.TextMatrix(8, 5) = frmmain.msfg1.TextMatrix(8, 5) & "$%" & gst_token & "$%" & gst_app_key & ";BR;" & gst_state & "$%" & gst_token & "$%"
                    End If
                    frmmain.msfg1.TextMatrix(8, 2) = "#GST_AUTHTOKEN$" & gst_token & "|" & "#GST_SEK$" & gst_state & "|" & "#GST_APPKEY$" & gst_app_key & "|"
                    Call setflags_forfile_edit(False)
                End If
            End If
            Userid = Trim(getArgColVal("GST_USERNAME", gstr1response))

            If Trim(Userid) <> "" Then
                Call Add_to_GST_MIS(GSTIN, "", Userid, "", False, False)
                ' The stored id is decoded before it is compared. A new id is saved in encoded
                ' form and then written with GSTSave.
                If Trim(Userid) <> Trim(password_encryption(getArgColVal("GST_USERID_GSP", frmmain.msfg1.TextMatrix(1, 17)), 1)) Then
                    frmmain.msfg1.TextMatrix(1, 17) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(1, 17), "#GST_USERID_GSP$", "|", "", True, password_encryption(Trim(Userid), 0))
                    GSTSave()
                End If
            End If
        End If

        If UCase(Trim(getArgColVal("GST_RETURN_COMPLETED_IN_GSP", gstr1response))) = "YES" Then
            Call gst_return_stageupdate(gstr1response)
        End If

        ' An empty ReqType returns False, and the form closes only if CloseForm=YES. This exit
        ' skips the CloseForm check below.
        If Trim(getArgColVal("ReqType", gstr1response)) = "" Then
            If Trim(getArgColVal("CloseForm", gstr1response)) = "YES" Then
                If IsFormLoaded("frmblankforms", "") = True Then
                    If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
                    frmblankforms.Close()
                End If
            End If
            Exit Function
        End If
        GST_Getrequest = True
    End If

    ' Reached after the error and retry branches and after a successful ReqType, and closes the
    ' form when the reply asks for it.
    If Trim(getArgColVal("CloseForm", gstr1response)) = "YES" Then
        If IsFormLoaded("frmblankforms", "") = True Then
            If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
            frmblankforms.Close()
        End If
    End If
Else
    If IsFormLoaded("frmblankforms", "") = True Then
        If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
        frmblankforms.Close()
    End If
End If
Exit Function

dest:
' The error path also clears the process id so no stale helper id remains.
GSPsendreq_exe_processid = 0
Call msglog(Err.Description & Space(10) & "GST_Getrequest", False, True)
End Function

End Module
