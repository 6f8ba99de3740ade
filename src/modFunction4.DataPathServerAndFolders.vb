' Holds shared helpers for the data path, the registration grid, file counting, index headings,
' form unloading, folder deletion and archive result files, each called on its own by code
' elsewhere. Most read shared module state such as curdir1, arrindexposition and frmmain's check
' boxes rather than taking it as arguments. File-based helpers store the open handle in count so
' their error handlers can close it. Failures are logged through msglog with the routine's name
' and end with a default result, so callers get False, Nothing or "ERROR" rather than an
' exception.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4

	''' <summary>
	''' Scans OtherData\DPUsers.txt under sDatapath for a record that puts the data path in use by
	''' another copy. Each record's fields 0, 1 and 2 are read as server name, path and alias. The
	''' scan stops at the first record found to be this same copy, which returns False, or at the
	''' first conflicting one, which returns True. Because of this, record order decides the result
	''' when both kinds exist. With no users file the result is False at once.
	''' </summary>
	Public Function DataPathUsedByAnotherServer(ByVal sDatapath As String, Optional ByRef ChkDPType As Boolean = False) As Boolean
        On Error GoTo errHandler
        Dim res As String
        Dim sNetPath As String
        Dim ServerName, DPPath, aliasName As String
        Dim TargetDPSrvType, otherDPSrvType As Byte
        Dim SplitStr(10), SplitServer(7) As String
        Dim fs As New Scripting.FileSystemObject
        Dim FHandle, count As Integer

        DataPathUsedByAnotherServer = False

        If Not fs.FileExists(sDatapath & "\OtherData\DPUsers.txt") Then
            Exit Function
        End If

        ' When ChkDPType is True, only a target whose ServerSettings.txt gives server type 1 or 3
        ' is checked further. Any other type returns False without reading the users file.
        If ChkDPType = True Then
            ChkTargetPathServerType(sDatapath & "\OtherData\ServerSettings.txt", TargetDPSrvType)

            If Not (TargetDPSrvType = 1 Or TargetDPSrvType = 3) Then
                Exit Function
            End If
        End If

        Dim sameDeviceCopy As Boolean
        Dim curnetCaserver, processingDPString, ProcDeviceaddress, conflictpcname As String
        FHandle = FreeFile

        ' The file is read in binary, one whole SplitStr array per FileGet, until EOF. count keeps
        ' the handle so the error handler can close it.
        FileOpen(FHandle, sDatapath & "\OtherData\DPUsers.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)

        count = FHandle
        Do While Not EOF(FHandle)
            FileGet(FHandle, SplitStr)
            aliasName = Trim(SplitStr(2))
            DPPath = Trim(SplitStr(1))
            ServerName = Trim(SplitStr(0))
            sameDeviceCopy = False
            ' Records with an empty path are skipped entirely and can never stop the scan.
            If Trim(DPPath) <> "" Then
                ProcDeviceaddress = pcname()
                ' The DLL check decides first. The local checks below only run when it says the
                ' record is not this copy.
                sameDeviceCopy = CommonObj.Check_SameCopy_fromDll(ServerName, DPPath, aliasName)
                If sameDeviceCopy = False Then
                    ' For a record written from this machine, the comparison depends on curdir1.
                    ' On a mapped network drive, curdir1's UNC name is compared with the alias.
                    ' Otherwise the stored path is compared with curdir1 directly. Both
                    ' comparisons ignore case and surrounding spaces.
                    If ServerName = ProcDeviceaddress Then
                        sNetPath = isNetworkfold(curdir1)
                        If sNetPath = "MAP_NET" Then

                            curnetCaserver = CommonObj.GetGivenPathUNCname_InDll(curdir1, "")
                            If Not curnetCaserver = "" Then
                                If UCase(Trim(aliasName)) = UCase(Trim(curnetCaserver)) Then
                                    sameDeviceCopy = True
                                End If
                            End If
                        Else
                            If UCase(Trim(DPPath)) = UCase(Trim(curdir1)) Then
                                sameDeviceCopy = True
                            End If
                        End If
                    Else
                        ' For a record from another machine, only the alias can match, by
                        ' comparing it with the network path of curdir1.
                        If aliasName <> "" Then
                            res = GetNetworkPath(curdir1)
                            If UCase(Trim(aliasName)) = UCase(Trim(res)) Then
                                sameDeviceCopy = True
                            End If
                        End If
                    End If
                End If

                ' A record for a different copy counts as a conflict only while telvanix.exe still
                ' exists at its path or alias. An entry from another machine with no alias is
                ' always a conflict.
                If sameDeviceCopy = False Then
                    If ServerName = ProcDeviceaddress Then
                        If fs.FileExists(DPPath & "\telvanix.exe") Then
                            DataPathUsedByAnotherServer = True
                            Exit Do
                        End If
                    Else
                        If aliasName <> "" Then
                            If fs.FileExists(aliasName & "\telvanix.exe") Then
                                DataPathUsedByAnotherServer = True
                                Exit Do
                            End If
                        Else
                            DataPathUsedByAnotherServer = True
                            Exit Do
                        End If
                    End If
                Else
                    Exit Do
                End If
            End If
        Loop
        FileClose(FHandle)
        count = 0
        Array.Clear(SplitStr, 0, SplitStr.Length)
        fs = Nothing
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & "DataPathUsedByAnotherServer")
        ' count is non-zero only while the file is open, so the handle is closed only when the
        ' error struck mid-read. The result is then forced back to False.
        If count <> 0 Then FileClose(count)
        DataPathUsedByAnotherServer = False
    End Function

    ''' <summary>
    ''' Adds twelve columns to the Permanent table of ST_MIS.mdb when that database exists.
    ''' Services6–9 get text(225), and Provider6–9 and Receiver6–9 get text(50). Nothing happens
    ''' when the file is missing or the connection fails to open.
    ''' </summary>
    Public Sub CheckAndAddColsToSTMIS()
        On Error GoTo errHandler
        Dim ST_MIS_PATH As String = ServiceTax_data_folder_path & "\OtherData\ST_MIS.mdb"
        Dim fs As New Scripting.FileSystemObject
        Dim mdbfile As Connection, strSql As String
        mdbfile = New Connection

        If fs.FileExists(ST_MIS_PATH) = True Then

            ' Each entry is written as name!type(size), with entries separated by commas. This is
            ' the format passed to CreateFieldToGivenTable.
            strSql = "Services6!text(225),Services7!text(225),Services8!text(225),Services9!text(225),Provider6!text(50),Provider7!text(50),Provider8!text(50),Provider9!text(50),Receiver6!text(50),Receiver7!text(50),Receiver8!text(50),Receiver9!text(50)"

            If Not OpenDBConnection_Common(mdbfile, ST_MIS_PATH, False, False, -1, True, 0, False, False, "CheckAndAddColsToSTMIS") Then Exit Sub

            Call frmmain.CreateFieldToGivenTable("Permanent", strSql, mdbfile, True, 1, False)
        End If
        ' State 1 means open. The connection is closed only if it was actually opened.
        If mdbfile.State = 1 Then mdbfile.Close()
        mdbfile = Nothing
        fs = Nothing
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "CheckAndAddColsToSTMIS")
        Call close_adodbconnection_common(mdbfile, True)
    End Sub
    ''' <summary>
    ''' Forwards to the DLL's server-details update, so that any error is logged here instead of
    ''' reaching the caller.
    ''' </summary>
    Public Sub UpdateServerDetails()
        On Error GoTo errHandler
        Call CommonObj.UpdateServerDetails_fromdll()
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "UpdateServerDetails")
    End Sub

    ''' <summary>
    ''' Finds the registration-grid row to reuse for this copy and returns its index through
    ''' oldRegPathRownum. A match on curdir1 is preferred; failing that, the first stale row is
    ''' used. The result is False when no row qualifies or when running on a network (STaxRunInNW).
    ''' Row indexes above 255 do not fit the Byte and raise an error, which is logged with the
    ''' result left False.
    ''' </summary>
    Public Function CheckHowManyCopyRegistered_OLDLogic(ByRef msfgReg As AxwingridCAERPV1.Axwingrid, ByRef oldRegPathRownum As Byte) As Boolean
        CheckHowManyCopyRegistered_OLDLogic = False
        On Error GoTo ErrHandler
        Dim errflag As Boolean
        Dim forloopcnt As Integer
        Dim FHandle As Integer
        Dim count As Integer

        Dim SplitStr(10) As String
        Dim FilPath, filData As String
        Dim FScriptObj As Scripting.FileSystemObject

        If STaxRunInNW = True Then Exit Function

        ' Short 8.3 paths, detected by "~", are first expanded in columns 1 and 2 of PATH rows.
        ' This lets the later case-insensitive comparison with curdir1 match a long path.
        For forloopcnt = 0 To msfgReg.Rows - 1
            If msfgReg.get_TextMatrix(forloopcnt, 0) = "PATH" Then
                If InStr(1, msfgReg.get_TextMatrix(forloopcnt, 1), "~") > 0 Then
                    msfgReg.set_TextMatrix(forloopcnt, 1, ConvertToLongPath(msfgReg.get_TextMatrix(forloopcnt, 1)))
                End If
                If InStr(1, msfgReg.get_TextMatrix(forloopcnt, 2), "~") > 0 Then
                    msfgReg.set_TextMatrix(forloopcnt, 2, ConvertToLongPath(msfgReg.get_TextMatrix(forloopcnt, 2)))
                End If
            End If
        Next

        For forloopcnt = 0 To msfgReg.Rows - 1
            If msfgReg.get_TextMatrix(forloopcnt, 0) = "PATH" Then
                If UCase(msfgReg.get_TextMatrix(forloopcnt, 1)) = UCase(curdir1) Then
                    ' The row number is stored before the result is set to True. An overflow here
                    ' therefore leaves the function returning False.
                    oldRegPathRownum = forloopcnt
                    CheckHowManyCopyRegistered_OLDLogic = True
                    Exit For
                End If
            End If
        Next
        FScriptObj = New Scripting.FileSystemObject
        ' With no row for this folder, the first stale row is taken instead. That is an NWREG row
        ' whose column 2 equals the encrypted first line of pageU1.jpg, or a path whose TelvaNix.exe
        ' is gone.
        If CheckHowManyCopyRegistered_OLDLogic = False Then
            For forloopcnt = 0 To msfgReg.Rows - 1
                If msfgReg.get_TextMatrix(forloopcnt, 0) = "PATH" Then
                    errflag = False
                    If UCase(msfgReg.get_TextMatrix(forloopcnt, 1)) = "NWREG" Then
                        FilPath = curdir1 & "\ST Help\pageU1.jpg"
                        filData = ""
                        If FScriptObj.FileExists(FilPath) = True Then
                            FHandle = FreeFile
                            FileOpen(FHandle, FilPath, OpenMode.Input, , OpenShare.Shared)

                            count = FHandle
                            ' Only the first line of pageU1.jpg is used. When the file is missing
                            ' or empty, filData stays "" and an NWREG row can never count as
                            ' stale.
                            If Not EOF(FHandle) Then filData = LineInput(FHandle)
                            FileClose(FHandle)
                            count = 0
                        End If
                        If filData <> "" Then
                            filData = Encrypt(filData, 1)
                            If UCase(msfgReg.get_TextMatrix(forloopcnt, 2)) = UCase(filData) Then
                                errflag = True
                            End If
                        End If

                    Else
                        ' BuildPath inserts the separator, so column 1 can be stored with or
                        ' without a trailing backslash.
                        FilPath = FScriptObj.BuildPath(msfgReg.get_TextMatrix(forloopcnt, 1), "TelvaNix.exe")
                        If FScriptObj.FileExists(FilPath) = False Then
                            errflag = True
                        End If
                    End If
                    If errflag = True Then
                        oldRegPathRownum = forloopcnt
                        CheckHowManyCopyRegistered_OLDLogic = True
                        Exit For
                    End If
                End If
            Next
        End If
        FScriptObj = Nothing
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "CheckHowManyCopyRegistered_OLDLogic")
        If count <> 0 Then FileClose(count)
    End Function

    ''' <summary>
    ''' Counts files ending in "." &amp; File_Extnsn under TempDP and all its subfolders, and
    ''' returns the count as a string. For example, three matching files give "3". After an error
    ''' the return value is left unset.
    ''' </summary>
    Function Ret_File_Count(ByVal TempDP As String) As String
        On Error GoTo ErrHandler
        Dim filecnt As Integer

        TempDP = Trim(TempDP)
        ' A trailing backslash is added so the folder and file pattern can be joined directly,
        ' e.g. "C:\Data" becomes "C:\Data\".
        If Right(TempDP, 1) <> "\" Then TempDP = TempDP & "\"

        Call RecursiveDir(filecnt, TempDP, "*." & File_Extnsn, True)
        Ret_File_Count = filecnt

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Ret_File_Count")
    End Function
    ''' <summary>
    ''' Adds the number of matching files in strFolder to flcount, then repeats for each subfolder
    ''' when bIncludeSubfolders is set. flcount is ByRef, so one counter accumulates across the
    ''' whole recursion.
    ''' </summary>
    Private Function RecursiveDir(ByRef flcount As Integer, ByRef strFolder As String, ByRef strFileSpec As String, ByRef bIncludeSubfolders As Boolean)
        Dim colFolders As New Collection
        Dim vFolderName
        Dim strTemp As String

        On Error GoTo ErrHandler
        strFolder = TrailingSlash(strFolder)

        ' The Normal attribute returns plain files but leaves out hidden and system ones, so those
        ' are not counted.
        strTemp = VB.Dir(strFolder & strFileSpec, FileAttribute.Normal)
        Do While strTemp <> vbNullString
            flcount = flcount + 1
            strTemp = VB.Dir
        Loop

        If bIncludeSubfolders Then
            ' VB's Dir keeps a single enumeration, and a nested Dir call would restart it. For
            ' that reason all subfolder names are collected first, and recursion only begins after
            ' this loop ends.
            strTemp = VB.Dir(strFolder, FileAttribute.Directory)
            Do While strTemp <> vbNullString
                If strTemp <> "." And strTemp <> ".." Then
                    ' A Directory search also returns files, so GetAttr keeps only real folders.
                    If (GetAttr(strFolder & strTemp) And FileAttribute.Directory) <> 0 Then
                        ' Folders with this name are skipped at every depth, and nothing beneath
                        ' them is counted.
                        If UCase(Trim(strTemp)) <> UCase("Last 2 years return not filed") Then
                            colFolders.Add(strTemp)
                        End If
                    End If
                End If
                strTemp = VB.Dir
            Loop

            For Each vFolderName In colFolders
                Call RecursiveDir(flcount, strFolder & vFolderName, strFileSpec, True)
            Next vFolderName
        End If

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RecursiveDir")
    End Function

    ''' <summary>
    ''' Decides whether an index heading should be included. The number before the first "." selects
    ''' a section. arrindexposition(section) = -1 excludes it, and some subsections also need a
    ''' frmmain check box. For example, "3.02.1" gives section 3 and needs ChkArray(5) checked. A
    ''' string with no "." makes Mid's length -1, which raises an error, so the handler logs it and
    ''' the result is False.
    ''' </summary>
    Public Function GivenIndexHeadexist(ByVal strIndex As String) As Boolean
        On Error GoTo ErrHandler
        Dim fileno As Integer

        fileno = CInt(Val(Mid(strIndex, 1, InStr(1, strIndex, Chr(46)) - 1)))
        Select Case fileno
            Case 1, 4, 6
                ' Sections 1, 4 and 6 depend only on arrindexposition; no checkbox gates them.
                If arrindexposition(fileno) <> -1 Then
                    GivenIndexHeadexist = True
                End If
            ' Section 4 is already taken by the case above, so only sections 2, 3 and 5 reach this
            ' branch.
            Case 2 To 5
                If arrindexposition(fileno) <> -1 Then
                    Select Case fileno
                        Case 2
                            If Mid$(Trim(strIndex), 1, 4) = "2.01" Then
                                If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            ElseIf Mid$(Trim(strIndex), 1, 4) = "2.02" Then
                                If frmmain.ChkArray(2).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            Else
                                GivenIndexHeadexist = True
                            End If
                        Case 3
                            ' "3.00.02" is tested on seven characters, so other "3.00" headings
                            ' such as "3.00.01" fall through to the unconditional True.
                            If Mid$(Trim(strIndex), 1, 7) = "3.00.02" Then
                                If frmmain.ChkArray(3).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            ElseIf Mid$(Trim(strIndex), 1, 4) = "3.01" Then
                                If frmmain.ChkArray(4).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            ElseIf Mid$(Trim(strIndex), 1, 4) = "3.02" Then
                                If frmmain.ChkArray(5).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            Else
                                GivenIndexHeadexist = True
                            End If
                        Case 5
                            If Mid$(Trim(strIndex), 1, 4) = "5.01" Then
                                If frmmain.ChkArray(6).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            ElseIf Mid$(Trim(strIndex), 1, 4) = "5.06" Then
                                If frmmain.ChkArray(7).CheckState = CheckState.Checked Then
                                    GivenIndexHeadexist = True
                                End If
                            Else
                                GivenIndexHeadexist = True
                            End If
                    End Select
                End If
            ' Sections with no entry here, e.g. 7, or 0 from a string starting with ".", are
            ' always included.
            Case Else
                GivenIndexHeadexist = True

        End Select

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GivenIndexHeadexist")
    End Function

    ''' <summary>
    ''' Closes frmforms, frmfbt, frmSal1, frmTBMap and frmTB, in that order, for whichever of them
    ''' are loaded.
    ''' </summary>
    Public Sub Unload_Forms_forNewFile()
        On Error GoTo ErrHandler
        Dim frmname, frmcaption As String

        frmname = "frmforms"
        frmcaption = ""
        If IsFormLoaded(frmname, frmcaption) Then
            ' AvoidfrmActivated is set to 1 only around the Select call, which runs just when the
            ' form has no window handle yet. It is back at 0 before Close.
            AvoidfrmActivated = 1
            If frmforms.IsHandleCreated = False Then
                frmforms.Select()
            End If
            AvoidfrmActivated = 0
            frmforms.Close()

        End If
        frmname = "frmfbt"
        frmcaption = ""
        If IsFormLoaded(frmname, frmcaption) Then
            AvoidfrmActivated = 1
            If frmfbt.IsHandleCreated = False Then
                frmfbt.Select()
            End If
            AvoidfrmActivated = 0
            frmfbt.Close()
        End If
        frmname = "frmSal1"
        frmcaption = ""
        If IsFormLoaded(frmname, frmcaption) Then
            AvoidfrmActivated = 1
            If frmSal1.IsHandleCreated = False Then
                frmSal1.Select()
            End If
            AvoidfrmActivated = 0
            frmSal1.Close()
        End If
        frmname = "frmTBMap"
        frmcaption = ""
        If IsFormLoaded(frmname, frmcaption) Then
            AvoidfrmActivated = 1
            If frmTBMap.IsHandleCreated = False Then
                frmTBMap.Select()
            End If
            AvoidfrmActivated = 0
            frmTBMap.Close()
        End If

        frmname = "frmTB"
        frmcaption = ""
        If IsFormLoaded(frmname, frmcaption) Then
            AvoidfrmActivated = 1
            If frmTB.IsHandleCreated = False Then
                frmTB.Select()
            End If
            AvoidfrmActivated = 0
            frmTB.Close()
        End If


        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Unload_Forms_forNewFile")
    End Sub


    ''' <summary>
    ''' Deletes FolderPath without forcing removal of read-only files, since the second argument is
    ''' False. Proc_name only labels the log entries.
    ''' </summary>
    Public Sub deleteFolderNew(ByVal FolderPath As String, ByVal Proc_name As String)
        On Error GoTo errTag
        Dim fs_obj As New Scripting.FileSystemObject
        fs_obj.DeleteFolder(FolderPath, False)
        Exit Sub
errTag:
        ' errCnt is initialised once per call and keeps its value across Resume. This allows up to
        ' five logged retries, each 500 ms apart, that re-run DeleteFolder. A sixth failure is
        ' logged and the sub returns without raising.
        Dim errCnt As Byte
        If errCnt < 5 Then
            errCnt = errCnt + 1
            Call msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", errorCount:" & errCnt & Space(10) & "deleteFolderNew")
            Sleep(500)
            Resume
        End If
        Call msglog(Err.Description & Space(10) & "deleteFolderNew")
        fs_obj = Nothing
    End Sub

    ''' <summary>
    ''' Reads the whole result file and returns "SUCCESS" when it contains "Everything is Ok",
    ''' compared without regard to case. Otherwise it returns "ERROR", including when the file is
    ''' missing or reading fails.
    ''' </summary>
    Function ReadResultOfCompression(ByVal ResultFile As String)
        On Error GoTo errhandler
        Dim FScriptObj As Scripting.FileSystemObject
        Dim Fhandle As Integer
        Dim count As Integer
        Dim lstr As String

        FScriptObj = New Scripting.FileSystemObject
        ReadResultOfCompression = "ERROR"

        If Not FScriptObj.FileExists(ResultFile) Then
            Call msglog("Result file not found after Extraction " & Space(10) & "ReadResultOfCompression" & Space(10))
            FScriptObj = Nothing
            Exit Function
        End If

        Fhandle = FreeFile
        FileOpen(Fhandle, ResultFile, OpenMode.Input, , OpenShare.Shared)
        count = Fhandle
        ' FileLen gives the byte count, so InputString reads the complete file in one call.
        lstr = InputString(Fhandle, FileLen(ResultFile))
        FileClose(Fhandle)
        count = 0

        If InStr(1, lstr, "Everything is Ok", CompareMethod.Text) > 0 Then
            ReadResultOfCompression = "SUCCESS"
        Else
            Call msglog("unexpected result occured - " & lstr & Space(10) & "ReadResultOfCompression" & Space(10))
        End If
        FScriptObj = Nothing
        Exit Function
errhandler:
        Call msglog(Err.Description & Space(10) & "ReadResultOfCompression")
        If count <> 0 Then FileClose(count)
    End Function


End Module
