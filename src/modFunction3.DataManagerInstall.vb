' Downloads, installs and sets up the Data Manager, and also holds helpers for version checks, an
' install status log, a settings check, a worksheet integrity check and split path strings. The
' install routine runs in stages chosen by ProcessStep. Stages 0 and 1 first write an encrypted
' command file of "#KEY$value|" tokens in curdir1. Stage 0 then downloads or runs the installer,
' passing it that file's path; stage 1 runs the launcher to set up SQL from the same file; stage 2
' deletes the installer, the command file and the temp folder. Each stage appends timestamped
' lines through update_dm_install_log, and DM_Compatibility relies on VersionCompare.
Option Strict Off
Option Explicit On
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO

Partial Module modFunction3

    'Added in version 1.0.11
    Sub Download_and_Install_DataManager(ProcessStep As Byte, SQLType As Byte, Optional ProgramName As String = "IT DATA CAERP", Optional CalledFrom As Byte = 0)
        'Process Step:
        '0-Start
        '1-Cont
        'CalledFrom 
        '0-CAERP
        '1-DM
        'SQLType_DeployDM = 0 = SQL Local
        'SQLType_DeployDM = 1 = SQL Server
        Dim fs As System.IO.StreamWriter = Nothing
        ' Declared outside the Try so the Finally block can dispose it. Disposing a Process object
        ' frees its handle but leaves the started program running.
        Dim Installer_Process As Process = Nothing
        Dim Installer_StartInfo As ProcessStartInfo
        Try

            ' The installer is expected under the ReF subfolder of curdir1. When it is absent,
            ' stage 0 downloads it instead of running it.
            Dim ExePath As String = curdir1 & "\ReF\Welrezo_Data_ManagerInstaller.exe"
            Dim WelrezoPath As String = My.Computer.FileSystem.GetParentPath(curdir1)
            Dim exestrDM As String = ""
            Dim DMlaunchpath As String = ""
            ' Download request for the helper program. The "HIDE||" part, the installer arguments
            ' and ExePath are appended to it later, separated by "||".
            Dim DMdownloadcmd As String = "SARAL*#OTHERFEATURE#" & batchno & "||DATAMANAGER||DOWNLOAD||"
            ' Command file shared by the installer and the launcher. Only its path travels on
            ' their command lines; the settings themselves are read from the file.
            Dim DMFileSignatureFile As String = curdir1 & "\DMCmd.txt"
            Dim ConStr As String = ""
            Dim strSQLType As String
            Dim cn As Connection = Nothing
            Dim AppPCName As String = GetAppPCName()
            Dim MyPassPhrase As String = ""
            Dim password() As String = {"Password=", "pwd="}
            Dim Outline As String
            Dim j As Integer
            Dim pcname1 As String
            Dim Str3 As String
            Dim blnLocalSQL As Boolean


            ' pcname1 is the machine that holds data_folder_path, so blnLocalSQL below is True
            ' only when this PC also holds the data and STaxRunInNW is off.
            If isNetworkfold(data_folder_path) = "NETWORK" Then
                pcname1 = Trim(CommonObj.GetPcName_fromdll(data_folder_path))
            Else
                pcname1 = Trim(pcname())
            End If

            'Inserted in Version 1.0.5
            If StrComp(AppPCName, pcname1, CompareMethod.Text) = 0 AndAlso Not STaxRunInNW Then blnLocalSQL = True

            'inserted in version 1.0.11
            DMdownloadcmd = DMdownloadcmd & "HIDE||"


            Dim wts1 As AppWinStyle
            Dim ShellReturnVal As Integer


            'inserted in version 1.02
            wts1 = AppWinStyle.Hide
            ShellReturnVal = -1

            ' The Data Manager folder sits beside curdir1 inside curdir1's parent; the check
            ' avoids a doubled backslash when the parent is a drive root such as "C:\".
            If WelrezoPath.EndsWith("\") Then
                WelrezoPath = WelrezoPath & "Welrezo Data Manager"
            Else
                WelrezoPath = WelrezoPath & "\Welrezo Data Manager"
            End If

            ' The old command file is deleted first, so stages 0 and 1 rewrite it with current
            ' settings. The Exists test below then only fails if this delete failed.
            DeleteFileNew(DMFileSignatureFile, "Download_and_Install_DataManager")
            ' Stage 2 only cleans up, so it never writes the command file.
            If ProcessStep < 2 AndAlso Not System.IO.File.Exists(DMFileSignatureFile) Then
                fs = New StreamWriter(DMFileSignatureFile)
                If SQLType = 0 Then
                    strSQLType = "SQLLocal"
                Else
                    strSQLType = "SQLServer"
                    ' The connection string is looked up only when bit 0 of DatabaseType is set,
                    ' for example DatabaseType 3 but not 2.
                    If (DatabaseType And 1) = 1 Then

                        ConStr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
                        If ConStr <> "" Then
                            Try
                                cn = New Connection
                                cn.ConnectionString = ConStr
                                ' The connection is opened only to prove the string works. If Open
                                ' throws, the Catch clears ConStr, so no #CONNECTION token is
                                ' written and stage 1 treats it as missing.
                                cn.Open()
                                ' "Password=" is searched before "pwd=", case-insensitively, and
                                ' the first key found wins. For "Server=s;pwd=abc;Database=d", j
                                ' lands just past "pwd=" and MyPassPhrase becomes "abc".
                                For Each str As String In password
                                    j = InStr(ConStr, str, CompareMethod.Text)
                                    If j > 0 Then
                                        j = j + Len(str)
                                        ' The password runs from just after "Password=" or "pwd="
                                        ' up to the next ";". If no ";" follows it, the password
                                        ' runs to the end of ConStr.
                                        MyPassPhrase = Split(Mid(ConStr, j), ";")(0)
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                ConStr = ""
                            Finally
                                ' Runs whether or not Open succeeded, so the test connection is
                                ' always handed back for closing.
                                close_adodbconnection_common(cn, True)
                            End Try
                        End If
                    End If
                End If


                'Modified in version 1.0.13
                Str3 = "#SRCAPPPATH$" & GenerateLocalNtwrkPathStr(curdir1) _
                & "|#FRMPRODUCT$CAERP|#PROGRAMNAMES$" & ProgramName & "|#SQLTYPE$" & strSQLType _
                & "|" & "#SRCDATAPATH$" & GenerateLocalNtwrkPathStr(data_folder_path) & "|"
                'inserted in version 1.0.9
                If ConStr <> "" Then
                    ' The full connection string, password included, goes into the command file,
                    ' which is why the file is encrypted before writing.
                    Str3 = Str3 & "#CONNECTION$" & ConStr & "|"
                End If

                'inserted in Version 1.0.8
                If CalledFrom = 0 Then
                    ' Calls from the main program (CalledFrom 0) request a silent install; calls
                    ' from the Data Manager do not.
                    Str3 = Str3 & "#SILENT$Y|"
                Else
                    Str3 = Str3 & "#SILENT$N|"
                End If

                'Modified in version 1.0.11
                update_dm_install_log("Install Cmd: " & Replace(Str3, MyPassPhrase, "*****", 1, -1, CompareMethod.Binary))


                'Modified in version 1.0.11
                Str3 = AsciiEncrypt(Str3, 0, "Download_and_Install_DataManager")
                ' Str3 holds the encrypted text at this point, and the log line above was written
                ' before encryption with the password masked.
                fs.Write(Str3)
                fs.Close()
            End If
            'end of Version 1.0.11

            If ProcessStep = 0 Then
                ' The user is asked to confirm only for a SQL Server install started from the Data
                ' Manager, on a PC that neither holds the data nor runs STaxRunInNW, with no
                ' working connection string and no installed Data Manager. Answering No leaves
                ' before anything is downloaded or run.
                If SQLType = 1 AndAlso Not STaxRunInNW AndAlso Not blnLocalSQL AndAlso CalledFrom = 1 AndAlso ConStr = "" Then
                    CheckIf_DM_Installed("", exestrDM, False, "")
                    If exestrDM = "" Then
                        If MsgWelrezo("3093", "PCName", pcname1, "") = MsgBoxResult.No Then Exit Sub
                    End If
                End If
                ' strSQLType is reused here as the installer's argument: the target folder, then a
                ' quoted "#CMDTXT$<command file>|" token, then the "?/?" separator.
                strSQLType = WelrezoPath & "|" & Chr(34) & "#CMDTXT$" & DMFileSignatureFile & "|" & Chr(34) & "?/?"
                DMdownloadcmd = DMdownloadcmd & strSQLType & "||" & ExePath
                update_dm_install_log("download_cmd : " & DMdownloadcmd)
                update_dm_install_log("install_cmd : " & strSQLType)
                ' Removes leftovers of an earlier download so the helper starts from an empty temp
                ' folder.
                If System.IO.Directory.Exists(curdir1 & "\" & "temp_other_DATAMANAGER") Then
                    deleteFolderNew(curdir1 & "\" & "temp_other_DATAMANAGER", "Download_and_Install_DataManager")
                End If


                ' The helper is started with the Hide window style and receives the installer
                ' arguments and ExePath, so the installer it fetches can be run with those
                ' arguments.
                If Not System.IO.File.Exists(ExePath) Then
                    CheckAndShell(curdir1 & "\" & "update\OtherDownload.exe", DMdownloadcmd, False, wts1, ShellReturnVal, "")
                    update_dm_install_log("Download DM installer exe")
                Else
                    ' When STaxRunInNW is set, the installer is not run from here. Message 3092 is
                    ' shown only when the Data Manager made the call; otherwise nothing happens.
                    If Not STaxRunInNW Then
                        Installer_Process = New Process()
                        Installer_Process.StartInfo.FileName = ExePath
                        Installer_Process.StartInfo.Arguments = strSQLType
                        Installer_Process.StartInfo.CreateNoWindow = True
                        Installer_Process.Start()
                        update_dm_install_log("Run DM installer exe")
                    Else
                        If CalledFrom = 1 Then
                            MsgWelrezo("3092", "PCName", GetAppPCName(), "")
                        End If
                    End If
                End If

            ElseIf ProcessStep = 1 Then
                ' Stage 1 stops at once under STaxRunInNW and shows message 3092 only for Data
                ' Manager callers, just as stage 0 does.
                If STaxRunInNW Then
                    If CalledFrom = 1 Then
                        MsgWelrezo("3092", "PCName", GetAppPCName(), "")
                    End If
                    Exit Sub
                End If

                If System.IO.Directory.Exists(curdir1 & "\" & "temp_other_DATAMANAGER") Then
                    deleteFolderNew(curdir1 & "\" & "temp_other_DATAMANAGER", "Download_and_Install_DataManager")
                End If
                ' Reads back the file written above in this same call and decrypts it with mode 1,
                ' so the CONNECTION value here is the one just tested.
                Outline = System.IO.File.ReadAllText(DMFileSignatureFile)
                Outline = AsciiEncrypt(Outline, 1, "Download_and_Install_DataManager")

                ConStr = getArgColVal("CONNECTION", Outline)
                ' SQL setup goes on only when there is a connection string, the data is local, or
                ' the Data Manager made the call.
                If ConStr <> "" OrElse blnLocalSQL OrElse CalledFrom = 1 Then

                    CheckIf_DM_Installed("", exestrDM, False, DMlaunchpath)

                    ' The same confirmation as in stage 0, shown only if CheckIf_DM_Installed left
                    ' exestrDM empty.
                    If Not blnLocalSQL AndAlso CalledFrom = 1 AndAlso ConStr = "" Then
                        If exestrDM = "" Then
                            If MsgWelrezo("3093", "PCName", pcname1, "") = MsgBoxResult.No Then Exit Sub
                        End If
                    End If

                    ' If the launcher is missing from the folder beside curdir1, the path left in
                    ' DMlaunchpath by CheckIf_DM_Installed is used. If that is empty too, no
                    ' launch happens.
                    If Not System.IO.File.Exists(WelrezoPath & "\" & "Welrezo_Launcher.exe") Then
                        WelrezoPath = DMlaunchpath
                    End If

                    If WelrezoPath <> "" Then
                        WelrezoPath = WelrezoPath & "\" & "Welrezo_Launcher.exe"

                        ' A launcher found on a network path is rewritten as a local path through
                        ' GetLocalPath before it is started.
                        If isNetworkfold(WelrezoPath) = "NETWORK" Then
                            WelrezoPath = GetLocalPath(WelrezoPath, 0)
                        End If

                        ' 'Inserted in version 10.5
                        If System.IO.File.Exists(WelrezoPath) Then
                            ' The launcher is told to open the Data Manager and pass it a
                            ' setup-install command for MS_SQL_2008, pointing at the same command
                            ' file.
                            Outline = "#OpenApp$DATAMANAGER|#PASSCMDAFTERTHIS$|?/?SetupInstall?/?CommonProcess?/?MS_SQL_2008?/?" & Chr(34) & "#CMDTXT$" & DMFileSignatureFile & "|" & Chr(34) & "?/?"
                            update_dm_install_log("SQL integration and DB restoration started. Path: " & WelrezoPath & ". CmdLine: " & Outline)
                            Installer_Process = New Process()
                            Installer_Process.StartInfo.FileName = WelrezoPath
                            Installer_Process.StartInfo.Arguments = Outline
                            Installer_Process.StartInfo.CreateNoWindow = True
                            Installer_Process.Start()
                            update_dm_install_log("SQL integration launched")

                        End If
                    End If
                End If

            ElseIf ProcessStep = 2 Then
                ' Stage 2 is the clean-up after setup. It deletes the downloaded installer, the
                ' command file and the temp folder, then records that SQL integration was
                ' verified.
                CheckIf_DM_Installed("", "", True, "")
                DeleteFileNew(ExePath, "Download_and_Install_DataManager")
                DeleteFileNew(DMFileSignatureFile, "Download_and_Install_DataManager")

                If System.IO.Directory.Exists(curdir1 & "\" & "temp_other_DATAMANAGER") Then
                    deleteFolderNew(curdir1 & "\" & "temp_other_DATAMANAGER", "Download_and_Install_DataManager")
                End If

                update_dm_install_log("SQL integration verified")
                SpecialErrorMsgLog("Download_and_Install_DataManager", "Download_and_Install_DataManager", "", Nothing, True, True, False, False, -1)
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "Download_and_Install_DataManager", False, True)
        Finally

            Installer_StartInfo = Nothing
            ' Dispose runs even when the process was started, which releases only this program's
            ' handle to it.
            If Not Installer_Process Is Nothing Then
                Installer_Process.Dispose()
                Installer_Process = Nothing
            End If

            ' This covers an exception thrown after the StreamWriter was opened but before
            ' fs.Close ran.
            If Not fs Is Nothing Then
                fs.Dispose()
                fs = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Appends one line per call to DMInstallStatus.txt in CurUserAPPpath, timestamped in 12-hour
    ''' form with AM/PM.
    ''' </summary>
    Sub update_dm_install_log(Status As String, Optional Delete As Boolean = False)
        Try
            Dim statusfile As String = CurUserAPPpath & "\DMInstallStatus.txt"
            System.IO.File.AppendAllText(statusfile, Format(Now(), "dd-MMM-yyyy hh:mm:ss tt") & " - " & Status & vbNewLine)
            ' With Delete set, the status line is still appended first, and then the whole file is
            ' removed.
            If Delete Then
                System.IO.File.Delete(statusfile)
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "update_dm_install_log", False, True)
        End Try
    End Sub
    'End of version 1.0.11
    Public Function IsDMServerNameSet(ByVal DMAppPath As String) As Boolean
        ' The hidden grid only holds the settings file contents while they are searched, and it is
        ' disposed in Finally.
        Dim rowno1 As Integer
        Dim SWChgnMsgGrd As New winhidegrid
        IsDMServerNameSet = False
        Try
            Dim rtnMsgChr As String = DMAppPath & "\InitialSettings.grd"

            ' Returns True only when InitialSettings.grd exists in DMAppPath and its
            ' "ServerName(MS_SQL)" row has a non-empty value in column 1. A missing file gives
            ' False.
            If System.IO.File.Exists(rtnMsgChr) Then
                FileReadWrite(rtnMsgChr, False, 25, "", "RA", Nothing, "", SWChgnMsgGrd, "", "", False, False, "", False, Nothing)
                rowno1 = getrownum("ServerName(MS_SQL)", 0, SWChgnMsgGrd, 1)
                If SWChgnMsgGrd.get_TextMatrix(rowno1, 1) <> "" Then IsDMServerNameSet = True
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "IsDMServerNameSet", False, True)
        Finally
            SWChgnMsgGrd.Dispose()
            SWChgnMsgGrd = Nothing
        End Try
    End Function
    Public Function checkWhetherSWCorrupted() As Boolean
        Dim rowno1 As Integer, pos1 As Integer, index As Integer, index1 As Integer
        Dim macro1, macro2 As String, found1 As Boolean
        Dim msg1, msg2, msg3, msg4 As String
        Dim whichmonth As Integer
        checkWhetherSWCorrupted = False
        Try
            ' Leaves the Try at once for any year other than 2022 or 2023, so the result stays
            ' False.
            If Not (ay_First_part = 2022 OrElse ay_First_part = 2023) Then Exit Try
            For Each element As Integer In {3, 6, 9, 12}

                If is_currmonth_selectd_forQRMP(getmonthfromnumber(element, False), True, True) = True Then

                    ' Builds the quarter-end row key with a two-digit month: element 3 gives
                    ' "9.80.03.00.00.00" and 12 gives "9.80.12.00.00.00".
                    macro1 = Replace("9.80.$M$.00.00.00", "$M$", IIf(element < 10, "0" & element, element))
                    rowno1 = searchforindex(frmmain.msfg1, macro1, 0, 0, False, 0, "")
                    If rowno1 > 0 Then
                        ' Column 17 of the found row holds "+N", where N selects the MSFGsw grid
                        ' to check; "+4" selects MSFGsw(4).
                        pos1 = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(rowno1, 17)), "+")
                        If pos1 > 0 Then
                            whichmonth = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(rowno1, 17)), pos1 + 1))
                            index1 = 0
                            With frmmain.MSFGsw(whichmonth)
                                ' index1 becomes the first row whose column 0 is neither blank nor
                                ' "SUB". Rows above it are the entries, and rows from it down are
                                ' the targets that entries refer to.
                                For index = 0 To .Rows - 1
                                    If Not (Trim(.get_TextMatrix(index, 0)) = "" OrElse UCase(Trim(.get_TextMatrix(index, 0))) = "SUB") Then
                                        index1 = index : Exit For
                                    End If
                                Next
                                ' If no such row exists, or it is row 0 itself, index1 falls back
                                ' to the last row. In that case only the last row is searched as a
                                ' target.
                                If index1 = 0 Then index1 = frmmain.MSFGsw(whichmonth).Rows - 1
                                For index = 0 To index1 - 1
                                    If InStr(1, .get_TextMatrix(index, 17), "+") > 0 Then
                                        macro2 = UCase(Trim(.get_TextMatrix(index, 17)))
                                        found1 = False
                                        ' The upper-cased, trimmed "+" value from column 17 of an
                                        ' entry must equal column 0 of some target row. The first
                                        ' entry with no match shows message 3127, logs the fault
                                        ' and returns True.
                                        For index2 As Integer = index1 To .Rows - 1
                                            If UCase(Trim(.get_TextMatrix(index2, 0))) = macro2 Then found1 = True : Exit For
                                        Next
                                        If found1 = False Then
                                            msg1 = "3127"
                                            msg2 = ""
                                            msg3 = ""
                                            msg4 = ""
                                            MsgWelrezo(msg1, msg2, msg3, msg4)
                                            msg4 = "checkWhetherSWCorrupted"
                                            msg3 = ""
                                            SpecialErrorMsgLog("GST_QRMP_SW_Corrupt", msg4, msg3, Nothing, True, False, False, False, -1)
                                            checkWhetherSWCorrupted = True
                                            Exit Function
                                        End If
                                    End If
                                Next
                            End With
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            msg4 = Err.Description & Space(TokenStatistics) & "checkWhetherSWCorrupted"
            msglog(msg4, False, True)
        End Try
    End Function
    Public Function DM_Compatibility(ByVal DMExePath As String, Optional ByVal ShowMsg As Boolean = False) As Boolean
        '*******************************************************************
        'Returns True if the exe version is compatible with this CAERP version
        '*******************************************************************
        Dim Version1 As String
        Dim msg4 As String
        DM_Compatibility = False
        Try
            Version1 = getFileversionInfo(DMExePath)

            If VersionCompare(Version1, "1.0.11", True) Then
                DM_Compatibility = True
                Exit Function
            End If
            ' Reached only when the version is lower, and then the incompatibility is logged.
            SpecialErrorMsgLog("Incompatible Data Manager Exe", "DM_Compatibility", "", Nothing, True, True, False, False, -1)
        Catch ex As Exception
            msg4 = Err.Description & Space(TokenStatistics) & "DM_Compatibility"
            msglog(msg4, False, True)
        End Try
    End Function
    Public Function VersionCompare(ByVal Version1 As String, ByVal Version2 As String, Optional ChkEqual As Boolean = False) As Boolean
        '**********************************************************************
        'Note: Earlier version was represented in 0.0.0 format but now the 
        'Same information is represented in 0.0.0.BuildNumber format.
        'Returns True if First Parameter Version is higher Version than the 
        'second parameter version number
        '**********************************************************************
        Dim CAERP_Version() As String, DM_Verion() As String
        Dim intLoop1 As Integer, UB1 As Integer
        Dim VerSion11() As String, Version22() As String
        Dim StrMsg As String
        VersionCompare = False
        Try
            CAERP_Version = Split(Version1, ".")
            DM_Verion = Split(Version2, ".")

            If UBound(CAERP_Version) > UBound(DM_Verion) Then

                UB1 = UBound(DM_Verion)
                For intLoop1 = UB1 + 1 To UBound(CAERP_Version)
                    Version2 = Version2 & ".0"
                Next

            Else
                UB1 = UBound(CAERP_Version)

                For intLoop1 = UB1 + 1 To UBound(DM_Verion)
                    'adjust the upw_Version length be adding ".0" with "15.3.1"
                    Version1 = Version1 & ".0"
                Next
            End If

            VerSion11 = Split(Version1, ".")
            Version22 = Split(Version2, ".")

            ' With ChkEqual, equal first three parts give True, so 1.0.11 counts as matching
            ' 1.0.11.9. Any fourth part, such as a build number, is never compared.
            If ChkEqual = True Then
                VersionCompare = True
                For intLoop1 = 0 To 2
                    If Val(VerSion11(intLoop1)) <> Val(Version22(intLoop1)) Then VersionCompare = False
                Next
                If VersionCompare Then Exit Function
            End If

            ' Compares the first three parts as numbers from left to right, and the first part
            ' that differs decides the result. When all three are equal and ChkEqual is off, the
            ' result stays False.
            For intLoop1 = 0 To 2
                If Val(VerSion11(intLoop1)) > Val(Version22(intLoop1)) Then
                    VersionCompare = True
                    Exit Function
                ElseIf Val(VerSion11(intLoop1)) < Val(Version22(intLoop1)) Then
                    VersionCompare = False
                    Exit Function
                End If
            Next

        Catch ex As Exception
            StrMsg = Err.Description & Space(TokenStatistics) & "VersionCompare"
            msglog(StrMsg, False, True)
        End Try
    End Function


    Public Function CAERP_Version_to_Cmdline(Optional ByVal CmdLineStr As String = "") As String
        'inserted in Version 1.0.11
        CAERP_Version_to_Cmdline = CmdLineStr
        Try
            ' The version is read once into the shared Fileversion_Info and reused on later calls.
            ' CmdLineStr is returned only if reading the version throws.
            If Fileversion_Info = "" Then Fileversion_Info = getFileversionInfo("")
            CAERP_Version_to_Cmdline = Fileversion_Info
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "CAERP_Version_to_Cmdline", False, True)
        End Try
    End Function
    Public Function GetAppropriatePath(PathStr As String, Optional ByVal RetVal As Byte = 0) As String
        Dim CompPathArr As String()
        Try
            GetAppropriatePath = ""
            ' PathStr may hold "machine?path1?path2". Without a "?", it is returned unchanged
            ' whatever RetVal is.
            If InStr(PathStr, "?") > 0 Then
                CompPathArr = Split(PathStr, "?")
                If RetVal = 0 Then
                    ' With RetVal 0, path1 is returned when the local PC name matches the machine
                    ' part, ignoring case, and path2 otherwise. For "PC1?C:\D?\\PC1\D" on PC1, the
                    ' result is "C:\D".
                    If StrComp(pcname(), CompPathArr(0), CompareMethod.Text) = 0 Then GetAppropriatePath = CompPathArr(1) Else GetAppropriatePath = CompPathArr(2)
                ElseIf RetVal = 1 Then
                    GetAppropriatePath = CompPathArr(0)
                ElseIf RetVal = 2 Then
                    GetAppropriatePath = CompPathArr(1)
                ElseIf RetVal = 3 Then
                    ' RetVal 1 to 3 return the machine part, path1 and path2 in turn. Any other
                    ' RetVal returns the empty result set at the start.
                    GetAppropriatePath = CompPathArr(2)
                End If
            Else
                GetAppropriatePath = PathStr
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "GetAppropriatePath", False, True)
        Finally
            CompPathArr = Nothing
        End Try
    End Function

End Module
