' Helpers around the main form's grids and the per-user info grid. They move a value between cells
' of frmmain.msfg1 and test whether a window can be activated by process id. They also decide
' whether the installed browser version and the framework check meet the requirement of a given
' mode. Per-user option values are saved to, and restored from, a delimited string under the
' "TBOpt" key of MDIItax.Msfg_UserInfo. A hidden mode reads a command-line argument to convert,
' copy or reattach database data after a database setting has changed.
Option Strict Off
Option Explicit On
Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Security.Cryptography
Partial Module modFunction4
    ''' <summary>
    ''' When row 5 column 26 is blank and row 1 column 26 has text, that text is appended with a
    ''' comma to row 7 column 10 and row 1 column 26 is emptied. For example, "A" and "B" become
    ''' "A,B" and "". The flag is only ever set to 1, never cleared, so the caller must set its
    ''' starting value.
    ''' </summary>
    Public Sub ClearAckNo_VC(ByRef VersionCon_FileSave As Byte)
        On Error GoTo ErrHandler
        If Trim(frmmain.msfg1.TextMatrix(5, 26)) = "" Then
            If Trim(frmmain.msfg1.TextMatrix(1, 26)) <> "" Then
                frmmain.msfg1.TextMatrix(7, 10) = frmmain.msfg1.TextMatrix(7, 10) & "," & frmmain.msfg1.TextMatrix(1, 26)
                frmmain.msfg1.TextMatrix(1, 26) = ""
                ' Signals the caller that the grid changed and should be written out.
                VersionCon_FileSave = 1
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ClearAckNo_VC", False, True)
    End Sub
    ''' <summary>
    ''' AppActivate raises an error when no window of that process can be activated, so control
    ''' jumps to the handler and the function returns its default False. On success the window is
    ''' also brought to the foreground.
    ''' </summary>
    Public Function checkWindowExists_ProcessId(ByVal ProcessId As Integer, ByVal Wait As Boolean) As Boolean
        On Error GoTo errhandler
        AppActivate(ProcessId)
        Return True
        Exit Function
errhandler:
    End Function
    ''' <summary>
    ''' Starts as True and is set False on every path except a version number above 30 with a
    ''' framework result of 2 (or any result outside 0 to 2). The mode in ChromeCompulsory (CETF,
    ''' CECS or CITR) decides the side effects: Exitprocess, a default-browser setting call, a
    ''' message, or the ByRef flags for XP machines.
    ''' </summary>
    Public Function ChromeVersionValid(Optional ByVal ChromeCompulsory As Byte = CChromeCompulsory.CETF, Optional ByVal IsXPPC As Boolean = False, Optional ByRef Exitprocess As Boolean = False, Optional ByRef ChromeNotFound As Boolean = False, Optional ByRef Chromeversion As String = "", Optional ByRef LowerDotNet As Boolean = False, Optional ByVal AvoidMsg As Boolean = False, Optional ByVal AvoidDotnetDownload As Boolean = False) As Boolean
        Dim HideDownloadMsg As Boolean
        On Error GoTo errHandler
        ChromeVersionValid = True
        Dim ChromeVersionNo As String
        '@---Check whether AV cached info is there and still valid(less than 7 days)
        Dim AntiVirusCheckeddate As String = ""
        Dim Ret As Byte
        ' The antivirus name is cached in the user info grid together with the date it was
        ' checked. The cache is reused only while that date is under 7 days old: a check six days
        ' ago is reused, a check seven days ago is redone.
        If Trim(antivirus_installed_name) = "" Then
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "AV_CHECKED_DATE", AntiVirusCheckeddate, "", Nothing)
            If CommonObj.is_date_fromDLL(AntiVirusCheckeddate) = True Then
                If DateDiff(DateInterval.Day, CDate(datevalidity(AntiVirusCheckeddate, 0, 0)), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) < 7 Then
                    GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "ANTIVIRUS_NAME", antivirus_installed_name, "", Nothing)
                End If
            End If
            If Trim(antivirus_installed_name) = "" Then
                ' Passing True asks GetChromeVersion to fill antivirus_installed_name as well. The
                ' name and today's date are then stored so later calls within the week skip this
                ' detection.
                ChromeVersionNo = GetChromeVersion(False, True, antivirus_installed_name)
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "ANTIVIRUS_NAME", antivirus_installed_name, "", Nothing, False, False, False)
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "AV_CHECKED_DATE", VB6.Format(Today, "dd-mmm-yyyy"), "", Nothing, False, False, False)
            Else
                ChromeVersionNo = GetChromeVersion(False, False, "")
            End If
        Else
            ChromeVersionNo = GetChromeVersion(False, False, "")
        End If
        Chromeversion = ChromeVersionNo
        ' The second argument is False only for CETF. The result is 0, 1 or 2, and the branches
        ' below act on each. For any mode other than CETF, download prompts are hidden.
        Ret = CheckDotnetFrameworkVersion(IIf(ChromeCompulsory = CChromeCompulsory.CETF, False, True), False)
        If ChromeCompulsory <> CChromeCompulsory.CETF Then
            HideDownloadMsg = True
        End If
        ' Val reads only the leading number, so "45.0.2454.85" gives 45. An empty version gives 0
        ' and falls to the Else branch.
        If Val(ChromeVersionNo) > 30 Then
            Select Case Ret
                Case 0
                    ChromeVersionValid = False
                    If Not AvoidDotnetDownload Then
                        CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", HideDownloadMsg, HideDownloadMsg, HideDownloadMsg)
                    End If
                    If ChromeCompulsory = CChromeCompulsory.CETF Then
                        Exitprocess = True
                    ElseIf ChromeCompulsory = CChromeCompulsory.CECS Then
                        ' Leaves at once with False and without setting Exitprocess. No later code
                        ' in the function runs for this mode anyway.
                        Exit Function
                    ElseIf ChromeCompulsory = CChromeCompulsory.CITR Then
                    End If
                Case 1
                    ChromeVersionValid = False
                    If Not AvoidDotnetDownload Then
                        CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", HideDownloadMsg, HideDownloadMsg, HideDownloadMsg)
                    End If
                    If ChromeCompulsory = CChromeCompulsory.CETF Then
                        Exitprocess = True
                    ElseIf ChromeCompulsory = CChromeCompulsory.CECS Then
                        Exit Function
                    ElseIf ChromeCompulsory = CChromeCompulsory.CITR Then
                        ' For result 1 on an XP machine in CITR mode, LowerDotNet is reported to
                        ' the caller. Result 0 sets nothing in CITR mode.
                        If IsXPPC = True Then
                            LowerDotNet = True
                        End If
                    End If
                ' Result 2 with a version above 30 keeps the function's True value and does
                ' nothing else.
                Case 2
            End Select
        Else
            ' This branch covers a version of 30 or lower, or no version at all. Any framework
            ' download started here always hides its prompts, whatever the mode.
            ChromeVersionValid = False
            If Ret = 0 Then
                If Not AvoidDotnetDownload Then
                    CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", True, True, True)
                End If
                If ChromeCompulsory = CChromeCompulsory.CETF Then
                    Exitprocess = True
                    If AvoidMsg = False Then
                        ' The message number depends on whether any version string was found: 1557
                        ' when none was found, 1562 when a low version was found.
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1557", "", "", "")
                        Else
                            msgwinman("1562", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CECS Then
                    ' In CECS mode, GetCurSetting is called for DEFAULT_BROWSER with "Internet
                    ' Explorer" before the message is shown. Messages 1449 and 1450 split on an
                    ' empty versus a low version.
                    GetCurSetting(frmmain.MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Internet Explorer", False)
                    If AvoidMsg = False Then
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1449", "", "", "")
                        Else
                            msgwinman("1450", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CITR Then
                End If
            ElseIf Ret = 1 Then
                If Not AvoidDotnetDownload Then
                    CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", True, True, True)
                End If
                If ChromeCompulsory = CChromeCompulsory.CETF Then
                    Exitprocess = True
                    If AvoidMsg = False Then
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1557", "", "", "")
                        Else
                            msgwinman("1562", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CECS Then
                    GetCurSetting(frmmain.MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Internet Explorer", False)
                    If AvoidMsg = False Then
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1449", "", "", "")
                        Else
                            msgwinman("1450", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CITR Then
                    ' On XP machines in CITR mode, the caller is told the browser was not found
                    ' and that the framework is lower. No message or setting call is made.
                    If IsXPPC = True Then
                        ChromeNotFound = True
                        LowerDotNet = True
                    Else
                        GetCurSetting(frmmain.MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Internet Explorer", False)
                        If AvoidMsg = False Then
                            If Trim(ChromeVersionNo) = "" Then
                                msgwinman("1449", "", "", "")
                            Else
                                msgwinman("1450", "", "", "")
                            End If
                        End If
                    End If
                End If
            ElseIf Ret = 2 Then
                If ChromeCompulsory = CChromeCompulsory.CETF Then
                    Exitprocess = True
                    If AvoidMsg = False Then
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1557", "", "", "")
                        Else
                            msgwinman("1562", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CECS Then
                    GetCurSetting(frmmain.MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Internet Explorer", False)
                    If AvoidMsg = False Then
                        If Trim(ChromeVersionNo) = "" Then
                            msgwinman("1449", "", "", "")
                        Else
                            msgwinman("1450", "", "", "")
                        End If
                    End If
                ElseIf ChromeCompulsory = CChromeCompulsory.CITR Then
                    ' Unlike result 1, only ChromeNotFound is set here, not LowerDotNet.
                    If IsXPPC = True Then
                        ChromeNotFound = True
                    Else
                        GetCurSetting(frmmain.MsfgInter(0), "DEFAULT_BROWSER", 3, True, "Internet Explorer", False)
                        If AvoidMsg = False Then
                            If Trim(ChromeVersionNo) = "" Then
                                msgwinman("1449", "", "", "")
                            Else
                                msgwinman("1450", "", "", "")
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Exit Function
errHandler:
        ' On error, the return value is whatever was set before the failure, which may still be
        ' True.
        msglog(Err.Description & Space(10) & "ChromeVersionValid" & Space(10), False, True)
    End Function
    ''' <summary>
    ''' Merges the user's changed options into the stored "TBOpt" string. The stored pairs are
    ''' loaded into a two-column grid of key and value. Each qualifying options row either updates
    ''' its key or appends a new pair, and the grid is then written back. A key whose value now
    ''' equals its default keeps its earlier stored value.
    ''' </summary>
    Public Sub SaveCurUserSettings(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim PrevUserSettingValues As String = ""
        ' The Excel constant is used here as a column index into the options grid.
        Dim FilterNoFill As Integer = xlFilterNoFill
        Dim cModule As Integer = 15
        Dim cCol As Integer = 8
        Dim cVal As Integer = 22
        Dim cDef As Integer = 23
        Dim cSeq As Integer = 7
        Dim MsfgPrevUserSettings As New winhidegrid
        Dim RowNo As String
        Dim TBOptionsCurUSr As String
        ' The grid is reset to empty before the columns are set to 2, so it holds only the key and
        ' value pairs loaded or added below.
        MsfgPrevUserSettings.Rows = 0
        MsfgPrevUserSettings.Cols = 0
        MsfgPrevUserSettings.Cols = 2
        GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TBOpt", PrevUserSettingValues, "", Nothing)
        If PrevUserSettingValues <> "" Then
            StringToGrid(MsfgPrevUserSettings, PrevUserSettingValues, ">", "#", "/", True)
        End If
        ' Rows 0 to 2 are skipped. A row counts only when its filter and module columns are
        ' filled, column 8 is "U" or "P,U", and its value (column 22) differs from its default
        ' (column 23), ignoring case and spaces.
        For i = 3 To MsfgOptionsGrid.Rows - 1
            If Trim(MsfgOptionsGrid.TextMatrix(i, FilterNoFill)) <> "" Then
                If Trim(MsfgOptionsGrid.TextMatrix(i, cModule)) <> "" Then
                    If UCase(Trim(MsfgOptionsGrid.TextMatrix(i, cCol))) = "U" Or UCase(Trim(MsfgOptionsGrid.TextMatrix(i, cCol))) = "P,U" Then
                        If UCase(Trim(MsfgOptionsGrid.TextMatrix(i, cVal))) <> UCase(Trim(MsfgOptionsGrid.TextMatrix(i, cDef))) Then
                            ' getrownum returns -1 when the uppercased module key is not in column
                            ' 0. Because Option Strict is off, the String RowNo is compared with
                            ' the number -1.
                            RowNo = getrownum(UCase(Trim(MsfgOptionsGrid.TextMatrix(i, cModule))), 0, MsfgPrevUserSettings, 1)
                            If RowNo <> -1 Then
                                MsfgPrevUserSettings.TextMatrix(RowNo, 1) = MsfgOptionsGrid.TextMatrix(i, cVal)
                            Else
                                MsfgPrevUserSettings.Rows = MsfgPrevUserSettings.Rows + 1
                                MsfgPrevUserSettings.TextMatrix(MsfgPrevUserSettings.Rows - 1, 0) = MsfgOptionsGrid.TextMatrix(i, cModule)
                                MsfgPrevUserSettings.TextMatrix(MsfgPrevUserSettings.Rows - 1, 1) = MsfgOptionsGrid.TextMatrix(i, cVal)
                            End If
                        End If
                    End If
                End If
            End If
        Next i
        ' Uses the same delimiters as StringToGrid, so OverWriteCurUserSettings can read the
        ' string back.
        TBOptionsCurUSr = gridToString(MsfgPrevUserSettings, ">", "#", "/", 0, 0)
        SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TBOpt", TBOptionsCurUSr, "", Nothing, False, False, False)
        MsfgPrevUserSettings = Nothing
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "SaveCurUserSettings", False, True)
    End Sub
    ''' <summary>
    ''' Restores stored pairs into the options grid. Each stored key is looked up in column 15 and
    ''' its value is written into column 23, the column SaveCurUserSettings compares against as the
    ''' default. Stored keys not found in the grid are ignored.
    ''' </summary>
    Public Sub OverWriteCurUserSettings(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim PrevUserSettingValues As String = ""
        Dim cModule As Integer = 15
        Dim cVal As Integer = 23
        Dim RowNo As String
        Dim TmpGrid As winhidegrid
        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TBOpt", PrevUserSettingValues, "", Nothing)
        If PrevUserSettingValues <> "" Then
            TmpGrid = New winhidegrid
            TmpGrid.Rows = 0
            TmpGrid.Cols = 0
            StringToGrid(TmpGrid, PrevUserSettingValues, ">", "#", "/", True)
            ' A stored string that gives fewer than two columns has no values, so nothing is
            ' written.
            If TmpGrid.Cols < 2 Then
            Else
                For i = 0 To TmpGrid.Rows - 1
                    RowNo = getrownum(UCase(Trim(TmpGrid.TextMatrix(i, 0))), cModule, MsfgOptionsGrid, 1)
                    If RowNo <> -1 Then
                        MsfgOptionsGrid.TextMatrix(RowNo, cVal) = TmpGrid.TextMatrix(i, 1)
                    End If
                Next
            End If
            TmpGrid = Nothing
        End If
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "OverWriteCurUserSettings", False, True)
    End Sub
    ''' <summary>
    ''' Hidden mode driven by the strProcessIndexes command-line argument. The text of
    ''' TempDbConvert.txt is passed through Encrypt with mode 1 and handed to
    ''' OpenOldConsommonmisforSql as the old connection detail. The temporary file is deleted after
    ''' the matching case finishes.
    ''' </summary>
    Public Sub SettingsChanges_hidden()
        Dim ResultForSQLTOACCESSConversion As Boolean
        On Error GoTo ErrHandler
        Dim cnTmp As ADODB.Connection
        Dim FSO As Scripting.FileSystemObject
        Dim ArrSettingsValueChanges(25) As String
        Dim SettingVal As String
        Dim UmachineName As String = ""
        Dim strCmd As String
        FSO = New Scripting.FileSystemObjectClass
        Dim strval As String = ""
        getvalfromfile(curdir1 & "\miscdb\TempDbConvert.txt", strval)
        Dim cnMisTmp As ADODB.Connection
        strval = Encrypt(strval, 1)
        strCmd = UCase((getArgColVal("strProcessIndexes", Interaction.Command())))
        Select Case strCmd
            ' The database setting has already been changed to its new value. ACCESS converts SQL
            ' data to Access, and MS SQL copies the Access MIS file into ConCommonMIS.
            Case "DBTYPECHNG"
                SettingVal = UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DATABASE_OPT", 0, False, "", False)))
                If SettingVal = "ACCESS" Then
                    MIS_SQLDbName = Trim(GetCurSetting(frmmain.MsfgInter(0), GST_saral_Variables("SQL_DBNAME"), 0, False, "", False))
                    TempMIS_SQLDbName = "Temp" & MIS_SQLDbName
                    OpenOldConsommonmisforSql(strval, False)
                    Call SQLTOACCESSConversion(ResultForSQLTOACCESSConversion)
                    If ResultForSQLTOACCESSConversion = True Then
                        ' UmachineName stays empty when GST_Software is neither 1 nor 0.
                        If GST_Software = 1 Then
                            UmachineName = "GST"
                        ElseIf GST_Software = 0 Then
                            UmachineName = "CAERP"
                        End If
                        ' The popup runs only after a successful conversion.
                        CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`52`I``R`ProductName`R``L`" & UmachineName & "`L`", False, vbNormalFocus, -1, "")
                    End If
                ElseIf SettingVal = "MS SQL" Then
                    ' Setting the lowest bit of DatabaseType marks SQL before the copy.
                    DatabaseType = DatabaseType Or 1
                    ResultForSQLTOACCESSConversion = True
                    Dim Dbfile As String
                    cnMisTmp = New ADODB.ConnectionClass
                    Dbfile = data_folder_path & "\otherdata\" & MISMDBname
                    If OpenDBConnection_Common(cnMisTmp, Dbfile, True, False, -1, True, 0, False, False, "SettingsChanges_hidden") Then
                        ' ResultForSQLTOACCESSConversion starts True and is cleared only when the
                        ' connection opens and MISDataUpdate_FromDifferentDB returns True. That
                        ' flag then decides whether the popup runs.
                        If MISDataUpdate_FromDifferentDB(2, 1, cnMisTmp, ConCommonMIS, data_folder_path & "\OtherData\" & MISMDBname, "") Then
                            ResultForSQLTOACCESSConversion = False
                        End If
                    End If
                    If ResultForSQLTOACCESSConversion = True Then
                        If GST_Software = 1 Then
                            UmachineName = "GST"
                        ElseIf GST_Software = 0 Then
                            UmachineName = "CAERP"
                        End If
                        CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`52`I``R`ProductName`R``L`" & UmachineName & "`L`", False, vbNormalFocus, -1, "")
                    End If
                    Call close_adodbconnection_common(cnMisTmp, True)
                End If
            ' Opens the old connection, builds a new SQL connection string from the current
            ' settings, and copies data from ConCommonMIS into the new connection. Nothing happens
            ' if the old connection fails to open.
            Case "SVRCHNG", "PORTNUMCHNG"
                DatabaseType = DatabaseType Or 1
                If OpenOldConsommonmisforSql(strval, False) Then
                    Dim strConnection As String
                    strConnection = GetSQLConstrFrmSettingValues("", False, Nothing, False)
                    cnTmp = New ADODB.ConnectionClass
                    Call frmmain.openSqlConnection(strConnection, cnTmp, "loadInitialize", False)
                    Call MISDataUpdate_FromDifferentDB(1, 1, ConCommonMIS, cnTmp, "", "")
                    Call close_adodbconnection_common(cnTmp, True)
                End If
            ' A change of data or log file location is handled by detaching and reattaching the
            ' database.
            Case "MDFCHNG", "LDFCHNG"
                Call DettachandAttachDB()
        End Select
        ' This runs for every command, including one that matches no case. It does not run when an
        ' error jumps to the handler, so the file then remains.
        If FSO.FileExists(curdir1 & "\miscdb\TempDbConvert.txt") Then
            Call DeleteFileNew(curdir1 & "\miscdb\TempDbConvert.txt", "SettingsChanges_hidden", "")
        End If
        Exit Sub
ErrHandler:
        '    here i am not closing Db connection coz there is no need to close it right now, i have to close while closing application
        msglog(Err.Description & Space(10) & "SettingsChanges_hidden", False, True)
        ' Either connection may not have been created yet, depending on which case ran before the
        ' error.
        Call close_adodbconnection_common(cnMisTmp, True)
        Call close_adodbconnection_common(cnTmp, True)
    End Sub
End Module
