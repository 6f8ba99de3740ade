' Builds the list of GST return forms that apply to the current month and supplier type, and sorts
' or restores the order of a single category block of rows in a grid. It also runs the GSP OTP
' exchange. SendOTP_ForGSP packs machine and licence details into "#Key$Value|" pairs, encrypts
' them and hands them to SendOTPtoWebservice, which resolves the SOAP endpoint at call time. A
' successful SEND stores the server Id under GSP_OTP_SLNOWEBID, and a successful VERIFY stores the
' serial number beside it. CheckGSPverificationvalid later compares that stored serial with the
' current one. GST_Sort and RemoveSort both rely on GST_GetStartEndRow to bound the block before
' sorting.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports TelvaNix.modFunction2
Partial Module modFunction4
    ''' <summary>
    ''' Returns an upper-cased, comma-separated list of form tokens such as "3,3B,9,9C". Any error
    ''' is logged and the function returns "".
    ''' </summary>
    Function GetAplcbleFormsList() As String
        Dim i As Integer
        Dim m, Val_str, FormVersion, Forms_List As String
        GetAplcbleFormsList = ""
        On Error GoTo ERR1
        Forms_List = ""
        ' Goes on only when the active form is FRMFBT or cell (7,29) holds text; otherwise it
        ' returns "".
        If UCase(VB.Trim(filemodule.CurActiveForm)) <> "FRMFBT" And (frmmain.msfg1.TextMatrix(7, 29) = "") Then Exit Function

        m = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        m = RetrunMonthNumber(m) ' last month number

        Dim nj As String
        ' Takes the part of AssYear before the dash, so "2019-20" gives "2019" and month 3 gives
        ' Val_str "3-2019". If AssYear has no dash, Mid gets length -1, which raises an error and
        ' sends control to ERR1.
        nj = Mid$(filemodule.AssYear, 1, VB.InStr(1, filemodule.AssYear, "-") - 1)

        Val_str = m & "-" & nj

        FormVersion = (GetGlobalConstantValue("GST_BLOCKFORMSMENU", ""))
        ' When GST_BLOCKFORMSMENU is blank, no form is added and the result stays "".
        If VB.Trim(FormVersion) <> "" Then


            ' A GSTR-n number is added only when CheckValidDate rejects this month for that form
            ' and the form is present in the forms textbox.
            For i = 1 To 8
                If Not CheckValidDate("GSTR" & i, Val_str, "", FormVersion) Then
                    If FormIn_FormsTextbox("GSTR-" & i, False, "") Then Forms_List = Forms_List & "," & i
                End If
            Next

            If FormIn_FormsTextbox("GSTR-3B", False, "") Then
                If Not CheckValidDate("GSTR3B", Val_str, "", FormVersion) Then Forms_List = Forms_List & ",3B"
            End If
            If FormIn_FormsTextbox("GSTR-1A", False, "") Then
                If Not CheckValidDate("GSTR1A", Val_str, "", FormVersion) Then Forms_List = Forms_List & ",1A"
            End If
            ' The "1E" token depends on GSTR-1 being present but is checked against its own GSTR1E
            ' date rule.
            If FormIn_FormsTextbox("GSTR-1", False, "") Then
                If Not CheckValidDate("GSTR1E", Val_str, "", FormVersion) Then Forms_List = Forms_List & ",1E"
            End If
            ' CMP-08 adds all four CMP tokens with no date check.
            If FormIn_FormsTextbox("CMP-08", False, "") Then Forms_List = Forms_List & ",CMP1,CMP2,CMP3,CMP4"

            ' Supplier type in cell (7,19) picks the annual forms: regular suppliers get "9,9C".
            ' Composition suppliers get "4" when the first year is from 2019 up to
            ' GSTR4Annual_HIGHEST_ENABLED_FY under GSTANNUAL, and "9A" otherwise.
            If UCase(VB.Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
                Forms_List = Forms_List & ",9,9C"
            ElseIf UCase(VB.Trim(frmmain.msfg1.TextMatrix(7, 19))) = "COMPOSITION SUPPLIER" Then
                If filemodule.ay_First_part >= 2019 And filemodule.ay_First_part <= Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", "")) And filemodule.special_sw_name = "GSTANNUAL" Then
                    Forms_List = Forms_List & ",4"
                Else
                    Forms_List = Forms_List & ",9A"
                End If
            ElseIf UCase(VB.Trim(frmmain.msfg1.TextMatrix(7, 19))) = "SUPPLIER TAXABLE AT 6%" Then
                ' Unlike the composition case, this has no lower year bound, and it adds nothing
                ' when the condition fails.
                If filemodule.ay_First_part <= Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", "")) And filemodule.special_sw_name = "GSTANNUAL" Then
                    Forms_List = Forms_List & ",4"
                End If
            End If

        End If
        ' Drops the leading comma left by the appends, so ",3,3B" becomes "3,3B".
        If VB.Trim(Forms_List) <> "" Then Forms_List = Mid$(Forms_List, 2)

        GetAplcbleFormsList = UCase(VB.Trim(Forms_List))

        Exit Function
ERR1:
        msglog(Err().Description + Space(10) + "GetAplcbleFormsList", False, True)
    End Function
    ''' <summary>
    ''' Returns the first two segments of a "&lt;{&gt;\" tag path, e.g.
    ''' "&lt;{&gt;\&lt;B2B&gt;\&lt;INV&gt;" gives "&lt;{&gt;\&lt;B2B&gt;". A path without
    ''' "&lt;{&gt;\" gives "".
    ''' </summary>
    Public Function getBaseValOfGstTagPath(ByVal TagPath As String) As String
        Dim IsErrorReport As Boolean
        getBaseValOfGstTagPath = ""
        On Error GoTo errlbl

        ' Every "<{>\<ERROR_REPORT>\" prefix is removed case-insensitively and put back on the
        ' result afterwards. So "<{>\<ERROR_REPORT>\<{>\<B2B>\<INV>" gives
        ' "<{>\<ERROR_REPORT>\<{>\<B2B>".
        If InStr(1, VB.Trim(TagPath), "<{>\<ERROR_REPORT>\", CompareMethod.Text) = 1 Then
            TagPath = Replace(TagPath, "<{>\<ERROR_REPORT>\", "", 1, , CompareMethod.Text)
            IsErrorReport = True
        End If

        If InStr(1, TagPath, "<{>\") > 0 Then
            ' Searches for the next backslash from just past the 4-character "<{>\" marker, which
            ' assumes the marker starts the path.
            If InStr(Len("<{>\") + 1, TagPath, "\") > 0 Then
                getBaseValOfGstTagPath = Mid$(TagPath, 1, InStr(Len("<{>\") + 1, TagPath, "\") - 1)
                If IsErrorReport Then
                    getBaseValOfGstTagPath = "<{>\<ERROR_REPORT>\" & getBaseValOfGstTagPath
                End If
            Else
                ' With no second backslash, the whole remaining path is the base value.
                If IsErrorReport Then
                    getBaseValOfGstTagPath = "<{>\<ERROR_REPORT>\" & TagPath
                Else
                    getBaseValOfGstTagPath = TagPath
                End If
            End If
        End If

        Exit Function
errlbl:
        msglog(Err().Description + Space(10) + "getBaseValOfGstTagPath", False, True)
    End Function
    ''' <summary>
    ''' Returns True only when exactly one row category is selected and the grid passes validation.
    ''' The category block's first and last rows come back through the ByRef arguments; on False
    ''' those values are not reliable.
    ''' </summary>
    Public Function GST_GetStartEndRow(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef start_row As Integer = 0, Optional ByRef End_row As Integer = 0) As Boolean
        Dim rowcat As String
        Dim i As Integer
        On Error GoTo errorhandler

        rowcat = GetFlexRowCategories(msfg, 0, msfg.Rows - 1, "")

        ' An empty category string means nothing is selected; a ";" means several categories are.
        If rowcat = "" Or InStr(1, rowcat, ";") > 0 Then Exit Function ' if many categories are selected then leave
        If frmfbt.sinputvalidations(msfg) = False Then Exit Function ' if rows are unfilled or garbage inputs are there then leave
        frmfbt.makeinvisible() ' remove datepicker or combos of previous series
        start_row = searchforcategory(msfg, rowcat, 0, 1, "")

        ' Column 14 holds each row's category, and the scan stops at the first row of a different
        ' one. If the block runs to the grid end, i finishes at Rows, so End_row becomes Rows-1.
        For i = start_row To msfg.Rows - 1
            If VB.Trim(msfg.TextMatrix(i, 14)) <> rowcat Then
                Exit For
            End If
        Next i

        End_row = i - 1
        ' A trailing row with no input is left out of the block, but only when the block has more
        ' than one row.
        If End_row > start_row Then
            If Flex_row_hasInput(msfg, End_row, False) = False Then
                End_row = End_row - 1
            End If
        End If

        GST_GetStartEndRow = True
        Exit Function
errorhandler:
        msglog(Err().Description + Space(10) + "GST_GetStartEndRow", False, True)
    End Function
    ''' <summary>
    ''' Sorts the selected category block by the grid's current column; DescSort chooses descending
    ''' order.
    ''' </summary>
    Public Sub GST_Sort(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal DescSort As Boolean = False)
        Dim curcolnum As String
        Dim start_row, End_row As Integer
        On Error GoTo err1

        If GST_GetStartEndRow(msfg, start_row, End_row) = False Then Exit Sub

        curcolnum = msfg.Col
        ' The trimmed text in columns 11 and 15 of the row just below the block is passed to the
        ' sort along with the block bounds.
        GST_Reconcile_SortRows(msfg, start_row, End_row, curcolnum, 7, Trim$(msfg.TextMatrix(End_row + 1, 11)), Trim$(msfg.TextMatrix(End_row + 1, 15)), DescSort, False, 0, False, Nothing, 0, Nothing, "", False)
        ' Row numbers are rewritten after the sort so they follow the new order.
        renumber_flex_rows(msfg, start_row, False)
        Exit Sub
err1:
        msglog(Err().Description & Space(10) & "GST_Sort", False, True)
    End Sub
    ''' <summary>
    ''' Restores the natural order of the selected block, but only after ShowFilter returns True.
    ''' </summary>
    Public Sub RemoveSort(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        Dim primary_keys_arr() As String
        Dim primary_keys As String
        Dim nu As Integer
        Dim End_row, start_row As Integer
        On Error GoTo err1

        If ShowFilter(msfg) = False Then Exit Sub
        If GST_GetStartEndRow(msfg, start_row, End_row) = False Then Exit Sub


        ' Reconcile grids, flagged RECONCILE_BTN=YES in header cell (0,27), sort by column 6
        ' followed by the TABLESORTCOLS columns.
        If UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg.TextMatrix(0, 27)), "RECONCILE_BTN", 0))) = "YES" Then
            primary_keys = getSpaceColSpecialStringValues(msfg.TextMatrix(0, 27), "TABLESORTCOLS", 0)
            GST_Reconcile_SortRows(msfg, start_row, End_row, 6 & "," & primary_keys, 7, Trim$(msfg.TextMatrix(End_row + 1, 11)), Trim$(msfg.TextMatrix(End_row + 1, 15)), False, False, 0, False, Nothing, 0, Nothing, "", False)
        ElseIf InStr(1, msfg.TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
            ' Otherwise the PRIMARYKEY entry is read, its "!" marks are stripped, and it is split
            ' on ";".
            primary_keys = getSpaceColSpecialStringValues(VB.Trim(msfg.TextMatrix(0, 27)), "PRIMARYKEY", 0) ' "PRIMARYKEY:02;05;06" ---> 2,5,6
            If InStr(1, primary_keys, "!") > 0 Then primary_keys = Replace(primary_keys, "!", "")
            primary_keys_arr = Split(primary_keys, ";")
            If (primary_keys = "") Then
                nu = -1
            Else
                nu = UBound(primary_keys_arr)
            End If
            primary_keys = ""
            ' Only the first key of the list is passed as the sort column; the other keys are not
            ' used.
            primary_keys = primary_keys_arr(LBound(primary_keys_arr))
            GST_Reconcile_SortRows(msfg, start_row, End_row, primary_keys, 7, Trim$(msfg.TextMatrix(End_row + 1, 11)), Trim$(msfg.TextMatrix(End_row + 1, 15)), False, False, 0, False, Nothing, 0, Nothing, "", False)
            primary_keys_arr = Nothing
        End If
        ' Renumbering runs even when neither branch sorted anything.
        renumber_flex_rows(msfg, start_row, False)
        Exit Sub
err1:
        msglog(Err().Description & Space(10) & "RemoveSort", False, True)
    End Sub
    ''' <summary>
    ''' Always returns ""; its outcome shows only through the saved GSP settings and the messages it
    ''' displays. ProcessType "SEND" requests an OTP for sMobileNo, and "VERIFY" checks OTPVal
    ''' against the Id stored by an earlier SEND.
    ''' </summary>
    Public Function SendOTP_ForGSP(ProcessType As String, Optional ByVal OTPVal As String = "", Optional ByVal sMobileNo As String = "") As String
        Dim SlNo As String
        Dim ResponseString As String
        Dim url As String
        Dim argVal As String
        Dim status As String
        Dim DP_ID As String
        SendOTP_ForGSP = ""
        On Error GoTo ErrLbl
        argVal = ""
        SlNo = ""
        Dim SerialNo As String = frmmain.Label1(13).Text
        DP_ID = ReadDP_ID()
        argVal = argVal & "#Sl_No$" & SerialNo & "|"
        ' Hardware keys are sent only when BigFirmLic is 0.
        If BigFirmLic = 0 Then argVal = argVal & "#HDKEYS$" & RetHD_SlNo(1, 0, "") & "|"
        argVal = argVal & "#PcName$" & pcname() & "|"
        argVal = argVal & "#UserName$" & Get_PC_UserName() & "|"
        argVal = argVal & "#App_Path$" & curdir1 & "|"
        ' Fills MACaddress on first use so the payload never carries a blank one because it was
        ' not looked up yet.
        If MACaddress = "" Then getcurpcmacaddress(False) ' if macaddress is blank then fill MACaddress at this point
        argVal = argVal & "#MacAddress$" & MACaddress & "|"
        argVal = argVal & "#DataPath$" & data_folder_path & "|"

        ResponseString = ReturnValueFromWebService("GETIPADDRESS", 10000)
        argVal = argVal & "#IPAddress$" & getArgColVal("IPAddress", ResponseString) & "|"
        argVal = argVal & "#DP_Id$" & DP_ID & "|"

        argVal = argVal & "#MobileNo$" & sMobileNo & "|"

        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", "", SlNo, Nothing)
        If UCase(VB.Trim(ProcessType)) = "VERIFY" Then
            argVal = argVal & "#OtpVal$" & OTPVal & "|"
            ' VERIFY needs the Id saved by a successful SEND. Without it, message 1759 is shown
            ' and nothing is sent.
            If SlNo = "" Then
                msgwinman("1759", "", "", "")
                Exit Function
            End If
        End If
        argVal = argVal & "#Id$" & SlNo & "|"

        ' The payload is encoded with flag 0 before sending, and the reply is decoded with flag 1
        ' before its fields are read.
        argVal = AsciiEncrypt(argVal, 0, "SendOTP_ForGSP_1")
        ResponseString = SendOTPtoWebservice(argVal, ProcessType)
        ResponseString = AsciiEncrypt(ResponseString, 1, "SendOTP_ForGSP_2")

        If UCase(VB.Trim(ProcessType)) = "SEND" Then
            If UCase(getArgColVal("Status", ResponseString)) = "SUCCESS" Then

                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_MOBNO", sMobileNo, "", Nothing, False, False, False)
                ' The server-issued Id is stored in the second value slot of GSP_OTP_SLNOWEBID,
                ' with the first slot left blank until verification.
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", "", getArgColVal("Id", ResponseString), Nothing, False, False, False)

            End If
            ' Any server WebMsg is shown through message 1764 whether or not the status was
            ' SUCCESS.
            url = getArgColVal("WebMsg", ResponseString)
            If url <> "" Then
                msgwinman("1764", "WEBMSG", url, "")
            End If

        ElseIf UCase(VB.Trim(ProcessType)) = "VERIFY" Then
            status = getArgColVal("Status", ResponseString)
            If UCase(status) = "SUCCESS" Then
                ' On success, the current serial number is written into the first slot beside the
                ' Id. CheckGSPverificationvalid later reads that slot to compare serials.
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", SerialNo, SlNo, Nothing, False, False, False)
            End If
            url = getArgColVal("WebMsg", ResponseString)
            If url <> "" Then
                msgwinman("1764", "WEBMSG", url, "")
            End If
            If UCase(status) = "SUCCESS" Then
                ' After a successful verification, frmblankforms is closed if it is loaded. It is
                ' selected first when its handle has not been created yet.
                If IsFormLoaded("frmblankforms", "") Then
                    If frmblankforms.IsHandleCreated = False Then
                        frmblankforms.Select()
                    End If
                    frmblankforms.Close()
                End If
            End If
        End If
        Exit Function
ErrLbl:
        msglog(Err().Description & Space(10) & "SendOTP_ForGSP", False, True)
    End Function

    ''' <summary>
    ''' Returns the server's RETURNVAL for the OTP request. On any failure it logs and returns "",
    ''' and the client is closed in Finally on every path.
    ''' </summary>
    Public Function SendOTPtoWebservice(ByVal argVal As String, ProcessType As String) As String
        SendOTPtoWebservice = ""
        Dim ws As TelvaNix.WinGSPSecondary.GSTWebServiceSoapClient = Nothing

        Try
            ws = New TelvaNix.WinGSPSecondary.GSTWebServiceSoapClient
            Dim ServerPrimaryWebName As String = ""
            ' Each call is limited to a 10-second operation timeout.
            ws.InnerChannel.OperationTimeout = New TimeSpan(0, 0, 10)
            Dim ReqResult As TelvaNix.WinGSPSecondary.ReqResult

            Dim Httppart As String = ""

            Httppart = UCase(VB.Trim(GetHTTPpart("")))


            Try


                Dim reqres As TelvaNix.WinGSPSecondary.ReqResult

                ' Asks the service for its preferred base URL. A failure here is ignored, and the
                ' GSP_Primary_Webname constant is used instead.
                reqres = ws.ReturnUrl
                If reqres.RETURNVAL <> "" Then
                    ServerPrimaryWebName = reqres.RETURNVAL
                End If
            Catch ex As Exception
            End Try


            If VB.Trim(ServerPrimaryWebName) = "" Then

                ServerPrimaryWebName = VB.Trim(GetGlobalConstantValue("GSP_Primary_Webname", ""))
            End If

            If Httppart = "HTTP://" Then
                ServerPrimaryWebName = VB.Replace(ServerPrimaryWebName, "https://", "http://", 1, 1, CompareMethod.Text)
            End If
            If VB.Trim(ServerPrimaryWebName) <> "" Then
                Try
                    ' If the base URL makes an invalid address, or no base URL is available, a
                    ' fresh client with its default endpoint is used instead.
                    ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(ServerPrimaryWebName & "/GSTWebService.asmx")
                Catch ex As Exception
                    CloseServiceClient(ws)
                    ws = New TelvaNix.WinGSPSecondary.GSTWebServiceSoapClient
                End Try

            Else
                CloseServiceClient(ws)
                ws = New TelvaNix.WinGSPSecondary.GSTWebServiceSoapClient
            End If

            ' Sends the already encoded payload with ProcessType and the fixed "OTPCHECK" tag.
            ReqResult = ws.Process_OTP(argVal, ProcessType, "OTPCHECK")
            SendOTPtoWebservice = ReqResult.RETURNVAL

        Catch ex As Exception
            Dim msg As String
            msg = Err().Description & Space(10) & "SendOTPtoWebservice"
            msglog(msg, False, True)

        Finally
            CloseServiceClient(ws)
        End Try
    End Function
    ''' <summary>
    ''' Runs only when the upload method is GSP. It checks that the serial number stored by a
    ''' successful verify matches the current serial number.
    ''' </summary>
    Sub CheckGSPverificationvalid()
        Dim SerialNo As String
        Dim CompId As String

        On Error GoTo err1
        CompId = ""
        If UCase(VB.Trim(GST_EretrunUploadMethod("", False))) = "GSP" Then
            SerialNo = frmmain.Label1(13).Text
            If VB.Trim(SerialNo) <> "" Then
                Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", CompId, "", Nothing)
                ' A blank stored serial means no verification has completed yet, so nothing is
                ' changed.
                If VB.Trim(CompId) <> "" Then
                    ' On a mismatch, message 1756 is shown and the GSP upload method is reset to
                    ' "No". The stored Id and mobile number are also cleared, so the OTP must be
                    ' sent and verified again.
                    If VB.Trim(SerialNo) <> VB.Trim(CompId) Then
                        msgwinman("1756", "", "", "")
                        GetCurSetting(frmmain.MsfgInter(0), "GSP_UPLOAD_METHOD", 1, True, "No", False)
                        GetCurSetting(frmmain.MsfgInter(0), "GSP_UPLOAD_METHOD", 2, True, "", False)
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", "", "", Nothing, False, False, False)
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_MOBNO", "", "", Nothing, False, False, False)
                    End If
                End If
            End If
        End If

        Exit Sub
err1:
        msglog(Err().Description & Space(10) & "CheckGSPverificationvalid", False, True)
    End Sub
    ''' <summary>
    ''' Returns "N" or "A" for how a column should be compared with CondnValStr. The result is "A"
    ''' when the condition value is not numeric, and also on error.
    ''' </summary>
    Public Function Decide_DataType(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal colnum As Integer, ByVal CondnValStr As String) As String
        Dim i, count As Integer
        On Error GoTo err1
        Decide_DataType = "A"
        Dim findIsNumeric As Boolean = True
        If Not IsNumeric(CondnValStr) Then Exit Function
        ' Blank cells are skipped and only the first five non-blank cells are sampled. Any
        ' non-numeric sample makes the result "A", so "100" against "12", "", "abc" gives "A".
        For i = StartRow To EndRow
            If Trim(msfg.TextMatrix(i, colnum)) <> "" And count < 5 And findIsNumeric = True Then
                count = count + 1
                If (IsNumeric(msfg.TextMatrix(i, colnum))) And (findIsNumeric = True) Then
                    findIsNumeric = True
                Else
                    findIsNumeric = False
                    Exit For
                End If
                If count = 5 Then
                    Exit For
                End If
            End If
        Next i
        ' A column with no non-blank cells in range also yields "N".
        If findIsNumeric = True Then
            Decide_DataType = "N"
        Else
            Decide_DataType = "A"
        End If
        Exit Function
err1:
        msglog(Err().Description & Space(10) & "Decide_DataType", False, True)
    End Function
End Module
