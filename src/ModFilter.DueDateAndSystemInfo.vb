' Fills in the due dates of an assessment-year MIS table and gathers machine and environment
' details: the PC user name, the spreadsheet application's version, the disk model and serial,
' short paths, the backup folder and version data from a batch file. It also holds small helpers
' for reading delimited values, grid cells and the special error log. Nearly every routine traps
' errors with On Error, logs them through msglog, and returns an empty string or whatever value it
' had built so far.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ModFilter

    ''' <summary>
    ''' Runs in two passes. First it reads status_chr to map each actual status code to a quoted
    ''' list of display names. Then, for each due-date row read from mainwindow, it updates Due_date
    ''' in MIS&lt;ay&gt; for the rows whose status is in that list. The table name comes from ay,
    ''' while the text rules depend on the first four characters of Curr_AY.
    ''' </summary>
    Public Sub UpdateLatestDuedate(ByVal TempUserdata_Con As ADODB.Connection, ByVal ay As String, ByVal Curr_AY As String)
        On Error GoTo ErrHandler

        Dim display_status As String
        Dim Changedtext As String
        Dim Mlstr As String
        Dim mNewargstr As String
        Dim sqlStr As String
        Dim MIS_Table As String
        Dim rs1 As ADODB.Recordset
        Dim rs2 As ADODB.Recordset
        Dim argcolval As String
        ' Builds groups shaped like #code$'Name1','Name2'|. For example, rows (Company,C),
        ' (Firm,C), (Individual,I) give #C$'Company'|, then #C$'Company','Firm'|, then
        ' #C$'Company','Firm'|#I$'Individual'|.
        argcolval = ""
        MIS_Table = "MIS" & ay
        rs1 = New ADODB.Recordset
        ' Ordering by Actual_Status_Chr keeps rows with the same code together, so a repeated code
        ' always belongs to the last group, the one the InStrRev trim reopens.
        rs1.Open("select Display_Status,Actual_Status_Chr from status_chr order by Actual_Status_Chr", filemodule.conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rs1.EOF = False And rs1.BOF = False Then
            rs1.MoveFirst()
            Do While rs1.EOF = False
                display_status = rs1.Fields.Item("Display_Status").Value
                If UCase(Trim(display_status)) = UCase(Trim("Trust (ITR 7)")) Then display_status = "Trust"
                If InStr(1, argcolval, "#" & rs1.Fields.Item("Actual_Status_Chr").Value.ToString & "$", CompareMethod.Text) > 0 Then
                    ' Drops the final "|" so the next name joins the current group's list before
                    ' the group is closed again.
                    argcolval = VB.Left(argcolval, InStrRev(argcolval, "|") - 1)
                    ' Single quotes are doubled so each name can sit inside the SQL IN list built
                    ' later.
                    argcolval = argcolval & ",'" & Replace(display_status, "'", "''") & "'|"
                Else
                    argcolval = argcolval & "#" & rs1.Fields.Item("Actual_Status_Chr").Value.ToString & "$'" & Replace(display_status, "'", "''") & "'|"
                End If
                rs1.MoveNext()
            Loop
        End If
        rs1.Close()
        rs1 = Nothing

        Dim display_date As String
        Dim changedDate As String
        display_status = ""


        rs2 = New ADODB.Recordset
        ' Takes only the four index keys, passed through Encrypt with mode 0 to match the stored
        ' form. Rows with an empty, null or encoded "-" space value are excluded. The space,
        ' changedtext and status columns are turned back into text with Encrypt mode 1.
        sqlStr = "select space,changedtext,status from mainwindow where (index='" & Encrypt("0.12.00.00.00.00", 0) & "' or index='" & Encrypt("0.13.00.00.00.00", 0) & "' or index='" & Encrypt("0.14.00.00.00.00", 0) & "' or index='" & Encrypt("0.15.00.00.00.00", 0) & "') and space<>'' and space is not null and space<>'" & Encrypt("-", 0) & "' order by status"
        rs2.Open(sqlStr, filemodule.con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        If rs2.EOF = False And rs2.BOF = False Then
            rs2.MoveFirst()
            Do While rs2.EOF = False
                Dim STATUS_TEXT As String

                STATUS_TEXT = rs2.Fields.Item("status").Value
                STATUS_TEXT = Encrypt(STATUS_TEXT, 1)

                ' The result is used as the contents of status IN (...), so it must be a
                ' comma-separated list of quoted display names taken from argcolval.
                display_status = getArgColVal(STATUS_TEXT, argcolval)
                changedDate = rs2.Fields.Item("changedtext").Value
                changedDate = Encrypt(changedDate, 1)

                ' Before 2020 every hyphen and space is removed, so "- Audit Case" becomes
                ' "AuditCase". From 2020 on only trimming and removal of "- " apply, so the same
                ' text becomes "Audit Case".
                If VB.Val(VB.Left(Curr_AY, 4)) < 2020 Then
                    changedDate = Replace(changedDate, "-", "")
                    changedDate = Replace(changedDate, " ", "")
                Else
                    changedDate = Trim(changedDate)
                    changedDate = Replace(changedDate, "- ", "")
                End If
                ' An empty label updates rows whose duedate_text is null or empty.
                If Trim(changedDate) = "" Then
                    TempUserdata_Con.Execute("update " & MIS_Table & " set Due_date='" & Replace(Encrypt(rs2.Fields.Item("space").Value, 1), "'", "''") & "' where (duedate_text is null or duedate_text='" & Replace(changedDate, "'", "''") & "') and status IN (" & display_status & ")")
                Else
                    If Val(VB.Left(Curr_AY, 4)) <> 2020 Then
                        TempUserdata_Con.Execute("update " & MIS_Table & " set Due_date='" & Replace(Encrypt(rs2.Fields.Item("space").Value, 1), "'", "''") & "' where duedate_text='" & Replace(changedDate, "'", "''") & "' and status IN (" & display_status & ")")
                    Else
                        ' Only when Curr_AY starts with 2020 does the non-audit label also match
                        ' duedate_text 'First' and the audit label also match 'Second'. Other
                        ' years need an exact label match.
                        If UCase(Trim(changedDate)) = "NON-AUDIT CASE" Then
                            TempUserdata_Con.Execute("update " & MIS_Table & " set Due_date='" & Replace(Encrypt(rs2.Fields.Item("space").Value, 1), "'", "''") & "' where (duedate_text='" & Replace(changedDate, "'", "''") & "' or duedate_text='First') and status IN (" & display_status & ")")

                        ElseIf UCase(Trim(changedDate)) = "AUDIT CASE" Then
                            TempUserdata_Con.Execute("update " & MIS_Table & " set Due_date='" & Replace(Encrypt(rs2.Fields.Item("space").Value, 1), "'", "''") & "' where (duedate_text='" & Replace(changedDate, "'", "''") & "' or duedate_text='Second') and status IN (" & display_status & ")")
                        Else
                            TempUserdata_Con.Execute("update " & MIS_Table & " set Due_date='" & Replace(Encrypt(rs2.Fields.Item("space").Value, 1), "'", "''") & "' where duedate_text='" & Replace(changedDate, "'", "''") & "' and status IN (" & display_status & ")")
                        End If
                    End If

                End If
                rs2.MoveNext()
            Loop
        End If
        rs2.Close()
        rs2 = Nothing

        Exit Sub
ErrHandler:
        sqlStr = Err.Description & Space(10) & "UpdateLatestDuedate"
        msglog(sqlStr, False, True)
        ' Both recordsets are passed to the shared closer, because the failure may occur before,
        ' during or after either query.
        close_recordsetcommon(rs2, 0, 0, True)
        close_recordsetcommon(rs1, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Starts the application object through CreateExcelappObject, reads its version, and quits it
    ''' so no instance stays running. On error it returns whatever version had been read.
    ''' </summary>
    Public Function get_excel_version() As String
        On Error GoTo ErrHandler
        Dim EXCEL_APP As Object
        Call CreateExcelappObject(EXCEL_APP)

        Dim bdate, EXCEL_version As String

        EXCEL_version = EXCEL_APP.version
        EXCEL_APP.Quit()

        EXCEL_APP = Nothing
        get_excel_version = EXCEL_version

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_excel_version", False, True)
        get_excel_version = EXCEL_version
    End Function
    ''' <summary>
    ''' Calls GetUserName with a fixed buffer of IDENTIFY_BUFFER_SIZE characters and returns the
    ''' text before the first null character. It returns an empty string if the call fails or no
    ''' terminator is found.
    ''' </summary>
    Function Get_PC_UserName() As String
        On Error GoTo ErrHandler
        Dim lReturn As Integer
        Dim sBuffer As New VB6.FixedLengthString(IDENTIFY_BUFFER_SIZE)
        lReturn = GetUserName(sBuffer.Value, VB.Len(sBuffer.Value) - 1)
        If lReturn > 0 Then
            lReturn = InStr(sBuffer.Value, vbNullChar)
            If lReturn > 0 Then
                Get_PC_UserName = VB.Left(sBuffer.Value, lReturn - 1)
                Exit Function
            End If
        End If
        Get_PC_UserName = ""

        Exit Function
ErrHandler:
        Get_PC_UserName = ""
    End Function


    ''' <summary>
    ''' Returns an empty string when BigFirmLic is positive or the PeriodicBackupPath server setting
    ''' is blank. Otherwise it trims the configured path back to the folder above the backup
    ''' directory and appends the backup tax subfolder.
    ''' </summary>
    Public Function GetBackUpFolderPath() As String
        On Error GoTo err
        GetBackUpFolderPath = ""
        Dim BackUpPath As String
        Dim fs As New Scripting.FileSystemObject
        Dim tempstr As String
        Dim ExtPath As String
        Dim Slnptr As Integer
        Dim log_path As String = ""

        'demo license and sub admin only functionality
        If BigFirmLic > 0 Then
            Exit Function
        End If

        tempstr = ""
        ExtPath = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", ExtPath, "", Nothing)

        If Trim(ExtPath) <> "" Then BackUpPath = retutnbackUpPath(ExtPath, False, "", "")

        If BackUpPath <> "" Then
            ' When the backup directory appears inside the path, everything from it onward is cut
            ' off. Otherwise a trailing backup directory segment is removed, so the subfolder is
            ' not nested twice.
            Slnptr = InStr(1, UCase(BackUpPath), "\WELREZO_BACKUP\")
            If Slnptr > 0 Then
                BackUpPath = Mid(BackUpPath, 1, InStr(1, UCase(BackUpPath), "\WELREZO_BACKUP\") - 1)
            Else
                Slnptr = InStrRev(BackUpPath, "\")
                If Slnptr > 0 Then
                    If UCase(Trim(Mid(BackUpPath, Slnptr))) = "\WELREZO_BACKUP" Then BackUpPath = Mid(BackUpPath, 1, Slnptr - 1)
                End If
            End If
            ' A bare drive such as "D:" gets a backslash, so BuildPath produces a rooted path and
            ' not one relative to the drive's current directory.
            If Mid(BackUpPath, Len(BackUpPath)) = ":" Then BackUpPath = BackUpPath & "\"
            log_path = fs.BuildPath(BackUpPath, "welrezo_backup\tax") 'loading all files for tax from tax folder
        End If
        GetBackUpFolderPath = log_path
        fs = Nothing

        Exit Function
err:
        msglog(Err.Description & Space(10) & "GetBackUpFolderPath", False, True)
        GetBackUpFolderPath = log_path
    End Function
    ''' <summary>
    ''' Reads only the first line, which is expected to be batch?exe?release. For example, " 12
    ''' ?5.1.0?R3" gives BatchNum "12", ExeVersion "5.1.0" and ReleaseVersion "R3". Outputs are left
    ''' unchanged when the file or the "?" separators are missing.
    ''' </summary>
    Public Sub GetBatchNumNExeNumFromFile(ByVal BatchFilePath As String, ByRef BatchNum As String, ByRef ExeVersion As String, ByRef ReleaseVersion As String, Optional ByRef schema_error As String = "")
        On Error GoTo err
        Dim Con As New Scripting.FileSystemObject
        Dim FileNum As Integer, Dline As String
        Dim OpenedFileNum As Integer
        If Con.FileExists(BatchFilePath) = True Then

            FileNum = FreeFile()
            FileOpen(FileNum, BatchFilePath, OpenMode.Input, , OpenShare.Shared)
            ' The open handle is kept in OpenedFileNum so the error path closes the file only if
            ' it is still open.
            OpenedFileNum = FileNum
            If Not EOF(FileNum) Then
                Dline = LineInput(FileNum)
                If InStr(1, Dline, "?") > 0 Then
                    BatchNum = Val(Trim(Mid(Dline, 1, InStr(1, Dline, "?") - 1)))
                    Dline = Mid(Dline, InStr(1, Dline, "?") + 1)
                End If
                If InStr(1, Dline, "?") > 0 Then
                    ExeVersion = Trim(Mid(Dline, 1, InStr(1, Dline, "?") - 1))
                    ReleaseVersion = Mid(Dline, InStr(1, Dline, "?") + 1)
                End If
            End If
            FileClose(FileNum)
            OpenedFileNum = 0
        End If
        Con = Nothing
        Exit Sub
err:

        ' Errors are added to the caller's schema_error text as well as logged.
        schema_error = schema_error & Space(10) & "$%$ Proc: GetBatchNumNExeNumFromFile   Error :" & Err.Description & " $%$"

        msglog(Err.Description & Space(10) & "getBatchNumNExeNumFromFile", False, True)
        If OpenedFileNum <> 0 Then FileClose(OpenedFileNum)
    End Sub
    ''' <summary>
    ''' Reads column 17 of the given grid row and returns the text before the first "+". For
    ''' example, "Form1 + extra" returns "Form1".
    ''' </summary>
    Public Function GetCurrentSubwindowName(ByRef Maingrid As AxwingridCAERPV1.Axwingrid, ByRef MainWindowRow As Integer) As String
        On Error GoTo err
        Dim FormName As String, msource As String
        FormName = Trim(Maingrid.get_TextMatrix(MainWindowRow, 17))
        msource = FormName
        If InStr(1, FormName, "+") > 0 Then
            FormName = Trim(Mid(FormName, 1, InStr(1, FormName, "+") - 1))
        End If
        GetCurrentSubwindowName = FormName
        Exit Function
err:

        msglog(Err.Description & Space(10) & "GetCurrentSubwindowName", False, True)
        GetCurrentSubwindowName = FormName
    End Function
    ''' <summary>
    ''' Passes the optional ByRef flags and date straight to the shared object, which fills them.
    ''' This wrapper only adds error logging.
    ''' </summary>
    Public Sub GetExtentCountFromExtcntFile(Optional ByRef getdemocount As Boolean = False, Optional ByRef democountrowfound As Boolean = False, Optional ByRef demoCheck_date As String = "")

        On Error GoTo err
        CommonObj.GetExtentCountFromExtcntFile_fromDll(getdemocount, democountrowfound, demoCheck_date)

        Exit Sub

err:

        msglog(Err.Description & Space(10) & "GetExtentCountFromExtcntFile", False, True)

    End Sub
    Public Sub GetExtentLimitfromRegFile()
        On Error GoTo err
        CommonObj.GetExtentLimitfromRegFile_fromDll()
        Exit Sub
err:
        msglog(Err.Description & Space(10) & "GetExtentLimitfromRegFile", False, True)
    End Sub
    ''' <summary>
    ''' Returns "Model~Serial" only when the drive type is 1 and the trimmed serial is longer than
    ''' five characters. Otherwise it returns an empty string, though ModelName may still have been
    ''' set.
    ''' </summary>
    Public Function GetHarddiskSlNo(Optional ByRef ModelName As String = "", Optional ByVal drvNumber As IDE_DRIVE_NUMBER = IDE_DRIVE_NUMBER.PRIMARY_MASTER) As String
        On Error GoTo err_Renamed
        Dim Sno As String
        Dim drvInfo As DRIVE_INFO

        GetHarddiskSlNo = ""
        Sno = ""
        drvInfo = GetDriveInfo(drvNumber)
        If drvInfo.bDriveType = 1 Then
            Sno = Trim(drvInfo.SerialNumber)
            ModelName = drvInfo.Model
        End If

        If Len(Sno) > 5 Then
            GetHarddiskSlNo = ModelName & "~" & Sno
        End If

        Exit Function
err_Renamed:
        msglog(Err.Description & Space(10) & "GetHarddiskSlNo", False, True)
        GetHarddiskSlNo = ""
    End Function
    ''' <summary>
    ''' Classifies the date against 30 June, 30 September and 31 December of the year before
    ''' ay_First_part. For example, with ay_First_part 2021 a date of 15 August 2020 falls after 30
    ''' June but not after 30 September, so it returns 2.
    ''' </summary>
    Public Function Getquarter(ByVal strDate As Date) As Integer
        On Error GoTo err
        Dim temp_YR As Integer
        temp_YR = ay_First_part
        If VB.DateAndTime.DateDiff(VB.DateInterval.Day, CDate("30-06-" & temp_YR - 1), strDate) <= 0 Then
            Getquarter = 1
        ElseIf VB.DateAndTime.DateDiff(VB.DateInterval.Day, CDate("30-09-" & temp_YR - 1), strDate) <= 0 Then
            Getquarter = 2
        ElseIf VB.DateAndTime.DateDiff(VB.DateInterval.Day, CDate("31-12-" & temp_YR - 1), strDate) <= 0 Then
            Getquarter = 3
        Else
            Getquarter = 4
        End If
        Exit Function

err:
        msglog(Err.Description & Space(10) & "Getquarter", False, True)
    End Function
    Public Function GetShortPathName2(ByVal strLongPath As String) As String
        On Error GoTo err
        Dim strShortPath As String
        Dim lngLenStrShortPath As Integer
        Dim lngReturnValue As Integer

        On Error GoTo 0

        ' The 300-character null-filled buffer is the space the OS call writes into. A zero return
        ' means failure, and the long path is then returned unchanged.
        strShortPath = New String(Chr(0), 300)
        lngReturnValue = OSGetShortPathName(strLongPath, strShortPath, 300)
        If lngReturnValue Then
            GetShortPathName2 = StripTerminator(strShortPath)
        Else
            GetShortPathName2 = strLongPath
        End If
        Exit Function
err:
        msglog(Err.Description & Space(10) & "GetShortPathName2", False, True)
    End Function
    ''' <summary>
    ''' Returns the text between the first and second case-insensitive occurrences of KeyIdentity.
    ''' For example, "a#k#val#k#b" with key "#k#" gives "val". With only one occurrence, Mid gets a
    ''' negative length and raises, so the handler logs the error and the result stays empty.
    ''' </summary>
    Public Function GetSplArgVal(ByVal Mainstr As String, ByVal KeyIdentity As String, Optional ByRef schema_error As String = "") As String
        On Error GoTo ErrHandler

        Dim spStr1 As String

        GetSplArgVal = ""

        If InStr(1, Mainstr, KeyIdentity, CompareMethod.Text) > 0 Then
            spStr1 = Mid(Mainstr, InStr(1, Mainstr, KeyIdentity, CompareMethod.Text) + Len(KeyIdentity))
            GetSplArgVal = Mid(spStr1, 1, InStr(1, spStr1, KeyIdentity, CompareMethod.Text) - 1)
        End If
        Exit Function

ErrHandler:

        schema_error = schema_error & Space(10) & "$%$ Proc: GetSplArgVal   Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "GetSplArgVal" & Space(10), False, True)

    End Function
    ''' <summary>
    ''' Reads a random-access log of 1000-byte records, where record 1 holds the next record number.
    ''' It collects up to 50 records before that number, prepending each one, so the result is in
    ''' file order.
    ''' </summary>
    Public Function GetTop50SpecialErrors() As String
        On Error GoTo err
        GetTop50SpecialErrors = ""
        Dim FileNum As Integer
        Dim temp_str As New VB6.FixedLengthString(1000)
        Dim TmpCnt As Integer
        Dim ErrLogStr As String
        Dim Lastrec As Integer
        Dim ErrLogcnt As Integer
        ErrLogStr = ""
        ' The log handle is opened once and kept in filemodule.SpecialLOGNUM for later calls.
        If filemodule.SpecialLOGNUM = 0 Then
            filemodule.SpecialLOGNUM = FreeFile()
            FileOpen(filemodule.SpecialLOGNUM, CurUserAPPpath & "\ErrReport.log", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 1000)
        End If
        FileGet(filemodule.SpecialLOGNUM, temp_str.Value, 1, True)

        Lastrec = Val(temp_str.Value)
        ' A value below 2 means no entries follow the header record, so the result is empty.
        If Lastrec < 2 Then Exit Function

        For TmpCnt = Lastrec - 1 To 2 Step -1
            FileGet(filemodule.SpecialLOGNUM, temp_str.Value, TmpCnt, True)
            ErrLogStr = temp_str.Value & ErrLogStr
            ErrLogcnt = ErrLogcnt + 1
            If ErrLogcnt = 50 Then Exit For
        Next
        ' With fewer than 50 entries found, it checks whether record 1000 holds text. If it does,
        ' reading continues from the top of the file downward until 50 records are collected.
        If ErrLogcnt < 50 Then
            ' Record 1000 may not exist yet, so read errors are ignored only for that probe, and
            ' normal handling resumes once it holds text.
            On Error Resume Next
            FileGet(filemodule.SpecialLOGNUM, temp_str.Value, 1000, True)
            If Len(Trim(Replace(temp_str.Value, Chr(0), ""))) <> 0 Then
                On Error GoTo err
                ErrLogStr = temp_str.Value & ErrLogStr
                ErrLogcnt = ErrLogcnt + 1
                If Not ErrLogcnt >= 50 Then
                    For TmpCnt = 999 To 2 Step -1
                        FileGet(filemodule.SpecialLOGNUM, temp_str.Value, TmpCnt, True)
                        ErrLogStr = temp_str.Value & ErrLogStr
                        ErrLogcnt = ErrLogcnt + 1
                        If ErrLogcnt = 50 Then Exit For
                    Next
                End If

            End If
        End If

        GetTop50SpecialErrors = ErrLogStr
        Exit Function
err:
        msglog(Err.Description & Space(10) & "GetTop50SpecialErrors", False, True)
    End Function
End Module
