' Starts GST invoice downloads through browser automation and re-triggers requests that have gone
' stale. GSTR_Invoice_Dwnlod_Web takes a MENU, TAXFILEOPEN or TIMER call. It may ask the user,
' record a request timestamp in column 35 of the form's group row, and arm frmfbt.TmrGSTJsnDwnload
' with a pipe-delimited Tag. It then builds a command line and picks a LoginToIT_Chrom task.
' GST_CheckAllInvoice_Dwnlod reads those timestamps back and calls GSTR_Invoice_Dwnlod_Web again,
' with TAXFILEOPEN, for the first pending form whose request is more than 20 minutes old.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4

    ''' <summary>
    ''' Routes on the upper-cased, trimmed casetype. Any value other than MENU, TAXFILEOPEN or TIMER
    ''' skips all prompts and goes straight to the Chrome check and launch at the end. Both prompt
    ''' branches can also fall through to that launch.
    ''' </summary>
    Public Sub GSTR_Invoice_Dwnlod_Web(ByVal casetype As String, ByVal FormName As String, Optional ByVal GroupRow As String = "", Optional ByVal ShowInPaperReturn As Boolean = False, Optional ByVal OriginalReqDate As String = "", Optional ByVal Get2APR As Boolean = False, Optional ByVal downloadwithoutrequestcase As Boolean = False, Optional ByRef Is_qrtr As Boolean = False, Optional ByVal Is_xl_dwnld As Boolean = False)
        On Error GoTo err_
        Dim s As String = ""
        Dim cmdline_str As String, str As String
        Dim Month_Val As String
        Dim CaseTyp As String
        Dim FileType, DwnldType As String
        Dim MsgFormName As String
        Dim MsgRes As Byte
        CaseTyp = UCase(Trim(casetype))
        Dim ok As Boolean
        If CaseTyp = "MENU" Then

            ' With downloadwithoutrequestcase set, prompt 1706 is skipped and the answer is taken
            ' as vbYes.
            If downloadwithoutrequestcase = False Then
                If ShowInPaperReturn And Trim(OriginalReqDate) <> "" Then
                    ' In paper-return mode with a known original request date, prompt 1706 only
                    ' appears once three or more whole days have passed. A request made on day 1
                    ' prompts on day 4 (difference 3) but not on day 3 (difference 2), and the
                    ' no-prompt case counts as vbYes.
                    If DateDiff(DateInterval.Day, CDate(VB6.Format(OriginalReqDate, "dd-mmm-yyyy")), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) >= 3 Then
                        MsgRes = MsgWelrezo("1706", "", "", "")
                    Else
                        MsgRes = vbYes
                    End If
                Else
                    MsgRes = MsgWelrezo("1706", "", "", "")
                End If
            Else
                MsgRes = vbYes
            End If
            ' No arms the timer with a Tag and opens the online menu login for the
            ' FORMNAME_INVOICE_REQUEST task, then stops. Cancel stops with nothing scheduled, and
            ' only Yes continues.
            If MsgRes = vbNo Then

                If ShowInPaperReturn Then
                    If Get2APR Then
                        ' Tag entries are "#KEY$value" pairs ended by "|". For FormName "GSTR1"
                        ' without paper mode, the Tag is "#FORMNAME$GSTR1|#VALUE$0|".
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|#GET2APR$YES|"
                    Else
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|"
                    End If
                Else
                    frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|"
                End If
                frmfbt.TmrGSTJsnDwnload.Enabled = True
                GST_OnlineMenuloginBasedonId(UCase(Trim(FormName)) & "_INVOICE_REQUEST", "$GSTFORMNAME%" & FormName & "$GSTFORMNAME%", False, False)
                Exit Sub
            ElseIf MsgRes = vbCancel Then
                Exit Sub
            End If
            If ShowInPaperReturn Then
                If Get2APR Then
                    frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|#GET2APR$YES|"
                Else
                    frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|"
                End If
            Else
                frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|"
            End If
            ' The Tag is written either way, but the timer is only armed for an ordinary request.
            ' Execution then continues to the launch below.
            If downloadwithoutrequestcase = False Then
                frmfbt.TmrGSTJsnDwnload.Enabled = True
            End If

        ElseIf CaseTyp = "TAXFILEOPEN" Or CaseTyp = "TIMER" Then
            ' The Excel path stamps WEB_REQ_XL_DT instead of WEB_REQ_DT, so the scan in
            ' GST_CheckAllInvoice_Dwnlod retries it with Is_xl_dwnld set. For GSTR9 when
            ' ay_First_part is 2021 or later, a No to prompt 2588 schedules a timer retry tagged
            ' GSTR_XL_TIMER and stops.
            If Is_xl_dwnld Then
                Call readwrite_GSTcomp("W", GroupRow, 35, "WEB_REQ_XL_DT", Format(Now, "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, FormName)
                If ay_First_part >= 2021 AndAlso UCase(FormName) = "GSTR9" Then
                    If MsgWelrezo("2588", "", "", "") = vbNo Then
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#GSTR_XL_TIMER$YES|"
                        frmfbt.TmrGSTJsnDwnload.Enabled = True
                        Exit Sub
                    End If

                End If

            Else
                ' Only when ay_First_part is exactly 2021 can GSTR2, GSTR2A and GSTR2B be blocked
                ' by the IS_GSTR2A2B_BLOCK constant. Blocking clears both stored request dates, so
                ' the stale-request scan finds nothing to retry for the row.
                If ay_First_part = 2021 Then


                    If UCase(FormName) = "GSTR2" Or UCase(FormName) = "GSTR2A" Or UCase(FormName) = "GSTR2B" Then
                        s = ""
                        If UCase(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR2A2B_BLOCK", s))) = "YES" Then
                            Call readwrite_GSTcomp("W", CShort(GroupRow), 35, "WEB_REQ_DT", "", "", 0, Nothing, FormName)
                            Call readwrite_GSTcomp("W", CShort(GroupRow), 35, "WEB_REQ_DT_ORG", "", "", 0, Nothing, FormName)
                            Exit Sub
                        End If
                    End If

                End If
                ' This timestamp is what GST_CheckAllInvoice_Dwnlod compares against Now to decide
                ' on a retry. The paper-return and GET2APR flags saved below tell that retry which
                ' arguments to pass back.
                Call readwrite_GSTcomp("W", CShort(GroupRow), 35, "WEB_REQ_DT", Format(Now, "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, FormName)
                If ShowInPaperReturn Then
                    Call readwrite_GSTcomp("W", CShort(GroupRow), 35, "SHOWINPAPERRETURN", "YES", "", 0, Nothing, FormName)
                    If Get2APR Then
                        Call readwrite_GSTcomp("W", CShort(GroupRow), 35, "GET2APR", "YES", "", 0, Nothing, "")
                    End If
                End If
                ' Builds the form name shown in the message. FormName "GSTR2" with paper mode and
                ' Get2APR becomes "GSTR2A", then "GSTR-2A" after the hyphen is inserted.
                If ShowInPaperReturn And Get2APR Then
                    MsgFormName = FormName & "A"
                Else
                    MsgFormName = FormName
                End If
                MsgFormName = Replace(MsgFormName, "GSTR", "GSTR-")
                FileType = "JSON"
                DwnldType = "download and import"
                If UCase(Trim(FormName)) = "GSTR2" Then
                    s = ""
                    Month_Val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", s))))

                    ' GSTR2 switches to an Excel file when ay_First_part is 2022 or later, or is
                    ' 2021 with the current month January to March. A non-quarterly call also
                    ' appends "A" and shortens the wording, so plain "GSTR-2" is shown as
                    ' "GSTR-2A", EXCEL, "download".
                    If ay_First_part >= 2022 Or (ay_First_part = 2021 And (Month_Val = "JANUARY" Or Month_Val = "FEBRUARY" Or Month_Val = "MARCH")) Then
                        FileType = "EXCEL"

                        If Is_qrtr = False Then
                            MsgFormName = MsgFormName & "A"
                            DwnldType = "download"
                        End If

                    End If

                End If


                ' Message 1707 fills the three pipe-separated placeholders in order, and 7 is the
                ' vbNo result. Both answers re-arm the timer with the same Tag, but only No stops
                ' before the launch.
                If MsgWelrezo("1707", "GST_FORM|FILE_TYPE|DWNLD_TYPE", UCase(Trim(MsgFormName)) & "|" & FileType & "|" & DwnldType, "") = 7 Then
                    If ShowInPaperReturn Then
                        If Get2APR Then
                            frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|#GET2APR$YES|"
                        Else
                            frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|"
                        End If
                    Else
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|"
                    End If
                    frmfbt.TmrGSTJsnDwnload.Enabled = True
                    Exit Sub
                End If
                If ShowInPaperReturn Then
                    If Get2APR Then
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|#GET2APR$YES|"
                    Else
                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|" & "#SHOWINPAPERRETURN$YES|"
                    End If
                Else
                    frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & FormName & "|" & "#VALUE$0" & "|"
                End If
                frmfbt.TmrGSTJsnDwnload.Enabled = True

            End If
        End If
        ' If ok is True after this call, nothing is launched. Otherwise ok is False from here and
        ' is reused below as the Excel-route flag.
        ChromeVersionValid(1, False, ok, False, "", False, False, False)
        If ok Then
            Exit Sub
        End If
        ' str carries the basic details and cmdline_str the request parameters. Extra options are
        ' appended as "$KEY%value$KEY%" blocks, matching the format of the $GSTFORMNAME% block
        ' added at launch.
        str = GST_GetBasicDetailsForCmdLine(False, False)
        cmdline_str = GSTreq_CommandLine(8, 0, FormName, 0, "", "", True, "", "", -1, 0)

        If ShowInPaperReturn Then
            cmdline_str = cmdline_str & "$SHOWINPAPERRETURN%YES$SHOWINPAPERRETURN%"
            If Get2APR Then
                cmdline_str = cmdline_str & "$GETPRGSTR2A%YES$GETPRGSTR2A%"
            End If
        End If
        ' Repeats the GSTR2 Excel condition from the prompt branch, because the launch also runs
        ' for MENU and unrecognised case types. When the condition holds, the request is sent as
        ' the GSTR2A Excel request task.
        If UCase(Trim(FormName)) = "GSTR2" And Is_qrtr = False Then
            s = ""
            Month_Val = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", s))))

            If ay_First_part >= 2022 Or (ay_First_part = 2021 And (Month_Val = "JANUARY" Or Month_Val = "FEBRUARY" Or Month_Val = "MARCH")) Then
                ok = True
            End If
        End If


        ' The automation frame is shown only for a plain invoice download, not for the GSTR2 Excel
        ' route or the annual Excel summary.
        If ok = False Then
            If Is_xl_dwnld = False Then
                display_chrome_automation_frame(False, "")
            End If

        End If
        ' Task choice comes in a fixed order: quarterly first, then the GSTR2 Excel request, then
        ' the annual Excel summary, then the plain FORMNAME_INVOICE_DWNLOD. The annual summary
        ' sends only str and the form name, without cmdline_str.
        If Is_qrtr = True Then
            LoginToIT_Chrom(UCase(Trim(FormName)) & "_QRTR_INVOICE_DWNLOD", str & "$GSTFORMNAME%" & FormName & "$GSTFORMNAME%" & cmdline_str, True, False, "", False, "", False)
        Else
            If ok = True Then
                LoginToIT_Chrom("GSTR2A_INVOICE_EXCEL_REQUEST", str & "$GSTFORMNAME%" & FormName & "$GSTFORMNAME%" & cmdline_str & "$GSTR_EXCEL_DOWNLOAD%YES$GSTR_EXCEL_DOWNLOAD%", True, False, "", False, "", False)
            Else
                If Is_xl_dwnld Then
                    LoginToIT_Chrom(UCase(Trim(FormName)) & "_ANNUAL_EXCEL_SUMMARY", str & "$GSTFORMNAME%" & FormName & "$GSTFORMNAME%", True, False, "", False, "", False)
                Else
                    LoginToIT_Chrom(UCase(Trim(FormName)) & "_INVOICE_DWNLOD", str & "$GSTFORMNAME%" & FormName & "$GSTFORMNAME%" & cmdline_str, True, False, "", False, "", False)
                End If
            End If

        End If
        Exit Sub
' Any runtime error is logged with the routine name and not raised again, so the caller carries
' on.
err_:
        Call msglog(Err.Description & Space(10) & "GSTR_Invoice_Dwnlod_Web", False, True)

    End Sub
    ''' <summary>
    ''' Scans the pending GSTR forms and retries at most one stale request, either in the loop or in
    ''' the GSTR-1 check after it, because the first retry in the loop jumps past the remaining
    ''' forms.
    ''' </summary>
    Public Sub GST_CheckAllInvoice_Dwnlod()
        On Error GoTo err_
        Dim FormName As String
        Dim msgvalue As Integer
        Dim all_invc_frm() As String
        Dim i As Integer
        Dim shwrgnum As Integer
        Dim bcol As Boolean
        Dim align_idxcol As String
        Dim Past_Time As String
        Dim modvalue As Byte
        Dim alignstr As String
        Dim Pending_str As String
        Pending_str = ""
        ' Pending_str is read afterwards as comma-separated form suffixes, each of which gets
        ' "GSTR" prefixed. In the GSTANNUAL build, "9A" or "9" is appended according to the
        ' GSTR-9/9A caption.
        Call FormIn_FormsTextbox("GSTR", True, Pending_str)
        If special_sw_name = "GSTANNUAL" Then
            If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                If Trim(Pending_str) = "" Then
                    Pending_str = "9A"
                Else
                    Pending_str = Pending_str & "," & "9A"

                End If
            ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                If Trim(Pending_str) = "" Then
                    Pending_str = "9"
                Else
                    Pending_str = Pending_str & "," & "9"

                End If
            End If
        End If

        all_invc_frm = Split(Trim(Pending_str), ",")
        ' Split on an empty string still yields one element, so an empty list is forced to an
        ' upper bound of -1 and the loop is skipped. For "1,2A" the upper bound is 1 and the loop
        ' checks GSTR1 and GSTR2A.
        If Trim(Pending_str) = "" Then
            msgvalue = -1
        Else
            msgvalue = UBound(all_invc_frm)
        End If
        For i = 0 To msgvalue
            FormName = "GSTR" & all_invc_frm(i)
            If UCase(Trim(FormName)) = "GSTR3B" Then

            Else

                shwrgnum = -1
                shwrgnum = GETRowNum_Group(FormName, Nothing, "", Nothing)


                If shwrgnum <> -1 Then
                    ' A JSONGRPID containing "/" means a second form shares this group row. After
                    ' the first form is handled, FormName becomes the text after the slash and
                    ' control returns to label 00. Clearing bcol first limits this to one extra
                    ' pass.
                    align_idxcol = UCase(Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(shwrgnum, 27)), "JSONGRPID", 3)))
                    If InStr(1, align_idxcol, "/") > 0 Then
                        bcol = True
                    Else
                        bcol = False
                    End If
00:
                    ' The part index from return_part_value selects which of the row's stored
                    ' values belong to this form. It is worked out again on the second pass for
                    ' the new FormName.
                    modvalue = return_part_value(align_idxcol, FormName)

                    Past_Time = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, ""), "WEB_REQ_DT", modvalue))
                    alignstr = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, ""), "SHOWINPAPERRETURN", modvalue))
                    If Trim(Past_Time) <> "" Then
                        ' A stored time of 10:00:00 read at 10:21 gives 21 minutes, which is over
                        ' 20, so the request is relaunched. At 10:20 the difference is exactly 20
                        ' and nothing happens. The saved paper-return and GET2APR flags are passed
                        ' back unchanged.
                        If DateDiff(DateInterval.Minute, CDate(Format(CDate(Past_Time), "dd-MMM-yyyy HH:mm:ss")), CDate(Format(Now, "dd-MMM-yyyy HH:mm:ss"))) > 20 Then
                            If UCase(Trim(alignstr)) = "YES" Then
                                If UCase(Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, ""), "GET2APR", modvalue))) = "YES" Then
                                    Call GSTR_Invoice_Dwnlod_Web("TAXFILEOPEN", FormName, shwrgnum, True, "", True, False, False, False)
                                Else
                                    Call GSTR_Invoice_Dwnlod_Web("TAXFILEOPEN", FormName, shwrgnum, True, "", False, False, False, False)
                                End If


                            Else
                                Call GSTR_Invoice_Dwnlod_Web("TAXFILEOPEN", FormName, shwrgnum, False, "", False, False, False, False)
                            End If
                            GoTo lbl1

                        End If
                    Else
                        ' The Excel request time is only checked when no web request time is
                        ' stored. Unlike the branch above, a retry here does not jump out of the
                        ' loop.
                        Past_Time = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, ""), "WEB_REQ_XL_DT", modvalue))
                        If Trim(Past_Time) <> "" Then

                            If DateDiff("n", Format(CDate(Past_Time), "dd-MMM-yyyy HH:mm:ss"), Format(Now, "dd-MMM-yyyy HH:mm:ss")) > 20 Then
                                Call GSTR_Invoice_Dwnlod_Web("TAXFILEOPEN", FormName, shwrgnum, False, "", False, False, False, True)
                            End If

                        End If
                    End If
                    If bcol = True Then
                        FormName = Mid(align_idxcol, InStr(1, align_idxcol, "/") + 1)
                        bcol = False
                        GoTo 00
                    End If
                End If
            End If

        Next
lbl1:
        ' When a GSTR-1 form is present, the GSTR2 row is checked as well, using part 0. A retry
        ' is only made when both the paper-return and GET2APR flags are YES and the request is
        ' over 20 minutes old.
        If FormIn_FormsTextbox("GSTR-1", False, "") Then
            FormName = "GSTR2"
            shwrgnum = -1
            shwrgnum = GETRowNum_Group(FormName, Nothing, "", Nothing)
            If shwrgnum <> -1 Then


                Past_Time = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, "GSTR2"), "WEB_REQ_DT", 0))
                alignstr = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, "GSTR2"), "SHOWINPAPERRETURN", 0))
                If Trim(Past_Time) <> "" Then
                    If DateDiff(DateInterval.Minute, CDate(Format(CDate(Past_Time), "dd-MMM-yyyy HH:mm:ss")), CDate(Format(Now, "dd-MMM-yyyy HH:mm:ss"))) > 20 Then
                        If UCase(Trim(alignstr)) = "YES" Then
                            If UCase(Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", shwrgnum, 35, "", "", "", 0, Nothing, ""), "GET2APR", 0))) = "YES" Then
                                Call GSTR_Invoice_Dwnlod_Web("TAXFILEOPEN", FormName, shwrgnum, True, "", True, False, False, False)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Exit Sub
' Errors are logged and swallowed, so a failure while checking one form also stops the rest of the
' scan.
err_:
        Call msglog(Err.Description & Space(10) & "GST_CheckAllInvoice_Dwnlod", False, True)
    End Sub

End Module
