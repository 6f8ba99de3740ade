' Records the outcome of online return steps (upload lock, submit, file, offset and reset) in the
' stored return status and in column 4 of the main grid on frmfbt, then saves. GSTR3B is
' special-cased throughout: its status goes into row 2, column 39 through readwrite_GSTcomp. Every
' other form goes through SetAndGetGST_EreturnStatus with the "AFTER_SAVE" mode. Each routine
' writes its status keys first, then adjusts menus and file locks, and calls GSTSave last so all
' earlier writes are persisted together. Errors are logged through msglog with the routine name
' and not rethrown.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.Mail
Partial Module modFunction4

    ''' <summary>
    ''' Reads the JSON generation details, takes the last path listed for FormName, and checks that
    ''' the file exists and its path contains refno. It then re-imports the subtables from that file
    ''' while the GST_B2B_UPLOAD_LOCK formula variable is set. On success it updates modified
    ''' columns for the uploaded rows.
    ''' </summary>
    Private Function GSTR1B2BUploadLock(ByVal FormName As String, ByVal GroupRow As Integer, ByVal returnpart As Integer, ByVal refno As String, ByRef ErrDesc As String) As Boolean
        Dim Joson_path, temp_str As String
        ' Every early exit leaves this False, so True is returned only after the import and row
        ' update both complete.
        GSTR1B2BUploadLock = False

        On Error GoTo ErrHandler

        Joson_path = ""

        temp_str = ModXML.GetOrSet_JsonGenDtls("GETVAL", "")
        'LOCK_ADVJSON>%DP%\ADVJSON\ADVJSON.txt>
        Dim strt As Integer, start As String
        Dim fileslist() As String
        Dim checkno As Integer


        ' The section for a form is delimited as $S$<form>$M$...$E$. For example,
        ' "$S$GSTR1$M$a<>b>x$E$" gives start "a<>b>x", the last entry "b>x", and after the ">" cut
        ' below, the path "b".
        If InStr(1, temp_str, "$S$" & FormName & "$M$", vbTextCompare) > 0 Then
            strt = InStr(1, temp_str, "$S$" & FormName & "$M$", vbTextCompare)
            start = Mid(temp_str, (strt + Len("$S$" & FormName & "$M$")))
            start = Mid(start, 1, InStr(1, start, "$E$", vbTextCompare) - 1)

            fileslist = Split(start, "<>", , vbBinaryCompare)

            ' Split on an empty string still returns one empty element (UBound 0), so an empty
            ' section is checked explicitly and mapped to -1.
            If start = "" Then
                checkno = -1
            Else
                checkno = UBound(fileslist)
            End If
            If checkno <> -1 Then
                Joson_path = fileslist(checkno)
                ' Only the first %DP% token is replaced with data_folder_path, and the match
                ' ignores case.
                Joson_path = Replace(Joson_path, "%DP%", data_folder_path, 1, 1, vbTextCompare)
                If InStr(1, Joson_path, ">", vbBinaryCompare) > 0 Then
                    Joson_path = Mid(Joson_path, 1, InStr(1, Joson_path, ">", vbBinaryCompare) - 1)
                End If
            End If

        End If

        Joson_path = Trim(Joson_path)

        If Joson_path = "" Then
            ErrDesc = "JSON path empty, jsonpath=" & Joson_path
            modFunction.msglog(ErrDesc & Space(10) & "GSTR1B2BUploadLock1", False, True)
            Exit Function

        End If

        ' When the path does not exist as written, one repair is tried: strip leading "%"
        ' characters, or strip leading backslashes until it no longer starts with "\\\", or drop
        ' text before a drive letter. For example, "xx C:\a.txt" has ":\" at position 5, so Mid
        ' from 4 gives "C:\a.txt".
        If Not System.IO.File.Exists(Joson_path) Then
            If InStr(1, Joson_path, "%", vbTextCompare) = 1 Then
                Do While InStr(1, Joson_path, "%", vbTextCompare) = 1
                    Joson_path = Mid(Joson_path, 2)
                Loop
            ElseIf InStr(1, Joson_path, "\\\", vbTextCompare) = 1 Then
                Do While InStr(1, Joson_path, "\\\", vbTextCompare) = 1
                    Joson_path = Mid(Joson_path, 2)
                Loop
            ElseIf InStr(1, Joson_path, ":\", vbTextCompare) > 1 Then
                Joson_path = Mid(Joson_path, InStr(1, Joson_path, ":\", vbTextCompare) - 1)
            End If
            If Not System.IO.File.Exists(Joson_path) Then
                ErrDesc = "JSON path not found, jsonpath=" & Joson_path
                modFunction.msglog(ErrDesc & Space(10) & "GSTR1B2BUploadLock2", False, True)
                Exit Function
            End If

        End If
        ' The reference number is checked whether the path resolved as read or was repaired above.
        If InStr(1, Joson_path, refno, vbTextCompare) = 0 Then
            ErrDesc = "JSON path not of given ref no, jsonpath=" & Joson_path & ", refno=" & refno

            modFunction.msglog(ErrDesc & Space(10) & "GSTR1B2BUploadLock3", False, True)
            Exit Function

        End If

        ' The lock variable is set to 1 before the import and cleared afterwards, and ErrHandler
        ' clears it too, so a failing import does not leave it set.
        ModProcessFormula.EditFormulaVar("GST_B2B_UPLOAD_LOCK", 1, 0)

        'UPDATE TABLE B2B INVOICE.
        ImportGSTAllSubtable_fromJson(GroupRow, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", returnpart)), "", "P*", Joson_path, False, 0, False, False, False, False, "", False, False, Nothing)
        ModProcessFormula.EditFormulaVar("GST_B2B_UPLOAD_LOCK", "", 1)

        My.Forms.frmfbt.UpdtModifiedColForUploadedRows("FORM_" & FormName, refno, False, False, False, True)

        GSTR1B2BUploadLock = True
        Exit Function

ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "GSTR1B2BUploadLock", False, True)
        ModProcessFormula.EditFormulaVar("GST_B2B_UPLOAD_LOCK", "", 1)

    End Function

    ''' <summary>
    ''' Marks a form as submitted ("P") with the upload method and the current time. It relabels the
    ''' group row's next action, hides the paper return menu, releases the file lock and saves.
    ''' </summary>
    Private Sub web_submit_status_received(ByVal FormName As String, ByVal row As Integer, ByVal GroupRow As Integer, ByVal upload_method As String)
        On Error GoTo ErrHandler
        If FormName = "GSTR3B" Then
            ' The caller's row is ignored for GSTR3B, whose status always lives in row 2.
            row = 2
            readwrite_GSTcomp("W", row, 39, "SUBMITSTS", "P", "", 0, Nothing, "")
            readwrite_GSTcomp("W", row, 39, "METHOD", upload_method, "", 0, Nothing, "")
            ' "HH" is a 24-hour hour, so 14:05 is stored as 14:05.
            readwrite_GSTcomp("W", row, 39, "SUB_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, "")
            ' Whether set-off applies decides the next action shown: "e-Payment/Set-off Liability"
            ' when the formula yields "Y", otherwise "File". A negative GroupRow skips the grid
            ' update.
            If ModProcessFormula.get_result_from_formula(My.Forms.frmfbt.msfg1, ModProcessFormula.GetGlobalConstantValue("GSTR3B_OFFSET_APPLICABLE", "")) = "Y" Then
                If GroupRow >= 0 Then My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Payment/Set-off Liability")
            Else
                If GroupRow >= 0 Then My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "File")
            End If

        Else
            SetAndGetGST_EreturnStatus("W", FormName, "SUBMITSTS", "P", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "METHOD", upload_method, -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "SUB_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), -1, "AFTER_SAVE", Nothing, 0, False)

            ' The empty Then branch means forms listed in SubmitAvoidForms keep their current
            ' column 4 label. InStr matches substrings, so a listed "GSTR1E" would also match
            ' FormName "GSTR1".
            If InStr(1, ModProcessFormula.GetGlobalConstantValue("SubmitAvoidForms", ""), UCase(Trim(FormName)), vbTextCompare) > 0 Then
            Else
                If GroupRow >= 0 Then My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "File")
            End If
        End If

        PaprRTN_ChngsMnuVisble(FormName, "Paper return", False)
        GST_SaveAddInfo(FormName, "SUBMIT" & upload_method)
        UpdateAndRemoveFileLockIdentity(My.Forms.frmfbt.msfg1, FormName, "", False, True, False)
        GSTSave()
        Exit Sub

ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "web_submit_status_received", False, True)
    End Sub
    ''' <summary>
    ''' Records a filed return. A non-blank acknowledgement goes to the e-filing MIS, the row is
    ''' marked "Completed", and the status is stored as filed with method, filing time and
    ''' acknowledgement number. The filing time uses filing_date_str when given, otherwise the
    ''' current time.
    ''' </summary>
    Private Sub web_file_status_received(ByVal ackNo As String, ByVal FormName As String, ByVal GroupRow As Integer, ByVal row As Integer, ByVal filing_date_str As String, ByVal upload_method As String)
        On Error GoTo ErrHandler

        If Trim(ackNo) <> "" Then
            Add_To_GST_Efiling_Mis(FormName, "ORIGINAL", ackNo, upload_method)
        End If
        If GroupRow >= 0 Then My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "Completed")
        If FormName = "GSTR3B" Then
            row = 2
            readwrite_GSTcomp("W", row, 39, "FILESTS", "P", "", 0, Nothing, "")
            readwrite_GSTcomp("W", row, 39, "METHOD", upload_method, "", 0, Nothing, "")
            If Trim(filing_date_str) <> "" Then
                ' CDate must be able to parse filing_date_str. If it cannot, control goes to
                ' ErrHandler and the remaining writes and the save are skipped.
                readwrite_GSTcomp("W", row, 39, "F_DT_TM", VB.Format(CDate(Trim(filing_date_str)), "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, "")
            Else
                readwrite_GSTcomp("W", row, 39, "F_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, "")
            End If

            readwrite_GSTcomp("W", row, 39, "FILEACKNO", ackNo, "", 0, Nothing, "")

            Dim quarterly_return As Boolean
            quarterly_return = False
            ' The formula runs on frmmain's grid and returns "Quarterly" only when its nested
            ' conditions hold. Any other result, or a year before 2020, leaves quarterly_return
            ' False.
            If ay_First_part >= 2020 Then
                If UCase(Trim(ModProcessFormula.get_result_from_formula(My.Forms.frmmain.msfg1, "[IF([GETVALF(@0.01.00.00.00.00IN3)]=2020-2021)?" & "[IF([GETVALF(@0.09.00.00.00.00IN23)]=1)?" & "[IF([MID([MWIND()],7,2)]=3)?Quarterly:]:]" & ":[" & "IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN40)]=1)?" & "[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN41)]>0)?Quarterly:]" & ":]]"))) = "QUARTERLY" Then quarterly_return = True

            End If
            Dim tempstring As String
            Dim temprefno As String
            If quarterly_return Then
                ' The month comes from cell (0,3) of frmfbt's grid. When it is a quarter-end
                ' month, the two preceding months' intergrid rows are also marked filed. For
                ' example, "06" builds refs "9.80.04.00.00.00" and "9.80.05.00.00.00". Other
                ' months, or a zero value, update nothing extra.
                tempstring = RetrunMonthNumber(My.Forms.frmfbt.msfg1.get_TextMatrix(0, 3))
                If Val(tempstring) <> 0 Then

                    Select Case tempstring
                        Case "03", "06", "09", "12"

                            temprefno = Replace("9.80.$M$.00.00.00", "$M$", VB6.Format(Val(tempstring) - 2, "00"))
                            find_intergrid_and_update_filing_status(temprefno, upload_method, FormName)

                            temprefno = Replace("9.80.$M$.00.00.00", "$M$", VB6.Format(Val(tempstring) - 1, "00"))
                            find_intergrid_and_update_filing_status(temprefno, upload_method, FormName)

                    End Select
                End If

            End If
            'to update in intergrid GSTR1_3B_TABLES


        ElseIf FormName = "GSTR1E" Then
            Dim rw As String
            ' GSTR1E status is kept under the _1E keys on the row located through the
            ' GSTR1_EXPORTS_ROW constant, with an empty form name.
            rw = searchforindex(My.Forms.frmfbt.msfg1, Trim(ModProcessFormula.GetGlobalConstantValue("GSTR1_EXPORTS_ROW", "")), 0, 0, False, 0, "")
            SetAndGetGST_EreturnStatus("W", "", "FILESTS_1E", "P", rw, "", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", "", "METHOD_1E", upload_method, rw, "", Nothing, 0, False)
            If Trim(filing_date_str) <> "" Then
                SetAndGetGST_EreturnStatus("W", "", "F_DT_TM_1E", VB.Format(CDate(Trim(filing_date_str)), "dd-MMM-yyyy HH:mm:ss"), rw, "", Nothing, 0, False)
            Else
                SetAndGetGST_EreturnStatus("W", "", "F_DT_TM_1E", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), rw, "", Nothing, 0, False)
            End If
            SetAndGetGST_EreturnStatus("W", "", "FILEACKNO_1E", ackNo, rw, "", Nothing, 0, False)
        Else
            SetAndGetGST_EreturnStatus("W", FormName, "FILESTS", "P", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "METHOD", upload_method, -1, "AFTER_SAVE", Nothing, 0, False)
            If Trim(filing_date_str) <> "" Then
                SetAndGetGST_EreturnStatus("W", FormName, "F_DT_TM", VB.Format(CDate(Trim(filing_date_str)), "dd-MMM-yyyy HH:mm:ss"), -1, "AFTER_SAVE", Nothing, 0, False)
            Else
                SetAndGetGST_EreturnStatus("W", FormName, "F_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), -1, "AFTER_SAVE", Nothing, 0, False)
            End If
            SetAndGetGST_EreturnStatus("W", FormName, "FILEACKNO", ackNo, -1, "AFTER_SAVE", Nothing, 0, False)
        End If
        ' GSTR1E does not release the file lock here; every other form does.
        If FormName <> "GSTR1E" Then UpdateAndRemoveFileLockIdentity(My.Forms.frmfbt.msfg1, FormName, "", False, True, False)
        GST_SaveAddInfo(FormName, "FILE" & upload_method)
        GSTSave()

        Exit Sub

ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "web_file_status_received", False, True)

    End Sub
    ''' <summary>
    ''' Records that the offset step was done, with method and current time, then saves. Here
    ''' GroupRow is a String, so CDbl converts it for the check. Non-numeric text raises an error
    ''' that is logged, and nothing is saved.
    ''' </summary>
    Private Sub web_offset_status_received(ByVal FormName As String, ByVal row As Integer, ByVal GroupRow As String, ByVal upload_method As String)
        On Error GoTo ErrHandler
        If FormName = "GSTR3B" Then
            row = 2
            readwrite_GSTcomp("W", row, 39, "OFFSETSTS", "P", "", 0, Nothing, "")
            readwrite_GSTcomp("W", row, 39, "METHOD", upload_method, "", 0, Nothing, "")
            readwrite_GSTcomp("W", row, 39, "OFFSET_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, "")
            If CDbl(GroupRow) >= 0 Then My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "File")
        Else

            SetAndGetGST_EreturnStatus("W", FormName, "OFFSETSTS", "P", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "METHOD", upload_method, -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "OFFSET_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), -1, "AFTER_SAVE", Nothing, 0, False)
        End If
        GSTSave()

        Exit Sub

ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "web_offset_status_received", False, True)
    End Sub

    ''' <summary>
    ''' Undoes a submission after an error or a reset. It clears SUBMITSTS, sets METHOD to "WEB",
    ''' shows the paper return menu again and passes True as the fourth argument to
    ''' UpdateAndRemoveFileLockIdentity.
    ''' </summary>
    Private Sub web_submiterr_reset(ByVal FormName As String, ByVal GroupRow As Integer, ByVal Curtask As String)
        On Error GoTo ErrHandler
        SetAndGetGST_EreturnStatus("W", FormName, "SUBMITSTS", "", -1, "AFTER_SAVE", Nothing, 0, False)
        SetAndGetGST_EreturnStatus("W", FormName, "METHOD", "WEB", -1, "AFTER_SAVE", Nothing, 0, False)
        SetAndGetGST_EreturnStatus("W", FormName, "SUB_DT_TM", VB.Format(Now(), "dd-MMM-yyyy HH:mm:ss"), -1, "AFTER_SAVE", Nothing, 0, False)
        If GroupRow >= 0 Then
            ' "RESET" offers only the upload again. Other tasks offer "Upload/File" for forms in
            ' SubmitAvoidForms, otherwise "Upload/Submit".
            If UCase(Trim(Curtask)) = "RESET" Then
                My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload")
            Else
                If InStr(1, ModProcessFormula.GetGlobalConstantValue("SubmitAvoidForms", ""), UCase(Trim(FormName)), vbTextCompare) > 0 Then
                    My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload/File")
                Else
                    My.Forms.frmfbt.msfg1.set_TextMatrix(GroupRow, 4, "e-Return Upload/Submit")
                End If
            End If
        End If
        PaprRTN_ChngsMnuVisble(FormName, "Paper return", True)
        UpdateAndRemoveFileLockIdentity(My.Forms.frmfbt.msfg1, FormName, "", True, True, False)

        GSTSave()

        Exit Sub

ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "web_submiterr_reset", False, True)
    End Sub
    ''' <summary>
    ''' Returns True when either OFFSETSTS or SUBMITSTS is "P". In that case it first sets
    ''' JSONUPLOAD to "GETRET" and saves. Otherwise, or on error, the function's default False is
    ''' returned.
    ''' </summary>
    Private Function is_offset_submit_alreadydn(ByVal FormName As String) As Boolean
        On Error GoTo ErrHandler

        If Trim(SetAndGetGST_EreturnStatus("R", FormName, "OFFSETSTS", "", -1, "", Nothing, 0, False)) = "P" Or SetAndGetGST_EreturnStatus("R", FormName, "SUBMITSTS", "", -1, "AFTER_SAVE", Nothing, 0, False) = "P" Then
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
            GSTSave()
            Return True
        End If

        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "is_offset_submit_alreadydn", False, True)

    End Function
    ''' <summary>
    ''' Requests the return summary, records JSONUPLOAD as "GSTSUM", and then drives the next step
    ''' by invoking cmdGSTnext_Click directly.
    ''' </summary>
    Private Sub Gsp_summary_req(ByVal FormName As String, ByVal GSTIN As String, ByVal ReqID As String)
        On Error GoTo ErrHandler

        ' A Tag of "Summary" skips the whole request. The Tag is set just before the simulated
        ' click and cleared after it, so any call made while that click runs is skipped.
        If My.Forms.frmblankforms.cmdGSTnext.Tag <> "Summary" Then
            If GST_Getrequest("", 0, 3, FormName, "", My.Forms.frmblankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "", -1, "", 0, 0) = True Then

                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GSTSUM", -1, "AFTER_SAVE", Nothing, 0, False)
                show_response_GSP("Summary is downloaded.", False)
                GSTEreturnLog(GSTIN, ReqID, "for JSONUPLOAD,status empty case,Get Summary request done.", "Gsp_summary_req", "-")
                My.Forms.frmblankforms.prgbar_GST.Visible = False

                GSTSave()
                setflags_forfile_edit(False)

                If IsFormLoaded("frmblankforms", "") Then
                    My.Forms.frmblankforms.cmdGSTnext.Tag = "Summary"
                    My.Forms.frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs())
                End If
                If IsFormLoaded("frmblankforms", "") Then My.Forms.frmblankforms.cmdGSTnext.Tag = ""
            Else
                GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for 'GSTR1 - Get GSTR1 Summary' has returned false", "Gsp_summary_req", "-")
            End If
        End If

        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "Gsp_summary_req", False, True)
    End Sub

End Module
