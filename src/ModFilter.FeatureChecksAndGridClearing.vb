' Holds shared module routines: feature download and install status checks, named lock files for
' long-running jobs, feature presence tests, grid resets, '#'-delimited heading builders,
' short-to-long path conversion and a shell copy/move/delete wrapper. Every routine traps errors
' with On Error GoTo, and most log them through msglog with the routine's name; functions then
' return whatever their result held when the error hit. The feature routines share curdir1 and the
' ReF and feat_temp folders under it. CheckFileLock builds paths from data_folder_path and leaves
' its open write handles in ifreeLockfile, indexed by lock code.
#Region "Imports"
#End Region

Partial Module ModFilter


    ''' <summary>
    ''' Tallies pending downloads and installs from a binary record file whose first record is a
    ''' header naming the columns. The ByRef counters are added to, not reset, so callers must zero
    ''' them first. CurrentFeatureStatus becomes 1 when the feature's download started but has not
    ''' completed, 2 when it is downloaded and marked to install but not yet installed, and 3 when
    ''' its download never started. Otherwise the status is left unchanged.
    ''' </summary>
    Public Sub CheckFeatDownloadTextFile(ByRef DownloadPendingCount As Integer, ByRef InstallPendingCount As Integer, ByRef FeatureCount As Integer, Optional ByVal CurrentFeature As String = "", Optional ByRef CurrentFeatureStatus As Byte = 0, Optional ByRef FeatDownLoadTxtFilePath As String = "")
        On Error GoTo Errorhandler
        Dim fs As New Scripting.FileSystemObject
        Dim fileNum As Integer
        Dim FeatureNameCol As Integer, DownloadFileNameCol As Integer, DownloadStartedCol As Integer, DownloadCompletedCol As Integer, ToBeInstalledCol As Integer, InstalledCol As Integer
        Dim FileOpenedFlag As Boolean
        Dim Temparray(25) As String
        ' A default path is written back through the ByRef argument and checked for existence; a
        ' caller-supplied path is not checked, so a missing file ends in the error handler.
        If FeatDownLoadTxtFilePath = "" Then
            FeatDownLoadTxtFilePath = curdir1 & "\feat_temp\FeatDlods.txt"
            If fs.FileExists(FeatDownLoadTxtFilePath) = False Then
                fs = Nothing
                Exit Sub
            End If
        End If

        fileNum = FreeFile()
        FileOpen(fileNum, FeatDownLoadTxtFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' Lets the error handler know whether a handle must be closed.
        FileOpenedFlag = True
        If Not EOF(fileNum) Then
            ' Each record is read as a 26-slot string array. Columns are located by header name,
            ' so column order in the file may vary; if the file is empty, every column index stays
            ' 0.
            FileGet(fileNum, Temparray)
            FeatureNameCol = GetColNumFromArray("FEATURENAME", Temparray, False)
            ToBeInstalledCol = GetColNumFromArray("TOBEINSTALLED", Temparray, False)
            DownloadStartedCol = GetColNumFromArray("DOWNLOADSTARTED", Temparray, False)
            DownloadCompletedCol = GetColNumFromArray("DOWNLOADCOMPLETED", Temparray, False)
            InstalledCol = GetColNumFromArray("INSTALLED", Temparray, False)
            DownloadFileNameCol = GetColNumFromArray("DOWNLOADFILENAME", Temparray, False)
        End If

        While (EOF(fileNum) = False)
            FileGet(fileNum, Temparray)
            If Trim(Temparray(FeatureNameCol)) <> "" Then
                ' Flags are numeric text read with Val, so blank or non-numeric cells count as 0
                ' (false).
                If Val(Trim(Temparray(DownloadStartedCol))) > 0 Then
                    If Val(Trim(Temparray(DownloadCompletedCol))) <= 0 Then
                        ' A started, incomplete download counts as pending only when it names a
                        ' download file.
                        If Trim(Temparray(DownloadFileNameCol)) <> "" Then
                            DownloadPendingCount += 1
                        End If
                    Else
                        If Val(Trim(Temparray(ToBeInstalledCol))) > 0 Then
                            If Val(Trim(Temparray(InstalledCol))) <= 0 Then
                                InstallPendingCount += 1
                            End If
                        End If
                    End If
                End If

                ' Feature matching ignores case and surrounding spaces. FeatureCount grows for
                ' each non-blank feature row, but only when a CurrentFeature is supplied.
                If Trim(CurrentFeature) <> "" Then
                    If UCase(Trim(Temparray(FeatureNameCol))) = UCase(CurrentFeature) Then
                        If Val(Trim(Temparray(DownloadStartedCol))) > 0 Then
                            If Val(Trim(Temparray(DownloadCompletedCol))) <= 0 Then
                                CurrentFeatureStatus = 1
                            Else
                                If Val(Trim(Temparray(ToBeInstalledCol))) > 0 Then
                                    If Val(Trim(Temparray(InstalledCol))) <= 0 Then
                                        CurrentFeatureStatus = 2
                                    End If
                                End If
                            End If
                        Else
                            CurrentFeatureStatus = 3
                        End If
                    End If
                    FeatureCount += 1
                End If
            End If
        End While
        FileClose(fileNum)
        FileOpenedFlag = False
        fs = Nothing
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "CheckFeatDownloadTextFile", False, True)
        If FileOpenedFlag = True Then
            FileClose(fileNum)
        End If
    End Sub

    ''' <summary>
    ''' Acquires or tests a named lock file for one long-running job, selected by code (1, 3 to 11,
    ''' 14, 15 map to files). Returns True when the lock is already held by someone else, and False
    ''' once this call holds it.
    ''' </summary>
    Public Function CheckFileLock(ByVal BlockForBigFirm As Byte, Optional ByRef AvoidMsg As Boolean = False, Optional ByRef onlyChk As Boolean = False, Optional ByVal Processname As String = "") As Boolean
        On Error GoTo errhand
        ' file_num carries no As clause here, so only lck_file_nm is declared Integer.
        Dim UserName As String, file_num, lck_file_nm As Integer
        Dim FileLockPath As String
        Dim arr(9) As String
        FileLockPath = ""
        If BlockForBigFirm = 1 Then
            ' "ConPYmassImpo.txt"
            FileLockPath = data_folder_path & "\OtherData\ConPYmassImpo.txt"
        ElseIf BlockForBigFirm = 3 Then
            ' "ConTDSxmlImpo.txt"
            FileLockPath = data_folder_path & "\OtherData\ConTDSxmlImpo.txt"
        ElseIf BlockForBigFirm = 4 Then
            ' "ConRecMisLock.txt"
            FileLockPath = data_folder_path & GST_saral_Variables("ConRecMisLock")
        ElseIf BlockForBigFirm = 5 Then
            'ConExportTDSLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConExportTDSLock.txt"
        ElseIf BlockForBigFirm = 6 Then
            'ConEfilngStausAllLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConEfilngStausAllLock.txt"
        ElseIf BlockForBigFirm = 7 Then
            'ConMassAdvanceTaxLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConMassAdvanceTaxLock.txt"
        ElseIf BlockForBigFirm = 8 Then
            'ConAllFilesSettingsLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConAllFilesSettingsLock.txt"
        ElseIf BlockForBigFirm = 9 Then
            'ConPermInfoLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConPermInfoLock.txt"
        ElseIf BlockForBigFirm = 10 Then
            'ConDateChnageLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConDateChnageLock.txt"
        ElseIf BlockForBigFirm = 11 Then
            'ConViewOptionsLock.txt
            FileLockPath = data_folder_path & "\OtherData\ConViewOptionsLock.txt"
        ElseIf BlockForBigFirm = 14 Then
            'SQLintegrationLock.txt
            FileLockPath = data_folder_path & "\OtherData\SQLintegrationLock.txt"
        ElseIf BlockForBigFirm = 15 Then
            'DMInstLock.txt
            FileLockPath = data_folder_path & "\OtherData\DMInstLock.txt"
        End If
        UserName = pcname()
        ' onlyChk reports the lock state without taking the lock or showing a message.
        If (onlyChk) Then
            If ChekFileAlreadyLocked(FileLockPath) = True Then
                Return True
            Else
                Return False
            End If
        End If
        If ChekFileAlreadyLocked(FileLockPath) = True Then
            CheckFileLock = True
            If AvoidMsg = False Then
                file_num = FreeFile()
                ' Reads the holder's record so the message can name the machine stored in arr(1).
                ' lck_file_nm records the open handle so the error handler can close it if FileGet
                ' fails.
                FileOpen(file_num, FileLockPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                lck_file_nm = file_num
                FileGet(file_num, arr)
                FileClose(file_num)
                lck_file_nm = 0
                ' For code 6 the message depends on whether the holder is running the same process
                ' name (stored in arr(4)) or a different one.
                If BlockForBigFirm = 6 Then
                    If arr(4) = Processname Then
                        MsgWelrezo("1204", "odata", arr(1), "")
                    Else
                        MsgWelrezo("3105", "odata|Process", arr(1) & "|" & arr(4), "")
                    End If
                Else
                    MsgWelrezo("1204", "odata", arr(1), "")
                End If
            End If
        Else
            ' The handle is kept in ifreeLockfile for this code and left open after return. The
            ' write-share lock therefore persists until that handle is closed.
            ifreeLockfile(BlockForBigFirm) = FreeFile()
            ' True is set before FileOpen so that if opening fails, the error handler exits
            ' reporting the lock as unavailable. It is cleared only after the open succeeds.
            CheckFileLock = True
            FileOpen(ifreeLockfile(BlockForBigFirm), FileLockPath, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
            CheckFileLock = False
            If BlockForBigFirm = 1 Then
                arr(0) = "PYMassimport"
            ElseIf BlockForBigFirm = 3 Then
                arr(0) = "TDSxmlImport"
            ElseIf BlockForBigFirm = 4 Then
                arr(0) = "RecreateMIS"
            ElseIf BlockForBigFirm = 5 Then
                arr(0) = "ExportXML"
            ElseIf BlockForBigFirm = 6 Then
                arr(0) = "ProcessingStausDownload"
                arr(4) = Processname
            ElseIf BlockForBigFirm = 7 Then
                arr(0) = "MassAdvanceTaxPlanner"
            ElseIf BlockForBigFirm = 8 Then
                arr(0) = "AllFilessettings"
            ElseIf BlockForBigFirm = 9 Then
                arr(0) = "Perminfo"
            ElseIf BlockForBigFirm = 10 Then
                arr(0) = "DateChange"
            ElseIf BlockForBigFirm = 11 Then
                arr(0) = "Options"
            ElseIf BlockForBigFirm = 13 Then
                arr(0) = "MassXMLStausDownload"
            ElseIf BlockForBigFirm = 14 Then
                arr(0) = "SQLintegration"
            ElseIf BlockForBigFirm = 15 Then
                arr(0) = "eProceedingDMInstallation"
            End If
            ' The lock record holds the job label, machine name from pcname, a timestamp, curdir1
            ' and, for code 6, the process name. This is the layout the read branch above
            ' displays.
            arr(1) = UserName
            arr(2) = Format(Now, "dd-MMM-yyyy hh.mm.ss tt")
            arr(3) = curdir1
            FilePut(ifreeLockfile(BlockForBigFirm), arr)
        End If
        Exit Function
errhand:
        msglog(Err.Description + Space(10) + "CheckFileLock", False, True)
        If lck_file_nm <> 0 Then
            FileClose(lck_file_nm)
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' True only when FileReadWrite finds a record keyed by FEATURENAME equal to FeatureName in
    ''' ReF\LiteSetup.txt. A miss or an error leaves the default False.
    ''' </summary>
    Public Function CheckIfFeatureExists(ByRef FeatureName As String) As Boolean
        On Error GoTo Errorhandler
        Dim FeatureSetupFile As String
        Dim Temparray(25) As String
        FeatureSetupFile = curdir1 & "\ReF\LiteSetup.txt"
        If FileReadWrite(FeatureSetupFile, False, CSIDL_ALLUSER_DESKTOP, FeatureName, "R", Temparray, "", Nothing, "PRYKEY:FEATURENAME", "", False, False, "CheckIfFeatureExists", False, Nothing) = True Then
            Return True
        End If
        Exit Function
Errorhandler:
        msglog(Err.Description + Space(10) + "CheckIfFeatureExists", False, True)
    End Function

    ''' <summary>
    ''' Sets InstalledSetupOption only while it is still 0: 1 for a full setup, 2 for a lite one.
    ''' </summary>
    Public Sub CheckIfLiteVersion(Optional ByRef FromRepair As Boolean = False)
        On Error GoTo Errorhandler
        Dim fs As New Scripting.FileSystemObject
        Dim fNameFull As String, fNameSet As String
        fNameFull = curdir1 & "\ReF\FullSetup.txt"
        fNameSet = curdir1 & "\ReF\LiteSetup.txt"
        If InstalledSetupOption = 0 Then
            If fs.FileExists(fNameFull) = True Then
                InstalledSetupOption = 1
                ' With both marker files present, full wins: MatchCRC(True) runs before the lite
                ' marker is deleted.
                If fs.FileExists(fNameSet) = True Then
                    MatchCRC(True)
                    DeleteFileNew(fNameSet, "CheckIfLiteVersion", "")
                End If
            Else
                If fs.FileExists(fNameSet) = False Then
                    ' With neither marker present, an empty FullSetup.txt is created, so later
                    ' calls treat the installation as full.
                    fs.CreateTextFile(fNameFull, True).Close()
                    InstalledSetupOption = 1
                Else
                    InstalledSetupOption = 2
                End If
            End If
        End If
        fs = Nothing
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "CheckIfLiteVersion", False, True)
    End Sub

    ''' <summary>
    ''' Returns True unless the feature is missing from the lite setup list. When it is missing and
    ''' CallDownload is set, the download routine is started before returning False.
    ''' </summary>
    Public Function ChkFeatureAvailable(ByRef frm As Object, ByRef FeatureName As String, ByRef CallDownload As Boolean, Optional ByRef DontShowMsg As Boolean = False) As Boolean
        On Error GoTo Errorhandler
        ' Set first, so an error past this point still returns True.
        ChkFeatureAvailable = True
        If CheckIfFeatureExists(FeatureName) = False Then
            If CallDownload = True Then
                CheckAndCallFeatureExe(frm, FeatureName, DontShowMsg, False)
            End If
            Return False
        End If
        Exit Function
Errorhandler:
        msglog(Err.Description + Space(10) + "ChkFeatureAvailable", False, True)
    End Function

    ''' <summary>
    ''' Refuses deletion of rows 0 to 19 of the msfg1 grid on frmMain, logging the attempt with the
    ''' caller's name. For example, row 19 returns False and row 20 returns True. Any other grid or
    ''' form always returns True.
    ''' </summary>
    Public Function ChkRemovalRow(ByRef TempMsfg As AxwingridCAERPV1.Axwingrid, Del_RowNum As Integer, ProcName As String) As Boolean
        On Error GoTo Errorhandler
        ChkRemovalRow = True
        If UCase(TempMsfg.FindForm.Name) = "FRMMAIN" And UCase(getGridname(TempMsfg)) = "MSFG1" And Del_RowNum < 20 Then
            SpecialErrorMsgLog("one of the Top 20 rows was set to delete in frmmain.msfg1 grid.", ProcName, "RowNum = " & CStr(Del_RowNum) & "CurForm=" & CurActiveForm, Nothing, True, True, False, False, -1)
            Return False
        End If
        Exit Function
Errorhandler:
        msglog(Err.Description + Space(10) + "ChkRemovalRow", False, True)
    End Function

    ''' <summary>
    ''' Resets a grid to two empty rows, no fixed rows and CSIDL_USER columns. For the MSFGFORMS
    ''' grid it also clears the matching dictionary, so the two stay in step.
    ''' </summary>
    Public Sub cleargrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Errorhandler
        Dim gridnm As String
        gridnm = UCase(getGridname(msfg1))
        msfg1.Clear()
        If msfg1.Rows > 0 And msfg1.FixedRows <> 0 Then
            msfg1.FixedRows = 0
        End If
        ' Going to 0 rows first discards every existing row before two fresh rows are added.
        msfg1.Rows = 0
        msfg1.Rows = 2
        msfg1.Cols = CSIDL_USER
        If gridnm = "MSFGFORMS" Then
            clearmsfgformsToDictnry()
        End If
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "cleargrid", False, True)
    End Sub

    ''' <summary>
    ''' Empties the grid to zero rows and blanks its Tag, keeping the column count.
    ''' </summary>
    Public Sub Cleargrid_OthersYrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Errorhandler
        msfg1.Clear()
        msfg1.Rows = 0
        msfg1.Tag = ""
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "Cleargrid_OthersYrch", False, True)
    End Sub

    ''' <summary>
    ''' Fixes the grid at 35 columns and 2 rows before clearing, then repaints and blanks the Tag.
    ''' </summary>
    Public Sub ClearITRGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Errorhandler
        msfg1.Cols = 35
        msfg1.Rows = 2
        msfg1.Clear()
        msfg1.Refresh()
        msfg1.Tag = ""
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "ClearITRGrid", False, True)
    End Sub

    ''' <summary>
    ''' Message 1386 appears only when both ShowMsg and reopen are True; endProg is called in every
    ''' case.
    ''' </summary>
    Public Sub CloseTelvanix(Optional ByRef reopen As Boolean = False, Optional ByRef cmdln As String = "", Optional ByRef ShowMsg As Boolean = False)
        On Error GoTo Errorhandler
        If ShowMsg = True Then
            If reopen = True Then
                MsgWelrezo("1386", "", "", "")
            End If
        End If
        endProg("CloseTelvanix", False, False)
        Exit Sub
Errorhandler:
        msglog(Err.Description + Space(10) + "CloseTelvanix", False, True)
    End Sub

    ''' <summary>
    ''' Splits a '#'-delimited string and rejoins up to five pieces with tabs, padding to exactly
    ''' five tab-separated fields. For example, "A#B#C" gives p = 3 and returns "A", tab, "B", tab,
    ''' "C" plus two more tabs.
    ''' </summary>
    Public Function columnheadings(ByVal subfieldname As String) As String
        On Error GoTo Errorhandler
        Dim subfieldname1(5) As String
        Dim i As Integer, k As Integer, p As Integer, j As Integer
        i = 1
        j = 1
        Dim inx As Integer
        inx = Len(subfieldname)
        For k = 1 To inx
            p = InStr(i, subfieldname, "#")
            If p = 0 Then p = inx + 1
            subfieldname1(j) = Mid(subfieldname, i, p - i)
            If p = 0 Then Exit For
            i = p + 1
            ' The For counter is moved past the '#' just found, so the loop jumps from piece to
            ' piece instead of walking every character.
            k = i - 1
            j = j + 1
        Next k
        ' j ends one past the last filled slot, so p is the number of pieces. An empty input gives
        ' p = 0, and the padding loop then adds five tabs.
        p = j - 1
        columnheadings = ""
        columnheadings = columnheadings & subfieldname1(1)

        If p <= 5 Then
            For k = 2 To p
                columnheadings = columnheadings & vbTab & subfieldname1(k)
            Next k
            For k = p To 4
                columnheadings = columnheadings & vbTab
            Next k
        End If
        Array.Clear(subfieldname1, 0, subfieldname1.Length)
        Exit Function
Errorhandler:
        msglog(Err.Description & " columnheadings ", False, True)
        Array.Clear(subfieldname1, 0, subfieldname1.Length)
        Exit Function
    End Function

    ''' <summary>
    ''' Like columnheadings but always emits seven tab-joined fields from slots 1 to 7. When there
    ''' are five or fewer pieces, slots 6 and 7 become a single space. When there are more than
    ''' seven, the rest go to str_more_col.
    ''' </summary>
    Public Function columnheadings_sub_fbt(ByVal subfieldname As String, ByRef str_more_col As String) As String
        On Error GoTo Errorhandler
        Dim subfieldname1(60) As String
        Dim i As Integer, k As Integer, p As Integer, j As Integer
        i = 1
        j = 1
        Dim inx As Integer
        inx = Len(subfieldname)
        For k = 1 To inx
            p = InStr(i, subfieldname, "#")
            If p = 0 Then p = inx + 1
            subfieldname1(j) = Mid(subfieldname, i, p - i)
            If p = 0 Then Exit For
            i = p + 1
            k = i - 1
            j = j + 1
        Next k
        p = j - 1
        columnheadings_sub_fbt = ""
        If p <= 5 Then
            subfieldname1(6) = " "
            subfieldname1(7) = " "
        End If
        columnheadings_sub_fbt = subfieldname1(1)

        For k = 2 To 7
            columnheadings_sub_fbt = columnheadings_sub_fbt & vbTab & subfieldname1(k)
        Next k
        ' The overflow is appended to the caller's existing str_more_col as four tabs, then each
        ' extra piece prefixed by a tab. For "a#b#c#d#e#f#g#h" this adds four tabs plus tab and
        ' "h".
        If p > 5 Then
            For k = 1 To 4
                str_more_col = str_more_col & vbTab
            Next k
            For k = 8 To p
                str_more_col = str_more_col & vbTab & subfieldname1(k)
            Next k
        End If
        Array.Clear(subfieldname1, 0, subfieldname1.Length)
        Exit Function
Errorhandler:
        msglog(Err.Description & "columnheadings_sub_fbt", False, True)
        Array.Clear(subfieldname1, 0, subfieldname1.Length)
        Exit Function
    End Function

    ''' <summary>
    ''' Calls GetLongPath only for paths containing "~", the mark of 8.3 short names. An empty
    ''' result or any error returns the input unchanged, and FromFrmSplash suppresses error logging.
    ''' </summary>
    Public Function ConvertToLongPath(ByVal sShortPath As String, Optional ByVal FromFrmSplash As Boolean = False) As String
        On Error GoTo Errorhandler
        Dim sLongPath As String
        sLongPath = sShortPath
        If InStr(1, sShortPath, "~") > 0 Then
            sLongPath = GetLongPath(sShortPath, FromFrmSplash)
            If sLongPath = "" Then
                ConvertToLongPath = sShortPath
                Exit Function
            End If
        End If
        ConvertToLongPath = sLongPath
        Exit Function
Errorhandler:
        If FromFrmSplash = False Then
            msglog(Err.Description + Space(10) + "ConvertToLongPath", False, True)
        End If
        ConvertToLongPath = sShortPath
    End Function

    ''' <summary>
    ''' Wraps SHFileOperation. Option 1 maps to FO_COPY, 2 to FO_MOVE and 3 to FO_DELETE. The
    ''' function returns 1 on success and Nothing otherwise.
    ''' </summary>
    Public Function copy_like_windows(ByVal givpath As String, ByVal destpath As String, ByVal CopyOrMoveOrDel As Byte) As Object
        On Error GoTo Errorhandler
        Dim r As Integer
        Dim op As modFunction.SHFILEOPSTRUCT
        If CopyOrMoveOrDel = 1 Then
            op.wFunc = &H2
        ElseIf CopyOrMoveOrDel = 2 Then
            op.wFunc = &H1
        ElseIf CopyOrMoveOrDel = 3 Then
            op.wFunc = &H3
        End If
        With op
            ' The source list must end in a double null terminator, and a backslash is appended to
            ' the destination path.
            .pFrom = givpath + Chr(0) + Chr(0)
            .pTo = destpath + Chr(92)
            .fFlags = &H240
        End With
        r = SHFileOperation(op)
        If r = 0 Then
            copy_like_windows = 1
        End If
        Exit Function
Errorhandler:
        msglog(Err.Description + Space(10) + "copy_like_windows", False, True)
    End Function

End Module
