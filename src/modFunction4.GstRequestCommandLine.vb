' Builds the tagged parameter string passed to a GST request process, and removes a GSTIN's stored
' login rows. DeleteErrUsr deletes LoginDetails rows for one GSTIN from the static database and,
' if the table exists there, from the common one, choosing the SQL form by a DatabaseType bit.
' GSTreq_CommandLine reads header values from the main grid and form controls. It then picks a
' request id and request type from isSaveType and the sub-window grid, and joins everything as
' $Name%value$Name% pairs. The sek and appkey values go into the ByRef CmdLineArg2 rather than the
' returned string; both routines log errors through msglog instead of raising them.
Partial Module modFunction4
    ''' <summary>
    ''' Removes every LoginDetails row whose GSTIN matches the argument, first in ConStaticMIS and
    ''' then in ConCommonMIS if that table exists; it returns nothing and reports failures only to
    ''' the log.
    ''' </summary>
    Public Sub DeleteErrUsr(ByVal AssesseGSTIN As String)

        On Error GoTo Label
        ' The GSTIN is passed through AsciiEncrypt and then has its spaces removed, so rows are
        ' matched against this transformed value, not the raw text the caller passed.
        AssesseGSTIN = AsciiEncrypt(AssesseGSTIN, 1, "DeleteErrUsr")
        AssesseGSTIN = Replace(AssesseGSTIN, " ", "")
        Dim strQry As String
        ' Bit 0 of DatabaseType selects the plain "Delete from" syntax; otherwise the "Delete *"
        ' form is used. For example, 3 takes the first branch and 2 takes the second.
        If (DatabaseType And 1) = 1 Then
            ' Single quotes are doubled so that a quote in the GSTIN stays inside the SQL string
            ' literal.
            strQry = "Delete from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "' "
            ExecuteQuery(strQry, ConStaticMIS)
            ' The common database may not have LoginDetails, so it is checked before deleting
            ' there; a missing table is skipped silently.
            If CheckTableExist(ConCommonMIS, "LoginDetails", 1) = True Then
                strQry = "Delete from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "' "
                ExecuteQuery(strQry, ConCommonMIS)
            End If
        Else
            strQry = "Delete * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "' "
            ' In this branch, each successful delete is recorded in the updation log; the fifth
            ' argument is False for the static database and True for the common one.
            If ExecuteQuery(strQry, ConStaticMIS) = True Then
                modTB.SaveMisUpdationINUpdationLog("LoginDetails", AssesseGSTIN, "DELETE", "", False, False)
            End If
            If CheckTableExist(ConCommonMIS, "LoginDetails", 0) Then
                strQry = "Delete * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "' "
                If ExecuteQuery(strQry, ConCommonMIS) = True Then
                    modTB.SaveMisUpdationINUpdationLog("LoginDetails", AssesseGSTIN, "DELETE", "", True, False)
                End If
            End If
        End If
        Exit Sub
Label:
        ' The routine name is appended after ten spaces so the log line shows where the error came
        ' from.
        msglog(Err.Description & Space(10) & "DeleteErrUsr", False, True)
    End Sub
    ''' <summary>
    ''' Returns the request parameter string, or "" when it stops early (no username given, blank
    ''' PAN for isSaveType 7) or when an error occurs. ReqID, FormName, returnpart and CmdLineArg2
    ''' are updated for the caller along the way.
    ''' </summary>
    Public Function GSTreq_CommandLine(ByVal isSaveType As Byte, Optional ByRef isSendReq As Byte = 0, Optional ByRef FormName As String = "", Optional ByRef SubwindowClk As Byte = 0, Optional ByVal refid As String = "", Optional ByRef ReqID As String = "", Optional ByRef IsChromeWeb As Boolean = False, Optional ByRef CmdLineArg2 As String = "", Optional ByRef token As String = "", Optional ByVal Rowsltmp As Integer = -1, Optional ByVal returnpart As Byte = 0) As String
        Dim validgstin As String, MACHINELCKDATA As String
        Dim return_period_year As String, rowls1 As Integer, token_tmp As String, rowls As Integer, tmpsrno As String, pcname_val As String
        Dim return_period_month As String, final_query_param As String, FINANCIAL_YEAR_PARAM As String
        Dim state_param As String, data_folder_path As String
        Dim AssesseeName As String
        Dim group_id As String
        Dim fromdt As String, Aadhaar_w_Aadhaar As String
        Dim todt As String
        Dim tin As String, PAN_of_USer As String
        Dim Table_Name As String
        Dim statuscode As String
        Dim tmpSaveType As String, action_reqd As String, trans_id As String
        Dim JSON_UPLOAD_Data As String
        Dim arn_no As String
        Dim Header_R_ROW As String, SplittableGroup As String, Table_Type As String
        Dim ParentGRPID As String
        Dim cmdline_param As String
        Dim NIL_param As String
        Dim REQUNQKEY As String, TaxPeriod_col As String
        Dim CHECK_SPLITTABLEGRPID As String

        tin = ""
        token_tmp = ""
        arn_no = ""
        TaxPeriod_col = ""
        JSON_UPLOAD_Data = ""
        tmpSaveType = ""
        statuscode = ""
        group_id = ""
        REQUNQKEY = ""
        cmdline_param = ""
        trans_id = ""
        action_reqd = ""
        fromdt = ""
        todt = ""
        final_query_param = ""
        Table_Name = ""

        ' Setting the result to "" before the error handler is armed makes every early exit, and
        ' the error path, return an empty string.
        GSTreq_CommandLine = ""
        On Error GoTo Label

        ''header part
        validgstin = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
        ' The period is worked out by the grid formula evaluator. The result is sent both as the
        ' returnperiod tag and as ret_period inside the JSON bodies built below.
        return_period_year = get_result_from_formula(frmmain.msfg1, "S#$X={[MID([MWIND()],7,2)]},$Y={[GETVALF(@0.01.00.00.00.00IN3)]},$Z={[IF($X<4)?[MID($Y,6,4)]:[MID($Y,1,4)]]}E#[IF([MID($Y,1,4)]>2021)?[IF($X=35)?[CONCATSTR(03,[ADD($Z,1)])]:[CONCATSTR($X,$Z)]]:[CONCATSTR($X,$Z)]]")
        state_param = get_result_from_formula(frmmain.msfg1, "[MID([GETVALF(@0.08.00.00.00.00IN22)],1,2)]")

        AssesseeName = frmmain.txtname(xlFilterNoFill).Text
        return_period_month = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        If isSendReq = 1 Then
            ' A month still showing the "Select Month" placeholder is sent as "Annual", but only
            ' when the request is actually being sent.
            If UCase(Trim(return_period_month)) = "SELECT MONTH" Then return_period_month = "Annual"
        End If
        FINANCIAL_YEAR_PARAM = frmmain.txtname(CShort(2)).Text

        Aadhaar_w_Aadhaar = get_result_from_formula(frmmain.msfg1, "[MSGETVALF(GSTOtherInfo,@6.54.22.00.00.00IN3)]")
        PAN_of_USer = Replace(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(GSTOtherInfo,@6.54.24.00.00.00IN3)]"), " ", "")
        tmpsrno = Trim(frmmain.Label1(CShort(13)).Text)

        MACHINELCKDATA = ReadDP_ID()

        ' Tries the stored GST login for this GSTIN first. Only if that gives no username does it
        ' fall back to the GST_USERID_GSP value kept in row 1, column 17 of the main grid, decoded
        ' through password_encryption.
        GetGSTLogin_usernameAndPwd(validgstin, token_tmp, "", "", False, False, False)
        If Trim(token_tmp) = "" Then
            Table_Type = "GST_USERID_GSP"
            NIL_param = getArgColVal(Table_Type, frmmain.msfg1.TextMatrix(1, 17))
            token_tmp = Trim(password_encryption(NIL_param, 1))
        End If

        pcname_val = modTB.pcname()
        Header_R_ROW = RetHD_SlNo(1, 0, "") 'Hdkey

        ' The MAC address is fetched only once, when the shared MACaddress is still empty; later
        ' calls reuse it.
        If MACaddress = "" Then getcurpcmacaddress(False)
        data_folder_path = Miscdb_Folder_Path
        '************************************************************
        '  Common Paramenter Start Point
        '************************************************************
        If IsChromeWeb = True Then
            NIL_param = ""
            REQUNQKEY = key_gen(NIL_param)
            If isSaveType = 2 Then
                ReqID = "All - Get Return Status"
            End If
            If isSaveType = 8 Then
                ReqID = UCase(Trim(FormName)) & " - Get All Invoices"
            End If
            ' This uses the GST data folder path, not Miscdb_Folder_Path, which the full path
            ' below sends as CURRENTUSERDATAPATH.
            cmdline_param = cmdline_param & "$GSTDP%" & GSTdata_folder_path & "$GSTDP%"
            cmdline_param = cmdline_param & "$REQUNQKEY%" & REQUNQKEY & "$REQUNQKEY%"
            cmdline_param = cmdline_param & "$statecode%" & state_param & "$statecode%"
            cmdline_param = cmdline_param & "$Fyear%" & FINANCIAL_YEAR_PARAM & "$Fyear%"
            cmdline_param = cmdline_param & "$ReqID%" & ReqID & "$ReqID%"
            cmdline_param = cmdline_param & "$returnperiod%" & return_period_year & "$returnperiod%"
            GSTreq_CommandLine = cmdline_param
            Exit Function
        End If
        '**********************************************************************************************************
        If isSaveType = 0 Then
            If SubwindowClk = 1 Then
                ' When the parent group names GSTR3BCASH, returnpart is recomputed so the later
                ' key lookups read the matching part of the stored string.
                If InStr(1, getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 3), "GSTR3BCASH") > 0 Then
                    returnpart = return_part_value(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27, "", "", "", 0, Nothing, ""), "PARENTGRPID", 3), "GSTR3BCASH")
                End If
                ReqID = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27, "", "", "", 0, Nothing, ""), "JSONREQID", returnpart)
                REQUNQKEY = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 35, "", "", "", 0, Nothing, ""), "GETUNQKEY", returnpart)
                group_id = ""
            ElseIf SubwindowClk = 2 Then
                ReqID = "All - Get File Details"
                ' A caller-supplied row (anything other than -1) takes priority over the currently
                ' selected sub-window row for the TOKENUNQ lookup.
                If Rowsltmp <> -1 Then
                    REQUNQKEY = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Rowsltmp, 35, "", "", "", 0, Nothing, ""), "TOKENUNQ", returnpart)
                Else
                    REQUNQKEY = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 35, "", "", "", 0, Nothing, ""), "TOKENUNQ", returnpart)
                End If
                cmdline_param = cmdline_param & "$token%" & token & "$token%"
            Else
                rowls = frmfbt.msfg1.Row
                group_id = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", returnpart)
                If FormName = "" Then FormName = group_id
                ' Groups with a non-empty JSONSPL value get "SPL" appended. The child search below
                ' then matches on this suffixed id.
                If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls, 27, "", "", "", 0, Nothing, ""), "JSONSPL", returnpart)) <> "" Then group_id = group_id & "SPL"
                REQUNQKEY = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls, 35, "", "", "", 0, Nothing, ""), "GETUNQKEY", returnpart)
                ReqID = ""
                ' Scans rows below the current one for the first child whose PARENTGRPID list
                ' holds group_id. For example, "/B2B/CDNR/" contains "/CDNR/", but "/CDNRA/" does
                ' not, because the slashes stop partial matches. The comparison ignores case, and
                ' the child's JSONSPL must equal the parent's. If nothing matches, ReqID stays "".
                For rowls1 = rowls + 1 To (frmfbt.msfg1.Rows - 1)
                    ParentGRPID = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowls1, 27), "PARENTGRPID", 3)
                    If InStr(1, "/" & ParentGRPID & "/", "/" & group_id & "/", CompareMethod.Text) > 0 Then
                        SplittableGroup = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls1, 27, "", "", "", 0, Nothing, ""), "JSONSPL", returnpart))
                        CHECK_SPLITTABLEGRPID = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls, 27, "", "", "", 0, Nothing, ""), "JSONSPL", returnpart))
                        If SplittableGroup = CHECK_SPLITTABLEGRPID Then
                            ReqID = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowls1, 27, "", "", "", 0, Nothing, ""), "JSONREQID", returnpart)
                            Exit For
                        End If
                    End If
                Next
            End If
            tmpSaveType = "GET"
        ElseIf isSaveType = 1 And Trim(FormName) <> "" Then
            ReqID = UCase(Trim(FormName)) & " - Save " & UCase(Trim(FormName)) & " data"
            tmpSaveType = "SAVE"
        ElseIf isSaveType = 2 Then
            ReqID = "All - Get Return Status"
            trans_id = refid
            tmpSaveType = "SAVE"
        ElseIf isSaveType = 3 Or isSaveType = 10 Then
            If UCase(Trim(FormName)) = "GSTR3B" Then
                ReqID = UCase(Trim(FormName)) & " - Get " & UCase(Trim(FormName)) & " Details"
            Else
                ReqID = UCase(Trim(FormName)) & " - Get " & UCase(Trim(FormName)) & " Summary"
            End If
            If isSaveType = 10 Then
                tmpSaveType = "SUMMARY_DOWNLD"
            Else
                tmpSaveType = "SAVE"
            End If
        ElseIf isSaveType = 4 Then
            ReqID = UCase(Trim(FormName)) & " - Submit " & UCase(Trim(FormName))
            If UCase(Trim(FormName)) = "GSTR3B" Then ReqID = ReqID & " data"
            ' The submit body is hand-built JSON holding only the GSTIN and period, with no
            ' escaping, so both values are placed in it as they stand.
            JSON_UPLOAD_Data = "{""gstin"": """ & validgstin & """,""ret_period"": """ & return_period_year & """}"
            tmpSaveType = "SAVE"
        ElseIf isSaveType = xlFilterNoFill Then
            ReqID = "All - New Proceed to File"
            ' When isgstr1_nireturn is 1, the proceed-to-file body also carries "isnil": "Y".
            If isgstr1_nireturn = 1 Then
                JSON_UPLOAD_Data = "{""gstin"": """ & validgstin & """,""ret_period"": """ & return_period_year & """,""isnil"": ""Y""}"
            Else
                JSON_UPLOAD_Data = "{""gstin"": """ & validgstin & """,""ret_period"": """ & return_period_year & """}"
            End If
            tmpSaveType = "SAVE"
        ElseIf isSaveType = 6 Then
            ReqID = UCase(Trim(FormName)) & " - File " & UCase(Trim(FormName))
            If UCase(Trim(FormName)) = "GSTR3B" Then ReqID = ReqID & " data"
            tmpSaveType = "SAVE"
        ElseIf isSaveType = 7 Then
            ReqID = "GST_REGISTER_DSC_API"
            ' Without a PAN the user gets message 1673 and the function returns "". The PAN itself
            ' becomes the submit data for this request.
            If Trim(PAN_of_USer) = "" Then MsgWelrezo("1673", "", "", "") : Exit Function
            JSON_UPLOAD_Data = PAN_of_USer
            tmpSaveType = "SAVE"
        ElseIf isSaveType = 9 Then
            ReqID = UCase(Trim(FormName)) & " - Offset Liability " & UCase(Trim(FormName)) & " data"
            tmpSaveType = "OFFSET"
        End If

        If isSendReq = 1 Then
            ' Sending with no known username opens a prompt. impcon is set to 34 as a wait flag.
            ' If the form is already open, events are pumped every 10 ms until other code changes
            ' impcon; otherwise the form is shown modally.
            If Trim(token_tmp) = "" Then
                gst_username_for_gsp = ""
                impcon = 34
                If IsFormLoaded("frmblankforms", "") Then
                    frmblankforms.FraGSTupload.Tag = "DONT-UNLOAD"
                    frmblankforms.Text = "User name"
                    frmblankforms.setFraGSTUsername()
                    Do Until impcon <> 34
                        System.Windows.Forms.Application.DoEvents()
                        Sleep(10)
                    Loop
                Else
                    frmblankforms.ShowDialog()
                    If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
                End If
                If Trim(validgstin) <> "" Then
                    token_tmp = gst_username_for_gsp
                    ' A blank answer from the prompt cancels the request with an empty result. The
                    ' shared username is cleared after use so it is not reused by the next call.
                    If Trim(token_tmp) = "" Then Exit Function
                    gst_username_for_gsp = ""
                    cmdline_param = cmdline_param & "$UserName%" & token_tmp & "$UserName%"
                End If
            End If
            ' Sending always gets a newly generated unique key, replacing any key read from the
            ' grid above.
            REQUNQKEY = key_gen("")
            cmdline_param = cmdline_param & "$WorkType%" & "UPLOADJSON" & "$WorkType%"
        End If
        ' The parameters below are sent on every non-web call. Each value is wrapped in identical
        ' $Name% markers, so a value containing that marker text would break the parsing of its
        ' tag.
        cmdline_param = cmdline_param & "$GSTIN%" & validgstin & "$GSTIN%"
        cmdline_param = cmdline_param & "$returnperiod%" & return_period_year & "$returnperiod%"
        cmdline_param = cmdline_param & "$statecode%" & state_param & "$statecode%"
        cmdline_param = cmdline_param & "$AsseesseName%" & AssesseeName & "$AsseesseName%"
        cmdline_param = cmdline_param & "$Month%" & return_period_month & "$Month%" ''parameterised month for return
        cmdline_param = cmdline_param & "$Fyear%" & FINANCIAL_YEAR_PARAM & "$Fyear%"
        cmdline_param = cmdline_param & "$aadhaar%" & Aadhaar_w_Aadhaar & "$aadhaar%"
        cmdline_param = cmdline_param & "$pan%" & PAN_of_USer & "$pan%"
        cmdline_param = cmdline_param & "$Slno%" & tmpsrno & "$Slno%"
        cmdline_param = cmdline_param & "$DataPath_ID%" & MACHINELCKDATA & "$DataPath_ID%"
        If Trim(token_tmp) <> "" Then
            cmdline_param = cmdline_param & "$UserName%" & token_tmp & "$UserName%"
        End If
        cmdline_param = cmdline_param & "$ReqType%" & tmpSaveType & "$ReqType%"
        cmdline_param = cmdline_param & "$trans_id%" & trans_id & "$trans_id%"
        cmdline_param = cmdline_param & "$submit_Data%" & JSON_UPLOAD_Data & "$submit_Data%"
        cmdline_param = cmdline_param & "$GroupID%" & group_id & "$GroupID%"
        cmdline_param = cmdline_param & "$REQUNQKEY%" & REQUNQKEY & "$REQUNQKEY%"
        ' ReqID is sent only when there is no group id; grouped GET requests are identified by
        ' GroupID instead.
        If Trim(group_id) = "" Then
            cmdline_param = cmdline_param & "$ReqID%" & ReqID & "$ReqID%"
        End If
        ' These tags are always written, even when their variables are still "" from the start of
        ' the function, so each request carries the same tag set.
        cmdline_param = cmdline_param & "$action_required%" & action_reqd & "$action_required%"
        cmdline_param = cmdline_param & "$PCName%" & pcname_val & "$PCName%"
        cmdline_param = cmdline_param & "$Hdkey%" & Header_R_ROW & "$Hdkey%"
        cmdline_param = cmdline_param & "$MACaddress%" & MACaddress & "$MACaddress%"
        cmdline_param = cmdline_param & "$CURRENTUSERDATAPATH%" & Miscdb_Folder_Path & "$CURRENTUSERDATAPATH%"
        cmdline_param = cmdline_param & "$ctin%" & tin & "$ctin%"
        cmdline_param = cmdline_param & "$fr_dt%" & fromdt & "$fr_dt%"
        cmdline_param = cmdline_param & "$to_dt%" & todt & "$to_dt%"
        cmdline_param = cmdline_param & "$status_filter%" & statuscode & "$status_filter%"
        cmdline_param = cmdline_param & "$finalparam%" & final_query_param & "$finalparam%"
        cmdline_param = cmdline_param & "$ackNo%" & arn_no & "$ackNo%"
        cmdline_param = cmdline_param & "$tax_prd%" & TaxPeriod_col & "$tax_prd%"
        cmdline_param = cmdline_param & "$form_id%" & Table_Name & "$form_id%"
        cmdline_param = cmdline_param & "$batchno%" & batchno & "$batchno%"
        cmdline_param = cmdline_param & "$SOFTWARE%" & "Welrezo - GST" & "$SOFTWARE%"
        ' The auth token is read from row 8, column 2 of the main grid and passed through
        ' AsciiEncrypt in mode 0 before it goes into the returned string.
        cmdline_param = cmdline_param & "$authtoken%" & AsciiEncrypt(getArgColVal("GST_AUTHTOKEN", frmmain.msfg1.TextMatrix(8, 2)), 0, "GSTreq_CommandLine_1") & "$authtoken%"
        ' sek and appkey are appended to CmdLineArg2, not assigned to it, so the caller must pass
        ' it empty to avoid repeated tags.
        CmdLineArg2 = CmdLineArg2 & "$sek%" & AsciiEncrypt(getArgColVal("GST_SEK", frmmain.msfg1.TextMatrix(8, 2)), 0, "GSTreq_CommandLine_2") & "$sek%"
        CmdLineArg2 = CmdLineArg2 & "$appkey%" & AsciiEncrypt(getArgColVal("GST_APPKEY", frmmain.msfg1.TextMatrix(8, 2)), 0, "GSTreq_CommandLine_3") & "$appkey%"
        cmdline_param = cmdline_param & "$FormName%" & Trim(FormName) & "$FormName%"
        GSTreq_CommandLine = cmdline_param
        Exit Function
Label:
        ' On any runtime error the result stays "" from the start of the function, and only the
        ' log records the failure.
        msglog(Err.Description & Space(10) & "GSTreq_CommandLine", False, True)
    End Function
End Module
