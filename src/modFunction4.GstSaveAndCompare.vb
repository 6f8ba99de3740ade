' Helpers for saving GST return data and for checking its upload status, driven by keyed text
' stored in grid cells or returned by SetAndGetGST_EreturnStatus. IsSWUploaded and
' GST_CheckStatusToAvoidEreturn read status keys such as JSONSTATUS and decide whether a row or
' return is treated as uploaded or blocked, showing numbered messages through MsgWelrezo. On save,
' GST_SaveAddInfo calls save_addl_info, which makes the entry key unique with
' GST_compare_for_new_entry or compare_for_new_entry and appends machine details plus the IP, date
' and time from ReturnValueFromWebService; the entry is then appended to the stored column value.
' SaveIOCellRetainVal shares the module array IOCellRetainVal between a capture call (Savetogrid
' False) and a later restore call (Savetogrid True), so the capture must come first.
' GSTINkeypress_TZ filters keystrokes by caret position through its ByRef key argument.
Option Strict Off
Option Explicit On

Imports ADODB.DataTypeEnum
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Module modFunction4

    ''' <summary>
    ''' Returns True when the status cell (column checkCol, 35 by default) marks the row as uploaded
    ''' or locked; otherwise the default False is returned, including after an error.
    ''' </summary>
    Public Function IsSWUploaded(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal SWRowNum As Integer, Optional ByVal SwIndex As String = "", Optional ByVal checkCol As Integer = 35, Optional ByRef Duedatelock As Boolean = False) As Boolean
        On Error GoTo Errpart
        Dim jsonStatus As String
        ' A row of -1 is resolved from SwIndex by searchforindex; with -1 and an empty SwIndex the
        ' row stays -1, TextMatrix raises, and the handler logs and returns False.
        If SWRowNum = -1 And SwIndex <> "" Then
            SWRowNum = searchforindex(msfg, SwIndex, 0, 0, False, 0, "")
        End If
        jsonStatus = getSpaceColSpecialStringValues(msfg.TextMatrix(SWRowNum, checkCol), "JSONSTATUS", 0)
        ' Current and history statuses are joined into one semicolon list, e.g. JSONSTATUS "IP"
        ' and history "ER;PE" give "IP;ER;PE".
        jsonStatus = jsonStatus & ";" & getSpaceColSpecialStringValues(msfg.TextMatrix(SWRowNum, checkCol), "JSONSTATUS_HISTORY", 0)
        ' Wrapping the list in semicolons makes the test a whole-token, case-insensitive match:
        ' ";IP;ER;PE;" contains ";PE;", but a token such as "PEX" would not match. A non-empty
        ' LOCKTIME or AFTRDUEDT_LOCK_AVOID also counts as uploaded.
        If InStr(1, ";" & jsonStatus & ";", ";" & "P" & ";", vbTextCompare) > 0 Or InStr(1, ";" & jsonStatus & ";", ";" & "PE" & ";", vbTextCompare) > 0 _
            Or getSpaceColSpecialStringValues(msfg.TextMatrix(SWRowNum, checkCol), "LOCKTIME", 0) <> "" Or getSpaceColSpecialStringValues(msfg.TextMatrix(SWRowNum, checkCol), "AFTRDUEDT_LOCK_AVOID", 0) <> "" Then
            IsSWUploaded = True
            ' Duedatelock is ByRef and only ever set to True here, so a caller that passes True
            ' keeps True even when the key is empty.
            If getSpaceColSpecialStringValues(msfg.TextMatrix(SWRowNum, checkCol), "AFTRDUEDT_LOCK_AVOID", 0) <> "" Then Duedatelock = True
        End If
        Exit Function
Errpart:
        msglog(Err.Description & Space(10) & "IsSWUploaded", False, True)
        Exit Function
    End Function

    Public Sub GSTSave()
        On Error GoTo errpart

        ' efillingSave is set to 1 before setflags_forfile_edit(False) runs, so that call sees the
        ' new value.
        efillingSave = 1
        setflags_forfile_edit(False)
        Exit Sub
errpart:
        msglog(Err.Description & Space(10) & "GSTSave", False, True)
    End Sub


    ''' <summary>
    ''' Builds a key that does not yet occur in frmfbt.msfg1 cell (comp_row, comp_col), using
    ''' case-insensitive substring search. Example: key "#GSTR1-Original" with the cell holding
    ''' "#GSTR1-Original$" and "#GSTR1-Original2$" tries "...2$" (found), then "...3$" (not found),
    ''' and returns "#GSTR1-Original3$". On error it returns "".
    ''' </summary>
    Public Function GST_compare_for_new_entry(ByVal compare_key As String, Optional ByVal comp_row As Integer = 0, Optional ByVal comp_col As Integer = 0) As String
        Dim tmp_compkey As String
        Dim wanttoloop As Boolean
        Dim index As Integer
        On Error GoTo Errpart

        tmp_compkey = ""
        If InStr(1, frmfbt.msfg1.TextMatrix(comp_row, comp_col), compare_key & "$", vbTextCompare) > 0 Then
            ' Numbering starts at 2 because the unnumbered key already counts as the first entry.
            index = 2
            wanttoloop = True
            While wanttoloop = True
                tmp_compkey = compare_key & index & "$"
                If InStr(1, frmfbt.msfg1.TextMatrix(comp_row, comp_col), tmp_compkey, vbTextCompare) > 0 Then
                    wanttoloop = True
                    index = index + 1
                Else
                    wanttoloop = False
                End If
            End While
            compare_key = tmp_compkey
        Else
            compare_key = compare_key & "$"
        End If

        GST_compare_for_new_entry = compare_key
        Exit Function
Errpart:
        msglog(Err.Description & Space(10) & "GST_compare_for_new_entry", False, True)
        GST_compare_for_new_entry = ""
    End Function
    ''' <summary>
    ''' True means the e-return action should not go ahead. Without avoid_chk_processd, the
    ''' AFTER_SAVE status is read first: FILESTS "P" shows message 1692 and SUBMITSTS "P" shows
    ''' 1691, and each returns True at once.
    ''' </summary>
    Public Function GST_CheckStatusToAvoidEreturn(ByRef MenuTag As String, Optional ByVal avoid_chk_processd As Boolean = False) As Boolean
        Dim JSONstatus As String
        Dim msgType As String
        Dim msg As String
        Dim msgIcn As String
        Dim msgdefbtn As String
        GST_CheckStatusToAvoidEreturn = False
        On Error GoTo Errpart
        If avoid_chk_processd = False Then

            JSONstatus = SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "", "", -1, "AFTER_SAVE", Nothing, 0, False)
            If UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "FILESTS", 0))) = "P" Then
                msg = "1692"
                msgdefbtn = ""
                msgIcn = ""
                msgType = ""
                MsgWelrezo(msg, msgdefbtn, msgIcn, msgType)
                Return True
            Else
                If UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "SUBMITSTS", 0))) = "P" Then
                    msgType = "1691"
                    msgIcn = ""
                    msgdefbtn = ""
                    msg = ""
                    MsgWelrezo(msgType, msgIcn, msgdefbtn, msg)
                    Return True
                End If
            End If
        End If
        ' The status is read again without the AFTER_SAVE argument, and every check below uses
        ' this second result.
        JSONstatus = SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "", "", -1, "", Nothing, 0, False)
        ' For GSTR1 with JSONSTATUS "SE", message 3145 is shown and the function exits with its
        ' initial False.
        If UCase(Trim(MenuTag)) = "GSTR1" AndAlso UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) <> "" AndAlso UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "SE" Then
            msgType = "3145"
            msgIcn = ""
            msgdefbtn = ""
            msg = ""
            MsgWelrezo(msgType, msgIcn, msgdefbtn, msg)
            Exit Function
        End If
        ' Web uploads: when METHOD is WEB and JSONSTATUS is anything except empty, P, PE, ER or
        ' SE, the web status check runs and True is returned. For example, JSONSTATUS "IP" with
        ' METHOD "WEB" returns True, while the same status under any other METHOD falls through
        ' and returns False.
        If UCase(Trim(GST_EretrunUploadMethod(MenuTag, False))) = "WEB" Then
            If Not (UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "" OrElse UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "P" OrElse UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "PE" OrElse UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "ER" OrElse UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "JSONSTATUS", 0))) = "SE" OrElse UCase(Trim(getSpaceColSpecialStringValues(JSONstatus, "METHOD", 0))) <> "WEB") Then
                ' Only the GSTANNUAL software with menu GSTR4 passes True as the last argument of
                ' GST_CheckEreturnStatusweb.
                If UCase(Trim(special_sw_name)) = "GSTANNUAL" And UCase(Trim(MenuTag)) = "GSTR4" Then
                    GST_CheckEreturnStatusweb("RETURNUPLOAD", UCase(Trim(MenuTag)), 0, True)
                Else
                    GST_CheckEreturnStatusweb("RETURNUPLOAD", UCase(Trim(MenuTag)), 0, False)
                End If
                Return True
            End If
        Else
            ' For non-web uploads, each field is read with its own call that passes the field name
            ' as the third argument. JSONSTATUS "IP" with a JSONREFID blocks; otherwise a request
            ' with both JSONREQUNQKEY and JSONREQID but no JSONREFID or no JSONSTATUS also blocks.
            If UCase(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONSTATUS", "", -1, "", Nothing, 0, False)) = "IP" And SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONREFID", "", -1, "", Nothing, 0, False) <> "" Then
                ''If JSONstaus is pending then retvalue is true
                GST_CheckStatusToAvoidEreturn = True
            Else
                If Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONREQUNQKEY", "", -1, "", Nothing, 0, False)) <> "" And Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONREQID", "", -1, "", Nothing, 0, False)) <> "" Then
                    If Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONREFID", "", -1, "", Nothing, 0, False)) = "" Or Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "JSONSTATUS", "", -1, "", Nothing, 0, False)) = "" Then
                        GST_CheckStatusToAvoidEreturn = True
                    End If
                End If
            End If
            ' When blocked, message 1663 is shown. On Yes, the upload is restarted with
            ' GSTuploadFinalise reset to 0 and GSTuploadDetails set to, e.g. for " gstr3b ",
            ' "#isSaveType$1|#FormName$GSTR3B|". The function returns True whatever the answer.
            If GST_CheckStatusToAvoidEreturn = True Then
                msgType = "1663"
                msgIcn = ""
                msgdefbtn = ""
                msg = ""
                If MsgWelrezo(msgType, msgIcn, msgdefbtn, msg) = vbYes Then
                    GSTuploadFinalise = 0
                    GSTuploadDetails = "#isSaveType$1|#FormName$" & UCase(Trim(MenuTag)) & "|"
                    GST_UploadProcess()
                End If
            End If
        End If
        Exit Function
Errpart:
        ' After an error, the result is whatever was assigned before it (False at first, True if
        ' already set by the non-web checks).
        msgType = Err.Description & Space(10) & "GST_CheckStatusToAvoidEreturn"
        msglog(msgType, False, True)
    End Function

    ''' <summary>
    ''' Carries four cells of an IO line across a grid change. It only acts for years from 2019 when
    ''' column 27 has the "$%FirstcolNR$%" marker, or for the MSFG_FBT grid on FRMFBT under
    ''' GST_Software 1.
    ''' </summary>
    Public Sub SaveIOCellRetainVal(ByVal MsfgSub As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, ByVal Savetogrid As Boolean)
        Dim IsValid As Boolean
        On Error GoTo Errpart
        If ay_First_part >= 2019 And InStr(1, MsfgSub.TextMatrix(Rownum, 27), "$%FirstcolNR$%", vbTextCompare) > 0 Then
            IsValid = True
        ElseIf GST_Software = 1 And (UCase(MsfgSub.FindForm.Name) = "FRMFBT" And UCase(MsfgSub.Name) = "MSFG_FBT") Then
            IsValid = True
        End If
        If IsValid Then
            ' Restore step: column 14 must still equal the captured value in slot 0 before slots 1
            ' to 3 are written back to columns 13, 12 and 20, so a row whose key changed is left
            ' alone.
            If Savetogrid Then
                If MsfgSub.TextMatrix(Rownum, 14) = IOCellRetainVal(0) Then
                    MsfgSub.TextMatrix(Rownum, 13) = IOCellRetainVal(1)
                    MsfgSub.TextMatrix(Rownum, 12) = IOCellRetainVal(2)
                    MsfgSub.TextMatrix(Rownum, 20) = IOCellRetainVal(3)
                End If
            Else
                ' Capture step: the array is cleared first, so a row that fails the checks below
                ' leaves no stale values for a later restore.
                System.Array.Clear(IOCellRetainVal, 0, IOCellRetainVal.Length)
                If Trim(MsfgSub.TextMatrix(Rownum, 9)) = "0" Then
                    ' Values are captured only when column 9 is "0" and the next row has a
                    ' different column 14, i.e. the row is the last of its group. On the last grid
                    ' row, Rownum + 1 is out of range and the handler logs the error after the
                    ' array has been cleared.
                    If MsfgSub.TextMatrix(Rownum, 14) <> MsfgSub.TextMatrix(Rownum + 1, 14) Then
                        ''Retainig the IO line details
                        IOCellRetainVal(0) = MsfgSub.TextMatrix(Rownum, 14)
                        IOCellRetainVal(1) = MsfgSub.TextMatrix(Rownum, 13)
                        IOCellRetainVal(2) = MsfgSub.TextMatrix(Rownum, 12)
                        IOCellRetainVal(3) = MsfgSub.TextMatrix(Rownum, 20)
                    End If
                End If
            End If
        End If
        Exit Sub
Errpart:
        msglog(Err.Description & Space(10) & "SaveIOCellRetainVal", False, True)
    End Sub

    ''' <summary>
    ''' Filters a GSTIN-style entry key by key by caret position, working through the ByRef key,
    ''' which is set to 0 to discard the keystroke. The result is "" on every path. Codes used:
    ''' 48–57 digits, 65–90 upper case, 97–122 lower case (made upper by subtracting 32, e.g. 97 "a"
    ''' becomes 65 "A"), and 8 Backspace.
    ''' </summary>
    Public Function GSTINkeypress_TZ(ByRef txt As TextBox, ByRef key As Integer, Optional ByVal ValidationType As String = "") As String
        Dim cKey As String
        GSTINkeypress_TZ = ""
        On Error GoTo Errpart
        cKey = Mid(Replace(txt.Text, " ", ""), 3, 1)
        ' Once the text is longer than 16 characters, every key except Backspace is discarded.
        If Len(txt.Text) > 16 And key <> 8 Then
            key = 0
        End If
        ' And binds tighter than Or, so this accepts only digits at positions 0–1 and 8–11.
        If txt.SelectionStart < 2 Or txt.SelectionStart > 7 And txt.SelectionStart < 12 Then
            If Not ((key >= 48 And key <= 57) Or key = 8) Then
                key = 0
            End If
        ElseIf txt.SelectionStart > 2 And txt.SelectionStart < 4 Then
            If Not ((key >= 48 And key <= 57) Or (key >= 97 And key <= 122) Or (key >= 65 And key <= 90) Or key = Keys.Back) Then
                key = 0
            ElseIf key >= 97 And key <= 122 Then
                key = key - 32
            End If
        ElseIf txt.SelectionStart > 3 And txt.SelectionStart < 8 Or txt.SelectionStart = 12 Then
            If txt.SelectionStart > 3 And txt.SelectionStart < 5 Then
                If Not ((key >= 48 And key <= 57) Or key = 8) Then
                    key = 0
                End If
            ElseIf txt.SelectionStart > 4 And txt.SelectionStart < 8 Then
                If Not ((key >= 97 And key <= 122) Or (key >= 65 And key <= 90) Or key = 8) Then
                    key = 0
                ElseIf key >= 97 And key <= 122 Then
                    key = key - 32
                End If
            ElseIf txt.SelectionStart = 12 Then
                If Not ((key >= 48 And key <= 57) Or key = 8) Then
                    key = 0
                End If
            End If
        ElseIf txt.SelectionStart > 13 And txt.SelectionStart < 15 Then
            If Not ((key >= 97 And key <= 122) Or (key >= 65 And key <= 90) Or key = 8) Then
                key = 0
            ElseIf key >= 97 And key <= 122 Then
                key = key - 32
            End If
        ElseIf txt.SelectionStart > 14 And txt.SelectionStart < 16 Then
            If Not ((key >= 97 And key <= 122) Or (key >= 65 And key <= 90) Or key = 8) Then
                key = 0
            ElseIf key >= 97 And key <= 122 Then
                key = key - 32
            End If
        ElseIf txt.SelectionStart > 15 And txt.SelectionStart <= 17 Then
            If Not ((key >= 48 And key <= 57) Or (key >= 97 And key <= 122) Or (key >= 65 And key <= 90) Or key = 8) Then
                key = 0
            ElseIf key >= 97 And key <= 122 Then
                key = key - 32
            End If
        ElseIf key <> Keys.Back Then
            If Len(Trim(txt.Text)) = txt.SelectionStart Then
                txt.Text = Trim(txt.Text) & " "
                txt.SelectionStart = Len(txt.Text)
                Return GSTINkeypress_TZ(txt, key, ValidationType)
            Else
                key = 0
            End If
        End If
        Exit Function
Errpart:
        msglog(Err.Description & Space(10) & "GSTINkeypress_TZ", False, True)
    End Function
    ''' <summary>
    ''' Appends one save-info entry to the GST data. The column comes from the form's argument list
    ''' under the GST_AddInfoColNo constant, and the entry's key is made unique against row 2 of
    ''' that column in frmfbt.msfg1.
    ''' </summary>
    Public Sub GST_SaveAddInfo(ByVal FormName As String, ByVal filetype As String)
        Dim temp_msg As String
        Dim tmp_AddInfo As String
        Dim SW_AddInfo As String
        Dim CurColNo As Integer
        On Error GoTo Errpart
        CurColNo = CShort(getArgColVal(FormName, GetGlobalConstantValue("GST_AddInfoColNo", "")))
        tmp_AddInfo = save_addl_info(FormName & filetype, False, 2, CurColNo)
        ' This is a read, append and write, so every save adds one "|"-terminated entry after
        ' those already stored.
        SW_AddInfo = readwrite_GSTcomp("R", 2, CurColNo, "", "", "", 0, Nothing, "") & tmp_AddInfo & "|"
        readwrite_GSTcomp("W", 2, CurColNo, "", SW_AddInfo, "", 0, Nothing, "")
        Exit Sub
Errpart:
        msglog(Err.Description & Space(10) & "GST_SaveAddInfo", False, True)
    End Sub
    ''' <summary>
    ''' Returns "#&lt;filename&gt;-&lt;variant&gt;&lt;n&gt;$" followed by comma-separated
    ''' "Label:value" fields: PC name, user name, HD key, local date-time, MAC address, IP address,
    ''' web date and web time. Returns "" on error.
    ''' </summary>
    Public Function save_addl_info(ByVal filename As String, ByVal isITR As Boolean, Optional ByRef fbtrow As Integer = 0, Optional ByVal curcol As Integer = 0) As String
        Dim temp_AddInfo As String
        Dim font_name As String
        Dim save_time As String
        Dim save_date As String
        Dim save_webtime As String
        Dim save_time_lclDate As String
        Dim HDkeyValue As String
        Dim MACAdressValue As String
        Dim UserName As String
        Dim PcNameValue As String
        On Error GoTo Errpart
        PcNameValue = "PcName:" & pcname()
        UserName = "User Name:" & Get_PC_UserName()
        save_time_lclDate = "LocalDateTime:" & Strings.Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        ' The MAC address is looked up only while the module value is still empty.
        If MACaddress = "" Then
            Call getcurpcmacaddress(False)
        End If
        MACAdressValue = "MACaddress:" & MACaddress
        ' The HD key is computed once and kept in HDkeyValue_XMLcomment, so later saves reuse it
        ' without reading the drive again.
        If Trim(HDkeyValue_XMLcomment) = "" Then
            If CurPathIsNetwork(curdir1) = False And Trim(CommonObj.get_regFilePath_fromDll()) <> "" Then
                ''Updating the MainDrive system HDkey in file. If file is updated & moved in other pc (may be network server also)
                HDkeyValue = "HDKey:" & RetHD_SlNo(1, 0, "")
            Else
                HDkeyValue = "HDKey:" & GetWindowsDrive_HDKey()
            End If
            HDkeyValue_XMLcomment = HDkeyValue
        End If
        Dim saveinfo_web_result As String
        ' A single service call with a 5000 ms timeout supplies three fields. If the call fails it
        ' yields "", and the IPAddress, WebDate and WebTime labels are still written.
        saveinfo_web_result = ReturnValueFromWebService("GETIPADDRESS", 5000)
        save_time = "IPAddress:" & getArgColVal("IPAddress", saveinfo_web_result)
        save_date = "WebDate:" & getArgColVal("Date", saveinfo_web_result)
        save_webtime = "WebTime:" & getArgColVal("Time", saveinfo_web_result)
        ' GST_Software 1 always uses the variant "Original". Otherwise the formula on
        ' frmmain.msfg1 gives a number from 0 to 3 from the Revised/Rectified fields when the
        ' year's first four characters are below 2013, and from then on a text label such as
        ' Revised_Defective or Updated Return.
        If GST_Software = 1 Then
            font_name = "Original"
        Else
            font_name = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
        End If
        Dim ActFileName As String
        ActFileName = filename
        temp_AddInfo = "#" & ActFileName & "-" & font_name
        ' GST entries are made unique against frmfbt.msfg1 at (fbtrow, curcol); other software
        ' checks frmmain.msfg1 through compare_for_new_entry.
        If GST_Software = 1 Then
            temp_AddInfo = GST_compare_for_new_entry(temp_AddInfo, fbtrow, curcol)
        Else
            temp_AddInfo = compare_for_new_entry(temp_AddInfo, isITR)
        End If
        ' If the uniqueness call fails it returns "", so the entry then starts directly with the
        ' PcName field.
        save_addl_info = temp_AddInfo & PcNameValue & "," & UserName & "," & HDkeyValue_XMLcomment & "," & save_time_lclDate & "," & _
                         MACAdressValue & "," & save_time & "," & save_date & "," & save_webtime

        Exit Function
Errpart:
        msglog(Err.Description & Space(10) & "save_addl_info", False, True)
        save_addl_info = ""
    End Function
    ''' <summary>
    ''' Same numbering as GST_compare_for_new_entry, but against frmmain.msfg1 row 7: column 15 for
    ''' ITR and column 16 otherwise. Example: "#F-Original$" already present gives "#F-Original2$".
    ''' </summary>
    Public Function compare_for_new_entry(ByVal compare_key As String, ByVal isITR As Boolean) As String
        Dim tmp_compkey As String
        Dim row As Integer
        Dim col As Integer
        Dim wanttoloop As Boolean
        Dim index As Integer
        On Error GoTo Errpart

        tmp_compkey = ""
        If isITR = True Then
            row = 7
            col = 15
        Else
            row = 7
            col = 16
        End If
        If InStr(1, frmmain.msfg1.TextMatrix(row, col), compare_key & "$", vbTextCompare) > 0 Then
            index = 2
            wanttoloop = True
            While wanttoloop = True
                tmp_compkey = compare_key & index & "$"
                If InStr(1, frmmain.msfg1.TextMatrix(row, col), tmp_compkey, vbTextCompare) > 0 Then
                    wanttoloop = True
                    index = index + 1
                Else
                    wanttoloop = False
                End If
            End While
            compare_key = tmp_compkey
        Else
            compare_key = compare_key & "$"
        End If

        compare_for_new_entry = compare_key
        Exit Function
Errpart:
        msglog(Err.Description & Space(10) & "compare_for_new_entry", False, True)
        compare_for_new_entry = ""
    End Function
    ''' <summary>
    ''' Returns the RETURNVAL of a "GETIPADDRESS" request to the secondary service, or "" on any
    ''' exception. save_addl_info reads its IPAddress, Date and Time values.
    ''' </summary>
    Public Function ReturnValueFromWebService(Optional ByRef Web_Identification As String = "", Optional ByVal timeout As Integer = 10000) As String
        Dim retVal As String
        retVal = ""
        Dim objWebState As winInSecondary.ReturnUploadCountSoapClient
        Dim webURL As String

        Dim reqResultObj As winInSecondary.ReqResult
        Dim writelog As Boolean
        Dim errmsg As String
        Dim Secondary_IsSuccessfulCall As Boolean
        Dim SecondaryAsmxFirstCallTime As TimeSpan
        Try
            ' A client from the default configuration is built first and closed once the URL is
            ' fetched; a new one is built from the URL, or from the default configuration when no
            ' URL comes back or the custom endpoint cannot be built.
            objWebState = New winInSecondary.ReturnUploadCountSoapClient()
            webURL = getURL(False, Secondary_IsSuccessfulCall, False, timeout, "") 'new path set for secondary asmx
            ' The first client is closed before the variable is reused, and the Finally block
            ' closes whichever client is current, including after a failure.
            CloseServiceClient(objWebState)
            If Trim(webURL) <> "" Then
                Try
                    objWebState = New winInSecondary.ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(webURL & "/ReturnUploadCount.asmx"))
                Catch ex As Exception
                    objWebState = New winInSecondary.ReturnUploadCountSoapClient()
                End Try
            Else
                objWebState = New winInSecondary.ReturnUploadCountSoapClient()
            End If

            ' The TimeSpan arguments are days, hours, minutes, seconds and milliseconds, so
            ' timeout is in milliseconds: 5000 gives 5 seconds.
            objWebState.InnerChannel.OperationTimeout = New System.TimeSpan(0, 0, 0, 0, timeout)
            reqResultObj = objWebState.SendWebDetailsTolocal("GETIPADDRESS")
            retVal = reqResultObj.RETURNVAL
        Catch ex As Exception
            errmsg = Err.Description & Space(10) & "ReturnValueFromWebService"
            writelog = False
            msglog(errmsg, writelog, True)
        Finally
            CloseServiceClient(objWebState)
        End Try

        ReturnValueFromWebService = retVal
    End Function

    ''' <summary>
    ''' Sends DigestLog to the same service and returns its RETURNVAL, or "" when any step throws.
    ''' Client setup follows ReturnValueFromWebService, with a 5000 ms limit on the URL lookup.
    ''' </summary>
    Public Function ReturnUpdatelogid_FromWebService(ByVal DigestLog As String) As String
        Dim retVal As String
        retVal = ""
        Dim objWebState As winInSecondary.ReturnUploadCountSoapClient
        Dim webURL As String

        Dim reqResultObj As winInSecondary.ReqResult
        Dim writelog As Boolean
        Dim errmsg As String
        Dim Secondary_IsSuccessfulCall As Boolean
        Dim SecondaryAsmxFirstCallTime As TimeSpan
        Try
            objWebState = New winInSecondary.ReturnUploadCountSoapClient()
            webURL = getURL(False, Secondary_IsSuccessfulCall, True, 5000, "") 'new path set for secondary asmx
            CloseServiceClient(objWebState)
            Dim ConnectionString As String
            If Trim(webURL) <> "" Then
                Try
                    ConnectionString = webURL & "/ReturnUploadCount.asmx"
                    objWebState = New winInSecondary.ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(ConnectionString))
                Catch ex As Exception
                    objWebState = New winInSecondary.ReturnUploadCountSoapClient()
                End Try
            Else
                objWebState = New winInSecondary.ReturnUploadCountSoapClient()
            End If

            ' This three-argument TimeSpan is hours, minutes and seconds, a fixed 5-second limit
            ' per call.
            objWebState.InnerChannel.OperationTimeout = New System.TimeSpan(0, 0, 5)
            reqResultObj = objWebState.SendWebDetailsTolocal(DigestLog)
            retVal = reqResultObj.RETURNVAL
        Catch ex As Exception
            errmsg = Err.Description & Space(10) & "ReturnUpdatelogid_FromWebService"
            writelog = False
            msglog(errmsg, writelog, True)
        Finally
            ' The client is closed even when the call throws, so each call leaves no open channel
            ' behind.
            CloseServiceClient(objWebState)
        End Try

        ReturnUpdatelogid_FromWebService = retVal
    End Function
End Module
