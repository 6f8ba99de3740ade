' Runs an external database selector program with the current connection settings and writes its
' reply back into the settings grid, plus a year-gated check that stops on a formula result.
' database_settings first passes a framework check, an edit-permission check and a session lock
' check. It then builds a "#KEY$value|" argument string from frmmain.MsfgInter(0) and the data
' folder location, runs the selector, and polls for the text file it writes. The reply is parsed
' with getArgColVal, copied into column 3 of frmSettings.MsfgOptionsGrid, and saved by clicking
' the first PicUserBtns button. The empty-reply, cancel, normal and error paths release the lock
' handle and delete SQLintegrationLock.txt.
Option Strict Off
Option Explicit On

Imports Scripting

Partial Module modFunction3

    ''' <summary>
    ''' Returns True only after the selector's reply has been applied to the grid and the save click
    ''' has run. Every early exit, including a missing or empty reply, leaves the result False.
    ''' </summary>
    Function database_settings() As Boolean
        On Error GoTo Err_

        Dim lsvrname As String = ""
        Dim constring As String
        Dim lastcheck As String = ""

        Dim x As Integer
        Dim loc2 As Integer

        Dim AUTHTYPE As String = ""
        Dim ldpath As String = ""
        Dim LUSER As String = ""
        Dim LPASS As String = ""

        Dim lportnum As Integer
        Dim lsqldp As String = ""

        Dim rownumfinddata As Integer
        Dim lolng As Integer
        Dim TxtFilePath As String

        Dim fileContent As String
        Dim fso As FileSystemObject

        Dim locallocation As String
        Dim ServerDatapath As String = ""
        Dim datapath As String

        Dim VerifyFrameWork As Integer
        Dim lobjFrmLoadOherPrgComp As Object
        Dim lstrModuleName As String
        Dim lblnIsSilent As Boolean
        Dim lblnLockTaken As Boolean

        ' Any result below 2 sends the user to CheckAndDownloadOtherfeature for "DOTNET4Full" and
        ' returns without touching any settings. frmmain goes through an Object variable and is
        ' assigned back afterwards.
        VerifyFrameWork = CheckDotnetFrameworkVersion(False, False)
        If VerifyFrameWork < 2 Then
            lobjFrmLoadOherPrgComp = frmmain
            lstrModuleName = "DOTNET4Full"
            lblnIsSilent = False
            CheckAndDownloadOtherfeature(lobjFrmLoadOherPrgComp, lstrModuleName, lblnIsSilent, False, False)
            frmmain = lobjFrmLoadOherPrgComp
            Exit Function
        Else
            fso = New FileSystemObject
            TxtFilePath = curdir1 & "\Database_Settings.txt"
            ' Both guards run before lblnLockTaken is set. An exit or error here therefore never
            ' closes the lock handle or deletes the lock file.
            If Not CanEditInserverCopy("TOOLS_SETTINGS", False) Then
                Exit Function
            End If
            If CheckFileLock(TokenSessionReference, False, False, "") Then
                Exit Function
            End If
            lblnLockTaken = True
            ' A leftover reply file from an earlier run is removed. Otherwise the wait loop below
            ' would accept it at once as the selector's answer.
            If fso.FileExists(TxtFilePath) Then
                DeleteFileNew(TxtFilePath, "database_settings1", "")
            End If

            ' Only bit 1 of DatabaseType is tested. For example, 3 And 1 = 1 takes the MSSQL
            ' branch, while 2 And 1 = 0 sends only the Access tags.
            If (DatabaseType And 1) = 1 Then
                'MSsql
                lsvrname = Trim(GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False))
                lportnum = Val(Trim(GetCurSetting(frmmain.MsfgInter(0), "PORTNUM", 0, False, "", False)))
                AUTHTYPE = Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTHENTICATION_OPT", 0, False, "", False))

                ' Each setting is a "#KEY$value|" pair. For example, server SRV1 on port 1433
                ' gives "#CURRENTDB$MSSQL|#DBTYPELIST$ACCESS;MSSQL|#SQLNAME$SRV1|#SQLPORT$1433|".
                constring = "#CURRENTDB$" & "MSSQL" & "|" & "#DBTYPELIST$" & "ACCESS" & ";" & "MSSQL" & "|" & "#SQLNAME$" & lsvrname & "|"
                ' Val turns a blank or non-numeric port into 0, so the #SQLPORT$ tag is omitted in
                ' that case.
                If lportnum > 0 Then
                    constring = constring & "#SQLPORT$" & lportnum & "|"
                End If

                constring = constring & "#AUTHTYPE$" & UCase(AUTHTYPE) & "|"
                If UCase(Trim(AUTHTYPE)) = "SQL" Then
                    LUSER = Trim(GetCurSetting(frmmain.MsfgInter(0), "UNAME", 0, False, "", False))
                    LPASS = Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD", 0, False, "", False))
                    ' The password goes through AsciiEncrypt with mode 0 before it enters the
                    ' argument string. The reply's password goes through mode 1 when it is read
                    ' back.
                    LPASS = AsciiEncrypt(LPASS, 0, "database_settings_1")
                    constring = constring & "#USER$" & LUSER & "|" & "#PASSWORD$" & LPASS & "|"
                End If

                lsqldp = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQLDP", 0, False, "", False))
                If Trim(lsqldp) <> "" Then
                    constring = constring & "#SQLDP$" & lsqldp & "|"
                End If

            Else
                constring = "#CURRENTDB$" & "ACCESS" & "|" & "#DBTYPELIST$" & "ACCESS" & ";" & "MSSQL" & "|"
            End If

            ' #TXTPATH$ tells the selector where to write its reply. It is the same path that is
            ' deleted above and polled below.
            constring = constring & "#DONTCREATELOGINFILE$" & "TRUE" & "|" & "#TXTPATH$" & TxtFilePath & "|"

            ' For a network copy, the server PC name is looked up only when a local path could be
            ' resolved. Otherwise ServerDatapath stays empty, and the data path tags below are
            ' skipped.
            If IsNWCopy(data_folder_path, False) Then
                locallocation = GetLocalPath(data_folder_path, 0)
                If Trim(locallocation) <> "" Then
                    ServerDatapath = CommonObj.GetPcName_fromdll(data_folder_path)
                End If
            Else
                locallocation = data_folder_path
                ServerDatapath = pcname()
            End If

            ' The match ignores case, and everything from "\tax data" onward is cut. For example,
            ' "D:\Apps\Tax Data\2021" becomes "D:\Apps".
            If InStr(1, locallocation, "\tax data", CompareMethod.Text) > 0 Then
                locallocation = Mid(locallocation, 1, InStr(1, locallocation, "\tax data", CompareMethod.Text) - 1)
            End If


            ' The data path tags and the minimum SQL version tags are sent only when both the PC
            ' name and the local folder are known.
            If Trim(ServerDatapath) <> "" And Trim(locallocation) <> "" Then
                constring = constring & "#APPDatapathPC$" & ServerDatapath & "|" & "#APPDatapathLocal$" & locallocation & "|"
                constring = constring & "#MINSQLVERSION$10.0.1600|#MINSQLVERSIONNAME$SQL server 2008|"
            End If
            constring = constring & "#FORMAINDB$" & "FALSE" & "|"

            '- db selected from here on the basis of WelrezoDbSelector.

            If Not fso.FileExists(curdir1 & "\SupportPrg\WelrezoDBSelector\WelrezoDBSelector.exe") Then
                ' If the selector executable is absent and CopyFileFromRef cannot supply it,
                ' message 1580 is shown. The exit here skips the lock release that the later exits
                ' perform.
                If Not CopyFileFromRef(curdir1 & "\SupportPrg\WelrezoDBSelector\WelrezoDBSelector.exe", "") Then
                    MsgWelrezo("1580", "FILE", "WelrezoDBSelector.exe", "")
                    Exit Function
                End If
            End If
            shellExecuteAndWait(frmmain, curdir1 & "\SupportPrg\WelrezoDBSelector\WelrezoDBSelector.exe", constring, -1)
            ' x starts at 0, so the file is checked at most five times, with Sleep(1000) after
            ' each miss.
            Do While x < 5
                If fso.FileExists(TxtFilePath) Then
                    Exit Do
                Else
                    Sleep(1000)
                End If
                x = x + 1
            Loop

            If fso.FileExists(TxtFilePath) Then
                fileContent = readcontentfromfile(TxtFilePath)
                DeleteFileNew(TxtFilePath, "database_settings", "")

                ' An empty reply is handled like a cancel. The lock is released and the function
                ' returns False without changing the grid.
                If Trim(fileContent) = "" Then
                    If ifreeLockfile(TokenSessionReference) <> 0 Then FileClose(ifreeLockfile(TokenSessionReference))
                    DeleteFileNew((data_folder_path & "\" & "OtherData\" & "SQLintegrationLock.txt"), "database_settings", "")
                    fso = Nothing
                    Exit Function
                End If

                If InStr(1, fileContent, "#USERCANCELLED$" & "TRUE" & "|", CompareMethod.Text) > 0 Then
                    If ifreeLockfile(TokenSessionReference) <> 0 Then FileClose(ifreeLockfile(TokenSessionReference))
                    DeleteFileNew((data_folder_path & "\" & "OtherData\" & "SQLintegrationLock.txt"), "database_settings", "")
                    fso = Nothing
                    Exit Function
                End If

                ' Each value is read only when its tag appears in the reply. A missing tag keeps
                ' the value sent to the selector, or the empty default on the Access path.
                If InStr(1, fileContent, "#CURRENTDB$", CompareMethod.Text) > 0 Then
                    lastcheck = UCase(Trim(getArgColVal("CURRENTDB", fileContent)))
                End If
                If InStr(1, fileContent, "#SQLNAME$", CompareMethod.Text) > 0 Then
                    lsvrname = Trim(getArgColVal("SQLNAME", fileContent))
                End If
                If InStr(1, fileContent, "#SQLPORT$", CompareMethod.Text) > 0 Then
                    lportnum = Val(Trim(getArgColVal("SQLPORT", fileContent)))
                End If
                If InStr(1, fileContent, "#AUTHTYPE$", CompareMethod.Text) > 0 Then
                    AUTHTYPE = UCase(Trim(getArgColVal("AUTHTYPE", fileContent)))
                End If
                If InStr(1, fileContent, "#USER$", CompareMethod.Text) > 0 Then
                    LUSER = Trim(getArgColVal("USER", fileContent))
                End If
                If InStr(1, fileContent, "#PASSWORD$", CompareMethod.Text) > 0 Then
                    LPASS = Trim(getArgColVal("PASSWORD", fileContent))
                    LPASS = AsciiEncrypt(LPASS, 1, "database_settings_2")
                End If
                If InStr(1, fileContent, "#SQLDP$", CompareMethod.Text) > 0 Then
                    lsqldp = Trim(getArgColVal("SQLDP", fileContent))
                End If

                ' Column 3 of MsfgOptionsGrid is the one written below. loc2 is passed through to
                ' getrownum for each row lookup.
                lolng = 3
                loc2 = TokenSandBoxInert

                ' An ACCESS reply changes only the DATABASE_OPT row. Any other value, including an
                ' empty one from a reply without #CURRENTDB$, is stored as "MS SQL" with all the
                ' SQL rows.
                If lastcheck = "ACCESS" Then
                    rownumfinddata = getrownum("DATABASE_OPT", loc2, frmSettings.MsfgOptionsGrid, 1)
                    frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lastcheck
                Else
                    rownumfinddata = getrownum("DATABASE_OPT", loc2, frmSettings.MsfgOptionsGrid, 1)
                    frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = "MS SQL"

                    rownumfinddata = getrownum("SVRNAME", loc2, frmSettings.MsfgOptionsGrid, 1)
                    frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lsvrname

                    rownumfinddata = getrownum("PORTNUM", loc2, frmSettings.MsfgOptionsGrid, 1)
                    ' A port of 0, whether absent or non-numeric in the reply, leaves the PORTNUM
                    ' cell blank rather than showing 0.
                    If lportnum > 0 Then
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lportnum
                    Else
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ""
                    End If

                    rownumfinddata = getrownum("AUTHENTICATION_OPT", loc2, frmSettings.MsfgOptionsGrid, 1)
                    frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = AUTHTYPE
                    ' UNAME, PASSWORD and PASSWORDDISP are filled only for SQL authentication. For
                    ' any other type they are cleared, so no stale credentials are saved.
                    If AUTHTYPE = "SQL" Then
                        rownumfinddata = getrownum("UNAME", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = LUSER
                        rownumfinddata = getrownum("PASSWORD", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = LPASS
                        rownumfinddata = getrownum("PASSWORDDISP", loc2, frmSettings.MsfgOptionsGrid, 1)
                        'disp
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = New String("*"c, Len(LPASS))
                    Else
                        rownumfinddata = getrownum("UNAME", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ""
                        rownumfinddata = getrownum("PASSWORD", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ""
                        rownumfinddata = getrownum("PASSWORDDISP", loc2, frmSettings.MsfgOptionsGrid, 1)
                        'disp
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ""
                    End If


                    ' When the reply names a data path, the MDF and LDF rows are derived from it.
                    ' For example, "E:\Db" gives "E:\Db\SQL Data\MDF" and "E:\Db\SQL Data\LDF".
                    ' These folders are not created on this path.
                    If Trim(lsqldp) <> "" Then
                        rownumfinddata = getrownum("SQLDP", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lsqldp
                        rownumfinddata = getrownum("SQL_MDF", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lsqldp & "\" & "SQL" & " " & "Data" & "\" & "MDF"
                        rownumfinddata = getrownum("SQL_LDF", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = lsqldp & "\" & "SQL" & " " & "Data" & "\" & "LDF"
                    Else
                        ' A network data folder gives a local path only when it is hosted on this
                        ' PC. Otherwise ldpath stays empty, and the defaults below apply.
                        If IsNWCopy(data_folder_path, False) Then
                            datapath = CommonObj.GetPcName_fromdll(data_folder_path)
                            If UCase(Trim(datapath)) = UCase(pcname) Then
                                ldpath = GetLocalPath(data_folder_path, 0)
                            End If
                        Else
                            ldpath = data_folder_path
                        End If

                        ' If no local path was found, a default is chosen. Without STaxRunInNW it
                        ' is the drive of curdir1 plus "\Welrezo_data". Otherwise it is this PC's
                        ' local drive, or a drive from get_available_drives.
                        If ldpath = "" Then
                            If Not STaxRunInNW Then
                                ldpath = String.Concat(fso.GetDriveName(curdir1), "\Welrezo_data")
                            Else
                                datapath = CommonObj.GetPcName_fromdll(curdir1)
                                If UCase(Trim(datapath)) = UCase(pcname) Then
                                    ' Mid(...,1,3) keeps only the drive root. For example,
                                    ' "E:\Apps\X" gives "E:\Welrezo_data".
                                    ldpath = Mid(GetLocalPath(curdir1, 0), 1, 3) & "Welrezo_data"
                                Else
                                    ldpath = get_available_drives(fso.GetSpecialFolder(SpecialFolderConst.TemporaryFolder).Path) & "Welrezo_data"
                                End If
                            End If
                        End If
                        ' The same case-insensitive "\tax data" trim as above keeps the SQL Data
                        ' folders beside the tax data, not inside it.
                        If InStr(1, ldpath, "\tax data", CompareMethod.Text) > 0 Then
                            ldpath = Mid(ldpath, 1, InStr(1, ldpath, "\tax data", CompareMethod.Text) - 1)
                        End If
                        ' The MDF and LDF folders are created when missing, before their paths are
                        ' written into the grid.
                        If Not fso.FolderExists(ldpath & "\" & "SQL" & " " & "Data" & "\" & "MDF") Then
                            CreateFolderRecursive(ldpath & "\" & "SQL" & " " & "Data" & "\" & "MDF")
                        End If
                        If Not fso.FolderExists(ldpath & "\" & "SQL" & " " & "Data" & "\" & "LDF") Then
                            CreateFolderRecursive(ldpath & "\" & "SQL" & " " & "Data" & "\" & "LDF")
                        End If
                        rownumfinddata = getrownum("SQLDP", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ldpath
                        rownumfinddata = getrownum("SQL_MDF", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ldpath & "\" & "SQL" & " " & "Data" & "\" & "MDF"
                        rownumfinddata = getrownum("SQL_LDF", loc2, frmSettings.MsfgOptionsGrid, 1)
                        frmSettings.MsfgOptionsGrid.TextMatrix(rownumfinddata, lolng) = ldpath & "\" & "SQL" & " " & "Data" & "\" & "LDF"
                    End If
                End If
                ' errinSettings is cleared before the save click so that only errors raised during
                ' that click suppress message 2035. It is cleared again afterwards so the flag
                ' does not carry over.
                errinSettings = 0
                frmSettings.PicUserBtns_Click(frmSettings.PicUserBtns(0), New System.EventArgs())
                If errinSettings = 0 Then MsgWelrezo("2035", "", "", "")
                errinSettings = 0
                database_settings = True
            Else
                ' When no reply file appeared within the polling window, message 1454 is shown and
                ' the function returns False. The lock is still released below.
                MsgWelrezo("1454", "", "", "")
            End If

            If ifreeLockfile(TokenSessionReference) <> 0 Then FileClose(ifreeLockfile(TokenSessionReference))
            DeleteFileNew((data_folder_path & "\" & "OtherData\" & "SQLintegrationLock.txt"), "database_settings", "")


            ' This exit keeps the normal path from falling into the error handler.
            Exit Function
        End If
' Errors are logged with the function name appended. The lock is released only when the lock check
' had already passed.
Err_:
        msglog(Err().Description & Space(TokenStatistics) & "database_settings", False, True)
        If lblnLockTaken Then
            If ifreeLockfile(TokenSessionReference) <> 0 Then FileClose(ifreeLockfile(TokenSessionReference))
            DeleteFileNew((data_folder_path & "\" & "OtherData\" & "SQLintegrationLock.txt"), "database_settings", "")
        End If
    End Function

    ''' <summary>
    ''' Returns True when the year in ay_First_part is 2021 or later and the formula from
    ''' GC_BLOCK29B29C, evaluated against frmmain.msfg1, yields non-blank text. That text is shown
    ''' with message 1683. Earlier years, a blank result and any error all return False.
    ''' </summary>
    Function check_Form29B29CBlock() As Boolean

        On Error GoTo Err_
        Dim strOutput As String
        check_Form29B29CBlock = False
        If ay_First_part >= 2021 Then

            strOutput = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_BLOCK29B29C", ""))
            If Trim(strOutput) <> "" Then
                MsgWelrezo("1683", "Msg", strOutput, "")
                check_Form29B29CBlock = True
                Exit Function
            End If
        End If
        Exit Function

Err_:
        check_Form29B29CBlock = False
        msglog(Err().Description & Space(TokenStatistics) & "check_Form29B29CBlock", False, True)
    End Function

End Module
