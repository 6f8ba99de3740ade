' Records the outcome of a GST e-return upload status check for one form and updates the screens
' and saved data to match. The status is normalised through SimplfyJsonstatus and drives three
' paths: "P"/"PE" mark uploaded rows, clear file locks and save; "ER" and every other status store
' the status, clear locks and either show a message or drive the upload window. Under "IP" that
' window polls and re-triggers itself through its Next button, using the progress bar's Tag as a
' retry counter. Every path except the early exit for "PE" through a non-WEB method ends by
' showing any pending alert. Any runtime error jumps to a single handler that only logs it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module modFunction4
    Private Sub web_save_status(ByVal web_status As String, ByVal FormName As String, ByVal GroupRow As Integer, ByVal jsonfilepath As String, ByVal returnpart As Integer, ByVal gst_show_msg As String, ByVal upload_method As String)
        On Error GoTo ERR_Renamed
        Dim max_counts As Integer
        Dim imenu_order As Object, imenu_order1 As Integer
        Dim act_row As Object
        Dim current_y As Integer
        Dim alertmsg As String = ""
        Dim msg As String
        Dim idx As String
        Dim in_pos As String
        Dim file_id_status As String
        Dim gst_month As Integer
        Dim json_refid As String
        Dim err_desc As String
        ' Only these four normalised statuses revalidate the GST file count for the name in
        ' txtname(11), with spaces removed, and the current GST month, and reset the temporary
        ' count label; other statuses skip this.
        If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "PE" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "ER" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "IP" Then
            Call ValidateGSTFileCount(Replace(frmmain.txtname(11).Text, " ", ""), get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")))
            Call Setdemotempcounttolbl(False)
        End If
        If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "PE" Then
            If UCase(Trim(upload_method)) = "GSP" Then
                If IsFormLoaded("frmblankforms") Then
                    If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                    frmblankforms.Close()
                End If
            End If
            Call PaprRTN_ChngsMnuVisble(FormName, "Paper Return - All data", True)
            If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Then
                If UCase(Trim(FormName)) = "GSTR3B" Then
                    ' A negative GroupRow means there is no row to relabel, so column 4 of the
                    ' grid is written only for row 0 and up.
                    If GroupRow >= 0 Then frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "Save/ e-Pay/ Set-off/ File")
                Else
                    ' InStr matches the upper-cased form name anywhere inside the SubmitAvoidForms
                    ' constant, so a name that occurs inside a longer listed entry also counts as
                    ' listed.
                    If InStr(1, GetGlobalConstantValue("SubmitAvoidForms"), UCase(Trim(FormName)), vbTextCompare) > 0 Then
                        If GroupRow >= 0 Then frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload/File")
                    Else
                        If GroupRow >= 0 Then frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload/Submit")
                    End If
                End If
            End If
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS", SimplfyJsonstatus(web_status))
            If UCase(Trim(SimplfyJsonstatus(web_status))) = "PE" Then
                ' Chooses the status file id passed to GeneratePaperRetrunForJSON; any form not
                ' named here falls back to FORMGSTRRETURNSTATUS. The last two tests trim FormName
                ' and the others do not.
                If UCase(FormName) = "GSTR2" Then
                    file_id_status = "FORMGSTR2RETURNSTATUS"
                ElseIf UCase(FormName) = "GSTR4" Then
                    file_id_status = "FORMGSTR4RETURNSTATUS"
                ElseIf UCase(FormName) = "GSTR9A" Then
                    file_id_status = "FORMGSTR9ARETURNSTATUS"
                ElseIf UCase(FormName) = "GSTR9" Then
                    file_id_status = "FORMGSTR9RETURNSTATUS"
                ElseIf UCase(FormName) = "GSTR7" Then
                    file_id_status = "FORMGSTR7RETURNSTATUS"
                ElseIf UCase(FormName) = "GSTR9C" Then 'Added in 2416.B
                    file_id_status = "FORMGSTR9CRETURNSTATUS"
                ElseIf UCase(Trim(FormName)) = "GSTRCMP" Then 'Added in 2416.B
                    file_id_status = "FORMGSTRCMPRETURNSTATUS"
                Else
                    file_id_status = "FORMGSTRRETURNSTATUS"
                End If
                ' The output file name takes characters 3-4 and 8-9 of AssYear, so an AssYear
                ' shaped like "abcd-efgh" with FormName "GSTR4" gives
                ' "Form_GSTR4ReturnStatus_cdgh.DAT".
                Call GeneratePaperRetrunForJSON(file_id_status, jsonfilepath, "Form_" & FormName & "ReturnStatus_" & Mid$(AssYear, 3, 2) & Mid$(AssYear, 8, 2) & ".DAT")
                Call ImportGSTAllSubtable_fromJson(GroupRow, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 27, "", ""), "JSONGRPID", returnpart)), "", "PE", jsonfilepath)
            End If
            ' Val turns a month text that does not start with a number into 0, so gst_month is
            ' then 0 and counts as below 4 in the test that follows.
            gst_month = CInt(Val(RetrunMonthNumber(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")))))
            json_refid = Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID", "", -1, "", Nothing, 0, False))
            ' GSTR1 uses the B2B upload lock when ay_First_part is after 2023, or is 2023 with a
            ' month below 4. For example 2023 with month 3 takes the lock path, and 2023 with
            ' month 5 takes the Else branch. If the lock call fails, the failure is logged and the
            ' rows are marked the same way as in the Else branch.
            If UCase(FormName) = "GSTR1" AndAlso (ay_First_part > 2023 OrElse (ay_First_part = 2023 AndAlso gst_month < 4)) Then
                err_desc = ""
                If Not GSTR1B2BUploadLock(FormName, GroupRow, returnpart, json_refid, err_desc) Then
                    Call SpecialErrorMsgLog("GSTR1B2BUploadLock New Logic Failed", "web_save_status", "ErrDesc=" & err_desc, Nothing, True, True, False, False, -1)
                    Call frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, json_refid, False, False, False, False)
                End If
            Else
                Call frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, json_refid, False, False, False, False)
            End If
            ' Runs on every P/PE path after the first marking, and differs from it only in the
            ' fourth argument.
            Call frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, json_refid, False, True, False, False)
            If IsFormLoaded("frmfbt") Then
                Call UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName)
                Call UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, Nothing, True, FormName)
            Else
                ' With frmfbt closed, the grid is found through the main grid: the key in row 7,
                ' column 29 is searched for in column 10, and the text after "+" in column 17 of
                ' that row indexes MSFGsw. For example "ab+3" gives InStr 3, Mid from position 4
                ' gives "3", and the grid used is MSFGsw(3). Without a "+", InStr is 0 and Val
                ' reads the whole text.
                act_row = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                current_y = searchforindex(frmmain.msfg1, act_row, frmmain.msfg1.Rows - 1, 10)
                imenu_order = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), "+")
                imenu_order1 = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), imenu_order + 1))
                Call UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(imenu_order1), FormName)
                Call UpdateAndRemove_eReturnIdentification(frmmain.MSFGsw(imenu_order1), Nothing, True, FormName)
            End If
            ' Saves after the locks and identities are cleared, so the stored file holds the new
            ' status before any message appears.
            Call GSTSave()
            Call setflags_forfile_edit(False)
            If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Then
                If UCase(Trim(gst_show_msg)) = "YES" Then
                    If UCase(Trim(FormName)) = "GSTR3B" Then
                        MsgWelrezo("1811", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                    ElseIf UCase(Trim(FormName)) = "GSTR4" Or UCase(Trim(FormName)) = "GSTR9A" Or UCase(Trim(FormName)) = "GSTR9" Or UCase(Trim(FormName)) = "GSTR7" Then
                        Call MsgWelrezo("1885", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                    ElseIf UCase(Trim(FormName)) = "GSTR9C" Then
                        Call MsgWelrezo("2091", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                    Else
                        If InStr(1, GetGlobalConstantValue("SubmitAvoidForms"), UCase(Trim(FormName)), vbTextCompare) > 0 Then
                            Call MsgWelrezo("2503", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                        Else
                            Call MsgWelrezo("1664", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                        End If
                    End If
                End If
            ElseIf UCase(Trim(SimplfyJsonstatus(web_status))) = "PE" Then
                If UCase(Trim(upload_method)) = "WEB" Then
                    Call MsgWelrezo("1666")
                Else
                    ' For a non-WEB upload, "PE" records the AFTER_SAVE upload marker, saves again
                    ' and returns early. This skips the final pending-alert call at the end of the
                    ' method.
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE")
                    Call GSTSave()
                    Exit Sub
                End If
            End If
        Else
            ' "ER" removes both the file lock identity and the e-return identification. Every
            ' other status here, including "IP", only calls the lock routine, with False as its
            ' fourth argument.
            If SimplfyJsonstatus(web_status) = "ER" Then
                If IsFormLoaded("frmfbt") Then
                    Call UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName)
                    Call UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, Nothing, True, FormName)
                Else
                    act_row = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                    current_y = searchforindex(frmmain.msfg1, act_row, frmmain.msfg1.Rows - 1, 10)
                    imenu_order = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), "+")
                    imenu_order1 = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), imenu_order + 1))
                    Call UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(imenu_order1), FormName)
                    Call UpdateAndRemove_eReturnIdentification(frmmain.MSFGsw(imenu_order1), Nothing, True, FormName)
                End If
            Else
                If IsFormLoaded("frmfbt") Then
                    Call UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, , False)
                Else
                    act_row = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                    current_y = searchforindex(frmmain.msfg1, act_row, frmmain.msfg1.Rows - 1, 10)
                    imenu_order = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), "+")
                    imenu_order1 = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(current_y, 17)), imenu_order + 1))
                    Call UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(imenu_order1), FormName, , False)
                End If
            End If
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS", SimplfyJsonstatus(web_status))
            If UCase(Trim(upload_method)) = "WEB" Then
                ' Only WEB uploads store the time the status was checked.
                Call SetAndGetGST_EreturnStatus("W", FormName, "STS_CK_DT_TM", Format(Now, "dd-MMM-yyyy HH:mm:ss"))
            End If
            Call GSTSave()
            Call setflags_forfile_edit(False)
            If UCase(Trim(upload_method)) = "WEB" Then
                If SimplfyJsonstatus(web_status) = "ER" Then
                    MsgWelrezo("1755", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                Else
                    MsgWelrezo("1665", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                End If
                ' Disabling the timer before setting its Tag and enabling it again makes it
                ' restart with a Tag carrying this form name and value 0, such as
                ' "#FORMNAME$GSTR1|#VALUE$0|".
                frmfbt.TmrGSTStatus.Enabled = False
                frmfbt.TmrGSTStatus.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0|"
                frmfbt.TmrGSTStatus.Enabled = True
            Else  'Done to avoid two times uploaded status like now it will be shown last message only.
                Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "", -1, "AFTER_SAVE")
                ' This test uses the raw web_status, trimmed and upper-cased, not the
                ' SimplfyJsonstatus result used elsewhere, so a raw value that normalises to "ER"
                ' or "IP" but differs from it falls to the final Else.
                If UCase(Trim(web_status)) = "ER" Then
                    ' The error_msg fields are read only when the error_report value equals
                    ' "error_msg"; otherwise the upload window is closed and the status file is
                    ' generated.
                    If ReadJsonFile_TagValue(jsonfilepath, """error_report"":") <> "error_msg" Then
                        If UCase(FormName) = "GSTR2" Then
                            file_id_status = "FORMGSTR2RETURNSTATUS"
                        ElseIf UCase(FormName) = "GSTR4" Then
                            file_id_status = "FORMGSTR4RETURNSTATUS"
                        ElseIf UCase(FormName) = "GSTR9A" Then
                            file_id_status = "FORMGSTR9ARETURNSTATUS"
                        ElseIf UCase(FormName) = "GSTR9" Then
                            file_id_status = "FORMGSTR9RETURNSTATUS"
                        ElseIf UCase(FormName) = "GSTR7" Then
                            file_id_status = "FORMGSTR7RETURNSTATUS"
                        ElseIf UCase(FormName) = "GSTR9C" Then 'Added in 2416.B
                            file_id_status = "FORMGSTR9CRETURNSTATUS"
                        ElseIf UCase(Trim(FormName)) = "GSTRCMP" Then 'Added in 2416.B
                            file_id_status = "FORMGSTRCMPRETURNSTATUS"
                        Else
                            file_id_status = "FORMGSTRRETURNSTATUS"
                        End If
                        If IsFormLoaded("frmblankforms") Then
                            If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                            frmblankforms.Close()
                        End If
                        Call GeneratePaperRetrunForJSON(file_id_status, jsonfilepath, "Form_" & FormName & "ReturnStatus_" & Mid$(AssYear, 3, 2) & Mid$(AssYear, 8, 2) & ".DAT")
                    Else
                        msg = ReadJsonFile_TagValue(jsonfilepath, """error_msg"":") 'Added in 2416.B due to some problem values not shown in web
                        idx = ReadJsonFile_TagValue(jsonfilepath, """error_cd"":")
                        show_response_GSP("Error: " & GetResponseText(idx, msg) & ". Error Code: " & idx, True)
                        frmblankforms.prgbar_GST.Visible = False
                        frmblankforms.cmdGSTnext.Visible = False
                    End If
                ElseIf UCase(Trim(web_status)) = "IP" Then
                    ' Because the two tests are joined by Or, this is false only when the Tag
                    ' starts with "IP6". For example "IP2" fails the second test and enters the
                    ' loop, while "IP6" fails both and goes to the Else branch.
                    If InStr(1, frmblankforms.prgbar_GST.Tag, "IP", vbTextCompare) <> 1 Or InStr(1, frmblankforms.prgbar_GST.Tag, "IP6", vbTextCompare) <> 1 Then
                        ' Waits up to 100 rounds of 100 ms, about ten seconds, and calls DoEvents
                        ' each round so a click on Cancel can set its Tag to "CANCEL". The loop
                        ' stops early if the upload window closes.
                        Do While max_counts < 100
                            If IsFormLoaded("frmblankforms") Then
                                frmblankforms.cmdGSTCancel.Visible = True
                                frmblankforms.cmdGSTCancel.Left = frmblankforms.cmdGSTnext.Left 'Added on 11-Jun-2019
                                frmblankforms.cmdGSTCancel.Top = frmblankforms.cmdGSTnext.Top 'Added on 11-Jun-2019
                                If frmblankforms.cmdGSTCancel.Tag = "CANCEL" Then Exit Do
                                If frmblankforms.prgbar_GST.Visible Then increment_progreessbar_GSP(5) 'Added in 2416.B
                                Sleep(100)
                                max_counts = max_counts + 1
                                Application.DoEvents()
                            Else
                                Exit Do
                            End If
                        Loop
                        If IsFormLoaded("frmblankforms") Then
                            ' The CANCEL tag is cleared before the window closes, so a later
                            ' status check does not see an old cancel.
                            If frmblankforms.cmdGSTCancel.Tag = "CANCEL" Then
                                frmblankforms.cmdGSTCancel.Tag = ""
                                If IsFormLoaded("frmblankforms") Then
                                    If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                                    frmblankforms.Close()
                                End If
                                MsgWelrezo("1761", "formvar", Replace(FormName, "GSTR", "", , , vbTextCompare))
                            Else
                                ' Counts retries in the Tag. "IP2" leaves in_pos "2", and with
                                ' Option Strict Off "2" + 1 gives 3, so the Tag becomes "IP3". A
                                ' Tag not starting with "IP" restarts at "IP1". Clicking Next then
                                ' runs another status check, and this repeats until the Tag
                                ' reaches "IP6".
                                If InStr(1, frmblankforms.prgbar_GST.Tag, "IP", vbTextCompare) = 1 Then
                                    in_pos = Replace(frmblankforms.prgbar_GST.Tag, "IP", "")
                                    frmblankforms.prgbar_GST.Tag = "IP" & in_pos + 1
                                Else
                                    frmblankforms.prgbar_GST.Tag = "IP1"
                                End If
                                Call frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
                            End If
                        End If
                    Else
                        If IsFormLoaded("frmblankforms") Then
                            show_response_GSP("E-Return upload is under process in GSTN. Please check the status after sometime using 'Forms' menu --> GSTR-" & Replace(FormName, "GSTR", "", , , vbTextCompare) & " --> Check e-return upload Status.", False)
                            frmblankforms.prgbar_GST.Visible = False
                            frmblankforms.cmdGSTnext.Visible = False
                            frmblankforms.cmdGSTCancel.Visible = False
                        End If
                    End If
                Else
                    ' Any other status shows its raw code and hides the progress bar and the Next
                    ' and Cancel buttons, so the user cannot continue from this window.
                    If IsFormLoaded("frmblankforms") Then
                        show_response_GSP("Status code:" & web_status & vbNewLine & "Please contact Welrezo Customer Care for further assistance.", True)
                        frmblankforms.prgbar_GST.Visible = False
                        frmblankforms.cmdGSTnext.Visible = False
                        frmblankforms.cmdGSTCancel.Visible = False
                    End If
                End If
            End If
        End If
        ' alertmsg starts empty and is shown only if it is non-empty after this call.
        Call Setdemotempcounttolbl(True, False, alertmsg)
        If alertmsg <> "" Then
            If UCase(Trim(upload_method)) = "WEB" Then
                MsgBoxvb6(alertmsg, vbOKOnly + vbInformation, ProductTitle)
            Else
                ' The progress bar is hidden while the message box is open, and is shown again
                ' after the status window is redisplayed.
                If IsFormLoaded("frmblankforms") Then
                    frmblankforms.prgbar_GST.Visible = False
                    MsgBoxvb6(alertmsg, vbOKOnly + vbInformation, ProductTitle)
                    Call frmblankforms.showGST_Upload_StatusWindow()
                    frmblankforms.prgbar_GST.Visible = True
                Else
                    MsgBoxvb6(alertmsg, vbOKOnly + vbInformation, ProductTitle)
                End If
            End If
        End If
        Exit Sub
ERR_Renamed:
        ' Errors are only logged with the method name and not raised again, so any steps after the
        ' failing line, including saving and messages, are skipped.
        msglog(Err.Description & Space(10) & "web_save_status")
    End Sub

End Module
