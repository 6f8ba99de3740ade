' Setup and maintenance routines for the main form. They rename a SQL Server database back to an
' expected name, locate the data-manager executable or its backup folder, run two menu actions,
' launch an external message routine a capped number of times per day, sync assessee rows into the
' shared MIS extra tables, log exports, and migrate settings from one-time pointer files. The
' routines share form-level state such as curdir1, data_folder_path, caniE, the MsfgInter grid
' array and the ConCommonMIS connection. Every routine traps errors with On Error and passes them
' to msglog with ten spaces and its own name appended, so failures are logged rather than raised
' to the caller.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connects to the database under its old name, renames it to renameDbNm, then reconnects with
    ''' the caller's original string; connection is ByRef, so the caller receives the reopened
    ''' connection, or a closed one if the rename fails.
    ''' </summary>
    Sub ChkAndOpenSqlDbConnectionInOldMethod(ByVal connectingstr As String, ByRef connection As ADODB.Connection, ByRef dbname As String, ByRef renameDbNm As String, ByRef CallingProc As String)
        On Error GoTo ErrHandler

        Dim fso As New Scripting.FileSystemObject
        Dim connectStr As String
        Dim oldConnectingstr As String

        Dim i, k As Integer
        Dim cmdStr As String
        oldConnectingstr = connectingstr
        ' k marks where the "Initial Catalog" segment starts; a trailing semicolon is added when
        ' none follows it, so the segment always has an end marker.
        k = InStr(1, oldConnectingstr, "Initial Catalog", CompareMethod.Text)
        If InStr(k, oldConnectingstr, ";", CompareMethod.Binary) = 0 Then
            oldConnectingstr = oldConnectingstr & ";"
        End If
        i = InStr(k, oldConnectingstr, ";", CompareMethod.Binary)
        Dim replaceStr As String
        replaceStr = Mid(oldConnectingstr, k, i - k + 1)
        ' Example: "Data Source=S;Initial Catalog=NewDb" with renameDbNm "NewDb" and dbname
        ' "OldDb" gains a ";", its segment "Initial Catalog=NewDb;" becomes "Initial
        ' Catalog=OldDb;", and that segment is swapped back into the full string; Text compare
        ' makes the match case-insensitive.
        connectStr = Replace(replaceStr, renameDbNm, dbname, 1, -1, CompareMethod.Text)
        connectStr = Replace(Trim(oldConnectingstr), replaceStr, connectStr, 1, -1, CompareMethod.Text)

        If openSqlConnection(connectStr, connection, CallingProc & " -> ChkAndOpenSqlDbConnectionInOldMethod", False) Then

            ' Doubling any "]" keeps each name inside its bracketed T-SQL identifier.
            cmdStr = "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] MODIFY NAME = [" & Replace(renameDbNm, "]", "]]") & "]"


            ' The connection must be closed before reopening it with the original string, which
            ' names the database by its new name.
            If Sqlretry(cmdStr, connection, CallingProc, Nothing, 5) Then
                connection.Close()
                openSqlConnection(connectingstr, connection, CallingProc & " -> ChkAndOpenSqlDbConnectionInOldMethod", False)
            Else
                connection.Close()
                MsgWelrezo("1147", "", "", "")
            End If

        Else
            MsgWelrezo("1147", "", "", "")
        End If
        fso = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkAndOpenSqlDbConnectionInOldMethod", False, True)

    End Sub

    ''' <summary>
    ''' Returns the data-manager executable path, or its backup folder when retrunBakPath is True;
    ''' bExist is False only when the executable path is checked and missing.
    ''' </summary>
    Function Ret_MIS_Path(ByRef bExist As Boolean, Optional ByRef retrunBakPath As Boolean = False) As String


        On Error GoTo ErrHandler


        Dim fso As New Scripting.FileSystemObject
        Dim path1 As String

        ' A non-empty DEF_ERP_PATH setting overrides the default location under the parent of
        ' curdir1.
        path1 = Trim(GetCurSetting(MsfgInter(0), "DEF_ERP_PATH", 0, False, "", False))

        ' The backup folder is built by appending to the data-manager folder. For example, curdir1
        ' "C:\App\TelvaNix" gives "C:\App\Data Manager\DB Backup\SQL_2008".
        If retrunBakPath Then
            If path1 = "" Then
                path1 = fso.GetParentFolderName(curdir1) + "\Data Manager"
            Else
                ' The stored setting holds the executable path, so removing "\WinData.exe" leaves
                ' the folder that the backup subfolder is appended to.
                path1 = Replace(path1, "\WinData.exe", "", , , CompareMethod.Text)
            End If

            path1 = path1 + "\DB Backup\SQL_2008"

        Else
            If path1 = "" Then
                path1 = fso.GetParentFolderName(curdir1) + "\Data Manager\WinData.exe"
            End If

        End If
        Ret_MIS_Path = path1
        bExist = True

        ' Only the executable path is checked on disk; the backup path is returned with bExist
        ' True even if the folder does not exist.
        If retrunBakPath = False Then
            If fso.FileExists(path1) = False Then
                bExist = False
                MsgWelrezo("1163", "", "", "")
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Ret_MIS_Path", False, True)

    End Function


    ''' <summary>
    ''' The menu item stays disabled while the action runs, so a second click cannot start it again;
    ''' every exit path, including the error handler, re-enables it.
    ''' </summary>
    Sub mnuForm3CEB_Paperreturn()
        On Error GoTo errhandler
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_PAPERRET")).Enabled = False
        If BlockFeatures("3CEBPPRRETURN", "3CEB", True) Then mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_PAPERRET")).Enabled = True : Exit Sub
        frmforms_form_name = "Form3CEB"
        form1_type_forms_show_click_event("DOC", 1, 0, False, "", False, "", 0, 0)
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_PAPERRET")).Enabled = True
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "mnuForm3CEB_Paperreturn", False, True)
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_PAPERRET")).Enabled = True
    End Sub

    Sub mnuForm3CEB_eReturn()
        On Error GoTo errhandler
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_ERETURN")).Enabled = False
        If BlockFeatures("3CEBERETURN", "3CEB", True) Then mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_ERETURN")).Enabled = True : Exit Sub
        OtherFormEReturnGeneration("FORM3CEB", 0)
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_ERETURN")).Enabled = True
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "mnuForm3CEB_eReturn", False, True)
        mnuForm3CEB(menu_index(mnuForm3CEB, "3CEB_ERETURN")).Enabled = True
    End Sub

    ''' <summary>
    ''' Runs RunWinWebMsgExe at most max_chk_count times per calendar day, keeping the last run date
    ''' and that day's count in the user-info grid.
    ''' </summary>
    Sub WinWebMsg_Emergency_Check(ByRef max_chk_count As Integer)

        On Error GoTo errhandler
        Dim last_run_str, last_run_cnt_str As String
        last_run_str = ""
        last_run_cnt_str = ""
        GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "WINWEBMSG_EMRGNC_CHK_COUNT", last_run_str, last_run_cnt_str, Nothing)
        ' With no stored date, or a date other than today, the count is reset to empty, which Val
        ' reads as 0.
        If last_run_str = "" Then
            last_run_str = VB6.Format(Now, "dd-MMM-yyyy")
            last_run_cnt_str = ""
        Else

            If DateDiff(DateInterval.Day, CDate(last_run_str), Now) = 0 Then
                'already run today
            Else
                last_run_str = VB6.Format(Now, "dd-MMM-yyyy")
                last_run_cnt_str = ""
            End If
        End If
        ' Example: with max_chk_count 3 and a stored count of "2" for today, the routine runs and
        ' saves 3; the next call that day sees 3, which is not less than 3, and skips.
        If Val(last_run_cnt_str) < max_chk_count Then
            RunWinWebMsgExe(True)
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "WINWEBMSG_EMRGNC_CHK_COUNT", last_run_str, Val(last_run_cnt_str) + 1, Nothing, False, False, False)
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "WinWebMsg_Emergency_Check", False, True)
    End Sub

    ''' <summary>
    ''' Brings extraTabl's row for Asskey in line with the assessee's name and PAN, or deletes it
    ''' when bPanPresentinFile is False. MsgAction is ByRef, so one answer to the duplicate-PAN
    ''' prompt carries over to later calls (0 ask, 1 delete, 2 skip).
    ''' </summary>
    Function Update_Each_MISExtraTables(ByVal extraTabl As String, ByVal AssName As String, ByVal PAN As String, ByVal Asskey As String, Optional ByVal bPanPresentinFile As Boolean = False, Optional ByRef MsgAction As Byte = 0)

        Dim rs, rs1 As ADODB.Recordset
        On Error GoTo errhandler

        rs = New ADODB.Recordset
        rs.Open("Select * from " & extraTabl & " where AssesseeKey='" & Replace(Asskey, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic) ' open misdb table
        Dim rsUpdating As Byte
        ' No row for this key: without a PAN there is nothing to remove, so the function exits.
        If rs.EOF And rs.BOF Then
            If bPanPresentinFile = False Then
                rs.Close()
                rs = Nothing
                Exit Function
            End If
            rs.Close()
            ' A row with the same PAN is taken over by giving it this key (the current one, the
            ' first found); otherwise a new row is added.
            rs.Open("Select * from " & extraTabl & " where PAN='" & Replace(PAN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic) ' open misdb table
            If rs.EOF And rs.BOF Then
                rs.AddNew()
                rs("AssesseeKey").Value = Asskey
            Else
                rs("AssesseeKey").Value = Asskey
            End If
        Else
            ' A row exists for this key but the assessee no longer has a PAN, so the row is
            ' deleted.
            If bPanPresentinFile = False Then
                rs.Delete()
                rs.Close()
                rs = Nothing
                Exit Function
            End If
            rs1 = New ADODB.Recordset
            ' Finds other assessees' rows that share this PAN, since after the update the same PAN
            ' would otherwise appear under more than one key.
            rs1.Open("Select * from " & extraTabl & " where PAN='" & Replace(PAN, "'", "''") & "' and  AssesseeKey<>'" & Replace(Asskey, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic) ' open misdb table
            If Not rs1.EOF And Not rs1.BOF Then

                ' The prompt is shown only while MsgAction is 0; a stored 1 deletes silently, and
                ' a stored 2 (or any other value) skips this table and leaves MsgAction at 2.
                If MsgAction = 0 Then
                    If MsgWelrezo("1175", "TableName", extraTabl, "") = vbYes Then
                        MsgAction = 1
                    End If
                End If
                If MsgAction = 1 Then

                    Do While Not rs1.EOF
                        rs1.Delete()
                        rs1.MoveNext()
                    Loop
                    ' Requery refreshes rs after the deletions before the name and PAN are written
                    ' to it.
                    rs.Requery()
                Else
                    MsgAction = 2
                    rs.Close()
                    rs1.Close()
                    rs1 = Nothing
                    rs = Nothing
                    Exit Function
                End If
            End If
            rs1.Close()
            rs1 = Nothing


        End If
        rs.Fields("NAME").Value = AssName
        rs.Fields("PAN").Value = PAN
        ' rsUpdating tells close_recordsetcommon in the error handler whether the failure happened
        ' during Update.
        rsUpdating = 1
        rs.Update()
        rsUpdating = 0
        rs.Close()
        rs = Nothing
        Exit Function
errhandler:
        msglog(Err.Description & Space(10) & "Update_Each_MISExtraTables", False, True)
        close_recordsetcommon(rs, rsUpdating, 0, False)
        close_recordsetcommon(rs1, 0, 0, False)

    End Function

    ''' <summary>
    ''' Appends one row (PC name, Windows user, member number, timestamp) to a yearly export log
    ''' text file, using a temporary grid added to the MsfgInter array to hold the existing lines.
    ''' </summary>
    Sub UpdatePW_Export_Log(Optional ByRef Member_Num As String = "")

        On Error GoTo errhandler

        Dim filename As String
        Dim fso As New Scripting.FileSystemObject
        Dim read_wirte_arr(25), pc_Name, username, now_time As String
        Dim cnt, true_curRw As Integer

        pc_Name = pcname()
        username = Get_PC_UserName()
        now_time = VB.Format(Now, "dd-MMM-yyyy hh.mm.ss tt")

        Dim Member_No As String

        ' GST_Software 1 selects the GST log and reads the member number from a msfg1 formula;
        ' otherwise it comes from txtname(6) with spaces removed. The file name ends with the
        ' two-digit start and end years taken from the literal year range.
        If GST_Software = 1 Then
            Member_No = Replace(get_result_from_formula(msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
            filename = Miscdb_Folder_Path & "\GST_ExportPW_log" & Mid("2023-2024", 3, 2) & Mid("2023-2024", 8) & ".txt"
        Else
            Member_No = Trim(UCase(Replace(txtname(6).Text, " ", "")))
            filename = Miscdb_Folder_Path & "\ExportPW_log" & Mid("2024-2025", 3, 2) & Mid("2024-2025", 8) & ".txt"
        End If

        ' The new grid element goes one past the current upper bound, so existing grids are not
        ' touched; it is unloaded again after the write.
        cnt = MsfgInter.UBound + 1

        MsfgInter.Load(CShort(cnt))
        MsfgInter(cnt).Name = getArrayGridname(MsfgInter(cnt).Name, cnt)
        MsfgInter(cnt).Rows = 0
        MsfgInter(cnt).Cols = 26

        If fso.FileExists(filename) Then

            FileReadWrite(filename, True, 25, "", "RA", read_wirte_arr, "", MsfgInter(cnt), "", "", False, False, "UpdatePW_Export_Log", False, Nothing)
            ' The last row read from the file is dropped before the new entry is appended after
            ' the remaining rows.
            MsfgInter(cnt).Rows = MsfgInter(cnt).Rows - 1
        End If

        MsfgInter(cnt).AddItem("")
        true_curRw = MsfgInter(cnt).Rows - 1
        MsfgInter(cnt).set_TextMatrix(true_curRw, 0, pc_Name)
        MsfgInter(cnt).set_TextMatrix(true_curRw, 1, username)
        ' A non-blank Member_Num argument takes priority over the number read from the form.
        If Trim(Member_Num) <> "" Then
            MsfgInter(cnt).set_TextMatrix(true_curRw, 2, Member_Num)
        Else
            MsfgInter(cnt).set_TextMatrix(true_curRw, 2, Member_No)
        End If
        MsfgInter(cnt).set_TextMatrix(true_curRw, 3, now_time)

        FileReadWrite(filename, True, 25, "", "WA", read_wirte_arr, "", MsfgInter(cnt), "", "", False, False, "UpdatePW_Export_Log1", False, Nothing)
        MsfgInter.Unload(cnt)

        fso = Nothing
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "UpdatePW_Export_Log", False, True)

    End Sub

    ''' <summary>
    ''' Runs only while data_folder_path is empty. It reads SetupSettings.txt in curdir1, takes the
    ''' text between &lt;DataPath&gt; and &lt;/DataPath&gt;, and if that folder exists, stores and
    ''' saves it as the data path.
    ''' </summary>
    Function SetDPfromSetUPsettingsFile()
        On Error GoTo ErrHandler
        Dim setSetings As String
        Dim fso As New Scripting.FileSystemObject
        Dim pos1, pos2, ff, xc As Integer
        Dim mdata As String
        If Trim(data_folder_path) = "" Then
            If fso.FileExists(curdir1 + "\SetupSettings.txt") Then
                ff = FreeFile()
                FileOpen(ff, curdir1 + "\SetupSettings.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                xc = ff
                ' The whole file is read in one string, so the tags may sit on any line; xc holds
                ' the open file number until the file is closed so the error handler can close it.
                setSetings = InputString(ff, FileLen(curdir1 + "\SetupSettings.txt"))
                FileClose(ff)
                xc = 0
                If Trim(setSetings) <> "" Then
                    ' Adding 10, the length of "<DataPath>", moves the position to the first
                    ' character after the opening tag.
                    pos1 = InStr(1, setSetings, "<DataPath>", CompareMethod.Text) + 10
                    If pos1 > 0 Then
                        mdata = Mid(setSetings, pos1)
                        pos2 = InStr(1, mdata, "</DataPath>", CompareMethod.Text) - 1
                        If pos2 > 0 Then
                            mdata = Mid(mdata, 1, pos2)
                            ' Line breaks and tabs are removed and the value is trimmed. Example:
                            ' "<DataPath>" CRLF " D:\Data" CRLF "</DataPath>" yields "D:\Data".
                            mdata = Replace(mdata, Chr(13) & Chr(10), "")
                            mdata = Replace(mdata, Chr(10), "")
                            mdata = Replace(mdata, Chr(13), "")
                            mdata = Replace(mdata, vbCrLf, "")
                            mdata = Trim(Replace(mdata, vbTab, ""))
                            If mdata <> "" Then
                                If fso.FolderExists(mdata) Then
                                    data_folder_path = mdata
                                    save_Data_Path(False, False)

                                End If
                            End If
                        End If
                    End If
                End If

                ' The settings file is deleted once it has been read, whether or not a usable path
                ' was found.
                DeleteFileNew(curdir1 + "\SetupSettings.txt", "SetDPfromSetUPsettingsFile", "")
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "SetDPfromSetUPsettingsFile", False, True)
        If xc Then
            FileClose(xc)
        End If
    End Function

    ''' <summary>
    ''' Delegates to CommonObj, passing pcnames by reference; on an error it returns the default
    ''' False.
    ''' </summary>
    Private Function CheckMultipleCopyOpenLimit(Optional ByVal sSharedAppPath As String = "", Optional ByRef pcnames As String = "") As Boolean
        On Error GoTo ErrHandler
        Return CommonObj.CheckMultipleCopyOpenLimit_fromDll(sSharedAppPath, pcnames)
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckMultipleCopyOpenLimit", False, True)
    End Function

    ''' <summary>
    ''' Moves the files of an old MIS data folder named in MiscDbPath.txt into CurUserAPPpath and
    ''' sets OldMiscShifted to 1 when the move happens. caniE is cleared for the duration and
    ''' restored on both the normal and error exits.
    ''' </summary>
    Private Sub UserData_to_CurUserAPPpath(ByRef OldMiscShifted As Byte)
        Dim can_i_e As Boolean
        Dim mpath As String = ""
        Dim ff, mcnt As Integer
        Dim fso As New Scripting.FileSystemObject
        Dim fl As Scripting.File
        On Error GoTo ErrHandler
        can_i_e = caniE
        caniE = False
        If fso.FileExists(curdir1 + "\MiscDbPath.txt") Then
            ff = FreeFile()
            FileOpen(ff, curdir1 + "\MiscDbPath.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

            mcnt = ff
            'line input - if the data contains a line break then line input comes to the enc of file thinking that eof has come. so next data is not read.
            If Not EOF(ff) Then
                mpath = LineInput(ff)
            End If
            FileClose(ff)
            mcnt = 0
            If mpath <> "" Then
                ' The stored line is passed through Encrypt with mode 1 before use. The resulting
                ' text holds parts separated by "?".
                mpath = Encrypt(mpath, 1)
                If STaxRunInNW Then
                    Dim mdrive As String
                    mdrive = mpath
                    ' When running in network mode, the text after the last "?" is used. If that
                    ' is empty, the drive of the part before the first "?" is used instead, e.g.
                    ' "D:\Old?" gives "D:".
                    mpath = Mid(mpath, InStrRev(mpath, "?", , CompareMethod.Binary) + 1)
                    If mpath = "" Then
                        'get drive letter
                        mpath = Mid(mdrive, 1, InStr(mdrive, "?") - 1)
                        If mpath <> "" Then
                            mpath = fso.GetDriveName(mpath)
                        End If
                    End If
                Else
                    ' Outside network mode, only the part before the first "?" is used; a string
                    ' without "?" is used whole.
                    If InStr(1, mpath, "?") > 0 Then
                        mpath = Mid(mpath, 1, InStr(mpath, "?") - 1)
                    End If
                End If
                If fso.FolderExists(mpath) Then
                    If ValidateMiscDb(mpath) Then
                        ' Only top-level files are copied, overwriting any of the same name. The
                        ' source folder is then deleted, so ValidateMiscDb must pass first.
                        For Each fl In fso.GetFolder(mpath).Files
                            CopyFileNew(fl.Path, CurUserAPPpath & "\" & fl.Name, True, "UserData_to_CurUserAPPpath", 0)
                        Next
                        OldMiscShifted = 1
                        deleteFolderwithoutPbar(mpath)
                    End If
                End If
            End If
            ' The pointer file is deleted even when no folder was moved, so the migration is
            ' attempted only once.
            DeleteFileNew(curdir1 + "\MiscDbPath.txt", "UserData_to_CurUserAPPpath", "")
        End If
        caniE = can_i_e
        fso = Nothing
        Exit Sub
ErrHandler:
        caniE = can_i_e
        msglog(Err.Description & Space(10) & "UserData_to_CurUserAPPpath", False, True)
        ' mcnt is non-zero only while MiscDbPath.txt is open, so the handler closes the file only
        ' when it was left open.
        If mcnt Then
            FileClose(mcnt)
        End If
    End Sub

    ''' <summary>
    ''' Errors from FlexRowCurCellComboPicSet are logged here instead of propagating out of the grid
    ''' event.
    ''' </summary>
    Private Sub msfg1_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.LeaveCell

        On Error GoTo errhandler
        FlexRowCurCellComboPicSet(msfg1, True)
        Exit Sub
errhandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_LeaveCell", False, True)
    End Sub
End Class
