' Handles the reply string sent back after an online income-tax return upload, reading each keyed
' value with getArgColVal and writing the results into frmmain's grid msfg1 and its controls.
' ereturn_after_upload_process is the entry point: it records the upload date or acknowledgement
' number, verification details, upload stage and PDF receipts, then saves the open file.
' SaveITRuploadedDate writes the upload date to cell (5,26), and SaveITRupload_acknum later passes
' that cell along with the acknowledgement number, so the date should be saved first.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    Public Sub ereturn_after_upload_process(ByVal DDEstring As String)
        On Error GoTo ErrHandler
        Dim enter_date_um As String
        Dim acknumIsnull As Byte, datematch As Boolean
        Dim ack_num_Defective As String, datereturn_Defective As String
        ' This block runs only when the upload succeeded or a recheck of the return stage was
        ' asked for.
        If UCase(Trim(getArgColVal("ERETURN_SUCCESS", DDEstring))) = "YES" Or UCase(Trim(getArgColVal("RECHECK_RETURN_STAGE", DDEstring))) = "YES" Then
            ' The flag becomes 1 only for a success that carries an acknowledgement number;
            ' otherwise it stays 0 and the date branch below runs.
            If UCase(Trim(getArgColVal("ERETURN_SUCCESS", DDEstring))) = "YES" And Trim(getArgColVal("EFILINGACKNO", DDEstring)) <> "" Then acknumIsnull = 1
            ack_num_Defective = Trim(getArgColVal("EFILINGACKNO", DDEstring))
            If acknumIsnull = 0 Then
                SaveITRuploadedDate(getArgColVal("EFILINGDATE", DDEstring))
                ' For example, itr_alreadyentered "Form3" loses "FORM" case-insensitively, giving
                ' "*ITR 3 e-Return".
                StoreUsedFeatureInFile("*ITR " & Trim(Replace(itr_alreadyentered, "FORM", "", , , vbTextCompare)) & " e-Return", True)
                If UCase(Trim(getArgColVal("RECHECK_RETURN_STAGE", DDEstring))) = "YES" Then
                    SaveITRupload_acknum(ack_num_Defective, True)
                    save_ereturn_stage_and_browser("DIGEST_MATCHED#" & Format(Now, FullDateFormat & " hh:mm:ss"), "CHROME", False, True)
                    datereturn_Defective = Trim(getArgColVal("EFILINGDATE", DDEstring))
                    enter_date_um = frmmain.txtfildate.Text
                    ' The interest total from the original return is copied only when the return
                    ' type cell is not "UPDATED RETURN".
                    If UCase(Trim(frmmain.msfg1.TextMatrix(2, 3))) <> "UPDATED RETURN" Then
                        frmmain.msfg1.TextMatrix(8, 16) = Val(Trim(getArgColVal("TOT_INT_FROM_ORG_RET", DDEstring)))
                    End If
                    If Trim(datereturn_Defective) <> "" And Trim(enter_date_um) <> "" Then
                        ' Both dates are reformatted as dd-mmm-yyyy and compared by day. If they
                        ' differ, the filing-date box takes the date from the reply. Either way
                        ' datematch ends True, so it stays False only when one of the two dates is
                        ' blank.
                        If DateDiff(DateInterval.Day, CDate(VB6.Format((datereturn_Defective), "dd-mmm-yyyy")), CDate(VB6.Format((enter_date_um), "dd-mmm-yyyy"))) = 0 Then datematch = True Else frmmain.txtfildate.Text = VB6.Format((datereturn_Defective), "dd-mmm-yyyy") : datematch = True
                    End If
                Else
                    datematch = True
                    If ay_First_part >= 2021 Then
                        Updateuploadtime_toprowcell(getArgColVal("FORM_NAME", DDEstring), False, "", "")
                    End If
                End If
                If datematch = True Then frmmain.chkfillingdate.CheckState = CheckState.Unchecked
                If UCase(Trim(getArgColVal("RECHECK_RETURN_STAGE", DDEstring))) = "YES" Then MsgWelrezo("2106", "", "", "")
                If Trim(curfile) <> "" Then
                    ' The arguments differ only by year and datematch; their meaning lies inside
                    ' UncheckCurDate.
                    If ay_First_part >= 2020 And datematch = False Then
                        UncheckCurDate(1, False, 0, False)
                    Else
                        UncheckCurDate(0.5, True, 0, False)
                    End If
                End If
            Else
                ' When an acknowledgement number came with the success, only that number is saved
                ' here, with recheck False; no upload date is written.
                SaveITRupload_acknum(ack_num_Defective, False)
            End If
            If UCase(Trim(getArgColVal("ITRV_VERFIED", DDEstring))) = "YES" Then SaveITRV_verfied()
            If Trim(getArgColVal("ITRV_VERFIED_DATE", DDEstring)) <> "" Then SaveITRV_verfied_date(Trim(getArgColVal("ITRV_VERFIED_DATE", DDEstring)))
            If Trim(getArgColVal("AUDIT_FILEPATH", DDEstring)) <> "" Then
                MoveFileToOrgPath_ITRPDF(Trim(getArgColVal("AUDIT_FILEPATH", DDEstring)), Trim(getArgColVal("AY", DDEstring)), Trim(getArgColVal("ITR_TYPE", DDEstring)))
            End If
        End If

        ' The stage flags below are checked even when the upload block above did not run.
        ' STAGELIST differs from STAGE only by passing True as the third argument.
        If UCase(Trim(getArgColVal("ERETURN_STAGE", DDEstring))) = "YES" Then
            save_ereturn_stage_and_browser(UCase(Trim(getArgColVal("STAGEID", DDEstring))), "CHROME", False, False)
        End If

        If UCase(Trim(getArgColVal("ERETURN_STAGELIST", DDEstring))) = "YES" Then
            save_ereturn_stage_and_browser(UCase(Trim(getArgColVal("STAGEID", DDEstring))), "CHROME", True, False)
        End If

        If UCase(Trim(getArgColVal("PDF_RECIPT_ACK_INVALID", DDEstring))) = "YES" Then
            ' The PDF name is the name field in lower case with its spaces removed, followed by
            ' the date field formatted as ddmmyyyy.
            frmEreturnSubmit.NewOpenPdfFile(frmmain, getArgColVal("PDF_FILEPATH", DDEstring), LCase(Replace(UCase(frmmain.txtname(6).Text), " ", "")) & get_required_format(frmmain.txtname(3).Text & ",ddmmyyyy)"), Replace(UCase(frmmain.txtname(6).Text), " ", ""), frmmain.txtname(3).Text, frmmain.txtname(0).Text, False, True, True, True)
            If ay_First_part >= 2023 Then
                modTB.SpecialErrorMsgLog("Failed to read acknum form file", "ereturn_after_upload_process", "PDF_FILEPATH= " & getArgColVal("PDF_FILEPATH", DDEstring) & ",  stage= " & getArgColVal("STAGEID", DDEstring), Nothing, False, False, False, False, -1)
            End If
        End If

        ' EfilingAckNo and ITRVDwndFileType are globals set only for this PDF call. The
        ' acknowledgement number is cleared right after the call, and the file type is cleared at
        ' the end of the routine.
        If UCase(Trim(getArgColVal("PDFRECPT_DWNLD", DDEstring))) = "YES" Then
            EfilingAckNo = Trim(getArgColVal("EFILINGACKNO", DDEstring))
            ITRVDwndFileType = Trim(getArgColVal("ITRVDWNDFILETYPE", DDEstring))
            frmEreturnSubmit.NewOpenPdfFile(frmmain, getArgColVal("DWNLD_FILEPATH", DDEstring), LCase(Replace(UCase(frmmain.txtname(6).Text), " ", "")) & get_required_format(frmmain.txtname(3).Text & ",ddmmyyyy)"), Replace(UCase(frmmain.txtname(6).Text), " ", ""), frmmain.txtname(3).Text, frmmain.txtname(0).Text, False, True, False, False)
            EfilingAckNo = ""
        End If

        If UCase(Trim(getArgColVal("PDF_CONTENT", DDEstring))) <> "" Then
            frmmain.msfg1.TextMatrix(8, 27) = getArgColVal("PDF_CONTENT", DDEstring)
        End If
        ' On an error, the handler logs the message with the routine name, and none of these final
        ' save steps run.
        setflags_forfile_edit(False)
        If curfile <> "" Then frmmain.saveselect(False, "", "", False)
        show_ereturnupload_stage_icon()
        ITRVDwndFileType = ""
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ereturn_after_upload_process", False, True)
    End Sub

    Public Sub SaveITRuploadedDate(Optional ByVal date_of_upload_str As String = "")
        On Error GoTo ErrHandler
        Dim superscript_part As String, argcode As String
        ' The formula yields a return-type label. Before 2013 it gives a digit from 0 to 3; later
        ' it gives a text such as Updated Return, Revised_Defective, Revised_Rectified, Revised,
        ' Defective, Rectified or Original. For example, a 2020 return with X=Revised and
        ' Z=Defective gives Revised_Defective.
        superscript_part = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
        ' A blank date falls back to today's date in FullDateFormat.
        If Trim(date_of_upload_str) = "" Then date_of_upload_str = VB6.Format(Now, FullDateFormat)
        ' The label is wrapped as "%S%label%M%" and passed with "%E%" to GetOrSetArgValue,
        ' together with the date. Cell (5,26) also receives the plain date, which
        ' SaveITRupload_acknum reads.
        frmmain.msfg1.TextMatrix(5, 25) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(5, 25), "%S%" & superscript_part & "%M%", "%E%", "", True, date_of_upload_str)
        frmmain.msfg1.TextMatrix(5, 26) = date_of_upload_str
        frmmain.msfg1.TextMatrix(1, 21) = "N"
        ' "FORM" is replaced after upper-casing, so "Form2" becomes "ITR-2" here and "ITR2" below.
        SendDetailsToWebService(Replace(UCase(itr_alreadyentered), "FORM", "ITR-"))
        If ay_First_part >= 2017 Then
            argcode = save_addl_info(Replace(UCase(itr_alreadyentered), "FORM", "ITR"), True, 0, 0)
            ' Each code returned by save_addl_info is appended to cell (7,15), followed by "|".
            frmmain.msfg1.TextMatrix(7, 15) = frmmain.msfg1.TextMatrix(7, 15) & argcode & "|"
        End If
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveITRuploadedDate", False, True)
    End Sub

    Public Sub SaveITRupload_acknum(ByVal ack_num As String, Optional ByVal is_ereturn_recheck_case As Boolean = False)
        On Error GoTo ErrHandler
        ' A blank acknowledgement number changes nothing.
        If Trim(ack_num) <> "" Then
            frmmain.msfg1.TextMatrix(1, 26) = ack_num
            save_uploaddetailsinfile(ack_num, frmmain.msfg1.TextMatrix(5, 26), is_ereturn_recheck_case)
            ' The two menu captions are reset from their undo wording back to the normal wording.
            If frmmain.mnuRectificationReturn.Text = "&Undo 'rectification'" Then frmmain.mnuRectificationReturn.Text = "Re&ctification Return"
            If frmmain.mnuRectificationDefective.Text = "Undo return u/s 139(9)" Then frmmain.mnuRectificationDefective.Text = "Return u/s 139(9)"
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveITRupload_acknum", False, True)
    End Sub

    Public Sub SaveITRV_verfied()
        On Error GoTo ErrHandler
        ' Sets the verified marker in cell (8,28); nothing ever sets it back.
        frmmain.msfg1.TextMatrix(8, 28) = "YES"
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveITRV_verfied", False, True)
    End Sub

End Module
