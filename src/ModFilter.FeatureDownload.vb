' Launches the OtherDownload.exe helper in curdir1\Update to fetch or install extra features, and
' reads the local state that drives it: the .NET Framework version and the Downloads.grd progress
' file. CheckAndDownloadOtherfeature builds a "||"-separated argument string and starts the helper
' through CheckAndShell. That string holds the batch number, the feature, an action (INSTALL,
' CONTINUE or DOWNLOAD), an optional HIDE, an optional current-folder token and an installer path.
' The action depends on installers already in the ReF folder and on the per-feature FeatDlods.txt.
' CheckDotnetFrameworkVersion turns the text from GetDotnetFrameworkVersion into a level of 0, 1
' or 2. CheckDownloadTextFile copies Downloads.grd record by record, can mark an install entry
' finished when a finished.txt marker exists, and reports whether work is still pending.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ModFilter
	
	

    ''' <summary>
    ''' Feature is ByRef, so mapping "DOTNET" to "DOTNET4Full" below changes the caller's variable.
    ''' DontShowMsg suppresses the MsgWelrezo notices, and silentdownload adds HIDE and starts the
    ''' helper hidden. AvoidFinishMsg keeps the feature out of msg.txt on the FeatDlods paths.
    ''' Errors are only logged through msglog with the method name.
    ''' </summary>
    Public Sub CheckAndDownloadOtherfeature(ByRef frm As Object, ByRef Feature As String, Optional ByRef DontShowMsg As Boolean = False, Optional ByVal silentdownload As Boolean = False, Optional ByVal AvoidFinishMsg As Boolean = False)

        On Error GoTo ErrHand
        Dim FSO As Scripting.FileSystemObject
        Dim download_Text_File_Path As String
        Dim download_Feature_File_Path As String
        Dim download_msg_File_Path As String
        Dim DotNet_Not_Installed As Boolean
        Dim MustDownloadFeature As Boolean
        Dim AnyDotnetdownload As Byte
        Dim TotalDowloads As Integer
        Dim finished_downloads As Integer
        Dim unfinished_downloads As Integer
        Dim msg As String
        Dim msgnum As String
        Dim strCurDotNetVer As String

        FSO = New Scripting.FileSystemObject
        Dim MyExeName As String = "OtherDownload.exe"
        Dim MyExeDir As String = curdir1 & "\Update"
        Dim intCustomProcessExitTime As Integer = 0
        ' If OtherDownload.exe is already running from the Update folder, message 838 is shown
        ' (unless suppressed) and the call returns without starting a second instance.
        If IsExeRunning(MyExeName, MyExeDir, intCustomProcessExitTime, 0, False, False) Then
            If DontShowMsg = False Then
                msgnum = "838"
                MsgWelrezo(msgnum, "", "", "")
            End If
            Exit Sub
        End If

        ' The three text files live in a per-feature folder. For Feature "XYZ" the progress file
        ' is curdir1\temp_other_XYZ\FeatDlods.txt. The paths are built before the "DOTNET" remap
        ' below, so that name keeps its unmapped folder.
        download_Feature_File_Path = curdir1 & "\temp_other_" & Feature & "\FeatDlods.txt"
        download_msg_File_Path = curdir1 & "\temp_other_" & Feature & "\msg.txt"
        download_Text_File_Path = curdir1 & "\temp_other_" & Feature & "\Features.txt"

        ' When this feature's installer already sits in curdir1\ReF, the helper is started
        ' straight in INSTALL mode with that path, and no download happens.
        If Feature = "IE8FIX1" Then
            If FSO.FileExists(curdir1 & "\ReF\IE8FIX1.exe") Then

                If DontShowMsg = False Then
                    msgnum = "839"
                    MsgWelrezo(msgnum, "", "", "")
                End If

                CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||" & curdir1 & "\ReF\IE8FIX1.exe", False, VB.AppWinStyle.NormalFocus, -1, "")

                Exit Sub
            End If
        End If
        If Feature = "DOTNET" Then
            Feature = "DOTNET4Full"
        End If
        If Feature = "DOTNET4Full" Then
            ' A pending-reboot marker named after pcname() ends the .NET request silently, before
            ' any report or message.
            If FSO.FileExists(curdir1 & "\RebootPending-" & pcname() & ".txt") = True Then
                Exit Sub
            End If
            If FSO.FileExists(curdir1 & "\ReF\DOTNET4Full.exe") Then

                ' The report gets False when a local installer exists. It gets True when none
                ' exists, and that case then falls through to the FeatDlods logic below.
                Dotnetdownloadreporttoweb(False)

                If DontShowMsg = False Then
                    msgnum = "840"
                    MsgWelrezo(msgnum, "", "", "")
                End If
                If silentdownload Then
                    strCurDotNetVer = FSO.GetFileVersion(curdir1 & "\ReF\DOTNET4Full.exe")
                    ' The file version with its dots removed is read as one number and compared
                    ' with a fixed constant. Below it, the current-folder token goes without the
                    ' SILENT prefix. %CURDIR% is passed literally; nothing here expands it.
                    If Val(Replace(strCurDotNetVer, ".", "")) < Val(CStr(40303192)) Then
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||HIDE||" & "%CURDIR%" & "||" & curdir1 & "\ReF\DOTNET4Full.exe", False, VB.AppWinStyle.Hide, -1, "")
                    Else
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||HIDE||" & "SILENT%CURDIR%" & "||" & curdir1 & "\ReF\DOTNET4Full.exe", False, VB.AppWinStyle.Hide, -1, "")
                    End If
                Else
                    ' The interactive form leaves the HIDE slot empty ("||||") so the later fields
                    ' keep their positions.
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||||%CURDIR%||" & curdir1 & "\ReF\DOTNET4Full.exe", False, VB.AppWinStyle.NormalFocus, -1, "")
                End If
                Exit Sub
            Else
                Dotnetdownloadreporttoweb(True)
            End If
        End If


        ' Keeps the installer in both ReF folders. A missing local copy is fetched from
        ' data_folder_path, and a local copy is pushed to data_folder_path when that Ref folder
        ' exists but lacks the file. CopyFile overwrites.
        If Feature = "CHROME" Then
            If FSO.FileExists(curdir1 & "\ReF\chrome1.exe") = False Then
                If FSO.FileExists(data_folder_path & "\ReF\chrome1.exe") Then
                    FSO.CopyFile((data_folder_path & "\ReF\chrome1.exe"), (curdir1 & "\ReF\chrome1.exe"), True)
                End If
            Else
                If FSO.FolderExists(data_folder_path & "\Ref") Then
                    If FSO.FileExists(data_folder_path & "\ReF\chrome1.exe") = False Then
                        FSO.CopyFile((curdir1 & "\ReF\chrome1.exe"), (data_folder_path & "\ReF\chrome1.exe"), True)
                    End If
                End If
            End If

            If FSO.FileExists(curdir1 & "\ReF\chrome1.exe") Then

                If DontShowMsg = False Then
                    msgnum = "839"
                    MsgWelrezo(msgnum, "", "", "")
                End If

                ' This entry is written whatever AvoidFinishMsg says, and uses a descriptive label
                ' instead of the feature key.
                AddFeatureToMsgFile("Chrome for login to IT website", download_msg_File_Path)

                If silentdownload Then
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||HIDE||" & curdir1 & "\ReF\chrome1.exe", False, VB.AppWinStyle.Hide, -1, "")
                Else
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||INSTALL||" & curdir1 & "\ReF\chrome1.exe", False, VB.AppWinStyle.NormalFocus, -1, "")
                End If

                Exit Sub
            End If
        End If

        ' A FeatDlods.txt with a positive download total leads to CONTINUE. A missing file or a
        ' zero total leads to a fresh DOWNLOAD. In the CONTINUE case, an AnyDotnetdownload of zero
        ' also queues the feature into Features.txt.
        If FSO.FileExists(download_Feature_File_Path) Then
            CheckFeatDownloadTextFile(TotalDowloads, unfinished_downloads, finished_downloads, Feature, AnyDotnetdownload, download_Feature_File_Path)
            If TotalDowloads > 0 Then
                MustDownloadFeature = True
                If AnyDotnetdownload = 0 Then
                    DotNet_Not_Installed = True
                End If
            End If
        End If

        If DotNet_Not_Installed Then
            AddFeatureToDownloadList(Feature, download_Feature_File_Path, download_Text_File_Path)
        End If

        If MustDownloadFeature Then
            If Not (Feature = "IE8FIX1") Then
                If Not (AvoidFinishMsg) Then
                    AddFeatureToMsgFile(Feature, download_msg_File_Path)
                End If
            End If

            If DontShowMsg = False Then
                msgnum = "840"
                MsgWelrezo((msgnum), "", "", "")
            End If
            intCustomProcessExitTime = 0

            ' The helper is checked again just before CONTINUE is sent. The DOWNLOAD branch below
            ' starts it without this second check.
            If Not IsExeRunning(MyExeName, MyExeDir, intCustomProcessExitTime, 0, False, False) Then
                If silentdownload Then
                    If Feature = "DOTNET4Full" Then
                        ' Only the .NET feature carries the extra current-folder field, with
                        ' SILENT prepended when hidden. Other features end the argument after the
                        ' action and the optional HIDE.
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||CONTINUE||HIDE||SILENT%CURDIR%||", False, VB.AppWinStyle.Hide, -1, "")
                    Else
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||CONTINUE||HIDE", False, VB.AppWinStyle.Hide, -1, "")
                    End If
                Else
                    If Feature = "DOTNET4Full" Then
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||CONTINUE||||%CURDIR%||", False, VB.AppWinStyle.NormalFocus, -1, "")
                    Else
                        CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||CONTINUE", False, VB.AppWinStyle.NormalFocus, -1, "")
                    End If

                End If
            End If
        Else
            ' With no usable progress record, the feature is announced, added to msg.txt unless
            ' excluded, and a fresh DOWNLOAD is requested.
            If DontShowMsg = False Then
                msgnum = "840"
                MsgWelrezo((msgnum), "", "", "")
            End If
            If Not (Feature = "IE8FIX1") Then
                If Not (AvoidFinishMsg) Then
                    AddFeatureToMsgFile(Feature, download_msg_File_Path)
                End If
            End If
            
            If silentdownload Then
                If Feature = "DOTNET4Full" Then
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||DOWNLOAD||HIDE||SILENT%CURDIR%||", False, VB.AppWinStyle.Hide, -1, "")

                Else
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||DOWNLOAD||HIDE", False, VB.AppWinStyle.Hide, -1, "")

                End If
            Else
                If Feature = "DOTNET4Full" Then
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||DOWNLOAD||||%CURDIR%||", False, VB.AppWinStyle.NormalFocus, -1, "")

                Else
                    CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||" & Feature & "||DOWNLOAD", False, VB.AppWinStyle.NormalFocus, -1, "")

                End If
            End If
        End If

        FSO = Nothing
        Exit Sub
' Any runtime error lands here and is only logged, so callers never see an exception and no helper
' is started.
ErrHand:
        msg = Err.Description & Space(10) & "CheckAndDownloadOtherfeature"
        Call msglog(msg, False, True)
    End Sub

    ''' <summary>
    ''' Returns 0 when .NET is missing, reads below major 2, is unreadable, or a reboot is pending.
    ''' Returns 1 for a partial level and 2 for full 4 or 4.5. IsReduced flags the "Reduced"
    ''' variant.
    ''' </summary>
    Function CheckDotnetFrameworkVersion(Optional ByVal bSilent As Boolean = True, Optional ByRef IsReduced As Boolean = False) As Byte
        On Error GoTo ErrHand
        Dim msgnum As String
        Dim strCurDotNetVer As String
        Dim FSO As Scripting.FileSystemObject
        Dim msg As String

        ' The reboot marker is consulted only in interactive runs (ExeRunningInHiddenMode 0 and
        ' RecreateMISAutoContinue False). Message 1923 appears only when bSilent is False.
        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            FSO = New Scripting.FileSystemObject
            If FSO.FileExists(curdir1 & "\RebootPending-" & pcname() & ".txt") = True Then
                If bSilent = False Then
                    msgnum = "1923"
                    MsgWelrezo(msgnum, "", "", "")
                End If
                CheckDotnetFrameworkVersion = 0
                FSO = Nothing
                Exit Function
            End If
            FSO = Nothing
        End If
        Dim IsDotnetReduced As Boolean = False
        strCurDotNetVer = GetDotnetFrameworkVersion(IsDotnetReduced)

        ' A blank version string, or text no branch matches, leaves the Byte result at its default
        ' of 0.
        If Trim(strCurDotNetVer) <> "" Then
            ' Character 3 is read as the major version. Val of a non-digit is 0, so an unexpected
            ' format counts as not installed.
            If UCase(Trim(strCurDotNetVer)) = "NOT INSTALLED" Or Val(Mid(strCurDotNetVer, 3, 1)) < 2 Then
                CheckDotnetFrameworkVersion = 0
                Exit Function
            ElseIf Val(Mid(strCurDotNetVer, 3, 1)) < 4 Or Trim(Mid(strCurDotNetVer, 3)) = "4 - client" Then
                CheckDotnetFrameworkVersion = 1
                If MakeDotNetExeTrusted(bSilent) = False Then
                    CheckDotnetFrameworkVersion = 0
                    Exit Function
                End If
            ElseIf Trim(Mid(strCurDotNetVer, 3)) = "4.5 - Full" Or Trim(Mid(strCurDotNetVer, 3)) = "4 - Full" Then
                CheckDotnetFrameworkVersion = 2
            ElseIf Val(Replace(Trim(Mid(strCurDotNetVer, 3)), "4 - Reduced", "", , , vbTextCompare)) >= 5 Then
                CheckDotnetFrameworkVersion = 2
                IsReduced = True
            ElseIf Val(Replace(Trim(Mid(strCurDotNetVer, 3)), "4 - Reduced", "", , , vbTextCompare)) > 0 Then
                CheckDotnetFrameworkVersion = 1
                IsReduced = True
            End If
        End If
        Exit Function
ErrHand:
        msg = Err.Description & Space(10) & "CheckDotnetFramework"
        Call msglog(msg, False, True)
    End Function

    ''' <summary>
    ''' Returns True while Downloads.grd shows an unfinished download or install. Returns False when
    ''' the file is absent, everything is finished, or an error occurs (bolErrOccured is then set).
    ''' onlyInstallPending is written only when every download is finished but an install is not;
    ''' otherwise the caller's value stays.
    ''' </summary>
    Function CheckDownloadTextFile(ByRef onlyInstallPending As Byte, Optional ByRef DownloadType As String = "", Optional ByRef downloadCompletedTime As String = "", Optional ByRef bolErrOccured As Boolean = False, Optional IsServerLic As Byte = 0) As Boolean
        On Error GoTo ErrHand
        Dim fnshd_wrtn As Boolean, AlDwnldCmpltd As Boolean, AlInstlCmpltd As Boolean
        Dim DownloadsStarted As Boolean, DWNLDSCmpltd As Boolean, currentfilename As String
        Dim FSO As Scripting.FileSystemObject
        Dim read_file As Integer, write_file As Integer, lnCntr(25) As String
        Dim msg As String
        Dim FinishedFromIT As Byte

        CheckDownloadTextFile = False
        FSO = New Scripting.FileSystemObject
        currentfilename = ""

        If Not FSO.FileExists(curdir1 & "\temp\Downloads.grd") Then
            FSO = Nothing
            Exit Function
        End If
        ' A finished.txt marker lets the first unfinished install entry below be rewritten as
        ' FINISHED.
        If FSO.FileExists(curdir1 & "\finished.txt") Then
            FinishedFromIT = 1
        End If

        ' Both flags start True and only an unfinished entry clears them, so an empty section
        ' counts as complete.
        AlDwnldCmpltd = True
        AlInstlCmpltd = True
        ' A stale tmp.txt is removed first, so no old records can outlive the new copy.
        If FSO.FileExists(curdir1 & "\temp\tmp.txt") Then
            FSO.DeleteFile(curdir1 & "\temp\tmp.txt", True)
        End If
        ' Handles are mirrored in LockNum and writeLockNum so the error handler can close
        ' whichever is still open.
        read_file = FreeFile()
        FileOpen(read_file, (curdir1 & "\temp\Downloads.grd"), OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        Dim LockNum As Integer = read_file

        write_file = FreeFile()
        FileOpen(write_file, (curdir1 & "\temp\tmp.txt"), OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        Dim writeLockNum As Integer = write_file
        Do While EOF(read_file) = False
            FileGet(read_file, lnCntr)
            ' Field 0 carries the section markers: "[DOWNLOADS]" opens download entries and
            ' "[RUN]" opens install entries. Marker records are copied unchanged.
            If InStr(1, lnCntr(0), "[RUN]") > 0 Then
                DWNLDSCmpltd = True
                DownloadsStarted = False
            ElseIf InStr(1, lnCntr(0), "[DOWNLOADS]") > 0 Then
                DownloadsStarted = True
                DWNLDSCmpltd = False
            ElseIf DownloadsStarted = True Then
                'downloads
                If Trim(lnCntr(1)) <> "" Then
                    ' An entry with non-blank field 1 is unfinished unless field 2 contains
                    ' "FINISHED". Field 6 (type) and field 15 (time) are taken from the last such
                    ' entry.
                    If InStr(1, lnCntr(2), "FINISHED") <= 0 Then
                        AlDwnldCmpltd = False
                    End If
                    DownloadType = UCase(lnCntr(6))
                    downloadCompletedTime = UCase(lnCntr(15))
                End If
            ElseIf DWNLDSCmpltd = True Then
                If Trim(lnCntr(1)) <> "" Then
                    ' The last non-blank install entry's file name is kept for the
                    ' onlyInstallPending check.
                    currentfilename = lnCntr(1)
                    ' fnshd_wrtn limits the rewrite to one entry, and later unfinished entries
                    ' still clear AlInstlCmpltd. InstFnsh_SetUpdtStatus becomes 1 when the rewrite
                    ' happens.
                    If fnshd_wrtn = False Then
                        If InStr(1, lnCntr(2), "FINISHED") <= 0 Then
                            If FinishedFromIT = 1 Then
                                lnCntr(2) = "FINISHED"
                                fnshd_wrtn = True
                            End If
                            If fnshd_wrtn Then InstFnsh_SetUpdtStatus = 1

                        End If
                    End If

                    If InStr(1, lnCntr(2), "FINISHED") <= 0 Then
                        AlInstlCmpltd = False
                    End If
                    DownloadType = UCase(lnCntr(6))
                End If
            End If
            FilePut(write_file, lnCntr)
        Loop
        FileClose(read_file)
        LockNum = 0
        FileClose(write_file)
        writeLockNum = 0
        ' Comparison binds tighter than And, so this reads AlDwnldCmpltd And (AlInstlCmpltd =
        ' False).
        If AlDwnldCmpltd And AlInstlCmpltd = False Then
            onlyInstallPending = 1
            ' If the last install entry's file is absent from curdir1\temp, there is nothing to
            ' install and onlyInstallPending drops back to 0.
            If Trim(currentfilename) <> "" Then
                If Not FSO.FileExists(curdir1 & "\temp\" & Trim(currentfilename)) Then
                    onlyInstallPending = 0
                End If
            End If
        End If
        If FSO.FileExists(curdir1 & "\temp\tmp.txt") Then
            ' The copy replaces Downloads.grd only when a finish mark was written and IsServerLic
            ' is 0. finished.txt is then deleted so it cannot mark a second entry. In every other
            ' case tmp.txt is discarded.
            If fnshd_wrtn And IsServerLic = 0 Then
                FSO.DeleteFile(curdir1 & "\temp\Downloads.grd", True)
                FSO.MoveFile(curdir1 & "\temp\tmp.txt", curdir1 & "\temp\Downloads.grd")
                If FSO.FileExists(curdir1 & "\Finished.txt") Then
                    FSO.DeleteFile(curdir1 & "\Finished.txt", True)
                    msg = "'Finished.txt' deleted, fnshd_wrtn=True, AlDwnldCmpltd=" & AlDwnldCmpltd & ", AlInstlCmpltd=" & AlInstlCmpltd & ", onlyInstlPndng=" & onlyInstallPending & ", DwnldTyp=" & DownloadType & ", dwnldflnm=" & currentfilename & Space(10) & "CheckDownloadTextFile"
                    Call msglog(msg, False, True)
                End If
                msg = "FINISH saved in saral" & Space(10) & "CheckDownloadTextFile"
                Call msglog(msg, False, True)
            Else
                FSO.DeleteFile(curdir1 & "\temp\tmp.txt", True)
            End If
        End If
        ' All finished returns False; any unfinished entry falls through to True.
        If AlDwnldCmpltd And AlInstlCmpltd Then
            FSO = Nothing
            Exit Function
        End If
        CheckDownloadTextFile = True
        FSO = Nothing
        Exit Function
ErrHand:
        bolErrOccured = True
        msg = Err.Description & Space(10) & "CheckDownloadTextFile"
        Call msglog(msg, False, True)
        ' Both numbers are reset to 0 after a normal close, so only handles still open at the
        ' error are closed here.
        If LockNum <> 0 Then FileClose(LockNum)
        If writeLockNum <> 0 Then FileClose(writeLockNum)
    End Function
End Module
