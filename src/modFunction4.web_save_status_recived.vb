' Records the result of uploading a GST return's JSON and moves the application on to the next
' step. It writes the reference id, status code, upload method and time through
' SetAndGetGST_EreturnStatus, saves, and then branches on the code returned by SimplfyJsonstatus.
' The branches update the next-action text in a grid, release file-lock and e-return markers, show
' messages and restart frmfbt's status timer. The grids of frmfbt and frmmain are shared state.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Security.Cryptography
Imports TelvaNix.WebInteraction
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction4

    ''' <summary>
    ''' GroupRow below zero skips the grid text update. A success message is shown only when
    ''' gst_show_msg is "YES", ignoring case and spaces.
    ''' </summary>
    Private Sub web_save_status_recived(ByVal FormName As String, ByVal jsonfilepath As String, ByVal Web_referenceid As String,
                                              ByVal web_status As String, ByVal GroupRow As Integer, ByVal gst_show_msg As String, ByVal upload_method As String)
        ' Any runtime error jumps to the handler at the end, which logs it and returns without
        ' rethrowing.
        On Error GoTo Err_Renamed
        Dim instr_out_in_Ewaybill As Object
        Dim chrPos_In_Ewayfile As Object
        Dim intnextcount As Integer
        Dim strdemomsg As String = ""

        ' Status "SE" only records status, method and time, then saves and leaves. No rename,
        ' web-service call, lock release or message follows.
        If SimplfyJsonstatus(web_status) = "SE" Then

            SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS", SimplfyJsonstatus(web_status),,,,, False)
            SetAndGetGST_EreturnStatus("W", FormName, "METHOD", upload_method,,,,, False)
            SetAndGetGST_EreturnStatus("W", FormName, "DT_TM", VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss"),,,,, False)
            GSTSave()
            setflags_forfile_edit(True)
            Exit Sub
        End If

        ' GSP uploads skip the web-service call; every other method sends the form's details
        ' before the JSON file is renamed.
        If UCase(Trim(upload_method)) <> "GSP" Then
            SendDetailsToWebService(FormName)
        End If

        RenameUploadedJsonfile(jsonfilepath, Web_referenceid, FormName)

        SetAndGetGST_EreturnStatus("W", FormName, "JSONREFID", Web_referenceid,,,,, False)
        ' An empty status leaves the stored JSONSTATUS as it was, while the reference id, method
        ' and time are still overwritten.
        If Trim(web_status) <> "" Then
            SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS", SimplfyJsonstatus(web_status),,,,, False) 'uploading done
        End If
        SetAndGetGST_EreturnStatus("W", FormName, "METHOD", upload_method,,,,, False)
        ' In this .NET pattern MMM gives the month abbreviation and HH gives a 24-hour clock.
        SetAndGetGST_EreturnStatus("W", FormName, "DT_TM", Format(Now, "dd-MMM-yyyy HH:mm:ss"),,,,, False)

        ' The key is the method prefixed with "SAVE", for example "SAVEGSP".
        GST_SaveAddInfo(FormName, "SAVE" & upload_method)

        ' A GSP upload that has no status yet only saves here. It shows no message and does not
        ' touch the timer.
        If UCase(Trim(upload_method)) = "GSP" And Trim(web_status) = "" Then
            GSTSave()
            setflags_forfile_edit(True)
            Exit Sub
        End If

        ' Status codes P, PE, ER and IP re-check the file count and refresh the demo counter
        ' label.
        If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "PE" Or
            UCase(Trim(SimplfyJsonstatus(web_status))) = "ER" Or UCase(Trim(SimplfyJsonstatus(web_status))) = "IP" Then
            ValidateGSTFileCount(Replace(frmmain.txtname(Val("11").ToString).Text, " ", ""), get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")))
            Setdemotempcounttolbl()
        End If

        If UCase(Trim(SimplfyJsonstatus(web_status))) = "P" Then
            ' Both calls mark the uploaded rows using the JSONREFID read back from the status just
            ' written.
            frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID")), Nothing, True)

            frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID")), True)
            ' Column 4 of the group row shows the next action. GSTR3B and forms found as a
            ' case-insensitive substring of the SubmitAvoidForms constant get their own text.
            If UCase(Trim(FormName)) = "GSTR3B" Then
                If GroupRow >= 0 Then
                    frmfbt.msfg1.TextMatrix(GroupRow, 4) = "Save/ e-Pay/ Set-off/ File"
                End If
            Else
                If InStr(1, GetGlobalConstantValue("SubmitAvoidForms"), UCase(Trim(FormName)), vbTextCompare) > 0 Then
                    If GroupRow >= 0 Then
                        frmfbt.msfg1.TextMatrix(GroupRow, 4) = "e-Return Upload/File"
                    End If
                Else
                    If GroupRow >= 0 Then
                        frmfbt.msfg1.TextMatrix(GroupRow, 4) = "e-Return Upload/Submit"
                    End If
                End If
            End If
            ' Without frmfbt, the sub-grid is found through frmmain.msfg1. The key at row 7,
            ' column 29 is searched in column 10, and column 17 of that row holds text such as
            ' "x+3". InStr gives 2, Mid from 3 gives "3", and MSFGsw(3) is used.
            If IsFormLoaded("frmfbt") = True Then
                UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, getemptyStr,,, True)
                UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, , True, FormName)
            Else
                instr_out_in_Ewaybill = Trim(frmmain.msfg1.TextMatrix(7, 29))
                chrPos_In_Ewayfile = InStr(1, Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), "+")
                intnextcount = Val(Mid(Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), chrPos_In_Ewayfile + 1))
                UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(intnextcount), FormName, getemptyStr,,, True)
                UpdateAndRemove_eReturnIdentification(frmmain.MSFGsw(intnextcount), , True, FormName)
            End If
            PaprRTN_ChngsMnuVisble(FormName, "Paper Return - All data", True)
            GSTSave()
            setflags_forfile_edit(True)
            ' GSTR is stripped for the message, so "GSTR3B" passes "3B".
            If UCase(Trim(gst_show_msg)) = "YES" Then
                If UCase(Trim(FormName)) = "GSTR3B" Then
                    MsgWelrezo("1811", "formvar", Replace(FormName, "GSTR", ""))
                ElseIf UCase(Trim(FormName)) = "GSTR4" Or UCase(Trim(FormName)) = "GSTR9A" Or
                UCase(Trim(FormName)) = "GSTR9" Or UCase(Trim(FormName)) = "GSTR7" Or UCase(Trim(FormName)) = "GSTRCMP" Then
                    MsgWelrezo("1885", "formvar", Replace(FormName, "GSTR", ""))
                ElseIf UCase(Trim(FormName)) = "GSTR9C" Then
                    MsgWelrezo("2091", "formvar", Replace(FormName, "GSTR", ""))
                ElseIf InStr(1, GetGlobalConstantValue("SubmitAvoidForms"), UCase(Trim(FormName)), vbTextCompare) > 0 Then
                    MsgWelrezo("2503", "formvar", Replace(FormName, "GSTR", ""))
                Else
                    MsgWelrezo("1664", "formvar", Replace(FormName, "GSTR", ""))
                End If
            End If
        ElseIf SimplfyJsonstatus(web_status) = "ER" Then
            If IsFormLoaded("frmfbt") = True Then
                UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, getemptyStr,,, True)
                UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, , True, FormName)
            Else
                instr_out_in_Ewaybill = Trim(frmmain.msfg1.TextMatrix(7, 29))
                chrPos_In_Ewayfile = InStr(1, Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), "+")
                intnextcount = Val(Mid(Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), chrPos_In_Ewayfile + 1))
                UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(intnextcount), FormName, getemptyStr,,, True)
                UpdateAndRemove_eReturnIdentification(frmmain.MSFGsw(intnextcount), , True, FormName)
            End If
        Else
            If SimplfyJsonstatus(web_status) = "PE" Then
                PaprRTN_ChngsMnuVisble(FormName, "Paper Return - All data", True)
            End If
            If IsFormLoaded("frmfbt") = True Then
                UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, FormName, getemptyStr)
            Else
                instr_out_in_Ewaybill = Trim(frmmain.msfg1.TextMatrix(7, 29))
                chrPos_In_Ewayfile = InStr(1, Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), "+")
                intnextcount = Val(Mid(Trim(frmmain.msfg1.TextMatrix(searchforindex(frmmain.msfg1, instr_out_in_Ewaybill, frmmain.msfg1.Rows - 1, 10), 17)), chrPos_In_Ewayfile + 1))
                UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(intnextcount), FormName, getemptyStr)
            End If
            ' For GSTR1 when ay_First_part is 2023, IP does not mark the uploaded rows.
            If UCase(FormName) = "GSTR1" And ay_First_part = 2023 Then
                'do nothig must
            Else
                If SimplfyJsonstatus(web_status) = "IP" Then
                    frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID")), Nothing, True, True)
                End If
            End If
        End If

        ' This runs after every path that did not exit early. P therefore shows 1665 here as well
        ' as any success message above.
        If SimplfyJsonstatus(web_status) = "ER" Then
            MsgWelrezo("1755", "formvar", Replace(FormName, "GSTR", ""))
        Else


            MsgWelrezo("1665", "formvar", Replace(FormName, "GSTR", ""))
        End If
        ' The timer is disabled before its tag changes and then enabled again, so it restarts with
        ' a tag such as "#FORMNAME$GSTR1|#VALUE$0|".
        frmfbt.TmrGSTStatus.Enabled = False
        frmfbt.TmrGSTStatus.Tag = "#FORMNAME$" & FormName & "|#VALUE$0|"
        frmfbt.TmrGSTStatus.Enabled = True

        ' strdemomsg is passed to be filled in, and a box appears only if text came back.
        Setdemotempcounttolbl(True, False, strdemomsg)
        If strdemomsg <> "" Then MsgBoxvb6(strdemomsg, MsgBoxStyle.Information)
        Exit Sub
Err_Renamed:
        ' Errors are logged with their description followed by the procedure name.
        msglog(Err.Description & Space(10) & "web_save_status_recived")
    End Sub

End Module
