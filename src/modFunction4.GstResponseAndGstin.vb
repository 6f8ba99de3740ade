' Sends GST requests to the helper program WinGST_SendReq.exe and provides small GST helpers for
' the grids and menus. ReadGST_Response starts the helper hidden and waits for a handshake reply
' in frmmain.DetailsFromReqSendExe. It checks the window handle in that reply against its
' encrypted copy, then posts the encrypted command to that window and waits again for a download
' flag. That field works as a shared mailbox, so it is cleared before each wait. The other
' functions validate state codes, take the PAN part of a GSTIN, build a row signature string and
' set menu visibility from grid row settings.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Scripting
Imports VB = Microsoft.VisualBasic
Imports ReconTallyHndler
Imports AxwingridCAERPV1

Partial Module modFunction4

    ''' <summary>
    ''' cmd_line is used only as the start of the command string; the other optional parameters are
    ''' passed in but the body reads only ReqID and popup.
    ''' </summary>
    Public Sub ReadGST_Response(ByVal casetype As String, Optional ByVal UnqKey As String = "", Optional ByVal ReqID As String = "", Optional ByVal popup As String = "", Optional ByVal FormName As String = "", Optional ByVal GrpID As String = "", Optional ByVal returnpart As Byte = 0, Optional ByRef cmd_line As String = "")
        On Error GoTo Err_vb6

        Dim cmd_to_send As String = ""

        Dim gspappid As String

        Dim cmd_to_exe As String = ""

        Dim RunningProgList As String

        Dim i, j, hndle As Integer, retval As Integer, waitval As Integer, filehndle As Integer

        Dim SendMsgHwnd As Integer

        Dim FileIO As Scripting.FileSystemObject

        Dim valfromFarmula As String

        Dim rstr As String = ""
        Dim validateStr As String
        Dim is_quote_opted As Boolean = False
        Dim temp_bvl As Boolean = False

        ' If the framework check returns below 2, the routine asks to download the framework
        ' feature and stops before any helper is started.
        Dim chk_dot_net_version As Byte = ModFilter.CheckDotnetFrameworkVersion(is_quote_opted, temp_bvl)
        If chk_dot_net_version < 2 Then
            CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", False, False, False)
            Exit Sub
        End If

        ' The value is used only as the first argument to the GSTEreturnLog calls.
        valfromFarmula = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")

        ' Cleared so that a reply left from an earlier run cannot end the wait loops below.
        frmmain.DetailsFromReqSendExe = ""
        If Not isThisCopyAllowed(, UCase(Trim(casetype))) Then Exit Sub
        ' Only TAXPAYER_DETAILS adds fields here; any other case type goes on with just the Slno
        ' and GSTDP fields.
        Select Case UCase(Trim(casetype))
            Case "TAXPAYER_DETAILS"
                ' Deleted before the request, so a file found after the helper reports DONE
                ' belongs to this request.
                Call DeleteFileNew(Miscdb_Folder_Path & "\GSPget_custnames.txt", "ReadGST_Response", "")
                cmd_to_send = cmd_line
                ' Each field sits between two copies of its own marker, for example $ReqID%GET
                ' TAXPAYER DETAILS$ReqID%; replies are read with getArgColVal, which takes the
                ' field name alone.
                cmd_to_send = cmd_to_send & "$ReqID%" & "GET TAXPAYER DETAILS" & "$ReqID%"
                cmd_to_send = cmd_to_send & "$DataPath_ID%" & ReadDP_ID() & "$DataPath_ID%"
                cmd_to_send = cmd_to_send & "$Hdkey%" & RetHD_SlNo(1, 0, "") & "$Hdkey%"
                cmd_to_send = cmd_to_send & "$PCName%" & pcname() & "$PCName%"
                cmd_to_send = cmd_to_send & "$MACaddress%" & MACaddress & "$MACaddress%"
                cmd_to_send = cmd_to_send & "$Month%" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")) & "$Month%"
                cmd_to_send = cmd_to_send & "$AsseesseName%" & frmmain.txtname(xlFilterNoFill).Text & "$AsseesseName%"
                cmd_to_send = cmd_to_send & "$Fyear%" & frmmain.txtname(2).Text & "$Fyear%"
                cmd_to_send = cmd_to_send & "$SOFTWARE%" & "Welrezo - GST" & "$SOFTWARE%"
                gspappid = GetGlobalConstantValue("GC_GSP_APP_ID", "")
                cmd_to_send = cmd_to_send & "$APP_ID%" & gspappid & "$APP_ID%"

        End Select

        cmd_to_send = cmd_to_send & "$Slno%" & Trim(frmmain.Label1.Item(13).Text) & "$Slno%"
        cmd_to_send = cmd_to_send & "$GSTDP%" & GSTdata_folder_path & "$GSTDP%"

        ' The helper gets only the handle of frmmain.txtname(10) plus its encrypted form joined by
        ' '+', so it knows where to post replies; the command itself is sent later by message. A
        ' nonzero return is treated as the process id.
        retval = CheckAndShell(curdir1 & "\SupportPrg\WinGST_SendReq\WinGST_SendReq.exe", "$FRMMAINTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "+" & AsciiEncrypt(frmmain.txtname(10).Handle.ToInt32 & "", 0, "ReadGST_Response_1") & "$FRMMAINTXTHWND%", False, AppWinStyle.Hide, -1, "")
        If retval <> 0 Then

            ' Polls in 100 ms slices while the wait returns 258, calling DoEvents so the form can
            ' receive the helper's text and moving the progress bar; it stops early once any reply
            ' arrives.
            hndle = OpenProcess(&H100000, True, retval)
            waitval = WaitForSingleObject(hndle, 100)


            While waitval = 258
                waitval = WaitForSingleObject(hndle, 100)

                System.Windows.Forms.Application.DoEvents()

                Call increment_progreessbar_GSP(1)

                If Trim(frmmain.DetailsFromReqSendExe) <> "" Then Exit While
            End While
            CloseHandle(hndle)

        End If



        ' Up to three further 100 ms checks for the handshake, in case the reply lands just after
        ' the loop ends.
        For i = 0 To 2

            Sleep(100)
            If UCase(Trim(getArgColVal("GSTHANDSHAKE", frmmain.DetailsFromReqSendExe))) = "YES" Then
                rstr = Trim(getArgColVal("TXTGSTHWND", frmmain.DetailsFromReqSendExe))
                frmmain.DetailsFromReqSendExe = ""
                Exit For
            End If
        Next i

        ' TXTGSTHWND has the form "handle+encrypted handle", e.g. "1234+<enc>". The encrypted part
        ' is decrypted with mode 1, and only if it equals "1234" and is positive does 1234 become
        ' the target window.
        If InStr(1, rstr, "+", CompareMethod.Binary) > 0 Then

            validateStr = Mid(rstr, InStr(1, rstr, "+", CompareMethod.Binary) + 1)

            validateStr = Trim(AsciiEncrypt(validateStr, 1, "ReadGST_Response_2"))

            rstr = Trim(Mid(rstr, 1, InStr(1, rstr, "+", CompareMethod.Binary) - 1))

            If rstr = validateStr Then
                If Val(rstr) > 0 Then

                    SendMsgHwnd = Val(rstr)
                End If
            End If
        End If

        ' With no verified window nothing is sent; the mismatch is logged and the routine exits.
        If SendMsgHwnd = 0 Then
            Call GSTEreturnLog(valfromFarmula, ReqID, "StrFromExe is not equal to validateStr", "ReadGST_Response", "-")
            Exit Sub
        End If

        cmd_to_send = cmd_to_send & "$frmWhich%" & casetype & "$frmWhich%"
        cmd_to_send = cmd_to_send & "$FRMMAINTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "$FRMMAINTXTHWND%"

        If UCase(Trim(casetype)) = "TAXPAYER_DETAILS" Then
            cmd_to_send = cmd_to_send & "$WorkType%" & "GET_TAXPAYER_DETAILS" & "$WorkType%"
            display_chrome_automation_frame(True, "")
        End If


        cmd_to_send = cmd_to_send & "$ReqType%" & "GET" & "$ReqType%"
        cmd_to_send = cmd_to_send & "$batchno%" & batchno & "$batchno%"
        cmd_to_send = cmd_to_send & "$CURRENTUSERDATAPATH%" & Miscdb_Folder_Path & "$CURRENTUSERDATAPATH%"
        cmd_to_send = cmd_to_send & "$GSTMOBILENO%" & get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.01.00.00.00.00IN11)]") & "$GSTMOBILENO%"
        If UCase(popup) = "DEMO" Then cmd_to_send = cmd_to_send & "$DUMPOPUP%" & "Y" & "$DUMPOPUP%"
        ' The whole command and cmd_to_exe are each encrypted with mode 0 and joined by '|', the
        ' opposite mode to the decryption used for the handshake.
        cmd_to_send = AsciiEncrypt(cmd_to_send, 0, "ReadGST_Response_3") & "|" & AsciiEncrypt(cmd_to_exe, 0, "ReadGST_Response_4")

        Call SendMessageAsString(SendMsgHwnd, 12, 256, cmd_to_send)

        Call GSTEreturnLog(valfromFarmula, ReqID, "Send Message to WinGST_SENDREQ.exe completed", "ReadGST_Response", "-")


        ' Cleared again so the second wait reacts only to a reply sent after the message.
        frmmain.DetailsFromReqSendExe = ""

        ' The second wait runs only for TAXPAYER_DETAILS and uses the same polling without the
        ' progress bar. The check below reads TAXPAYERDET_DWNLD from the same reply, whichever way
        ' the GSTRESPDWNLD loop ended.
        If UCase(Trim(casetype)) = "TAXPAYER_DETAILS" Then
            If retval <> 0 Then

                hndle = OpenProcess(&H100000, True, retval)
                waitval = WaitForSingleObject(hndle, 100)


                While waitval = 258
                    waitval = WaitForSingleObject(hndle, 100)

                    System.Windows.Forms.Application.DoEvents()

                    If Trim(frmmain.DetailsFromReqSendExe) <> "" Then Exit While
                End While
                CloseHandle(hndle)

            End If

            For i = 0 To 2
                Sleep(100)

                If UCase(Trim(getArgColVal("GSTRESPDWNLD", frmmain.DetailsFromReqSendExe))) = "DONE" Then
                    Exit For
                End If
            Next i

        End If


        Select Case UCase(Trim(casetype))
            Case "TAXPAYER_DETAILS"
                RunningProgList = frmmain.DetailsFromReqSendExe
                frmmain.DetailsFromReqSendExe = ""
                frmfbt.fragetimport.Visible = False

                ' A GSP_CANCEL tag means the user cancelled; the tag is reset on both paths so the
                ' next request starts clear.
                If frmfbt.cmd_getcancel.Tag = "GSP_CANCEL" Then
                    frmfbt.cmd_getcancel.Tag = ""
                    Exit Sub
                End If
                frmfbt.cmd_getcancel.Tag = ""

                ' On DONE, the first line of GSPget_custnames.txt, if the file exists and is not
                ' empty, replaces the reply text. Whichever text remains is passed to
                ' DDEeventExcecute, and then the file is deleted.
                If getArgColVal("TAXPAYERDET_DWNLD", RunningProgList) = "DONE" Then

                    FileIO = New Scripting.FileSystemObject

                    If FileIO.FileExists(Miscdb_Folder_Path & "\GSPget_custnames.txt") Then

                        ' filehndle records the open file so the error handler can close it if
                        ' reading fails.
                        j = FreeFile()
                        FileOpen(j, Miscdb_Folder_Path & "\GSPget_custnames.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                        filehndle = j

                        If EOF(j) = False Then
                            RunningProgList = LineInput(j)
                        End If
                        Call FileClose(j)
                        filehndle = 0
                    End If
                    FileIO = Nothing

                    Call DDEeventExcecute(RunningProgList)

                    Call DeleteFileNew(Miscdb_Folder_Path & "\GSPget_custnames.txt", "ReadGST_Response", "")
                Else

                    Call MsgWelrezo("1935", "", "", "")
                End If
        End Select

        Exit Sub
' Closes a file left open, logs the error and, for TAXPAYER_DETAILS, hides the import frame and
' clears the cancel tag, as the normal path does.
Err_vb6:

        If filehndle <> 0 Then
            Call FileClose(filehndle)
        End If


        Call msglog(Err.Description & Space(10) & "ReadGST_Response", False, True)
        If UCase(Trim(casetype)) = "TAXPAYER_DETAILS" Then
            frmfbt.fragetimport.Visible = False
            frmfbt.cmd_getcancel.Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns False, its default, when UnRegister is set or the serial label Label1(13) is blank.
    ''' The matching message is shown unless DontShowMsg is set, and TAXPAYER_DETAILS gets its own
    ''' message. An error is logged and also returns False.
    ''' </summary>
    Function isThisCopyAllowed(Optional ByRef DontShowMsg As Boolean = False, Optional ByRef taskName As String = "") As Boolean
        On Error GoTo Err
        If UnRegister = True Then
            If DontShowMsg = False Then
                If taskName = "TAXPAYER_DETAILS" Then
                    Call MsgWelrezo("1957", "", "", "")
                Else
                    Call MsgWelrezo("1590", "", "", "")
                End If
            End If
            Exit Function
        End If

        If Trim(frmmain.Label1.Item(13).Text) = "" Then
            If DontShowMsg = False Then Call MsgWelrezo("1591", "", "", "")
            Exit Function
        End If

        Return True
Err:
        Call msglog(Err.Description & Space(10) & "isThisCopyAllowed", False, True)
    End Function

    ''' <summary>
    ''' federal is a SQL condition from returnmonth_qry_forxmlconverter, which also fills strsql.
    ''' The dictionary step is skipped below 2022, and in 2022 unless GST_Software is set; for
    ''' example, 2022 without GST software goes straight to the database. The qualified key
    ''' "GSTSTATE|code|strsql" is tried before the plain key.
    ''' </summary>
    Function Validate_StateCode(ByVal StateCode As String, Optional ByRef statename As String = "") As Boolean
        On Error GoTo Err
        Dim strsql As String = ""
        Dim federal As String = returnmonth_qry_forxmlconverter(strsql)
        Dim RSa As ADODB.Recordset
        Dim temp_stateCode_str As String
        Dim val_state As Boolean = False

        Dim New_master_address_print As String = ""
        Dim executable_flag As Byte

        If ((ay_First_part < 2023) And ((GST_Software = False) Or (ay_First_part < 2022))) Then
            executable_flag = False
        Else
            executable_flag = True
        End If

        If executable_flag Then



            If Trim(federal) = "" Then
                If readXMLListDictnry("GSTSTATE|" & Trim(StateCode), New_master_address_print, "Return_CodeConval") Then
                    statename = New_master_address_print
                    Return True
                End If
            Else

                If readXMLListDictnry("GSTSTATE|" & Trim(StateCode) & "|" & strsql, New_master_address_print, "Return_CodeConval") Then
                    statename = New_master_address_print
                    Return True
                End If


                If readXMLListDictnry("GSTSTATE|" & Trim(StateCode), New_master_address_print, "Return_CodeConval") Then
                    statename = New_master_address_print
                    Return True
                End If
            End If

        End If

        ' With the shared recordset enabled, oRsGlob is opened only once and then filtered on each
        ' call, and statename comes from List_items. The per-call query below only tests whether
        ' the code exists and leaves statename unchanged.
        If GST_Software = 1 And useoRsGlob = 1 Then
            If oRsGlob.State = 0 Then

                oRsGlob.CursorLocation = CursorLocationEnum.adUseClient
                temp_stateCode_str = "Select * from XML_converter"
                If Trim(federal) <> "" Then temp_stateCode_str = temp_stateCode_str & " where" & federal
                oRsGlob.Open(temp_stateCode_str, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)


            End If
            ' Doubling quotes keeps a code that contains an apostrophe inside the string literal.
            oRsGlob.Filter = "code='" & Replace(StateCode, "'", "''") & "' and Description = 'GSTSTATE'"
            If oRsGlob.BOF = False And oRsGlob.EOF = False Then
                statename = oRsGlob.Fields("List_items").Value
                Return True
            End If
        Else
            RSa = New ADODB.Recordset
            RSa.CursorLocation = CursorLocationEnum.adUseClient
            temp_stateCode_str = "select List_items from xml_converter where code = '" & Replace(StateCode, "'", "''") & "' and Description='GSTSTATE'"

            If Trim(federal) <> "" Then temp_stateCode_str = temp_stateCode_str & " and" & federal

            RSa.Open(temp_stateCode_str, ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If RSa.BOF = False And RSa.EOF = False Then
                val_state = True
            End If
            If (RSa.State = 1) Then RSa.Close()
        End If
        ' True from this path means the per-call query found a row; the shared-recordset path has
        ' already returned when it found a match.
        Return val_state
Err:
        ' On error the handler logs, closes RSa and returns False.
        val_state = False
        Call msglog(Err.Description & Space(10) & "Validate_StateCode", False, True)
        Call close_recordsetcommon(RSa, 0, 0, True)
    End Function

    ''' <summary>
    ''' Takes characters 3 to 12 of the GSTIN, e.g. "27ABCDE1234F1Z5" gives "ABCDE1234F"; shorter
    ''' input gives what is left, or "" below three characters.
    ''' </summary>
    Function GetPanfromGSTIN(ByVal GSTIN As String) As String
        On Error GoTo Err
        Return Mid(GSTIN, 3, 10)
Err:
        Call msglog(Err.Description & Space(10) & "GetPanfromGSTIN", False, True)
    End Function


    ''' <summary>
    ''' Column 11 of the row lists column numbers separated by commas. Each one not in the
    ''' pipe-separated AvoidCols adds "col:value;". For example, "3,5,7" with AvoidCols "5" gives
    ''' "3:a;7:c;". A blank or "-" list gives "".
    ''' </summary>
    Function Rowcrc(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, ByVal AvoidCols As String) As String
        On Error GoTo Err
        Dim i As Integer, j As Integer
        Dim ColArr() As String
        Dim strval As String = ""
        Dim k As Integer
        Dim colval As String

        If Trim(msfg.TextMatrix(Rownum, 11)) = "" Or Trim(msfg.TextMatrix(Rownum, 11)) = "-" Then
            k = False
        Else
            k = True
        End If

        If k Then
            ColArr = Split(msfg.TextMatrix(Rownum, 11), ",")

            If msfg.TextMatrix(Rownum, 11) = "" Then
                j = -1
            Else
                j = UBound(ColArr)
            End If

            For i = LBound(ColArr) To j
                ' Both sides are wrapped in pipes so that avoiding "1" does not also skip column
                ' "12"; the match ignores case.
                If (InStr(1, "|" & AvoidCols & "|", "|" & ColArr(i) & "|", CompareMethod.Text)) = 0 Then
                    strval = strval & ColArr(i) & ":" & Trim(msfg.TextMatrix(Rownum, ColArr(i))) & ";"
                End If
                colval = ""
            Next i
        End If
        Erase ColArr

        Return strval

Err:
        Call msglog(Err.Description & Space(10) & "Rowcrc", False, True)
        ' On error the string built so far is returned.
        Return strval
    End Function

    ''' <summary>
    ''' Finds the first MSFGFilter row whose column 2 matches stp, trimmed and ignoring case, and
    ''' takes its column 3 as a message id shown with the 1A2A_ID value of the origin string.
    ''' Returns "YES" when a row matched, even if no message was shown, "" when none matched, and ""
    ''' on error.
    ''' </summary>
    Function GetRecncileCaptn_OF_GivnStp(ByVal stp As String) As String
        On Error GoTo Err
        Dim Row As Integer
        Dim FrmName As String = ""
        Dim C_ID As String = "YES"
        Dim recon_feid As String = ""
        Dim ori_str As String = ""

        For Row = 0 To frmfbt.MSFGFilter.Rows - 1
            If UCase(Trim(stp)) = UCase(Trim(frmfbt.MSFGFilter.TextMatrix(Row, 2))) Then
                recon_feid = frmfbt.MSFGFilter.TextMatrix(Row, 3)
                Exit For
            End If
        Next Row

        If recon_feid <> "" Then
            If get_origin_str(ori_str, frmfbt.msfg_fbt, 1, -1, False) Then
                ori_str = getArgColVal("1A2A_ID", ori_str)
                Call MsgWelrezo(recon_feid, "Frm_Id", ori_str, C_ID)
            End If
        Else
            C_ID = ""
        End If

        Return C_ID

Err:
        Call msglog(Err.Description & Space(10) & "GetRecncileCaptn_OF_GivnStp", False, True)
        Return FrmName
    End Function
    ''' <summary>
    ''' Sets the export menus to their defaults, then applies the row's column 27 settings. WITHDATA
    ''' hides the with-data item, and ADDTOEXISTINGDATA swaps IMPORT for OVERWRITE.
    ''' </summary>
    Public Sub SetExpttoXlMenuVisiblty(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer)
        On Error GoTo Err
        Dim val_s As String
        Dim val_SpEcCcOlS As String

        With frmfbt

            .mnuGSTXlXptData.Item(menu_index(.mnuGSTXlXptData, "GSTWITHDATA")).Visible = True

            .mnusubXlExpt.Item(menu_index(.mnusubXlExpt, "IMPORT")).Visible = True
            .mnusubXlExpt.Item(menu_index(.mnusubXlExpt, "OVERWRITE")).Visible = False

            '--------SpEcCcOlS
            If Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(rw, 27), "GST_COMPTNWNDW_XLXPORTMNU_HIDE", 0)) <> "" Then
                val_SpEcCcOlS = getSpaceColSpecialStringValues(msfg1.TextMatrix(rw, 27), "GST_COMPTNWNDW_XLXPORTMNU_HIDE", 0)

                If InStr(1, "," & val_SpEcCcOlS & ",", ",WITHDATA,", CompareMethod.Text) > 0 Then
                    .mnuGSTXlXptData.Item(menu_index(.mnuGSTXlXptData, "GSTWITHDATA")).Visible = False
                End If
                If InStr(1, "," & val_SpEcCcOlS & ",", ",ADDTOEXISTINGDATA,", CompareMethod.Text) > 0 Then
                    .mnusubXlExpt.Item(menu_index(.mnusubXlExpt, "IMPORT")).Visible = False
                    .mnusubXlExpt.Item(menu_index(.mnusubXlExpt, "OVERWRITE")).Visible = True
                End If
            End If


            .mnuGSTXlXptData.Item(1).Visible = False
            .mnuGSTXlXptData.Item(2).Visible = True

            ' From 2019, a SHOWXLXPORT value of exactly "1.05.*.00.00.00" swaps items 1 and 2. The
            ' Tally without-data item is then shown only when isGST_UploadinvoiceIFF_selected
            ' returns False.
            If ay_First_part >= 2019 Then
                val_s = getSpaceColSpecialStringValues(msfg1.TextMatrix(rw, 27), "SHOWXLXPORT", 0)
                If val_s = "1.05.*.00.00.00" Then
                    .mnuGSTXlXptData.Item(1).Visible = True
                    If isGST_UploadinvoiceIFF_selected(False, Nothing) Then

                        .mnuGSTXlXptwithoutData.Item(menu_index(.mnuGSTXlXptwithoutData, "GSTWITHOUTDATATALLY")).Visible = False
                    Else
                        .mnuGSTXlXptwithoutData.Item(menu_index(.mnuGSTXlXptwithoutData, "GSTWITHOUTDATATALLY")).Visible = True
                    End If
                    .mnuGSTXlXptData.Item(2).Visible = False
                End If
            End If
        End With
        Exit Sub
Err:
        Call msglog(Err.Description & Space(10) & "SetExpttoXlMenuVisiblty" & Space(10), False, True)
    End Sub

End Module
