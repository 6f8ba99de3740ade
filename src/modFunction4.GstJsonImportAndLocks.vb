' Handles GST e-return steps: checking a return's upload status and editing its invoices through
' browser automation, mapping portal status text to short codes, passing a browsed JSON path to
' the blank-forms window, finding JSON-imported grid rows, and stamping or clearing lock markers
' in grid column 35. Per-form status values are read and written through
' SetAndGetGST_EreturnStatus, keyed by form name and field name. Grid cells hold tagged values
' shaped "$%KEY$%value$%KEY$%", which the SpaceCol helpers read, set and remove. Each browser
' action first checks ChromeVersionValid, then builds a command line of paired "$NAME%" tokens for
' LoginToIT_Chrom. Lock changes end with GSTSave.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports Scripting
Partial Module modFunction4
    Public Sub GST_CheckEreturnStatusweb(ByVal casetype As String, ByVal FormName As String, Optional ByRef avoid_nxt_process As Byte = 0, Optional ByVal is_annual_return As Boolean = False)
        Dim ChromeInvalid As Boolean
        On Error GoTo ErrorGoTo
        Dim CmdLine, ReqCmdLine, RefID, JsonStatus As String

        ' casetype only decides whether to stop early; any value other than the listed ones skips
        ' both gates and goes straight to the browser status check.
        Select Case UCase(Trim(casetype))
            Case "MENU"
                ' And binds tighter than Or, so this reads as: status empty, or status P/ER/PE
                ' with method WEB, or method not WEB. The menu therefore reaches the browser only
                ' when the method is WEB and the status is something else, such as IP, PER or SE.
                If UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "" Or (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "P" Or UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "ER" Or UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "PE") And UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "METHOD", "", -1, "", Nothing, 0, False))) = "WEB" Or Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "METHOD", "", -1, "", Nothing, 0, False))) = "WEB") Then
                    If UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "PE" Then
                        Call MsgWelrezo("1666", "", "", "")
                        Exit Sub
                    End If
                    ' An in-progress status with a non-WEB method is handed to
                    ' GST_CheckStatusToAvoidEreturn instead of showing the generic message.
                    If UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "IP" And Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "METHOD", "", -1, "", Nothing, 0, False))) = "WEB") Then
                        Call GST_CheckStatusToAvoidEreturn(FormName, False)
                        Exit Sub
                    End If
                    Call MsgWelrezo("1662", "", "", "")
                    Exit Sub
                End If
            Case "TAXFILEOPEN", "TIMER", "RETURNUPLOAD"
                ' Proceeds only for WEB uploads whose status is still open, for example IP or PER;
                ' empty, P, PE, ER and SE all exit silently.
                If Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "") And Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "P") And Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "PE") And Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "ER") And Not (UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False))) = "SE") And UCase(Trim(SetAndGetGST_EreturnStatus("R", FormName, "METHOD", "", -1, "", Nothing, 0, False))) = "WEB" Then
                    ' The check time is written and saved before the prompt, so it is recorded
                    ' even if the user declines.
                    Call SetAndGetGST_EreturnStatus("W", FormName, "STS_CK_DT_TM", Format(Now, "dd-MMM-yyyy HH:mm:ss"), -1, "", Nothing, 0, False)
                    Call GSTSave()
                    ' On No the status timer is re-armed with this form name and nothing else
                    ' runs. On Yes the caller is told through avoid_nxt_process to skip its next
                    ' step, and the timer is re-armed before the browser check.
                    If MsgWelrezo("1663", "", "", "") = vbNo Then
                        My.Forms.frmfbt.TmrGSTStatus.Tag = "#FORMNAME$" & FormName & "|#VALUE$0|"
                        My.Forms.frmfbt.TmrGSTStatus.Enabled = True
                        Exit Sub
                    End If
                    avoid_nxt_process = 1
                    My.Forms.frmfbt.TmrGSTStatus.Tag = "#FORMNAME$" & FormName & "|#VALUE$0|"
                    My.Forms.frmfbt.TmrGSTStatus.Enabled = True
                Else
                    Exit Sub
                End If
        End Select

        ' The reference id from the earlier upload is what the check-status script receives in the
        ' GST_REFID token.
        RefID = SetAndGetGST_EreturnStatus("R", FormName, "JSONREFID", "", -1, "", Nothing, 0, False)
        JsonStatus = SetAndGetGST_EreturnStatus("R", FormName, "JSONSTATUS", "", -1, "", Nothing, 0, False)

        Call ChromeVersionValid(1, False, ChromeInvalid, False, "", False, False, False)
        If ChromeInvalid Then Exit Sub

        CmdLine = GST_GetBasicDetailsForCmdLine(False, False)
        ' The request command line is appended last, after the refid and form name tokens.
        ReqCmdLine = GSTreq_CommandLine(2, 0, "", 0, "", "", True, "", "", -1, 0)

        ' Only GSTR4 adds the values of main-form text boxes 15 and 16 as PRE_YEAR_GT and
        ' CUR_YEAR_GT tokens.
        If UCase(Trim(FormName)) = "GSTR4" Then
            CmdLine = CmdLine & "$PRE_YEAR_GT%" & Trim(My.Forms.frmmain.txtname(15).Text) & "$PRE_YEAR_GT%$CUR_YEAR_GT%" & Trim(My.Forms.frmmain.txtname(16).Text) & "$CUR_YEAR_GT%"
        End If

        Call display_chrome_automation_frame(False, "")
        ' The annual flag only changes the script name, for example "GSTR4_ANNUAL_CHECKSTATUS"
        ' instead of "GSTR4_CHECKSTATUS"; the command line is identical.
        If is_annual_return Then
            Call LoginToIT_Chrom(FormName & "_ANNUAL_CHECKSTATUS", CmdLine & "$GST_REFID%" & RefID & "$GST_REFID%$GSTFORMNAME%" & FormName & "$GSTFORMNAME%" & ReqCmdLine, True, False, "", False, "", False)
        Else
            Call LoginToIT_Chrom(FormName & "_CHECKSTATUS", CmdLine & "$GST_REFID%" & RefID & "$GST_REFID%$GSTFORMNAME%" & FormName & "$GSTFORMNAME%" & ReqCmdLine, True, False, "", False, "", False)
        End If
        Exit Sub
' Any runtime error is logged with the routine name and the sub returns without rethrowing.
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "GST_CheckEreturnStatusweb", False, True)
    End Sub
    Public Sub GST_EditInvoiceOnline(ByVal casetype As String, Optional ByVal is_annual_return As Boolean = False)
        Dim ChromeInvalid As Boolean
        On Error GoTo ErrorGoTo
        Dim CmdLine, SaveStatus, ScriptName As String

        ' The Chrome check runs before the form name is validated, so an invalid browser stops
        ' even unsupported form names.
        Call ChromeVersionValid(1, False, ChromeInvalid, False, "", False, False, False)
        If ChromeInvalid Then Exit Sub

        Select Case UCase(Trim(casetype))
            ' Form names outside this list fall through the Select and do nothing.
            Case "GSTR1", "GSTR2", "GSTR3", "GSTR4", "GSTR5", "GSTR6", "GSTR7", "GSTR8", "GSTR1A", "GSTR3B", "GSTRCMP"
                ' Reads the whole AFTER_SAVE status string once; the filing and submission flags
                ' are then pulled from it as tagged values.
                SaveStatus = SetAndGetGST_EreturnStatus("R", UCase(Trim(casetype)), "", "", -1, "AFTER_SAVE", Nothing, 0, False)
                ' Filed is tested before submitted, so a return that is both filed and submitted
                ' shows message 1692, not 1691.
                If UCase(Trim(getSpaceColSpecialStringValues(SaveStatus, "FILESTS", 0))) = "P" Then
                    Call MsgWelrezo("1692", "", "", "")
                    Exit Sub
                End If
                If UCase(Trim(getSpaceColSpecialStringValues(SaveStatus, "SUBMITSTS", 0))) = "P" Then
                    Call MsgWelrezo("1691", "", "", "")
                    Exit Sub
                End If
                CmdLine = GST_GetBasicDetailsForCmdLine(False, False)
                CmdLine = CmdLine & "$GSTFORMNAME%" & casetype & "$GSTFORMNAME%"
                ' As with the status check, the annual flag only picks the "_ANNUAL_EDITINVOICE"
                ' script in place of "_EDITINVOICE".
                If is_annual_return Then
                    ScriptName = casetype & "_ANNUAL_EDITINVOICE"
                Else
                    ScriptName = casetype & "_EDITINVOICE"
                End If
                Call LoginToIT_Chrom(ScriptName, CmdLine, True, False, "", False, "", False)
        End Select
        Exit Sub
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "GST_EditInvoiceOnline", False, True)
    End Sub
    ''' <summary>
    ''' Input is trimmed and upper-cased only for matching. For example " processed with error "
    ''' returns "PER", while an unknown text such as "Queued" is returned exactly as passed,
    ''' untrimmed. The status checks above compare against these codes.
    ''' </summary>
    Public Function SimplfyJsonstatus(ByVal casetype As String) As String
        On Error GoTo ErrorGoTo
        Select Case UCase(Trim(casetype))
            Case "PROCESSED"
                Return "P"
            Case "PROCESSED WITH ERROR"
                Return "PER"
            Case "PROCESSED WITH ERROR REPORT DOWNLOADED"
                Return "PE"
            Case "IN-PROGRESS"
                Return "IP"
            Case "ERROR OCCURRED"
                Return "ER"
            Case "SITE-ERROR"
                Return "SE"
        End Select
        Return casetype
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "SimplfyJsonstatus", False, True)
    End Function
    Public Sub Browsed_JSON_Import(ByVal JsonPath As String, ByVal GroupRow As Integer)
        On Error GoTo ErrorGoTo
        Dim fso As New Scripting.FileSystemObject

        ' A missing file and a non-.json extension both give the same message 2444. The extension
        ' test is case-insensitive, so "DATA.Json" passes.
        If Not fso.FileExists(JsonPath) Then
            Call MsgWelrezo("2444", "", "", "")
            fso = Nothing
            Exit Sub
        End If
        If UCase(fso.GetExtensionName(JsonPath)) <> "JSON" Then
            Call MsgWelrezo("2444", "", "", "")
            fso = Nothing
            Exit Sub
        End If
        ' Nothing happens unless the blank-forms window is loaded. The value of impcon chooses the
        ' Closedfor code: 41 gives 1, 43 gives 13, and any other value gives 14. The JSON path
        ' rides in the same tagged string.
        If IsFormLoaded("frmblankforms", "") Then
            If impcon = 41 Then
                frmblankforms_closedfor = "#Closedfor$1|#Jsonfilepath$" & JsonPath & "|"
            ElseIf impcon = 43 Then
                frmblankforms_closedfor = "#Closedfor$13|#Jsonfilepath$" & JsonPath & "|"
            Else
                frmblankforms_closedfor = "#Closedfor$14|#Jsonfilepath$" & JsonPath & "|"
            End If
            ' impcon is cleared and frmblankforms_closedfor is filled before Close is called.
            impcon = 0
            fso = Nothing
            ' When the form has no window handle yet, Select is called on it before Close.
            If Not My.Forms.frmblankforms.IsHandleCreated Then
                My.Forms.frmblankforms.Select()
            End If
            My.Forms.frmblankforms.Close()
            Exit Sub
        End If
        fso = Nothing
        Exit Sub
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "Browsed_JSON_Import", False, True)
    End Sub
    Public Function isGSTdata_AlreadyImported(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef frmGSTcomputation_Window As Boolean = False) As Boolean
        On Error GoTo ErrorGoTo
        
        Dim i, startRow, LastRow As Integer
        Dim GrpId As String

        ' In the computation-window mode, the group id is taken from column 17 of the selected
        ' row. The search then finds the first contiguous block of later rows whose column 0
        ' equals that id.
        If frmGSTcomputation_Window = True Then
            startRow = -1 : LastRow = -1
            GrpId = Trim(msfg.get_TextMatrix(filemodule.rowsel, 17))
            For i = (filemodule.rowsel + 1) To msfg.Rows - 1
                If Trim(msfg.get_TextMatrix(i, 0)) = GrpId Then
                    If startRow = -1 Then
                        startRow = i
                    End If
                Else
                    ' The scan starts at rowsel+1, so a found startRow is at least 1 whenever
                    ' rowsel is zero or more. The first non-matching row after the block ends it.
                    If startRow > 0 Then
                        LastRow = i - 1
                        Exit For
                    End If
                End If
            Next
            ' If the block runs to the grid's end, the loop leaves i at Rows. For example, with 10
            ' rows and rows 5–9 matching, LastRow becomes 9.
            If startRow > 0 And LastRow = -1 Then
                LastRow = i - 1
            End If
            ' No matching rows means the function returns its default False.
            If startRow = -1 Then Exit Function
            For i = startRow To LastRow
                ' Column 35 is read only when the grid has more than 35 columns; narrower grids
                ' always give False. The JSONIMPORT marker is matched without regard to case.
                If msfg.Cols > 35 Then
                    If InStr(1, msfg.get_TextMatrix(i, 35), "$%JSONIMPORT$%", vbTextCompare) > 0 Then
                        Return True
                    End If
                End If
            Next
        Else
            ' Without the window flag, every row of the grid is checked and the first marked row
            ' returns True.
            For i = 0 To msfg.Rows - 1
                If msfg.Cols > 35 Then
                    If InStr(1, msfg.get_TextMatrix(i, 35), "$%JSONIMPORT$%", vbTextCompare) > 0 Then
                        Return True
                    End If
                End If
            Next
        End If
        Exit Function
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "isGSTdata_AlreadyImported", False, True)
    End Function
    Public Sub UpdateAndRemoveFileLockIdentity(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal GSTRGroupID As String, Optional ByRef GSTRCategory As String = "", Optional ByVal RemoveLockIdentity As Boolean = False, Optional ByRef PermanentLockIdentity As Boolean = False, Optional ByRef Duedatelock As Boolean = False)
        On Error GoTo ErrorGoTo
        Dim xPath As String, SrcFileName As String, formattedQtr As String = "", GSTRext As Boolean = False, i As Integer
        Dim FoundFileAlready As Boolean = False
        ' For GSTRCMP the quarter number is appended, so quarter 2 gives "GSTRCMP2". GSTRext then
        ' limits the lock pass to one row.
        If UCase(Trim(GSTRGroupID)) = "GSTRCMP" Then
            Call returnQuarter(formattedQtr, "")

            If Val(formattedQtr) > 0 Then
                GSTRGroupID = GSTRGroupID & Val(formattedQtr)
                GSTRext = True
            End If
        End If
        ' When no category is given, rows are scanned until the first row whose column 0 contains
        ' "+". A row matches when its DATFILE "File" value, with "FORM_" removed, contains the
        ' group id as a whole backslash-delimited segment. So "FORM_GSTR3B" matches group "GSTR3B"
        ' but not "GSTR3".
        If GSTRCategory = "" Then
            ' ''Code to find Category using file path and FileName
            For i = 0 To msfg.Rows - 1
                If InStr(1, msfg.get_TextMatrix(i, 0), "+") > 0 Then
                    Exit For
                Else
                    If InStr(1, msfg.get_TextMatrix(i, 27), "$%DATFILE$%", vbTextCompare) > 0 Then
                        SrcFileName = getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(i, 27)), "DATFILE", 0)
                        xPath = "\" & Trim(Replace(getArgColVal("File", SrcFileName), "FORM_", "", , , vbTextCompare)) & "\"
                        If InStr(1, xPath, "\" & GSTRGroupID & "\", vbTextCompare) > 0 Then
                            GSTRCategory = Trim(getArgColVal("Category", SrcFileName)) : FoundFileAlready = True
                        End If
                    End If
                End If
                If FoundFileAlready = True Then Exit For
            Next
        End If
        ' With no category found, no lock is changed, but the save at the end still runs.
        If GSTRCategory <> "" Then

            ' The lock pass starts at the row returned by searchforcategory. It walks forward only
            ' while column 14 equals the category, and the first different row ends it.
            i = searchforcategory(msfg, GSTRCategory, i, 0, "")
            For i = i To msfg.Rows - 1
                If Trim(msfg.get_TextMatrix(i, 14)) = GSTRCategory Then
                    ' Rows tagged AvoidSWLock in column 27 are skipped but do not end the pass.
                    If InStr(1, msfg.get_TextMatrix(i, 27), "$%AvoidSWLock$%", vbTextCompare) = 0 Then
                        ' The flags are checked in order. Duedatelock wins and toggles
                        ' AFTRDUEDT_LOCK_AVOID; otherwise PermanentLockIdentity toggles PermLOCK.
                        ' Otherwise LOCKTIME is toggled, but only on rows with an eReturnGen value
                        ' or a parent group of GSTR3B, GSTR9A, GSTR9 or GSTR9C. RemoveLockIdentity
                        ' picks removing over stamping.
                        If Duedatelock = False Then
                            If PermanentLockIdentity = False Then
                                If Trim(getSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "eReturnGen", 0)) <> "" Or getSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 27), "PARENTGRPID", 3) = "GSTR3B" Or getSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 27), "PARENTGRPID", 3) = "GSTR9A" Or getSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 27), "PARENTGRPID", 3) = "GSTR9" Or getSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 27), "PARENTGRPID", 3) = "GSTR9C" Then

                                    If RemoveLockIdentity = False Then
                                        ' The stamp uses a 12-hour clock with an AM/PM marker,
                                        ' unlike the 24-hour check time stored by the status
                                        ' routine.
                                        msfg.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "LOCKTIME", Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0))
                                        Call setflags_forfile_edit(False)
                                    Else
                                        msfg.set_TextMatrix(i, 35, RemoveSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "LOCKTIME"))
                                        Call setflags_forfile_edit(False)
                                    End If

                                End If
                            Else
                                If RemoveLockIdentity = False Then
                                    msfg.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "PermLOCK", Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0))
                                Else
                                    msfg.set_TextMatrix(i, 35, RemoveSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "PermLOCK"))
                                End If
                                Call setflags_forfile_edit(False)
                            End If
                        Else
                            If RemoveLockIdentity = False Then
                                msfg.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID", Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0))
                            Else
                                msfg.set_TextMatrix(i, 35, RemoveSpaceColSpecialStringValues(msfg.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID"))
                            End If
                            Call setflags_forfile_edit(False)
                        End If
                    End If
                Else
                    Exit For
                End If
                ' For a quarter-suffixed GSTRCMP group, only the first category row is processed.
                If GSTRext Then Exit For
            Next
        End If
       
        ' Saves and resets edit flags on every path, including when no category was found.
        GSTSave()
        Call setflags_forfile_edit(False)

        Exit Sub
Errorgoto:
        Call msglog(Err.Description & Space(10) & "UpdateAndRemoveFileLockIdentity", False, True)
    End Sub
    ''' <summary>
    ''' Removes every occurrence of the exact tagged segment for key, ignoring case. For example,
    ''' with key "A" and value "x", each "$%A$%x$%A$%" is deleted.
    ''' </summary>
    Public Function RemoveSpaceColSpecialStringValues(ByVal SpaceColVal As String, ByVal key As String) As String
        On Error GoTo ErrorGoTo
        Dim ReturnValue As String

        ' The InStr test only checks that the key text appears somewhere, even inside a value. If
        ' the exact tagged segment is not present, Replace finds nothing and the input comes back
        ' unchanged.
        If InStr(1, SpaceColVal, key, vbTextCompare) > 0 Then
            ReturnValue = getSpaceColSpecialStringValues(SpaceColVal, key, 0)
            Return Replace(SpaceColVal, "$%" & key & "$%" & ReturnValue & "$%" & key & "$%", "", 1, , vbTextCompare)
        Else
            Return SpaceColVal
        End If
        Exit Function
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "RemoveSpaceColSpecialStringValues", False, True)
    End Function
    Public Function GetNameUsingPanFromMIS_Table(ByVal panstr As String, ByVal tablename As String) As String
        ' The empty result is set before error trapping starts, so an error or no matching row
        ' both return "".
        GetNameUsingPanFromMIS_Table = ""
        On Error GoTo ErrorGoTo
        Dim Rs As New ADODB.Recordset

        With Rs
            ' The table name is bracket-escaped and the PAN quote-doubled before being placed in
            ' the query text. Only the first returned row's Name is used.
            .Open("select * from [" & Replace(tablename, "]", "]]") & "] where PAN='" & Replace(panstr, "'", "''") & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            If Not .EOF Then
                ' A null Name leaves the empty result in place.
                If Not IsDBNull(.Fields("Name").Value) Then
                    GetNameUsingPanFromMIS_Table = .Fields("Name").Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function
ErrorGoTo:
        Call msglog(Err.Description & Space(10) & "GetNameUsingPanFromMIS_Table", False, True)
        ' On error the recordset is closed through the shared helper before the function returns
        ' "".
        close_recordsetcommon(Rs, 0, 0, True)
    End Function
End Module
