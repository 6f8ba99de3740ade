' Handles the last step of a GST e-return filing flow, plus a menu-block check driven by a rule
' list fetched from the web. The proceed-to-file handler reads a downloaded JSON response and
' records the status through SetAndGetGST_EreturnStatus. It then saves with GSTSave, moves the
' file with MoveToImportedFldr and branches on the status code. P advances frmblankforms, IP
' leaves a pending marker, and other codes clear the request keys and may produce a paper return.
' CheckMethodtypefromweb first calls check_and_Download_blockdetails_fromweb, which fills the
' shared grid MDIItax.msfgblockcheck from a cached file or the web, and then scans its rules for
' one matching the current menu, return and month.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module modFunction4


    ''' <summary>
    ''' The function's own name is never assigned, and blnReturn is never set, so the caller gets
    ''' False on every path, including the error handler.
    ''' </summary>
    Private Function gsp_proceedtofile_returnstaus_recived(ByVal FormName As String, ByVal ReqID As String, ByVal GSTIN As String, ByVal Json_Downloadfile As String, ByVal returnpart As Byte) As Boolean
        On Error GoTo ErrHandler
        Dim Errmsg As String
        Dim ErrCode As String
        Dim StatusCd As String = ""
        Dim Status As String
        Dim InvData As String
        Dim StrFilePath As String
        Dim fs As FileSystemObject
        Dim i As Integer
        fs = New FileSystemObject
        Dim RetCode As String
        Dim blnReturn As Boolean
        Dim strArray() As String
        If fs.FileExists(Json_Downloadfile) Then
            ' A status_cd of "0" marks an error response, which is handled in full here and
            ' returns early. Any other value falls through to the status branches below.
            RetCode = Trim(ReadJsonFile_TagValue(Json_Downloadfile, """status_cd"":"))
            If Trim(RetCode) = "0" Then
                Errmsg = ReadJsonFile_TagValue(Json_Downloadfile, """message"":")
                ErrCode = ReadJsonFile_TagValue(Json_Downloadfile, """error_cd"":")
                GSTEreturnLog(GSTIN, ReqID, "Errmsg:" + Errmsg + " ErrCode:" + ErrCode, "gsp_proceedtofile_returnstaus_recived", "-")
                ' The five message pieces are joined with String.Concat. The text comes from
                ' GetResponseText, which receives both the error code and the raw message.
                ReDim strArray(4)
                strArray(0) = "Error Code: "
                strArray(1) = ErrCode
                strArray(2) = ". Error: "
                strArray(3) = GetResponseText(ErrCode, Errmsg)
                strArray(4) = vbNewLine & "Please try after sometime. If error repeats, please contact Welrezo customer care."
                show_response_GSP(String.Concat(strArray), True)

                frmblankforms.prgbar_GST.Visible = False
                ' Clearing JSONUPLOAD, JSONREQUNQKEY and JSONREQID resets the pending request so
                ' the next attempt starts over. The JSONREQID write also carries returnpart and
                ' the AFTER_SAVE flag.
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart)
                GSTSave()
                fs = Nothing
                ' This early exit skips MoveToImportedFldr, so an error response file stays where
                ' it was downloaded.
                Return blnReturn
            Else
                ' StatusCd is re-read here without trimming; every later test trims it first. It
                ' stays empty when the file is missing or the tag is not found.
                StatusCd = ReadJsonFile_TagValue(Json_Downloadfile, """status_cd"":")
            End If
            If Trim(StatusCd) <> "" Then
                show_response_GSP("Summary generation is under process.", False)
                GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status is " & Trim(StatusCd), "gsp_proceedtofile_returnstaus_recived", "-")
                ' The simplified status, the method GSP and a timestamp are stored together so the
                ' status screen can show how and when the last check happened.
                SetAndGetGST_EreturnStatus("W", FormName, "PROCDFILE_STATUS", SimplfyJsonstatus(StatusCd))
                SetAndGetGST_EreturnStatus("W", FormName, "METHOD", "GSP")
                SetAndGetGST_EreturnStatus("W", FormName, "DT_TM", Format(Now, "dd-MMM-yyyy HH:mm:ss"))
            Else
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart)
                show_response_GSP("Error occurred. Please try after sometime.", False)
                frmblankforms.prgbar_GST.Visible = False
                GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status not found" & Json_Downloadfile, "gsp_proceedtofile_returnstaus_recived", "-")
            End If
        Else
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "")
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "")
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart)
            show_response_GSP("Error occurred. Please try after sometime.", False)
            frmblankforms.prgbar_GST.Visible = False
            GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status file not found" & Json_Downloadfile, "gsp_proceedtofile_returnstaus_recived", "-")
        End If
        ' These three calls run after every path that did not exit early, including the
        ' missing-file path, so MoveToImportedFldr can receive a path that does not exist.
        GSTSave()
        setflags_forfile_edit()
        MoveToImportedFldr(Json_Downloadfile)

        ' Status P sets JSONUPLOAD to GSTSUM_REQ and then fires the next-step button in code. The
        ' button's Tag carries a marker so the click handler can tell this automatic call from a
        ' user click.
        If UCase(Trim(StatusCd)) = "P" Then
            show_response_GSP("Summary generation is under process.", False)
            GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status is P", "gsp_proceedtofile_returnstaus_recived", "-")
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GSTSUM_REQ")

            If modTB.IsFormLoaded("frmblankforms") Then
                frmblankforms.cmdGSTnext.Tag = "Proceed to file Get Return Status is P"
                frmblankforms.cmdGSTnext_Click(Nothing, New System.EventArgs)
            End If
            ' The form is checked again because the click handler may have closed it. The Tag is
            ' cleared so a later manual click does not see the marker.
            If modTB.IsFormLoaded("frmblankforms") Then
                frmblankforms.cmdGSTnext.Tag = ""
            End If
        ElseIf Trim(StatusCd) <> "" Then
            ' Status IP stores GST_PROCEDTOFILE_RESP in JSONUPLOAD, which keeps this response step
            ' pending for a later retry instead of resetting the request.
            If UCase(Trim(StatusCd)) = "IP" Then
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GST_PROCEDTOFILE_RESP")
                show_response_GSP("Summary generation is under progress in GSTN. Please try after sometime.", False)
                frmblankforms.prgbar_GST.Visible = False
            Else
                ' Any other non-empty code is treated as a failure: the code is shown, the request
                ' keys are cleared and the state is saved before the ER and PE sub-cases run.
                show_response_GSP("Error code: " & StatusCd & vbNewLine & "Please try after sometime. If error repeats, please contact Welrezo customer care.", True)
                frmblankforms.prgbar_GST.Visible = False
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "")
                SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, returnpart)
                GSTSave()
                If UCase(Trim(StatusCd)) = "ER" Then
                    ' When the error_report value is not the literal "error_msg", a status report
                    ' file is generated from the JSON. Its name is built from FormName and
                    ' characters 3–4 and 8–9 of AssYear, e.g. FormName "X" with those characters
                    ' "ab" and "cd" gives "Form_XReturnStatus_abcd.DAT".
                    If ReadJsonFile_TagValue(Json_Downloadfile, """error_report"":") <> "error_msg" Then
                        StrFilePath = "FORMGSTRRETURNSTATUS"
                        GeneratePaperRetrunForJSON(StrFilePath, Json_Downloadfile, "Form_" + FormName + "ReturnStatus_" + Mid(filemodule.AssYear, 3, 2) + Mid(filemodule.AssYear, 8, 2) + ".DAT")
                    Else
                        Errmsg = ReadJsonFile_TagValue(Json_Downloadfile, """error_msg"":")
                        ErrCode = ReadJsonFile_TagValue(Json_Downloadfile, """error_cd"":")
                        If Trim(Errmsg) <> "" Then
                            show_response_GSP("Error: " + GetResponseText(ErrCode, Errmsg) + ". Error Code: " + ErrCode, True)
                        End If
                    End If
                ElseIf UCase(Trim(StatusCd)) = "PE" Then
                    ' For PE, frmblankforms is closed first, calling Select beforehand when its
                    ' handle does not exist yet. A paper return is then generated and the "Paper
                    ' return" menu visibility is set to False for this form.
                    If modTB.IsFormLoaded("frmblankforms") Then
                        If Not frmblankforms.IsHandleCreated Then
                            frmblankforms.Select()
                        End If
                        frmblankforms.Close()
                    End If
                    StrFilePath = "FORMGSTRRETURNSTATUS"
                    GeneratePaperRetrunForJSON(StrFilePath, Json_Downloadfile, "Form_" + FormName + "ReturnStatus_" + Mid(filemodule.AssYear, 3, 2) + Mid(filemodule.AssYear, 8, 2) + ".DAT", "", "")
                    PaprRTN_ChngsMnuVisble(FormName, "Paper return", False)
                End If
            End If
            ' This second save and flag reset cover the IP, PE and ER results of the branch above.
            GSTSave()
            setflags_forfile_edit()
        End If
        fs = Nothing
        Exit Function
' Errors are only logged; the caller receives the default False.
ErrHandler:
        msglog(Err.Description & Space(10) & "gsp_proceedtofile_returnstaus_recived")
    End Function
    ''' <summary>
    ''' The WEB method sends the current GST month, taken from the main grid, to GSTR3B_online with
    ''' "_OFFSET" appended to the tag. Any other method generates FORMGSTR3B locally.
    ''' </summary>
    Public Sub gstr3b_offset_process(methodtype As String, ByVal GSTRtag As String)
        On Error GoTo ErrHandler
        If methodtype = "WEB" Then
            GSTR3B_online(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")), GSTRtag & "_OFFSET")
        Else
            frmfbt.formGenCommon(1, "FORMGSTR3B")
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "gstr3b_offset_process")
    End Sub
    ''' <summary>
    ''' Returns methodtype unchanged unless a matching rule is found, in which case the rule's
    ''' column 9 value is returned. blockfeature is only ever set to True here, never reset, so the
    ''' caller must initialise it.
    ''' </summary>
    Public Function CheckMethodtypefromweb(ByRef blockfeature As Boolean, ByVal MenuTag As String, ByVal GSTRtag As String, ByVal methodtype As String) As String
        On Error GoTo ErrHandler
        Dim taxdedplaces As String
        Dim strquaterlyforreturn As String
        CheckMethodtypefromweb = methodtype
        ' With GST_Software at 0 the check is skipped entirely and no download is attempted.
        If GST_Software = 0 Then
            Exit Function
        End If
        check_and_Download_blockdetails_fromweb()
        ' Row 0 of the grid holds only the fetch timestamp and interval, so a single row means
        ' there are no rules to test.
        If MDIItax.msfgblockcheck.Rows = 1 Then
            Exit Function
        End If
        Dim strGST_Current_Month As String
        ' An "Annual" period gives an empty month. Any other value is cut before its first dash,
        ' so "X-Y" becomes "X" before being turned into a month number.
        strGST_Current_Month = gst_get_monthname_or_annual()
        If strGST_Current_Month = "Annual" Then
            strGST_Current_Month = ""
        Else
            If InStr(1, strGST_Current_Month, "-") > 0 Then
                strGST_Current_Month = Mid(strGST_Current_Month, 1, InStr(1, strGST_Current_Month, "-") - 1)
            End If
        End If
        Dim GSTRMenutag As String
        Dim strfiltercol0 As String
        Dim strfiltercol1 As String
        Dim strfiltercol2 As String
        Dim strfiltercol3 As String
        Dim strfiltercol4 As String
        Dim strfiltercol5 As String
        Dim strfiltercol6 As String
        Dim blocktype As String
        Dim blockmessage As String
        Dim currentmonthforblock As String
        Dim currentmonthforblock_num As String
        Dim blockvalue As String
        Dim menuclick As String
        Dim TaxmonthToCheck As String
        Dim i As Integer

        ' The lookup key joins MenuTag, GSTRtag with "GSTR" removed (case-insensitive), the
        ' quarterly marker and methodtype. For example, "M", "GSTR3B" and "WEB" give "M3B" +
        ' marker + "WEB"; it is uppercased before comparison.
        GSTRMenutag = MenuTag & Replace(GSTRtag, "GSTR", "", 1, -1, CompareMethod.Text) & IsCurrentmonthquaterlyselected(strGST_Current_Month) & methodtype

        If strGST_Current_Month <> "" Then
            strGST_Current_Month = RetrunMonthNumber(strGST_Current_Month)
        End If

        ' Rules list allowed periods in column 11 as a comma list. An empty list matches every
        ' period, month number + ay_First_part matches one month, and "00" + ay_First_part matches
        ' the whole year.
        TaxmonthToCheck = strGST_Current_Month & filemodule.ay_First_part
        For i = 1 To MDIItax.msfgblockcheck.Rows - 1
            ' The variable suffixes do not follow the columns. Column 0 is the rule type, 1 the
            ' menu key, 2 the message, 3 the action, 4 the trigger, 9 the returned method and 11
            ' the periods.
            strfiltercol0 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 0)))
            strfiltercol2 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 1)))
            strfiltercol3 = Trim(MDIItax.msfgblockcheck.TextMatrix(i, 2))
            strfiltercol1 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 4)))
            strfiltercol4 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 3)))
            strfiltercol6 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 9)))
            strfiltercol5 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 11)))
            If strfiltercol0 = "GST_MENU_BLOCK" Then
                If strfiltercol2 <> "" Then
                    If strfiltercol2 = UCase(Trim(GSTRMenutag)) Then
                        If strfiltercol1 = "MENUCLICK" Then
                            If strfiltercol5 = "" Or InStr("," & strfiltercol5 & ",", "," & TaxmonthToCheck & ",") > 0 Or InStr("," & strfiltercol5 & ",", ",00" & filemodule.ay_First_part & ",") > 0 Then
                                blocktype = strfiltercol6
                                CheckMethodtypefromweb = blocktype
                                ' These tokens are turned back into "?", "#", "/", ">" and line
                                ' breaks. Several of them are the same characters passed to
                                ' StringToGrid as delimiters when the rules were loaded.
                                If InStr(1, strfiltercol3, "$QN$", CompareMethod.Text) > 0 Then strfiltercol3 = Replace(strfiltercol3, "$QN$", "?", 1, -1, CompareMethod.Text)
                                If InStr(1, strfiltercol3, "$HASH$", CompareMethod.Text) > 0 Then strfiltercol3 = Replace(strfiltercol3, "$HASH$", "#", 1, -1, CompareMethod.Text)
                                If InStr(1, strfiltercol3, "$FWSLASH$", CompareMethod.Text) > 0 Then strfiltercol3 = Replace(strfiltercol3, "$FWSLASH$", "/", 1, -1, CompareMethod.Text)
                                If InStr(1, strfiltercol3, "$GREATER$", CompareMethod.Text) > 0 Then strfiltercol3 = Replace(strfiltercol3, "$GREATER$", ">", 1, -1, CompareMethod.Text)
                                If InStr(1, strfiltercol3, "vbNewline", CompareMethod.Text) > 0 Then strfiltercol3 = Replace(strfiltercol3, "vbNewline", vbNewLine, 1, -1, CompareMethod.Text)
                                ' WARNING only shows the message, BLOCK shows it and blocks, and
                                ' YESNO blocks only when the user answers No. Any other action
                                ' shows nothing but still returns the rule's method.
                                If strfiltercol4 = "WARNING" Then
                                    Call MsgWelrezo("2197", "IT_BLOCK_STR", strfiltercol3)
                                ElseIf strfiltercol4 = "BLOCK" Then
                                    Call MsgWelrezo("2438", "IT_BLOCK_STR", strfiltercol3)
                                    blockfeature = True
                                ElseIf strfiltercol4 = "YESNO" Then
                                    If MsgWelrezo("2439", "IT_BLOCK_STR", strfiltercol3) = vbNo Then
                                        blockfeature = True
                                    End If
                                End If
                                ' The first matching rule wins; later rows are not examined.
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckMethodtypefromweb")
        Exit Function
    End Function

    ''' <summary>
    ''' Row 0 of the grid holds the last fetch time in column 0 and the refresh interval in minutes
    ''' in column 1. Rows after it are the filtered rules.
    ''' </summary>
    Public Sub check_and_Download_blockdetails_fromweb()
        On Error GoTo ErrHandler
        Dim res As Boolean
        Dim enc(25) As String
        Dim decry As Boolean
        Dim RetData As String
        Dim ScriptStr As String
        Dim fs As FileSystemObject
        fs = New FileSystemObject
        Dim CHR As String
        Dim i As Integer
        Dim strCmpyCode As String
        Dim strGST_Current_Month As String
        Dim Filter4 As String
        Dim Filter5 As String
        Dim Filter6 As String
        Dim currentmonthforblock As String
        Dim currentmonthforblock_num As String

        ' The cache file sits in CurUserAPPpath with everything from its last "_#" removed.
        CHR = "websiteBlockmsg_GST.txt"

        ScriptStr = CurUserAPPpath
        If InStrRev(ScriptStr, "_#") > 0 Then
            ScriptStr = Mid(ScriptStr, 1, InStrRev(ScriptStr, "_#") - 1)
        End If

        ' The cache file is read only when the grid is not already marked LOADED, so it is loaded
        ' from disk at most once until the tag is cleared.
        If MDIItax.msfgblockcheck.Tag <> "LOADED" Then
            If fs.FileExists(ScriptStr & "\" & CHR) Then
                FileReadWrite(ScriptStr & "\" & CHR, False, 25, "", "RA", enc, "", MDIItax.msfgblockcheck, "", "", False, False, "", False, Nothing)
                MDIItax.msfgblockcheck.Tag = "LOADED"
            End If
        End If
        If MDIItax.msfgblockcheck.Tag = "LOADED" Then
            Dim timediff As Integer
            ' A zero or non-numeric interval defaults to 60 minutes. For example, after a fetch at
            ' 10:00, a check at 10:30 (30 < 60) exits, while one at 11:00 (60 is not < 60)
            ' refetches.
            timediff = Val(MDIItax.msfgblockcheck.TextMatrix(0, 1))
            If timediff = 0 Then timediff = 60
            If DateDiff(DateInterval.Minute, CDate(MDIItax.msfgblockcheck.TextMatrix(0, 0)), CDate(Format(VB.Now, "dd-MMM-yyyy hh:mm:ss tt")), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < timediff Then
                'nothing to download
                Exit Sub
            Else
                MDIItax.msfgblockcheck.Tag = ""
            End If
        End If

        If MDIItax.msfgblockcheck.Tag <> "LOADED" Then
            ' The DLL call also sets decry by reference, which is used below when the response is
            ' empty.
            RetData = CommonObj.get_ITsite_block_message_from_web_InDll(decry)
            If RetData <> "" Then

                ' The grid is rebuilt from the response, and the current time is inserted as the
                ' new row 0.
                MDIItax.msfgblockcheck.Clear()
                MDIItax.msfgblockcheck.Rows = 0
                Call StringToGrid(MDIItax.msfgblockcheck, RetData, ">", "#", "/", True)

                MDIItax.msfgblockcheck.AddItem(Format(VB.Now, "dd-MMM-yyyy hh:mm:ss tt"), 0)
                ' Rows are walked from the bottom so that RemoveItem does not shift rows still to
                ' be visited. A row is kept only when its column 7 list contains GST, column 0 is
                ' non-empty and batchno falls in the column 5–6 range; either bound may be blank.
                For i = MDIItax.msfgblockcheck.Rows - 1 To 1 Step -1
                    strCmpyCode = Trim(MDIItax.msfgblockcheck.TextMatrix(i, 0))
                    Filter5 = UCase(Trim(MDIItax.msfgblockcheck.TextMatrix(i, 7)))
                    res = False
                    If InStr(1, "," & Filter5 & ",", ",GST,", CompareMethod.Text) > 0 Then

                        If strCmpyCode <> "" Then
                            ' Column 0 is rewritten through AsciiEncrypt before the grid is saved
                            ' to the cache file.
                            MDIItax.msfgblockcheck.TextMatrix(i, 0) = AsciiEncrypt(strCmpyCode, 1, "check_and_Download_blockdetails_fromweb")
                            Filter5 = Trim(MDIItax.msfgblockcheck.TextMatrix(i, 5))
                            Filter6 = Trim(MDIItax.msfgblockcheck.TextMatrix(i, 6))
                            If Filter5 = "" And Filter6 = "" Then
                                res = True
                            ElseIf Filter5 <> "" And Filter6 <> "" Then
                                ' With column 5 "10", column 6 "20" and batchno "15", 15 lies
                                ' within 10..20, so the row is kept.
                                If Val(filemodule.batchno) >= Val(Filter5) And Val(filemodule.batchno) <= Val(Filter6) Then
                                    res = True
                                End If
                            ElseIf Filter5 <> "" Then
                                If Val(filemodule.batchno) >= Val(Filter5) Then
                                    res = True
                                End If
                            ElseIf Filter6 <> "" Then
                                If Val(filemodule.batchno) <= Val(Filter6) Then
                                    res = True
                                End If
                            End If
                        End If
                    End If
                    If res = False Then
                        MDIItax.msfgblockcheck.RemoveItem(i)
                    End If
                Next
                ' The refresh interval for row 0 is copied from column 10 of the first surviving
                ' rule.
                If MDIItax.msfgblockcheck.Rows > 1 Then
                    MDIItax.msfgblockcheck.TextMatrix(0, 1) = MDIItax.msfgblockcheck.TextMatrix(1, 10)
                End If
            Else
                ' On an empty response, if decry is set and a cache file exists, only the
                ' timestamp is renewed so the old rules are kept until the next interval.
                ' Otherwise the grid is reduced to a lone timestamp row.
                If decry And fs.FileExists(ScriptStr & "\" & CHR) Then
                    MDIItax.msfgblockcheck.TextMatrix(0, 0) = Format(VB.Now, "dd-MMM-yyyy hh:mm:ss tt")
                Else
                    MDIItax.msfgblockcheck.Clear()
                    MDIItax.msfgblockcheck.Rows = 0
                    MDIItax.msfgblockcheck.AddItem(Format(VB.Now, "dd-MMM-yyyy hh:mm:ss tt"), 0)
                End If
            End If

            ' The refreshed grid is written back to the cache file so the next session can start
            ' from it.
            FileReadWrite(ScriptStr & "\" & CHR, False, 25, "", "WA", enc, "", MDIItax.msfgblockcheck, "", "", False, False, "", False, Nothing)
        End If
        ' The grid is marked LOADED even when no cache file existed, so the next call checks the
        ' interval instead of reading the disk again.
        MDIItax.msfgblockcheck.Tag = "LOADED"
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "check_and_Download_blockdetails_fromweb")
    End Sub
End Module
