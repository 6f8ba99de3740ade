' Builds a delimited command string for the browser-driven e-return submission from grid formulas,
' settings and the filing XML, then hands it to LoginToIT_Chrom. It also supplies small helpers: a
' date-of-birth lookup, tag extraction from raw XML text, bringing a child form to front, and
' hard-disk identifier reads. ChromeEreturnSubmit sets the shared everification_now to 0 before
' showing frmmisadop and reads it once the dialog closes; that value picks the verification path
' and is reset to 0 later in the submission. The submission also clears serverdate and servertime
' after copying them into the command. Each routine logs errors by procedure name instead of
' raising them.
Partial Module modFunction4
    Public everification_now As Byte

    ''' <summary>
    ''' Returns the date of birth for a PAN as DD/MM/YYYY text, or an empty string. The grid's DOB
    ''' formula is tried first only when the PAN matches txtname(6), ignoring spaces and case; a
    ''' blank result falls back to the MIS data lookup.
    ''' </summary>
    Public Function Get_DOB_CurUser(PANStr1 As String) As String
        On Error GoTo ErrHandler
        Get_DOB_CurUser = ""
        Dim Str_tmp As String : Str_tmp = ""
        If UCase(Replace(frmmain.txtname(6).Text, " ", "")) = UCase(Replace(Trim(PANStr1), " ", "")) Then
            Dim frow_bkp As Integer
            ' The formula evaluator works from the shared frow, so it is forced to 0 for this
            ' evaluation and restored afterwards to keep the caller's row position.
            frow_bkp = frow : frow = 0
            Str_tmp = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DOBFormula", ""))
            frow = frow_bkp
        End If
        If Trim(Str_tmp) = "" Then Str_tmp = get_set_MIS_Data(PANStr1, "", False, "", "")
        If Trim(Str_tmp) <> "" Then
            ' The date and a format spec ending in a closing parenthesis form the argument text
            ' for get_required_format, e.g. 05/03/1980 becomes 05/03/1980,DD\/MM\/YYYY).
            Str_tmp = get_required_format(Str_tmp & ",DD\/MM\/YYYY)")
            Get_DOB_CurUser = Str_tmp
        Else
            Get_DOB_CurUser = ""
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Get_DOB_CurUser", False, True)
    End Function
    ''' <summary>
    ''' Returns an empty string on every path; the real output is the command passed to
    ''' LoginToIT_Chrom. Each value sits between a repeated marker, e.g. form ITR-6 gives
    ''' $FORM_NAME%ITR-6$FORM_NAME%.
    ''' </summary>
    Public Function ChromeEreturnSubmit(xmlfilepath As String) As String
        On Error GoTo ErrHandler
        ChromeEreturnSubmit = ""
        Dim Autoit3_cmd As String : Autoit3_cmd = ""
        Dim form_nm As String : form_nm = Get_Info_From_XML(xmlfilepath, "FormName")
        Dim msgtitle As String : msgtitle = ""

        Dim detach_chrom As Boolean : detach_chrom = False
        Dim detach_chrom_webURL As String : detach_chrom_webURL = ""
        Dim detach_chrom_frmindex As Boolean : detach_chrom_frmindex = False
        Dim open_in_webview As Boolean

        Dim psseverify As Byte
        Dim ISEVC As String : ISEVC = ""
        ' When the digital-sign formula gives Y, the user confirms with message 2550 and the mode
        ' is EVC. Otherwise everification_now after the dialog decides: 0 cancels, 1 is EVC with
        ' option 1, and 4 adds option 4. Any other value continues without an option tag.
        If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("EVERFICATION_APPLICABLE", "")))) = "YES" Then
            If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DigitalSignChk", "")))) = "Y" Then psseverify = 1
            If psseverify = 1 Then
                If MsgWelrezo("2550", "", "", "") = vbNo Then
                    ' Declining unticks the current date and stops before any command is built.
                    Call UncheckCurDate(1, False, 0, False)
                    Exit Function
                Else
                    ISEVC = "EVC"
                End If
            Else
                everification_now = 0
                ' misdopload stays 2 only while the dialog is open and is reset to 0 afterwards.
                ' The form is disposed if it is no longer loaded.
                misdopload = 2 : frmmisadop.ShowDialog() : If Not IsFormLoaded("frmmisadop", "") Then frmmisadop.Dispose()
                misdopload = 0
                If everification_now = 0 Then
                    Call UncheckCurDate(1, False, 0, False)
                    Exit Function
                ElseIf everification_now = 1 Then
                    ISEVC = "EVC"
                    Autoit3_cmd &= ChromeCmdlineformat(1, "E_VRFCTN_OPTN", "")
                ElseIf everification_now = 4 Then
                    Autoit3_cmd &= ChromeCmdlineformat(4, "E_VRFCTN_OPTN", "")
                End If
            End If
        End If

        Dim auto_itr_down As String : auto_itr_down = UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTO_ITRV_DOWNLOAD", 0, False, "", False)))
        Autoit3_cmd &= "$XMLPATH%" & xmlfilepath & "$XMLPATH%$FORM_NAME%" & form_nm & "$FORM_NAME%$ISEVC%" & ISEVC & "$ISEVC%"
        Autoit3_cmd &= "$ITRV_DWND%" & auto_itr_down & "$ITRV_DWND%$AY%" & AssYear & "$AY%"
        Autoit3_cmd &= "$AUDIT_DWND%" & UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTO_AUDIT_DOWNLOAD", 0, False, "", False))) & "$AUDIT_DWND%"


        Autoit3_cmd &= "$AUDIT44AB_REQ%" & Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Audited_UnderSec44AB", ""))) & "$AUDIT44AB_REQ%"
        Autoit3_cmd &= "$AUDIT92E_REQ%" & Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Audited_UnderSec92E", ""))) & "$AUDIT92E_REQ%"
        Autoit3_cmd &= "$EVC_CONDITIONS_SATISFIED%NO$EVC_CONDITIONS_SATISFIED%"

        ' The first four characters of field @0.01.00.00.00.00IN3 are compared against successive
        ' thresholds, and each band reads a different form field. In the last band, the value
        ' 139(1) seventh proviso is reported as 139.
        Dim fsect As String = get_result_from_formula(frmmain.msfg1,
            "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" &
            "[IF([GETSTR(ITRDET,CURITR)]=7)?" &
            "[FORM1GETVALF(@1.00.04.00.00.00IN2)]:" &
            "[FORM1GETVALF(@1.00.01.00.00.00IN2)]]:" &
            "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2016)?" &
            "[FORM1GETVALF(@1.00.01.00.00.00IN2)]:" &
            "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2019)?" &
            "[FORM1GETVALF(@1.03.05.00.00.00IN2)]:" &
            "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(1) seventh proviso)?" &
            "139:[FORM1GETVALF(@1.04.01.00.00.00IN2)]]]]]")
        ' Both 119(2)(b) and 92CD send the section and an order date; only 119(2)(b) also yields
        ' an order number. Any other section sends the Is1192bApplicable result instead.
        If UCase(Trim(fsect)) = "U/S 119(2)(B)" Or UCase(Trim(fsect)) = "92CD" Then
            Autoit3_cmd &= "$FILING_SECTION%" & fsect & "$FILING_SECTION%"

            Autoit3_cmd &= "$1192B_ORDERNUMBER%" & get_result_from_formula(frmmain.msfg1,
                  "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                  "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?" &
                  "[FORM1GETVALF(@1.05.05.00.00.00IN2)]:" &
                  "]:" &
                  "]") & "$1192B_ORDERNUMBER%"
            Autoit3_cmd &= "$1192B_ORDERDATE%" & get_result_from_formula(frmmain.msfg1,
                    "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                  "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?" &
                  "[FORM1GETVALF(@1.05.07.00.00.00IN2)]:" &
                  "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=92CD)?" &
                  "[FORM1GETVALF(@1.05.07.00.00.00IN2)]:" &
                  "]]:" &
                  "]") & "$1192B_ORDERDATE%"
        Else
            Autoit3_cmd &= "$AUDIT92CD_REQ%" & Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Is1192bApplicable", ""))) & "$AUDIT92CD_REQ%"
        End If
        Autoit3_cmd &= "$FILINGTYPE%" & Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Ereturn_FilingType", ""))) & "$FILINGTYPE%"

        Autoit3_cmd &= ChromeCmdlineformat(frmmain.txtfildate.Text, "DATEOFFILING", "")
        Autoit3_cmd &= ChromeCmdlineformat(serverdate, "SERVEDATE", "")
        Autoit3_cmd &= ChromeCmdlineformat(servertime, "SERVERTIM", "")

        Autoit3_cmd &= ChromeCmdlineformat(Trim(frmmain.msfg1.TextMatrix(8, xlFilterNoFill)), "DIGEST_STR", "")

        Autoit3_cmd &= ChromeCmdlineformat(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Ereturn_IsOriginal", ""))), "ISORIGINAL", "")
        ' A 3 left in everification_now forces the digital-sign flag to Y, whatever the grid
        ' formula says.
        If everification_now = 3 Then
            Autoit3_cmd &= ChromeCmdlineformat("Y", "DIGITALSIGNCHK", "")
        Else
            Autoit3_cmd &= ChromeCmdlineformat(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DigitalSignChk", ""))), "DIGITALSIGNCHK", "")
        End If

        ' The reset means the next call starts from 0. The server date and time are cleared once
        ' they have been copied into the command.
        everification_now = 0
        serverdate = "" : servertime = "" 'global variables from EVC get response xml data
        Dim eret_type As String : eret_type = "ERETURNSUBMIT"
        ' With a section present, the submit type is chosen in this order: DEFECTIVE in cell
        ' (6,9), then RECTIFIED in (2,4), then TRUE in (9,10), then any section other than 139,
        ' 119(2)(b), 92CD and 139(8A). For example, section 148 gives ERETURNSUBMIT_OTHERSECTION,
        ' while an unlisted section shows message 2214 and stops.
        If fsect <> "" Then
            If UCase(Trim(frmmain.msfg1.TextMatrix(6, 9))) = "DEFECTIVE" Then
                eret_type = "ERETURNSUBMIT_OTHERSECTION"
                Autoit3_cmd &= "$FILINGSECT%" & fsect & "$FILINGSECT%"
                Autoit3_cmd &= "$DEFECTRECTIFIED%YES$DEFECTRECTIFIED%"
            ElseIf UCase(frmmain.msfg1.TextMatrix(2, 4)) = "RECTIFIED" Then
                eret_type = "RECTIFICATION_RETURN"
            ElseIf UCase(Trim(frmmain.msfg1.TextMatrix(9, 10))) = "TRUE" Then
                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "ERETURNSUBMIT_DEFECTIVEUPDATEDRETURN", False, "") Then Exit Function
                eret_type = "ERETURNSUBMIT_OTHERSECTION"
                Autoit3_cmd &= "$FILINGSECT%" & fsect & "$FILINGSECT%"
                Autoit3_cmd &= "$DEFECTIVEUPDATEDRETURN%YES$DEFECTIVEUPDATEDRETURN%"
            ElseIf Trim(fsect) <> "139" And UCase(Trim(fsect)) <> "U/S 119(2)(B)" And UCase(Trim(fsect)) <> "92CD" And UCase(Trim(fsect)) <> "139(8A) - UPDATED RETURN" Then
                eret_type = "ERETURNSUBMIT_OTHERSECTION"
                Autoit3_cmd &= "$FILINGSECT%" & fsect & "$FILINGSECT%"
                If Trim(fsect) <> "148" And Trim(fsect) <> "142(1)" And UCase(Trim(fsect)) <> "153C R/W 153A" And UCase(Trim(fsect)) <> "153A" And UCase(Trim(fsect)) <> "170A" Then
                    MsgWelrezo("2214", "", "", "")
                    Exit Function
                End If
                ' For ITR-6 under 170A, once ay_First_part reaches the threshold, the dedicated
                ' 170A type replaces OTHERSECTION.
                If ay_First_part >= 2020 And form_nm = "ITR-6" And Trim(fsect) = "170A" Then
                    eret_type = "ERETURNSUBMIT_170A"
                End If
            End If

            ' The block key joins type, _SEC_ and section, e.g. ERETURNSUBMIT_SEC_139. msgtitle is
            ' only filled here, so without a section the webview path is never taken.
            If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", eret_type & "_SEC_" & fsect, False, "") Then Exit Function
            If frmmain.decide_browser_or_block("DEFAULT_BROWSER_ERETURN", "ERETURNSUBMIT", msgtitle) Then Exit Function
        End If

        ' For individuals, name parts from row 3 are sent only when cell (3,24) is 1, and the
        ' prefill-name flag is always sent. The efiling table is updated for every status in this
        ' range.
        If Not ay_First_part < 2021 Then
            If UCase(Trim(select_status)) = "INDIVIDUAL" Then
                If Val(frmmain.msfg1.TextMatrix(3, 24)) = 1 Then
                    Autoit3_cmd &= ChromeCmdlineformat(frmmain.msfg1.TextMatrix(3, 21), "FIRST_NAME_STR", "")
                    Autoit3_cmd &= ChromeCmdlineformat(frmmain.msfg1.TextMatrix(3, 22), "MIDDLE_NAME_STR", "")
                    Autoit3_cmd &= ChromeCmdlineformat(frmmain.msfg1.TextMatrix(3, 23), "LAST_NAME_STR", "")
                End If
                Autoit3_cmd &= ChromeCmdlineformat("YES", "GET_NAME_FROM_PREFILL_JSON", "")
            End If
            updateEfilingTable("", UCase(frmmain.txtname(6).Text), "", "", AssYear, False, Nothing, True)
        End If

        ' A non-empty (8,9) is appended to (8,30) after a pipe, so repeated submissions accumulate
        ' entries there.
        If Trim(frmmain.msfg1.TextMatrix(8, 9)) <> "" Then
            frmmain.msfg1.TextMatrix(8, 30) = frmmain.msfg1.TextMatrix(8, 30) & "|" & frmmain.msfg1.TextMatrix(8, 9)
        End If
        ' Only the plain and 170A submit types carry the filing type from cell (2,3).
        If UCase(Trim(eret_type)) <> "ERETURNSUBMIT_OTHERSECTION" AndAlso UCase(Trim(eret_type)) <> "RECTIFICATION_RETURN" Then
            Autoit3_cmd &= ChromeCmdlineformat(frmmain.msfg1.TextMatrix(2, 3), "FILINGTYPEINTAXFILE", "")
        End If

        ' Webview is used only when the browser-choice title matches and can_continue_in_Webview
        ' agrees. In that case the browser is launched detached at the fixed income-tax site.
        If msgtitle = "WELREZO BROWSER 2.0" AndAlso frmmain.can_continue_in_Webview() Then open_in_webview = True
        If open_in_webview = True Then
            detach_chrom = True
            detach_chrom_webURL = "incometax.gov.in"
            detach_chrom_frmindex = True
        End If

        LoginToIT_Chrom(eret_type, Autoit3_cmd, False, False, "", detach_chrom, detach_chrom_webURL, detach_chrom_frmindex)

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ChromeEreturnSubmit", False, True)
    End Function
    ''' <summary>
    ''' Returns the text between the first exact &lt;key&gt; tag and the next matching closing tag,
    ''' or empty when either is absent. No XML parsing is done, so a tag written with attributes is
    ''' not found. Example: &lt;a&gt;5&lt;/a&gt; with key a gives 5.
    ''' </summary>
    Public Function GetXmlKeyVal(ByRef strXml As String, ByRef keyval As String) As String
        On Error GoTo ErrHandler
        Dim first As Integer
        Dim last As Integer
        Dim key_value As String : key_value = ""
        first = InStr(strXml, "<" & keyval & ">")
        If first > 0 Then
            first = first + Len("<" & keyval & ">")
            ' last stays 0 unless an opening tag was found, which makes the check below fail
            ' cleanly.
            last = InStr(first, strXml, "</" & keyval & ">")
        End If
        If (first > 0) And (last > 0) Then
            key_value = Mid(strXml, first, last - first)
        End If
        GetXmlKeyVal = key_value
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetXmlKeyVal", False, True)
    End Function
    ''' <summary>
    ''' Brings the loaded child form named by CurActiveForm to the front. Any other name, or a form
    ''' that is not loaded, leaves the window order unchanged.
    ''' </summary>
    Public Sub midChildTabAvoid()
        On Error GoTo ErrHandler
        If CurActiveForm = "FRMFORMS" Then
            If IsFormLoaded("FRMFORMS", "") Then
                frmforms.BringToFront()
            End If
        ElseIf CurActiveForm = "FRMFBT" Then
            If IsFormLoaded("FRMFBT", "") Then
                frmfbt.BringToFront()
            End If
        ElseIf CurActiveForm = "FRMTB" Then
            If IsFormLoaded("FRMTB", "") Then
                frmTB.BringToFront()
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "midChildTabAvoid", False, True)
    End Sub
    Public Function RetHD_SlNo(Optional ByVal IsLocal As Byte = 0, Optional ByVal WriteJpg As Byte = 0, Optional ByVal NetWrk_Path As String = "") As String
        On Error GoTo ErrHandler
        ' Passes the three arguments straight through to CommonObj; on error the failure is logged
        ' and the result is empty.
        RetHD_SlNo = CommonObj.RetHD_SlNo_fromdotnet(IsLocal, WriteJpg, NetWrk_Path)
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RetHD_SlNo", False, True)
    End Function
    Public Function GetHDKeyFromDll(ByRef DiskNum As Integer, ByVal SCSITargetId As Integer) As String
        Dim J As Integer, K As Integer
        On Error GoTo ErrHandler
        Dim sKey As String : sKey = ""
        ' J and K are passed still at their default of 0, together with the caller's disk number
        ' and SCSI target.
        GetHDKeyFromDll = getHardDriveComputerID(J, K, DiskNum, SCSITargetId)
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetHDKeyFromDll", False, True)
    End Function

End Module
