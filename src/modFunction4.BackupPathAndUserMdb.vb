' Resolves stored backup-path strings, migrates settings from the UserList.mdb database into the
' in-memory setting grids, and shows or hides the combo icon on grid cells. retutnbackUpPath
' splits a "drive?pc?local" string and picks a path usable on this machine. CheckAndShiftUserMDB
' walks the setting table through the module-level recordset rstcolor, copies each known row into
' an empty grid key, and then saves only the changed grids to their text files.
' FlexRowCurCellComboPicSet acts on the grid's current row and column, so callers must position
' the grid first. Each routine logs errors through msglog under its own name.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
    ''' <summary>
    ''' Takes a path of the form drive?pcname?localpath; a blank path or one without "?" comes back
    ''' unchanged. The ByRef outputs savedPcname and LOCAL_PATH receive the second and third parts.
    ''' Example: "D:\Data?PC1?C:\Back" returns C:\Back on PC1; on any other machine it returns
    ''' GetLocalPath("D:\Data", 0), or "D:\Data" itself if that result is blank.
    ''' </summary>
    Function retutnbackUpPath(ByVal path As String, Optional ByRef IsotherPCLocalPath As Boolean = False, Optional ByRef savedPcname As Object = "", Optional ByRef LOCAL_PATH As String = "") As String
        On Error GoTo ErrorHandler
        Dim strSplit() As String
        Dim iCount As Integer
        Dim pf_DriveName As String
        If (Trim(path) <> "") And InStr(1, path, "?") > 0 Then
            strSplit = Split(path, "?")
            If path = "" Then
                iCount = -1
            Else
                iCount = UBound(strSplit)
            End If
            pf_DriveName = strSplit(0)
            ' At least two "?" separators are needed; with fewer, strSplit(2) raises an error,
            ' ErrorHandler logs it and the function returns without a result being set.
            LOCAL_PATH = strSplit(2)
            savedPcname = strSplit(1)
            ' The saved local path is used only when it is non-blank and the stored machine name
            ' matches pcname() ignoring case; in every other case the drive part decides.
            If (Trim(LOCAL_PATH) <> "") And (UCase(savedPcname) = UCase(pcname())) Then
                path = LOCAL_PATH
            Else
                ' With no drive part, nothing reachable from this machine is known, so an empty
                ' path is returned and IsotherPCLocalPath tells the caller why.
                If Trim(pf_DriveName) = "" Then
                    IsotherPCLocalPath = True
                    path = ""
                Else
                    path = GetLocalPath(pf_DriveName, 0)
                    If Trim(path) = "" Then
                        path = pf_DriveName
                    End If
                End If
            End If
        End If
        ' Returning before the label keeps the normal path out of the logging code.
        Return path
ErrorHandler:
        msglog(Err.Description + Space(10) + "retutnbackUpPath", False, True)
    End Function


    ''' <summary>
    ''' Adds or removes the combo icon on the grid's current cell. bRemoveCombo False adds the icon
    ''' and True removes it. In both cases the cell must be one that ThisColHasControl marks with
    ''' "P" for the row's control text in column 10.
    ''' </summary>
    Sub FlexRowCurCellComboPicSet(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef bRemoveCombo As Boolean = False)
        On Error GoTo ErrorHandler
        Dim selectMode As Boolean
        Dim Aystr As String
        Dim RowType As String, ControlPath As String

        ' Nothing changes during a bulk import or while row/column-change handling is switched off
        ' through no_rwcl_chg. During an Excel import the same applies for GST builds, and for the
        ' non-GST build whose special_sw_name is "92E".
        If importall <> 0 Then Exit Sub

        If no_rwcl_chg = 1 Then Exit Sub

        If flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E" Then
            Exit Sub
        End If
        If flgExcelImport > 0 And GST_Software = 1 Then
            Exit Sub
        End If

        ' Column 9 holds the row type: "*" rows always qualify, and "0" rows qualify only when
        ' column 17 is blank or "-".
        RowType = msfg1.TextMatrix(msfg1.Row, 9)
        If RowType = "*" Or RowType = "0" Then
            Aystr = msfg1.TextMatrix(msfg1.Row, 17)
            If RowType = "0" Then 'if it is servicetax(91) then do only if ay str is done 

                If Aystr = "" Or Aystr = "-" Then

                    selectMode = True
                End If
            Else
                selectMode = True
            End If
            If selectMode = True Then
                If bRemoveCombo = False Then
                    ' Testing the current picture first means a repeated call neither reloads
                    ' cmb1.ico from the Icons folder under curdir1 nor clears an empty cell.
                    If msfg1.CellPicture = "" Then
                        ControlPath = msfg1.TextMatrix(msfg1.Row, 10)
                        If ThisColHasControl(ControlPath, "P", msfg1.Col, "", False) = True Then
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignRightCenter
                            msfg1.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\cmb1.ico", 0, 0, 0, 0)
                        End If
                    End If
                Else
                    If msfg1.CellPicture <> "" Then
                        ControlPath = msfg1.TextMatrix(msfg1.Row, 10)
                        If ThisColHasControl(ControlPath, "P", msfg1.Col, "", False) = True Then
                            msfg1.CellPicture = ""
                        End If
                    End If
                End If
            End If

        End If
        Exit Sub
ErrorHandler:
        msglog(Err.Description + Space(10) + "FlexRowCurCellComboPicSet", False, True)
    End Sub

    ''' <summary>
    ''' Copies settings from the setting table of UserList.mdb into the server, user-info and
    ''' app-info grids, and writes back each grid that gained a value. If the connection cannot be
    ''' opened the sub exits at once.
    ''' </summary>
    Sub CheckAndShiftUserMDB(ByRef fUser As Byte)
        On Error GoTo ErrorHandler
        Dim color As Double
        Dim valreg As String, valreg1 As String, valreg2 As String
        Dim file_name As String, Folder_Path As String
        Dim valfields() As String
        Dim bShortCutPanelExists As Byte
        Dim bIsPBFExists As Byte, bIsEBFExists As Byte
        Dim colInSettstatus As New Collection
        Dim user_data_mdb As ADODB.Connection
        Dim strUsers As String

        user_data_mdb = New ADODB.Connection
        file_name = Miscdb_Folder_Path & "\UserList.mdb"

        If OpenDBConnection_Common(user_data_mdb, file_name, False, False, -1, True, 0, False, False, "CheckAndShiftUserMDB") = False Then
            Exit Sub
        End If


        ' rstcolor is shared at module level, so a recordset left open by an earlier caller is
        ' closed before reuse.
        If rstcolor.State = 1 Then rstcolor.Close()

        If user_data_mdb.State <> 0 Then
            ' Rows are read in rownum order. Field 0 picks the kind of setting, and fields 1 to 3
            ' carry its values, whose meaning depends on that kind.
            rstcolor.Open("select * from setting order by rownum", user_data_mdb, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            rstcolor.MoveFirst()
            Do While Not rstcolor.EOF
                color = Val(rstcolor.Fields(0).Value)
                ' Every branch writes only when its grid key is still empty, so values already in
                ' the grids win and a second run copies nothing new.
                If color = 1 Then
                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "SHORTCUTPANNEL", valreg, "", Nothing)
                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "SHORTCUTPANNEL", rstcolor.Fields(2).Value, rstcolor.Fields(1).Value, Nothing, True, False, False)
                        bShortCutPanelExists = 1
                    End If

                ElseIf color = 3 Then
                    ' Kinds 3 and 4 are skipped explicitly; any kind not listed also falls through
                    ' to the next row.
                    GoTo neext


                ElseIf color = 4 Then
                    GoTo neext


                ElseIf color = 6 Then
                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "Template_Settings", valreg, "", Nothing)
                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "Template_Settings", rstcolor.Fields(2).Value, rstcolor.Fields(1).Value, Nothing, True, False, False)
                        bShortCutPanelExists = 1
                    End If

                ElseIf color = 7 Then
                    '/ fAddPeriodicBackUp System Setting
                    valreg = ""
                    ' Kind 7 fills three keys across two grids. The date goes into the app-info
                    ' grid, so it sets bIsEBFExists rather than bIsPBFExists.
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", valreg, "", Nothing)
                    If valreg = "" Then
                        ' The stored path is passed through GetBackUpPath before it is saved.
                        Folder_Path = GetBackUpPath(rstcolor.Fields(2).Value, False, False, True, Nothing)
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", Folder_Path, "", Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                    valreg1 = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", valreg1, "", Nothing)
                    If valreg1 = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", rstcolor.Fields(3).Value, "", Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                    valreg2 = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PeriodicBackupDate", valreg2, "", Nothing)
                    If valreg2 = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PeriodicBackupDate", rstcolor.Fields(1).Value, "", Nothing, True, False, False)
                        bIsEBFExists = 1
                    End If


                ElseIf color = 11 Then

                    ' default ay shifting
                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", valreg, "", Nothing)
                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", rstcolor.Fields(2).Value, rstcolor.Fields(1).Value, Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                ElseIf color = 12 Then

                    ' default Status Shifting
                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", valreg, "", Nothing)
                    If valreg = "" Then

                        ' For the default status, field 1 travels in a collection argument rather
                        ' than as the second value.
                        colInSettstatus.Add(rstcolor.Fields(1).Value)

                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", rstcolor.Fields(2).Value, "", colInSettstatus, True, False, False)
                        bIsPBFExists = 1
                    End If

                ElseIf color = 17 Then

                    ' TIPOFDAY Shifting
                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", valreg, "", Nothing)
                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", rstcolor.Fields(2).Value, rstcolor.Fields(1).Value, Nothing, True, False, False)
                        bShortCutPanelExists = 1
                    End If

                ElseIf color = 18 Then
                    ' compact_db Shifting

                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "COMPACT_DB", valreg, "", Nothing)
                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "COMPACT_DB", rstcolor.Fields(2).Value, "", Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                ElseIf color = 25 Then
                    'Ext_BKP_PATH Shifting

                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", valreg, "", Nothing)
                    If valreg = "" Then


                        strUsers = ""
                        ' The path is first converted to its UNC name; when that conversion
                        ' returns an empty string, the raw field value is saved instead.
                        strUsers = CommonObj.GetGivenPathUNCname_InDll(rstcolor.Fields(2).Value)
                        If strUsers <> "" Then
                            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", strUsers, "", Nothing, True, False, False)
                        Else
                            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", rstcolor.Fields(2).Value, "", Nothing, True, False, False)
                        End If

                        bIsPBFExists = 1
                    End If

                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_FILECNT", valreg, "", Nothing)

                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_FILECNT", rstcolor.Fields(1).Value, "", Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                    valreg = ""
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_DATE", valreg, "", Nothing)

                    If valreg = "" Then
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_DATE", rstcolor.Fields(3).Value, "", Nothing, True, False, False)
                        bIsPBFExists = 1
                    End If

                End If

neext:
                rstcolor.MoveNext()
            Loop

            rstcolor.Close()
        End If

        ' Each flag marks one changed grid. The server grid goes to ServerSettings.txt, the
        ' user-info grid to CompInfo.txt as located by GetFileOriginalPath, and the app-info grid
        ' to Appinfo.txt, so unchanged files are not rewritten.
        If bIsPBFExists = 1 Then
            FileReadWrite(data_folder_path & "\OtherData\ServerSettings.txt", False, 7, "", "WA", valfields, "", MDIItax.Msfg_ServerSetting, "", "", False, False, "CheckAndShiftUserMDB", False, Nothing)
        End If


        If bShortCutPanelExists = 1 Then
            FileReadWrite(GetFileOriginalPath("CompInfo.txt", False), False, 7, "", "WA", valfields, "", MDIItax.Msfg_UserInfo, "", "", False, False, "CheckAndShiftUserMDB1", False, Nothing)
        End If
        If bIsEBFExists = 1 Then
            FileReadWrite(curdir1 & "\Appinfo.txt", False, 7, "", "WA", valfields, "", MDIItax.Msfg_AppInfo, "", "", False, False, "CheckAndShiftUserMDB2", False, Nothing)
        End If

        ' The connection is closed only after all three grid writes, since the recordset already
        ' finished with it.
        user_data_mdb.Close()
        user_data_mdb = Nothing
        Exit Sub
ErrorHandler:
        ' On error, both the shared recordset and the connection are closed, so the next call does
        ' not find them still open.
        msglog(Err.Description + Space(10) + "CheckAndShiftUserMDB", False, True)
        close_recordsetcommon(rstcolor)
        close_adodbconnection_common(user_data_mdb, True)
    End Sub


End Module
