' Runs the main form's start-up sequence: it settles which data folder the program works in,
' derives the sub-folder paths from it, runs maintenance steps gated by a stored one-time marker,
' opens the Access or SQL connections, loads settings and fills in defaults, and styles the form's
' controls. State is shared through filemodule globals and the MDIItax grids (MSFG_DPList,
' Msfg_UserInfo, Msfg_ServerSetting, Msfg_AppInfo), which the steps read and write in place. Order
' matters: data_folder_path must be final before datapathsetting and the BuildPath calls, the
' one-time marker must be read before the steps that compare against it, and settingChanged
' collects every default written so the grids are saved to their files once, near the end. Any
' runtime error jumps to ReportError, where a few error numbers are resumed and the rest end the
' routine after logging.
Option Strict Off
Option Explicit On
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32
Imports System.Drawing.Imaging

Partial Friend Class frmmain
    Inherits Form

    ''' <summary>
    ''' Performs the whole start-up in one pass and returns nothing. Local flags carry results from
    ''' one stage to later ones, for example userDataMoved, shiftedUserMdb, dataPathResult and
    ''' Dp_onetimestring.
    ''' </summary>
    Public Sub loadInitialize()
        ' A runtime error anywhere below jumps to ReportError. Some error numbers resume at the
        ' next statement, so the failing step is skipped and start-up continues. Any other number
        ' logs the error and leaves the routine with the rest of the start-up not run.
        On Error GoTo ReportError
        ' Single FileSystemObject used for every folder and file check and for BuildPath in this
        ' routine. It is released just before the routine returns.
        Dim fs As New Scripting.FileSystemObject
        ' Filled only when the stored default status entry begins with "?" and names a status
        ' other than the selected one. It is later passed to the year block check and to
        ' forstatuschange.
        Dim other_status As String = ""
        Dim bkcolor As String
        Dim pathParts() As String
        Dim upperBound As Integer
        Dim stMoveArgs As String
        Dim errOccurred As Boolean
        Dim DefaultAY As String
        Dim DP_ID_reg As String
        Dim dpInfo As Collection
        Dim idx As Integer
        Dim img As Image
        Dim lastIndex As Integer, ctrIdx As Integer, partIdx As Integer
        Dim curPathForFile As String
        Dim newPcName As String, regfilepath As String, dbOption As String, keepPath As String
        Dim collStatus As Collection
        Dim sqlConStr As String, unusedStr As String, tmpStr As String
        Dim settingVal As String = ""
        Dim tbOptValue As String = ""
        ' Buffer handed to FileReadWrite when the settings grids are written back. It is cleared
        ' right after those writes.
        Dim cmb_array(7) As String
        ' Filled by ISDP_oneTimeProcess. Its numeric value (via Val) decides which one-time steps
        ' run. Text that is empty or not numeric gives 0, which fails every "> 0" test, so those
        ' steps are skipped.
        Dim Dp_onetimestring As String = ""
        Dim uncname As String = ""
        Dim newPathList As String = ""
        Dim oldPcName As String = ""
        Dim DP_id As String = ""
        Dim netType As String, chkPath As String, endFlag As String
        Dim dpPath As String = ""
        ' Receives the current data-path row when that row is re-saved under the ID read from the
        ' registry file.
        Dim dpInfoCurrent As New Collection
        filemodule.islocked = False
        Dim uncPath As String
        Dim unusedFlag As Boolean = False
        Dim taxErrArgs As String
        ' settingChanged is set to 1 whenever a default is stored into a grid. The grids are then
        ' written to their text files once at the end, rather than after each change.
        Dim shiftedUserMdb As Byte, dp_chngd As Boolean, settingChanged As Byte, sqlconnectvalid As Boolean
        Dim DP_onetimeFlag As Integer, gstPrevFileCount As Integer, userDataMoved As Byte, gstFileCount As Integer
        Dim dataPathResult As Byte, stDataMoved As Byte, gstLimitReached As Boolean, taxErrShellStarted As Boolean

        errOccurred = False
        filemodule.auto_bool = False
        filemodule.avoid_change_list = False
        ' Stores "$T" followed by the current date and time as text.
        filemodule.ieversion_global = "$T" & Now
        ' Images come from the icons folder under curdir1. A failure loading one goes to
        ' ReportError like any other runtime error.
        picleft(0).Image = ImageFromFile(filemodule.curdir1 & "\icons\pleft.bmp")
        picleft(1).Image = ImageFromFile(filemodule.curdir1 & "\icons\pright.bmp")
        PicfreeOffer.Image = ImageFromFile(filemodule.curdir1 & "\icons\gstOffertip.bmp")
        picQuarterHelp.Image = ImageFromFile(filemodule.curdir1 & "\icons\cellHelpNew.ico")
        PicTraining.Image = ImageFromFile(filemodule.curdir1 & "\icons\Trang_tltip.bmp")
        framovepannel(1).Visible = True
        ' Sets userDataMoved. A value of 1 later makes CheckAndShiftUserMDB run.
        UserData_to_CurUserAPPpath(userDataMoved)
        dpInfo = New Collection
        ' Makes sure the folder that holds the registration file exists before anything reads or
        ' writes it. A missing folder is created and marked hidden.
        regfilepath = modFunction3.CommonObj.get_regFilePath_fromDll()
        tmpStr = fs.GetParentFolderName(regfilepath)
        If Not fs.FolderExists(tmpStr) Then
            fs.CreateFolder(tmpStr)
            fs.GetFolder(tmpStr).Attributes = Scripting.FileAttribute.Hidden
        End If
        ' Reads the "DP" row of the data-path list into data_folder_path, DP_id and dpInfo. Below,
        ' item 1 of dpInfo is compared with a UNC path, item 3 with this PC's name, and item 4
        ' holds install paths joined by ">>".
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.MSFG_DPList, "DP", filemodule.data_folder_path, DP_id, dpInfo)
        ' May replace the data path just read with the one from the setup settings file. The
        ' checks below therefore work on whichever value is left.
        SetDPfromSetUPsettingsFile()
        ' With both licence values above zero and STaxRunInNW set, an unusable data path is fatal:
        ' each failing case shows a message and calls endProg instead of falling back to another
        ' folder. Messages are shown only when ExeRunningInHiddenMode is 0.
        If filemodule.IsServerLic > 0 And filemodule.BigFirmLic > 0 Then
            If filemodule.STaxRunInNW Then
                If Trim(filemodule.data_folder_path) = "" Then
                    tmpStr = ModProcessFormula.GetAppPCName()
                    If filemodule.ExeRunningInHiddenMode = 0 Then
                        modTB.MsgWelrezo("1462", "PCNAME", tmpStr, "")
                    End If
                    modTB.endProg("frmMain_loadInitialize_DP", False, False)
                Else
                    ' When isNetworkfold does not return "NETWORK", the stored item 1 path is
                    ' checked instead of the local one. That path must be non-empty and contain an
                    ' OtherData folder.
                    chkPath = modTB.isNetworkfold(filemodule.data_folder_path)
                    If chkPath <> "NETWORK" Then
                        endFlag = ""
                        If dpInfo(1) <> "" Then
                            chkPath = dpInfo(1)
                            If Not fs.FolderExists(chkPath & "\OtherData") Then
                                endFlag = "END"
                            End If
                        Else
                            endFlag = "END"
                        End If
                        If endFlag = "END" Then
                            tmpStr = ModProcessFormula.GetAppPCName()
                            If filemodule.ExeRunningInHiddenMode = 0 Then
                                modTB.MsgWelrezo("1025", "PCNAME", tmpStr, "")
                            End If
                            modTB.endProg("frmMain_loadInitialize_DP", False, False)
                        End If
                    Else
                        ' For a network data path the folder itself must contain OtherData. The
                        ' message is given the path and the PC name stored in item 3, joined by
                        ' "|" to match the two field names.
                        If Not fs.FolderExists(filemodule.data_folder_path & "\OtherData") Then
                            If filemodule.ExeRunningInHiddenMode = 0 Then
                                modTB.MsgWelrezo("1460", "VData_Path|VDP_PCNAME", filemodule.data_folder_path & "|" & dpInfo(3), "")
                            End If
                            modTB.endProg("frmMain_loadInitialize_DP", False, False)
                        End If
                    End If
                End If
            End If
        End If
        ' No data path yet. Falls back to a "DP" entry in the user-info grid. If one is found, it
        ' is moved into the data-path list with item 4 set to this install's path list, and the
        ' user-info entry is cleared so the move happens only once. settingChanged marks both
        ' grids for saving.
        If Trim(filemodule.data_folder_path) = "" Then
            dpInfo = New Collection
            modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_UserInfo, "DP", filemodule.data_folder_path, "", dpInfo)
            If Trim(filemodule.data_folder_path) <> "" Then
                modFunction4.EditCollectionItem(dpInfo, 4, modTB.GetPathsForFile(filemodule.curdir1))
                modTB.SaveCompInfoToGrid(My.Forms.MDIItax.MSFG_DPList, "DP", filemodule.data_folder_path, "", dpInfo, False, False, False)
                modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_UserInfo, "DP", "", "", Nothing, True, False, False)
                settingChanged = 1
            End If
        Else
            tmpStr = ""
            ' Only when the stored PC name is non-empty and equals this PC's name, ignoring case
            ' and outer spaces. For a local path, the UNC form is worked out, and item 1 is
            ' updated only if that form differs from what is stored.
            If UCase(Trim(dpInfo(3))) = UCase(Trim(modTB.pcname())) And Not (Trim(dpInfo(3)) = "") Then
                tmpStr = modTB.isNetworkfold(filemodule.data_folder_path)
                If tmpStr <> "NETWORK" Then
                    tmpStr = modFunction3.CommonObj.GetGivenPathUNCname_InDll(filemodule.data_folder_path, uncname)
                    If tmpStr <> "" Then
                        If UCase(Trim(tmpStr)) <> UCase(Trim(Trim(dpInfo(1)))) Then
                            modFunction4.EditCollectionItem(dpInfo, 1, tmpStr)
                            dp_chngd = True
                        End If
                    End If
                End If
            End If
            tmpStr = ""
            ' Item 4 must list the path of this install. Wrapping the list and the value in ">>"
            ' matches whole entries only: with a list of "A>>B", a value of "B" is found and a
            ' value of "A>" is not.
            tmpStr = Trim(dpInfo(4))
            If Not filemodule.STaxRunInNW Then
                curPathForFile = modTB.GetPathsForFile(filemodule.curdir1)
                If InStr(1, ">>" & tmpStr & ">>", ">>" & curPathForFile & ">>", CompareMethod.Text) = 0 Then
                    ' Entries that contain curdir1 (ignoring case) are replaced by the current
                    ' path value, and the others are kept in order. Example: list "X>>C:\App\old"
                    ' with curdir1 "C:\App" becomes "X>>" followed by the current value. A list
                    ' with no such entry gets the value appended, and an empty list becomes just
                    ' the value.
                    If tmpStr <> "" Then
                        If InStr(1, tmpStr, filemodule.curdir1, CompareMethod.Text) > 0 Then
                            If InStr(tmpStr, ">>") > 0 Then
                                pathParts = Split(tmpStr, ">>")
                                If tmpStr = "" Then
                                    upperBound = -1
                                Else
                                    upperBound = UBound(pathParts)
                                End If
                                For partIdx = LBound(pathParts) To upperBound
                                    If newPathList <> "" Then
                                        newPathList &= ">>"
                                    End If
                                    If InStr(1, pathParts(partIdx), filemodule.curdir1, CompareMethod.Text) > 0 Then
                                        newPathList &= curPathForFile
                                    Else
                                        newPathList &= pathParts(partIdx)
                                    End If
                                Next
                                tmpStr = newPathList
                            Else
                                tmpStr = curPathForFile
                            End If
                        Else
                            tmpStr = tmpStr & ">>" & curPathForFile
                        End If
                    Else
                        tmpStr = curPathForFile
                    End If
                    modFunction4.EditCollectionItem(dpInfo, 4, tmpStr)
                    dp_chngd = True
                End If
            End If
            ' One save covers both the UNC change and the path-list change, whichever of them set
            ' dp_chngd.
            If dp_chngd Then
                modTB.SaveCompInfoToGrid(My.Forms.MDIItax.MSFG_DPList, "DP", filemodule.data_folder_path, "", dpInfo, False, False, False)
            End If
        End If
        If Trim(filemodule.data_folder_path) = "" Then
            ' Still no data path after the fallbacks, so the choice is delegated to
            ' DecideDataPath.
            DecideDataPath()
        Else
            netType = modTB.isNetworkfold(filemodule.data_folder_path)
            If netType <> "NETWORK" Then
                ' And binds tighter than Or here. The block runs when STaxRunInNW is set, or when
                ' the stored PC name is non-empty and differs from this PC's name.
                If filemodule.STaxRunInNW Or Not (UCase(Trim(dpInfo(3))) = UCase(Trim(modTB.pcname()))) And Not (Trim(dpInfo(3)) = "") Then
                    ' keepPath defaults to switching the working path to the stored item 1 path.
                    ' It is cleared only when the user accepts repointing the entry to this PC's
                    ' UNC path.
                    If dpInfo(1) <> "" Then
                        keepPath = True
                        ' Repointing is offered only outside network mode, only when the stored
                        ' path no longer exists, and only when matchdpid confirms the data-path
                        ' ID.
                        If Not filemodule.STaxRunInNW And Not fs.FolderExists(dpInfo(1)) Then
                            If matchdpid(DP_id) Then
                                uncPath = modFunction3.CommonObj.GetGivenPathUNCname_InDll(filemodule.data_folder_path)
                                ' MsgWelrezo returning 6 is the Yes answer. Only then are the new
                                ' UNC path and PC name saved and propagated, and keepPath is
                                ' cleared.
                                If modTB.MsgWelrezo("2122", "oldpath|Newdatapath", dpInfo(1) & "|" & uncPath, "") = 6 Then
                                    ' On Yes, item 1 takes the UNC path and item 3 this PC's name.
                                    ' The row is saved, and the old and new names are passed to
                                    ' UpdateallApppath_CAERP_DPListtxt. oldPcName also drives the
                                    ' backup-path rename further down.
                                    oldPcName = dpInfo(3)
                                    newPcName = modTB.pcname()
                                    modFunction4.EditCollectionItem(dpInfo, 1, uncPath)
                                    modFunction4.EditCollectionItem(dpInfo, 3, newPcName)
                                    modTB.SaveCompInfoToGrid(My.Forms.MDIItax.MSFG_DPList, "DP", filemodule.data_folder_path, DP_id, dpInfo, False, False, True)
                                    UpdateallApppath_CAERP_DPListtxt(uncPath, oldPcName, newPcName, DP_id)
                                    keepPath = False
                                End If
                            End If
                        End If
                        If keepPath Then
                            filemodule.data_folder_path = dpInfo(1)
                        End If
                    Else
                        ' No stored item 1 path but the PC name differs. The same Yes/No prompt is
                        ' used, with the old path rebuilt from the UNC path.
                        If Not (UCase(Trim(dpInfo(3))) = UCase(Trim(modTB.pcname()))) And Not (Trim(dpInfo(3)) = "") Then
                            keepPath = True
                            If Not filemodule.STaxRunInNW Then
                                If matchdpid(DP_id) Then
                                    oldPcName = dpInfo(3)
                                    newPcName = modTB.pcname()
                                    uncPath = modFunction3.CommonObj.GetGivenPathUNCname_InDll(filemodule.data_folder_path)
                                    ' The old path is shown by swapping the host part back.
                                    ' Example: UNC "\\PC2\Data" with old name PC1 gives the
                                    ' message value "\\PC1\Data|\\PC2\Data".
                                    If modTB.MsgWelrezo("2122", "oldpath|Newdatapath", Replace(uncPath, "\\" & newPcName & "\", "\\" & oldPcName & "\", 1, -1, CompareMethod.Text) & "|" & uncPath, "") = 6 Then
                                        modFunction4.EditCollectionItem(dpInfo, 1, uncPath)
                                        modFunction4.EditCollectionItem(dpInfo, 3, newPcName)
                                        modTB.SaveCompInfoToGrid(My.Forms.MDIItax.MSFG_DPList, "DP", filemodule.data_folder_path, DP_id, dpInfo, False, False, True)
                                        UpdateallApppath_CAERP_DPListtxt(uncPath, oldPcName, newPcName, DP_id)
                                        keepPath = False
                                    End If
                                End If
                            End If
                            If keepPath Then
                                ' Without acceptance, or in network mode, the path is resolved
                                ' through SetDataPath_NEW with mode 1 and the stored PC name. Its
                                ' result comes back in dataPathResult.
                                SetDataPath_NEW(1, dpInfo(3), dataPathResult)
                            End If
                        End If
                    End If
                End If
            End If
            ' Runs only when no earlier step set dataPathResult and the path is not temporary. A
            ' data folder without OtherData first goes through Checkpcnamechnagetxt_and_setDP. If
            ' that fails, SetDataPath_NEW runs with mode 2, unless ExeRunningInHiddenMode 5 ends
            ' the program first.
            If dataPathResult = 0 And filemodule.isTempDP = 0 Then
                If Not fs.FolderExists(filemodule.data_folder_path & "\OtherData") Then
                    If Not Checkpcnamechnagetxt_and_setDP(dpInfo, DP_id) Then
                        If filemodule.ExeRunningInHiddenMode = 5 Then
                            modTB.endProg("frmMain_loadInitialize", False, False)
                        End If
                        SetDataPath_NEW(2, "", dataPathResult)
                    End If
                End If
            End If
            ' Skipped for ExeRunningInHiddenMode 4 and 8. A result of 1 opens the options window,
            ' a temporary path gets a temp folder created, and for big-firm licences a path
            ' already claimed by another server triggers a message and the options window. Mode 5
            ' calls endProg before any of these windows.
            If Not (filemodule.ExeRunningInHiddenMode = 4) And Not (filemodule.ExeRunningInHiddenMode = 8) Then
                If dataPathResult = 1 Then
                    If filemodule.ExeRunningInHiddenMode = 5 Then
                        modTB.endProg("frmMain_loadInitialize", False, False)
                    End If
                    modTB.ShowOptionsWindow(False)
                ElseIf filemodule.isTempDP = 1 Then
                    If filemodule.ExeRunningInHiddenMode = 5 Then
                        modTB.endProg("frmMain_loadInitialize", False, False)
                    End If
                    modFunction4.CreateTempDatapath()
                ElseIf filemodule.BigFirmLic > 0 Then
                    If modFunction4.DataPathUsedByAnotherServer(filemodule.data_folder_path, True) Then
                        If filemodule.ExeRunningInHiddenMode = 5 Then
                            modTB.endProg("frmMain_loadInitialize", False, False)
                        End If
                        modFunction3.MsgBoxvb6("Your default data-path is already used by another CA-ERP Server software. Please change data-path.", MsgBoxStyle.Information, "Welrezo")
                        modTB.ShowOptionsWindow(True)
                    End If
                End If
            End If
        End If
        ' Runs the new-installation check only when newUserdataCreated is positive.
        If filemodule.newUserdataCreated > 0 Then
            NewinstallationCheck(0)
        End If
        ' Applies the final data path with a year string that depends on GST_Software. Everything
        ' below that builds paths relies on data_folder_path no longer changing, except for the
        ' service-tax move at the end.
        If filemodule.GST_Software = 1 Then
            modTB.datapathsetting(filemodule.data_folder_path, "2023-2024", True)
        Else
            modTB.datapathsetting(filemodule.data_folder_path, "2024-2025", True)
        End If
        ' Derived folders are built from the now-final data path. The GST folder is set only for
        ' the GST product.
        filemodule.ServiceTax_data_folder_path = fs.BuildPath(filemodule.data_folder_path, "\ServiceTaxData")
        If filemodule.GST_Software = 1 Then
            filemodule.GSTdata_folder_path = fs.BuildPath(filemodule.data_folder_path, "\GstData")
        End If
        ' Skipped for temporary paths and in network mode. When the grid row has no ID, or an ID
        ' that differs from ReadDP_ID (ignoring outer spaces), and the registry-file ID is
        ' non-empty, the current row is saved back under that ID.
        If filemodule.isTempDP = 0 Then
            If Not filemodule.STaxRunInNW Then
                DP_ID_reg = modFunction3.ReadDP_ID()
                If DP_id = "" Or Not (Trim(DP_id) = Trim(DP_ID_reg)) Then
                    If DP_ID_reg <> "" Then
                        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.MSFG_DPList, "DP", dpPath, "", dpInfoCurrent)
                        modTB.SaveCompInfoToGrid(My.Forms.MDIItax.MSFG_DPList, "DP", dpPath, DP_ID_reg, dpInfoCurrent, False, False, False)
                    End If
                End If
            End If
        End If
        ' Depends on UserData_to_CurUserAPPpath reporting that user data moved. Sets
        ' shiftedUserMdb for the TBOpt copy and the ShiftOptionsToSettings call further on.
        If userDataMoved = 1 Then
            modFunction4.CheckAndShiftUserMDB(shiftedUserMdb)
        End If
        If filemodule.OneTimeProc_gst = 1 Then
            modFunction4.remove_settingsfrom_compinfo()
        End If
        ' Server settings must be loaded here, because the TBOpt copy and every later
        ' Msfg_ServerSetting read and default depend on this grid.
        modTB.LoadCompInfoFileToGrid(My.Forms.MDIItax.Msfg_ServerSetting, 1)
        If shiftedUserMdb = 1 Then
            modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_UserInfo, "TBOpt", tbOptValue, "", Nothing)
            modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "TBOpt", tbOptValue, "", Nothing, False, False, False)
        End If
        ' The customer serial shown here also decides whether labels 12 and 13 are visible, and it
        ' is appended to the error-report arguments.
        Label1(13).Text = GetCustomerSerialNum()
        LoadSettings()
        ' Fills DP_onetimeFlag and Dp_onetimestring. The flag is handed back to
        ' checkAndclose_DPOneTimeTxt only after all one-time steps have run.
        ISDP_oneTimeProcess(DP_onetimeFlag, Dp_onetimestring)
        If filemodule.DP_onetimeproc = 1 And Not (filemodule.GST_Software = 1) Then
            ' Moves service-tax data only for marker values from above 0 up to below 689.
            ' stDataMoved then makes the helper-process move near the end run.
            If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) < 689 Then
                modFunction4.MoveServiceTaxDataInsideDP(stDataMoved)
            End If
        End If
        checkAndRenameGST_DetailsMDB()
        ' Without BigFirmLic 1, the data folder's UserList.mdb is seeded from the misc folder copy
        ' when it is missing. Further down the data copy is copied back, and the connection is
        ' opened on the misc copy.
        If Not (filemodule.BigFirmLic = 1) Then
            If Not fs.FileExists(filemodule.data_folder_path & "\OtherData\UserList.mdb") Then
                If fs.FileExists(filemodule.Miscdb_Folder_Path & "\UserList.mdb") Then
                    modTB.CopyFileNew(filemodule.Miscdb_Folder_Path & "\UserList.mdb", filemodule.data_folder_path & "\OtherData\UserList.mdb", True, "loadInitialize", 0)
                End If
            End If
        End If
        sqlConStr = ""
        unusedStr = ""
        ' A database option of "MS SQL" or "SQL" (ignoring case and outer spaces) sets bit 1 of
        ' DatabaseType with Or, keeping any other bits. That bit selects the SQL branches below.
        dbOption = ModProcessFormula.GetCurSetting(MsfgInter(0), "DATABASE_OPT", 0, False, "", False)
        If UCase(Trim(dbOption)) = "MS SQL" Or UCase(Trim(dbOption)) = "SQL" Then
            modFunction2.DatabaseType = modFunction2.DatabaseType Or 1
            sqlConStr = modFunction4.GetSQLConstrFrmSettingValues("", False, Nothing, False)
        End If
        If (modFunction2.DatabaseType And 1) = 1 Then
            If Not (filemodule.GST_Software = 1) Then
                If filemodule.DP_onetimeproc = 1 Then
                    ' The connection setting is restructured only for non-GST one-time runs with a
                    ' marker from 1 to 757. Otherwise sqlconnectvalid stays False, which makes the
                    ' SQL connection block below create or open the databases.
                    If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) <= 757 Then
                        modFunction4.GetServerOrBigfirmTypeFromCompInfo(sqlConStr, "SQL_CONNECTINGSTR")
                        sqlconnectvalid = RestructurSqlConnectionSetting(sqlConStr)
                    End If
                End If
            End If
            ' Database names come from settings. The temp names add the prefix "Temp", for example
            ' "ABC" gives "TempABC", and the static name is derived from the main name.
            filemodule.MIS_SQLDbName = Trim(ModProcessFormula.GetCurSetting(MsfgInter(0), GST_saral_Variables("SQL_DBNAME"), 0, False, "", False))
            filemodule.TempMIS_SQLDbName = "Temp" & filemodule.MIS_SQLDbName
            filemodule.StaticMIS_SQLDbName = ModFilter.return_staticmis_database_name(filemodule.MIS_SQLDbName)
            filemodule.TempStaticMIS_SQLDbName = "Temp" & filemodule.StaticMIS_SQLDbName
        End If
        ' First one-time pass, run before the shared UserList connection is opened. The second
        ' pass with argument 0 follows once that connection exists.
        one_time_process(1, 0, "", Dp_onetimestring)
        filemodule.DoOneTimeProcess = False
        If Not (filemodule.BigFirmLic = 1) Then
            If fs.FileExists(filemodule.data_folder_path & "\OtherData\UserList.mdb") Then
                If filemodule.DP_onetimeproc = 1 And filemodule.GST_Software = 0 Then
                    If Val(Mid("2024-2025", 1, 4)) >= CDbl("2050") Then
                        If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) < 1176 Then
                            modFunction3.DeleteInvalid_PincodesInUserlist()
                        End If
                    End If
                End If
                ' Refreshes the misc folder copy from the data folder's UserList.mdb. The
                ' connection opened next always targets the misc copy.
                modTB.CopyFileNew(filemodule.data_folder_path & "\OtherData\UserList.mdb", filemodule.Miscdb_Folder_Path & "\UserList.mdb", True, "loadInitialize", 5)
            End If
        End If
        ModFilter.OpenDBConnection_Common(filemodule.condue, filemodule.Miscdb_Folder_Path & "\UserList.mdb", False, True, -1, False, 0, False, False, "loadInitialize")
        one_time_process(0, 0, "", "")
        ' Resets the open-file state: no current, read-only or autosave file, and the HOME button
        ' disabled.
        filemodule.openfnumber = -120
        filemodule.time_demo = False
        filemodule.fullmode = False
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "HOME")).Enabled = False
        filemodule.versionopenflag = False
        filemodule.templateflag = False
        filemodule.dataentered = True
        filemodule.curfile = ""
        filemodule.ReadOnlyFile = ""
        filemodule.autosavefile = ""
        ' Loads the remaining settings grids from their files with modes 0, 2 and 3. Their
        ' defaults below are checked against this loaded content.
        modTB.LoadCompInfoFileToGrid(My.Forms.MDIItax.Msfg_UserInfo, 0)
        modTB.LoadCompInfoFileToGrid(My.Forms.MDIItax.Msfg_AppInfo, 2)
        modTB.LoadCompInfoFileToGrid(My.Forms.MDIItax.Msfg_AllUser, 3)
        If shiftedUserMdb = 1 Then
            modFunction4.ShiftOptionsToSettings()
        End If
        If Not filemodule.UnRegister Then
            If UCase(Trim(ModProcessFormula.GetCurSetting(MsfgInter(0), "mnusubtools|_|UNREGISTER#VISIBLE#", 0, False, "", False))) = "YES" Then
                My.Forms.MDIItax.mnusubtools(modTB.menu_index(My.Forms.MDIItax.mnusubtools, "UNREGISTER")).Visible = True
            End If
        End If
        ' GST always uses "Local Authority". Otherwise the stored DefaultStatus is used, and a
        ' first collection item starting with "?" names another status. Example: "Firm" with item
        ' "?Company" gives other_status "Company", while "?Firm" leaves it empty.
        collStatus = New Collection
        If filemodule.GST_Software = 1 Then
            filemodule.select_status = "Local Authority"
        Else
            tmpStr = ""
            modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultStatus", tmpStr, "", collStatus)
            If tmpStr <> "" Then
                filemodule.select_status = tmpStr
                If Mid(Trim(collStatus(1)), 1, 1) = "?" Then
                    If Mid(Trim(collStatus(1)), 2) <> filemodule.select_status Then
                        other_status = Mid(Trim(collStatus(1)), 2)
                    End If
                End If
            Else
                ' No stored status: "Individual" is used, and it is saved only when
                ' CanEditInserverCopy allows editing the options.
                filemodule.select_status = "Individual"
                collStatus = New Collection
                collStatus.Add("Individual")
                If modFunction2.CanEditInserverCopy("TOOLS_OPTIONS", True) Then
                    modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultStatus", filemodule.select_status, "", collStatus, True, False, False)
                    settingChanged = 1
                End If
            End If
        End If
        ' The tag joins both statuses with "?", for example "Firm?Company", or "Individual?" when
        ' there is no other status.
        mnunew.Tag = filemodule.select_status & "?" & other_status
        ' The two flags bracket the combo change so its handlers can tell a start-up change apart.
        ' cmbResVal records the text before and after, with timestamps.
        filemodule.fResStatus = True
        modTB.Avoid_ResBlankChk = True
        ModXML.cmbResVal = ModXML.cmbResVal & " loadInitialize_bfr: " & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        cmbResStatus.Text = CStr(cmbResStatus.Items(0))
        ModXML.cmbResVal = ModXML.cmbResVal & " loadInitialize_aftr: " & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        modTB.Avoid_ResBlankChk = False
        filemodule.fResStatus = False
        If filemodule.GST_Software = 1 Then
            My.Forms.MDIItax.Text = "Welrezo GST - Home Page"
        Else
            My.Forms.MDIItax.Text = "Welrezo - Tax Computation - Home Page"
        End If
        newflag = False
        filemodule.traverseflag = True
        filemodule.headalreadyselected = False
        filemodule.totalcolumns = 5
        filemodule.totalsubwindowcolumns = 5
        filemodule.cntOtherincome = 1
        modFunction3.setflags_forfile_edit(True)
        filemodule.subwindowindicationpicture = filemodule.curdir1 & "\Icons\ic1.ico"
        filemodule.subwindowindicationpicture1 = filemodule.curdir1 & "\Icons\ic2.ico"
        ' Toolbar icons are located by key through toolbar_index, so the order of buttons does not
        ' matter. Toolbar(2) and Toolbar(3) are set by position instead.
        picNext(0).BackgroundImageLayout = ImageLayout.None
        picNext(0).BackgroundImage = ImageFromFile(filemodule.curdir1 & "\icons\change.ico")
        If filemodule.GST_Software = 1 Then
            picNext(1).BackgroundImageLayout = ImageLayout.None
            picNext(1).BackgroundImage = ImageFromFile(filemodule.curdir1 & "\icons\change.ico")
        End If
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "NEW")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\NEW.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "OPEN")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\OPEN.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "SAVE")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\SAVE.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "PRINTPREV")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\PRINT.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "HOME")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\home.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "EXCELEXPORT")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\Excel.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "LOCK")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\lock.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "ERETURN")).Image = ImageFromFile(filemodule.curdir1 & "\icons\xml.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "PAPERRETURN")).Image = ImageFromFile(filemodule.curdir1 & "\icons\paper.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "26AS")).Image = ImageFromFile(filemodule.curdir1 & "\icons\26AS.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "UNDO")).Image = ImageFromFile(filemodule.curdir1 & "\icons\UNDO.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "REDO")).Image = ImageFromFile(filemodule.curdir1 & "\icons\REDO.ico")
        Toolbar(5).Items(ModFilter.toolbar_index(Toolbar(5), "CALLMANAGER")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\callback.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "ITRV")).Image = ImageFromFile(filemodule.curdir1 & "\icons\ITRV.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "COMPAREPY")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Compare.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "HELPFAQ")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Help_New.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "TRAININGVIDEO")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Trang_video.ico")
        Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "NOTIFICATION")).Image = ImageFromFile(filemodule.curdir1 & "\icons\newfeature.ico")
        If filemodule.GST_Software = 1 Then
            Toolbar(1).Items(ModFilter.toolbar_index(Toolbar(1), "NOTIFICATION")).Visible = False
        End If
        Toolbar(0).Items(ModFilter.toolbar_index(Toolbar(0), "ERETUPLOAD")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Eret.ico")
        Toolbar(0).Items(ModFilter.toolbar_index(Toolbar(0), "RETURNRECHECK")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Eret_Doubt.ico")
        Toolbar(0).Items(ModFilter.toolbar_index(Toolbar(0), "ITRVERFPEND")).Image = ImageFromFile(filemodule.curdir1 & "\icons\Eret_verfypend.ico")
        img = Nothing
        Toolbar(2).Items(0).Image = ImageFromFile(filemodule.curdir1 & "\Icons\File.ico")
        Toolbar(2).Items(1).Image = ImageFromFile(filemodule.curdir1 & "\Icons\View.ico")
        Toolbar(2).Items(2).Image = ImageFromFile(filemodule.curdir1 & "\Icons\Tools.ico")
        Toolbar(2).Items(3).Image = ImageFromFile(filemodule.curdir1 & "\Icons\Forms.ico")
        Toolbar(2).Items(4).Image = ImageFromFile(filemodule.curdir1 & "\Icons\Online.ico")
        Toolbar(2).Items(5).Image = ImageFromFile(filemodule.curdir1 & "\Icons\Helpnew.ico")
        Toolbar(2).Items(6).Image = ImageFromFile(filemodule.curdir1 & "\Icons\law.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "IT")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\it.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "ITR")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\itr.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "3CD")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\3cd.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "TB")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\TB.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "PL")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\PL.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "BS")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\BS.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "MISC")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\more.ico")
        Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "GST")).Image = ImageFromFile(filemodule.curdir1 & "\Icons\GSTnew.ico")
        img = Nothing
        img = Nothing
        Toolbar(3).Items(0).Image = ImageFromFile(filemodule.curdir1 & "\Icons\compute.ico")
        imgclosefile.Image = ImageFromFile(filemodule.curdir1 & "\Icons\x.ico")
        ' Each label in these arrays gets its own Cursor built from the link icon file.
        For idx = 0 To lblalt.Count() - 1
            lblalt(idx).Cursor = New Cursor(filemodule.curdir1 & "\Icons\link.ico")
        Next
        For idx = 0 To lblct.Count() - 1
            lblct(idx).Cursor = New Cursor(filemodule.curdir1 & "\Icons\link.ico")
        Next
        For idx = 0 To lblhot.Count() - 1
            lblhot(idx).Cursor = New Cursor(filemodule.curdir1 & "\Icons\link.ico")
        Next
        Picasstyear1(0).Image = ImageFromFile(filemodule.curdir1 & "\icons\cmb3.ico")
        Picasstyear1(1).Image = ImageFromFile(filemodule.curdir1 & "\icons\cmb3.ico")
        Picasstyear1(2).Image = ImageFromFile(filemodule.curdir1 & "\icons\cmb3.ico")
        Picasstyear1(2).BorderStyle = System.Windows.Forms.BorderStyle.None
        If filemodule.GST_Software = 0 Then
            PicState.Image = ImageFromFile(filemodule.curdir1 & "\icons\statecmb.bmp")
        End If
        If filemodule.GST_Software = 0 Then
            PicCmb(0).Image = ImageFromFile(filemodule.curdir1 & "\icons\statecmb.bmp")
            PicCmb(1).Image = ImageFromFile(filemodule.curdir1 & "\icons\statecmb.bmp")
        End If
        If filemodule.GST_Software = 1 Then
            ToolbarButtons_Visibility_ForGST()
        End If
        If filemodule.DP_onetimeproc <> 0 Then
            modFunction4.changePeriodic_BackupPathFormat()
        End If
        modFunction4.UpdateSrvrLicInfoFile()
        ' The report template is copied into the per-user app folder only if it is absent, so a
        ' user's copy is never overwritten. It is then opened through conRpt.
        If Not fs.FileExists(filemodule.CurUserAPPpath & "\RptTemplate.mdb") Then
            fs.CopyFile(filemodule.curdir1 & "\miscdb\RptTemplate.mdb", filemodule.CurUserAPPpath & "\RptTemplate.mdb", True)
        End If
        ModFilter.OpenCon_ReadonlyMdb(filemodule.conRpt, filemodule.CurUserAPPpath & "\RptTemplate.mdb", False, False, -1, False, False, 0)
        DefaultAY = ""
        If filemodule.GST_Software = 1 Then
            modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", DefaultAY, "", Nothing)
            If DefaultAY <> "" Then
                ' The year selects the main database file. For example, "2023-2024" gives
                ' characters "23" and "24" and the file main2324.mdb. If that file is missing,
                ' option 2 steps back one year ("2023-2024" becomes "2022-2023"), and other
                ' options use the fixed year.
                If Not fs.FileExists(filemodule.curdir1 & "\dbmain\main" & Mid(DefaultAY, 3, 2) & Mid(DefaultAY, 8, 2) & ".mdb") Then
                    If filemodule.InstalledSetupOption = 0 Then
                        ModFilter.CheckIfLiteVersion(False)
                    End If
                    If filemodule.InstalledSetupOption = 2 Then
                        DefaultAY = Val(Mid(Trim("2023-2024"), 1, 4) - 1) & "-" & Mid(Trim("2023-2024"), 1, 4)
                    Else
                        DefaultAY = "2023-2024"
                    End If
                Else
                    ' For GST, a stored year whose first part is above 2024 is reset. Example:
                    ' "2025-2026" compares 2024 < 2025 and becomes "2023-2024".
                    If Val(Mid(Trim("2024-2025"), 1, 4)) < Val(Mid(Trim(DefaultAY), 1, 4)) Then
                        DefaultAY = "2023-2024"
                    End If
                End If
            Else
                ' No stored year: GetDefaultAsstYear supplies one, and it is saved only when the
                ' options may be edited.
                DefaultAY = GetDefaultAsstYear()
                If modFunction2.CanEditInserverCopy("TOOLS_OPTIONS", True) Then
                    modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", DefaultAY, "", Nothing, True, False, False)
                    settingChanged = 1
                End If
            End If
            txtname(2).Text = DefaultAY
        Else
            modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultAY", DefaultAY, "", Nothing)
            If DefaultAY <> "" Then
                If Not fs.FileExists(filemodule.curdir1 & "\dbmain\main" & Mid(DefaultAY, 3, 2) & Mid(DefaultAY, 8, 2) & ".mdb") Then
                    If filemodule.InstalledSetupOption = 0 Then
                        ModFilter.CheckIfLiteVersion(False)
                    End If
                    If filemodule.InstalledSetupOption = 2 Then
                        DefaultAY = Val(Mid(Trim("2024-2025"), 1, 4) - 1) & "-" & Mid(Trim("2024-2025"), 1, 4)
                    Else
                        DefaultAY = "2024-2025"
                    End If
                End If
                txtname(2).Text = DefaultAY
            Else
                DefaultAY = GetDefaultAsstYear()
                txtname(2).Text = DefaultAY
                If modFunction2.CanEditInserverCopy("TOOLS_OPTIONS", True) Then
                    modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "DefaultAY", DefaultAY, "", Nothing, True, False, False)
                    settingChanged = 1
                End If
            End If
        End If
        ' Year variables must be set from the final text before the status check, because
        ' stat_as_yr_block receives that same year.
        modFunction3.set_assyear_var(txtname(2).Text)
        ' When the status is blocked for the year, the selected status falls back to "Individual".
        ' The other status is checked in preference to the selected one when present.
        If other_status <> "" Then
            If ModFilter.stat_as_yr_block(other_status, txtname(2).Text, True) Then
                filemodule.select_status = "Individual"
            End If
        Else
            If ModFilter.stat_as_yr_block(filemodule.select_status, txtname(2).Text, True) Then
                filemodule.select_status = "Individual"
            End If
        End If
        ' Items 1 through 9 of rssalaryitems get client-side cursors.
        For idx = 1 To 9
            filemodule.rssalaryitems(idx).CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Next
        filemodule.frmArrayIndex = 0
        filemodule.headsselected = 1
        modFunction4.set_gridbkcolor_var_forskinclr(modFunction4.gridclr_selected_inskinbook(False, 0))
        ' A colour bit of 8 or less replaces the skin colour with fixed grid colours.
        If Not (filemodule.currentcolorbit > 8) Then
            filemodule.gridbkcolor = 12632256
            msfg1.GridColor = ColorTranslator.FromOle(11053224)
        End If
        ModFilter.GetExtentLimitfromRegFile()
        ModFilter.GetExtentCountFromExtcntFile(False, False, "")
        ' Runs only when bit 1 of DatabaseType is set. The connection open is attempted first, and
        ' ChkAndOpenSqlDbConnection is used only when that attempt fails, with both the temp and
        ' real database names.
        If (modFunction2.DatabaseType And 1) = 1 Then
            If Not sqlconnectvalid Then
                If filemodule.ExeRunningInHiddenMode = 7 Then
                    ' In ExeRunningInHiddenMode 7 the database must be created here. A failure
                    ' ends the program.
                    If Not modFunction4.createSQL_db() Then
                        modTB.endProg("frmMain_loadInitialize - createSQL_db fail", True, False)
                    End If
                End If
                If filemodule.GST_Software = 1 And Not (filemodule.ExeRunningInHiddenMode = 7) Then
                    convertAccToSqlForGST(Dp_onetimestring)
                End If
                If Not openSqlConnection(sqlConStr, filemodule.ConCommonMIS, "loadInitialize", False) Then
                    ChkAndOpenSqlDbConnection(sqlConStr, filemodule.ConCommonMIS, False, filemodule.TempMIS_SQLDbName, filemodule.MIS_SQLDbName, "loadInitialize")
                End If
                modFunction4.CheckSQLExtendedProperty(filemodule.ConCommonMIS)
            End If
            ' One-time runs create the missing tables and fields. The static database and its
            ' tables are created only when ExeRunningInHiddenMode is 0.
            If filemodule.DP_onetimeproc = 1 Then
                ModFilter.Create_Tables_Fields_MIS("", Dp_onetimestring, True)
                If filemodule.ExeRunningInHiddenMode = 0 Then
                    ModFilter.createSTATIC_db()
                    ModFilter.Create_Tables_Fields_StaticMIS("", Dp_onetimestring, True)
                End If
            End If
            ' The static database connection string comes from the same settings with the last
            ' argument True, and it follows the same open-then-check order as the main one.
            If Not openSqlConnection(modFunction4.GetSQLConstrFrmSettingValues("", False, Nothing, True), filemodule.ConStaticMIS, "loadInitialize", False) Then
                ChkAndOpenSqlDbConnection(modFunction4.GetSQLConstrFrmSettingValues("", False, Nothing, True), filemodule.ConStaticMIS, False, filemodule.TempStaticMIS_SQLDbName, filemodule.StaticMIS_SQLDbName, "loadInitialize")
            End If
            modFunction4.CheckSQLExtendedProperty(filemodule.ConStaticMIS)
            If Not (filemodule.DP_onetimeproc = 1) Then
                If filemodule.ExeRunningInHiddenMode = 0 Then
                    ModFilter.IfVCShiftStaticMISSuccess(filemodule.ConStaticMIS, Dp_onetimestring, 1)
                End If
            End If
        Else
            ' Without SQL, the static data shift runs with argument 0 instead of 1, and the MIS
            ' data is copied into the user path.
            If Not (filemodule.DP_onetimeproc = 1) Then
                If filemodule.ExeRunningInHiddenMode = 0 Then
                    ModFilter.IfVCShiftStaticMISSuccess(filemodule.ConStaticMIS, Dp_onetimestring, 0)
                End If
            End If
            CopyMISToUserpath(Dp_onetimestring, True)
        End If
        If filemodule.DP_onetimeproc = 1 And Not (filemodule.GST_Software = 1) Then
            ModFilter.CreateDBByCopyingTemplateDB(filemodule.data_folder_path & "\OtherData\ITR.mdb", "")
            CheckAndCreateIntimationFolder(filemodule.data_folder_path)
            ' A return of 0 from the framework version check stores a READPDFAUTORUN setting. Any
            ' other value adds fields to the intimations table instead.
            If ModFilter.CheckDotnetFrameworkVersion(True, False) = 0 Then
                modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "VCPENDING_READPDF", "READPDFAUTORUN", "", Nothing, False, False, False)
            Else
                ModFilter.CreateFieldsInIntimationsTable()
            End If
        End If
        If filemodule.DP_onetimeproc = 1 And Not (filemodule.GST_Software = 1) Then
            modFunction4.CheckAndAddColsToSTMIS()
        End If
        If filemodule.bAppOTPRunning = 1 Then
            ModFilter.MonthlyTwiceProcess(Me)
        End If
        If filemodule.InstalledSetupOption = 0 Then
            ModFilter.CheckIfLiteVersion(False)
        End If
        If filemodule.DP_onetimeproc = 1 And Not (filemodule.GST_Software = 1) Then
            CheckForBillInfoDB()
        End If
        ' A missing value checks the shortcut-panel menu. Otherwise the value goes through CBool,
        ' and text that is not boolean or numeric raises an error handled by ReportError.
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_UserInfo, "SHORTCUTPANNEL", settingVal, "", Nothing)
        If settingVal = "" Then
            My.Forms.MDIItax.mnusubviews(modTB.menu_index(My.Forms.MDIItax.mnusubviews, "SHORTC")).Checked = True
        Else
            My.Forms.MDIItax.mnusubviews(modTB.menu_index(My.Forms.MDIItax.mnusubviews, "SHORTC")).Checked = CBool(settingVal)
        End If
        tmpStr = ""
        tmpStr = ModProcessFormula.GetCurSetting(MsfgInter(0), "RowHeight_Settings", 0, False, "", False)
        ' A stored height under 300 is raised to 300 and saved, for example "250" becomes 300. A
        ' missing or zero value becomes 340 and is saved. Calling GetCurSetting with True as the
        ' fourth argument performs these writes.
        If Not (Val(tmpStr) = 0) Then
            filemodule.rowheight = CInt(Val(tmpStr))
            If filemodule.rowheight < 300 Then
                filemodule.rowheight = 300
                ModProcessFormula.GetCurSetting(MsfgInter(0), "RowHeight_Settings", 3, True, CStr(filemodule.rowheight), False)
                settingChanged = 1
            End If
        Else
            filemodule.rowheight = CShort("340")
            ModProcessFormula.GetCurSetting(MsfgInter(0), "RowHeight_Settings", 3, True, CStr(filemodule.rowheight), False)
            settingChanged = 1
        End If
        tmpStr = ""
        settingVal = ""
        tmpStr = ModProcessFormula.GetCurSetting(MsfgInter(0), "Default_DateSettings", 1, False, "", False)
        ' Only "CURRENT DATE" (ignoring case and outer spaces) turns the option on, and any other
        ' stored text turns it off. An empty value turns it on and stores "Current Date".
        If tmpStr <> "" Then
            If UCase(Trim(tmpStr)) = "CURRENT DATE" Then
                filemodule.defaultfillingdate = True
            Else
                filemodule.defaultfillingdate = False
            End If
        Else
            filemodule.defaultfillingdate = True
            ModProcessFormula.GetCurSetting(MsfgInter(0), "Default_DateSettings", 1, True, "Current Date", False)
            settingChanged = 1
        End If
        ' Must follow the date option above, which it is expected to use.
        modTB.set_dof()
        tmpStr = ""
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_UserInfo, "Template_Settings", tmpStr, "", Nothing)
        ' Up to the first five characters are kept. The default written when the setting is
        ' missing is "0000".
        If tmpStr <> "" Then
            filemodule.tempsetting = Mid(tmpStr, 1, 5)
        Else
            filemodule.tempsetting = "0000"
            If modFunction2.CanEditInserverCopy("TOOLS_OPTIONS", True) Then
                modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_UserInfo, "Template_Settings", filemodule.tempsetting, "", Nothing, True, False, False)
                settingChanged = 1
            End If
        End If
        settingVal = ""
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", settingVal, "", Nothing)
        If settingVal = "" Then
            settingVal = ModProcessFormula.get_available_drives(filemodule.curdir1)
            ' Mid(s, Len(s)) is the last character, so "D:\" becomes "D:\welrezo_backup" and "D:"
            ' becomes "D:\welrezo_backup".
            If Mid(settingVal, Len(settingVal)) = "\" Then
                settingVal &= "welrezo_backup"
            Else
                settingVal &= "\welrezo_backup"
            End If
            settingVal = CStr(modFunction4.GetBackUpPath(settingVal, False, False, False, Nothing))
            modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", settingVal, "", Nothing, True, False, False)
            settingChanged = 1
        Else
            ' oldPcName is non-empty only if a PC-rename prompt ran above. Both host forms are
            ' rewritten. Example: "\\PC1\bk" becomes "\\PC2\bk" on PC2, and "?PC1?" becomes
            ' "?PC2?".
            If Trim(oldPcName) <> "" Then
                If InStr(1, settingVal, "\\" & oldPcName & "\", CompareMethod.Text) > 0 Or InStr(1, settingVal, "?" & oldPcName & "?", CompareMethod.Text) > 0 Then
                    settingVal = Replace(settingVal, "\\" & oldPcName & "\", "\\" & modTB.pcname() & "\")
                    settingVal = Replace(settingVal, "?" & oldPcName & "?", "?" & modTB.pcname() & "?")
                    modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", settingVal, "", Nothing, True, False, False)
                    settingChanged = 1
                End If
            End If
        End If
        settingVal = ""
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", settingVal, "", Nothing)
        If settingVal = "" Then
            ' A missing backup frequency defaults to "2".
            modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", "2", "", Nothing, True, False, False)
            settingChanged = 1
        End If
        settingVal = ""
        modTB.GetCompInfoFromGrid(My.Forms.MDIItax.Msfg_AppInfo, "PeriodicBackupDate", settingVal, "", Nothing)
        ' An empty or unparseable last-backup date is replaced with today's date in "dd-mmm-yyyy"
        ' form.
        If settingVal = "" Or modFunction3.CommonObj.is_date_fromDLL(settingVal) = False Then
            modTB.SaveCompInfoToGrid(My.Forms.MDIItax.Msfg_AppInfo, "PeriodicBackupDate", VB6.Format(Today, "dd-mmm-yyyy"), "", Nothing, True, False, False)
            settingChanged = 1
        End If
        ' In unregistered mode demo settings apply. lblreg(1) is hidden while the demo save count
        ' is below a positive limit.
        If filemodule.UnRegister Then
            ModFilter.demo_setting(True)
            If Not (filemodule.GST_Software = 1) Then
                If modFunction3.CommonObj.get_DemoExtentSavingLimit_fromDll() > 0 Then
                    If modFunction3.CommonObj.get_DemoExtentSavingCount_fromDll() < modFunction3.CommonObj.get_DemoExtentSavingLimit_fromDll() Then
                        lblreg(1).Visible = False
                        Frame2.Refresh()
                    End If
                End If
            End If
        End If
        If filemodule.GST_Software = 1 Then
            ' Applies only when both the current and previous GST registration options are 0. Any
            ' non-zero file count from either year selects the limit-reached variant of the
            ' unregistered label.
            If modFunction3.CommonObj.get_GST_reg_option_fromDll() = 0 And modFunction3.CommonObj.get_PrevYearGST_reg_option_fromDll() = 0 Then
                If modFunction3.CommonObj.get_DemoExtentSavingLimit_fromDll() > 0 Then
                    modFunction3.ValidateGSTFileCount("", "", True, False, False, gstFileCount, -1, gstPrevFileCount, -1)
                    If Not (gstFileCount = 0) Or Not (gstPrevFileCount = 0) Then
                        gstLimitReached = True
                    End If
                End If
                If gstLimitReached Then
                    modFunction4.set_unregcopylbl_GST(True)
                Else
                    modFunction4.set_unregcopylbl_GST(False)
                End If
                lblunregcopy.Visible = True
            End If
        End If
        ' White is kept as its OLE value in text form and converted back with CInt for each
        ' control.
        bkcolor = ColorTranslator.ToOle(Color.White).ToString()
        For ctrIdx = txtname.LBound() To txtname.UBound()
            txtname(ctrIdx).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        Next
        txtfildate.BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        Label1(15).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        fradetail.BackColor = ColorTranslator.FromOle(filemodule.colorFront)
        Fragender.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        Frame2.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblreg(0).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        Frame3.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        fraSenior.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        frarevised.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        picSplBusinessHelp(0).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        If filemodule.GST_Software = 1 Then
            fraGSTdetail.BackColor = ColorTranslator.FromOle(filemodule.colorin)
            ChkArray(9).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            ChkArray(10).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            modFunction4.add_QRMPquarter_list()
        End If
        lastIndex = 11
        For ctrIdx = 0 To lastIndex
            Label1(ctrIdx).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            Label1(ctrIdx).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        Next
        shpTxtBorder(0).BorderColor = ColorTranslator.FromOle(RGB(185, 185, 185))
        ' Index 0 of the border array already exists. One more border shape is loaded for each
        ' other txtname index, and for GST the GST border array is loaded from index 11.
        For idx = 1 To txtname.Count() - 1
            shpTxtBorder.Load(idx)
        Next
        If filemodule.GST_Software = 1 Then
            For ctrIdx = 16 To Label1.Count() - 1
                Label1(ctrIdx).BackColor = ColorTranslator.FromOle(filemodule.colorin)
                Label1(ctrIdx).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
            Next
            ShpGSTTXTBorder(0).BorderColor = ColorTranslator.FromOle(RGB(185, 185, 185))
            For idx = 11 To txtname.Count() - 1
                ShpGSTTXTBorder.Load(idx)
            Next
        End If
        Label1(14).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        Label1(14).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        Label1(11).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        If filemodule.GST_Software = 0 Then
            Label1(33).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        End If
        If filemodule.GST_Software = 0 Then
            ' Label 36 is coloured only when ay_First_part is 2024 or later, and label 35 only
            ' when it is 2050 or later.
            If filemodule.ay_First_part >= CDbl("2024") Then
                If filemodule.ay_First_part >= CDbl("2050") Then
                    Label1(35).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
                End If
                Label1(36).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
            End If
        End If
        Label1(15).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblchangestatus.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        If filemodule.GST_Software = 1 Then
            Label1(20).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
            Label1(20).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            Label1(28).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            Label1(28).ForeColor = lblchangestatus.ForeColor
            Label1(28).Font = VB6.FontChangeSize(Label1(28).Font, 9.75)
            Label1(28).Font = VB6.FontChangeName(Label1(28).Font, lblchangestatus.Font.Name)
            Label1(28).Font = VB6.FontChangeBold(Label1(28).Font, lblchangestatus.Font.Bold)
        End If
        lblHeading(0).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(1).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(0).ForeColor = ColorTranslator.FromOle(filemodule.colorHeading)
        lblHeading(1).ForeColor = ColorTranslator.FromOle(filemodule.colorHeading)
        lastIndex = 3
        For ctrIdx = 0 To lastIndex
            Label8(ctrIdx).BackColor = ColorTranslator.FromOle(filemodule.colorin)
            Label8(ctrIdx).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        Next
        lblHeading(2).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(3).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(4).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(8).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(0).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(1).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(2).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(3).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(4).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(5).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(6).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        ChkArray(7).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(5).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        chkSenior_new(0).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        chkSenior_new(1).BackColor = ColorTranslator.FromOle(filemodule.colorin)
        chkSenior.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        optmale.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        optfemale.BackColor = ColorTranslator.FromOle(filemodule.colorin)
        lblHeading(2).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        lblHeading(3).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        lblHeading(4).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        lblHeading(5).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(8).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(0).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(1).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(2).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(3).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(4).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(5).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(6).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        ChkArray(7).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        chkSenior_new(0).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        chkSenior_new(1).ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        chkSenior.ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        optmale.ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        optfemale.ForeColor = ColorTranslator.FromOle(filemodule.colorsubHeading)
        cmbArray(0).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(2).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(3).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(6).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(1).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(5).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbArray(4).BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        cmbResStatus.BackColor = ColorTranslator.FromOle(CInt(bkcolor))
        modFunction4.set_unregcopylbl_caerp()
        lblunregcopy.ForeColor = lblreg(1).ForeColor
        lblbetaedit.BackColor = Me.BackColor
        lblreg(0).ForeColor = lblchangestatus.ForeColor
        lblreg(0).Font = VB6.FontChangeName(lblreg(0).Font, lblchangestatus.Font.Name)
        lblreg(0).Font = VB6.FontChangeSize(lblreg(0).Font, lblchangestatus.Font.SizeInPoints)
        lblreg(0).Font = VB6.FontChangeBold(lblreg(0).Font, lblchangestatus.Font.Bold)
        lbldemo.ForeColor = lblchangestatus.ForeColor
        lbldemo.Font = VB6.FontChangeItalic(lbldemo.Font, False)
        lbldemo.Font = VB6.FontChangeName(lbldemo.Font, lblchangestatus.Font.Name)
        ' The demo label copies the status label's font at three points smaller, non-italic.
        lbldemo.Font = VB6.FontChangeSize(lbldemo.Font, lblchangestatus.Font.SizeInPoints - 3)
        lbldemo.Font = VB6.FontChangeBold(lbldemo.Font, lblchangestatus.Font.Bold)
        PicSeparateWindow(0).Image = ImageFromFile(filemodule.curdir1 & "\Icons\NewPlus.ico")
        PicSeparateWindow(1).Image = PicSeparateWindow(0).Image
        If (filemodule.OneTimeProc_saral = 1 Or filemodule.DP_onetimeproc = 1) And filemodule.GST_Software = 0 Then
            PermInfoFileEditForBillPercentage()
        End If
        ' The year database change runs before forstatuschange, so the status is applied against
        ' the year chosen above.
        modFunction.asstyeardbchange()
        modTB.forstatuschange(Trim(filemodule.select_status), False, False, other_status)
        If Trim(Label1(13).Text) <> "" Then
            Label1(13).Visible = True
            Label1(12).Visible = True
        Else
            Label1(13).Visible = False
            Label1(12).Visible = False
        End If
        If filemodule.GST_Software = 1 Then
            ' The API menu item is shown for the "GSP" upload method. Otherwise it is shown only
            ' if the formula referenced by the named constant evaluates to "YES".
            If UCase(Trim(modFunction4.GST_EretrunUploadMethod("", False))) = "GSP" Then
                My.Forms.MDIItax.mnuGSTusrsrvcs(modTB.menu_index(My.Forms.MDIItax.mnuGSTusrsrvcs, "GST_ENABLE_API_WEB")).Visible = True
            Else
                If UCase(Trim(ModProcessFormula.get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_GSTR3B_GETGIVEN_SLNO", "")))) = "YES" Then
                    My.Forms.MDIItax.mnuGSTusrsrvcs(modTB.menu_index(My.Forms.MDIItax.mnuGSTusrsrvcs, "GST_ENABLE_API_WEB")).Visible = True
                Else
                    My.Forms.MDIItax.mnuGSTusrsrvcs(modTB.menu_index(My.Forms.MDIItax.mnuGSTusrsrvcs, "GST_ENABLE_API_WEB")).Visible = False
                End If
            End If
        End If
        If modFunction.IsNWRegDone = 1 Then
            If Not (filemodule.GST_Software = 1) Then
                modFunction4.UpdateCALoginFileSlno(False, "")
            End If
        End If
        filemodule.temp_rwselmain = -1
        filemodule.temp_rwselsub = -1
        ' The recent-files list has a separate file per product.
        If filemodule.GST_Software = 1 Then
            LoadRecentFileToGrid(ModProcessFormula.GetRecentFileFolder() & "\TaxRecentGST.txt", My.Forms.MDIItax.MsfgRecent)
        Else
            LoadRecentFileToGrid(ModProcessFormula.GetRecentFileFolder() & "\TaxRecent.txt", My.Forms.MDIItax.MsfgRecent)
        End If
        If filemodule.bAppOTPRunning = 1 Then
            CreatePriceCalTxt()
        End If
        ' Single write-back point for every default stored above. User info goes to CompInfo.txt,
        ' server settings to OtherData\ServerSettings.txt in the data folder, and app info to
        ' Appinfo.txt in curdir1. No write happens if nothing changed.
        If settingChanged = 1 Then
            modTB.FileReadWrite(ModProcessFormula.GetFileOriginalPath("CompInfo.txt", False), False, 7, "", "WA", cmb_array, "", My.Forms.MDIItax.Msfg_UserInfo, "", "", False, False, "loadInitialize", False, Nothing)
            modTB.FileReadWrite(filemodule.data_folder_path & "\OtherData\ServerSettings.txt", False, 7, "", "WA", cmb_array, "", My.Forms.MDIItax.Msfg_ServerSetting, "", "", False, False, "loadInitialize1", False, Nothing)
            modTB.FileReadWrite(filemodule.curdir1 & "\Appinfo.txt", False, 7, "", "WA", cmb_array, "", My.Forms.MDIItax.Msfg_AppInfo, "", "", False, False, "loadInitialize2", False, Nothing)
        End If
        System.Array.Clear(cmb_array, 0, cmb_array.Length)
        If filemodule.DP_onetimeproc = 1 And Not (filemodule.GST_Software = 1) Then
            ModFilter.check_duedatechanged(Dp_onetimestring)
            ' Each step runs only for markers above 0 and below its own bound: 618, 689 and 834. A
            ' marker of 700, for example, runs only the last of the three.
            If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) < 618 Then
                modFunction4.STLoginDetailsVC()
            End If
            If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) < 689 Then
                modFunction4.VC_update_Digitalsign_efiling()
            End If
            If Val(Dp_onetimestring) > 0 And Val(Dp_onetimestring) < 834 Then
                modFunction4.UpdateCALoginFileSlno(True, "")
            End If
            If UCase(Trim(ModProcessFormula.GetGlobalConstantValue("SpecialReportToWeb_TaxErr", ""))) = "YES" Then
                ' Arguments are "#KEY$value|" pairs, for example
                ' "#TAX_ERR$YES|#DPBATCH$700|#DP$D:\Data|#IS_TEMP_DP$0|". Options are appended,
                ' and the serial is added last before the helper is started.
                taxErrArgs = "#TAX_ERR$YES|#DPBATCH$" & Dp_onetimestring & "|#DP$" & filemodule.data_folder_path & "|#IS_TEMP_DP$" & filemodule.isTempDP & "|"
                If filemodule.isTempDP = 1 Then
                    filemodule.Temp_data_folder_path = filemodule.data_folder_path
                End If
                ' The forced-ID option is added only for non-zero BigFirmLic values and markers
                ' below 951.
                If Not (filemodule.BigFirmLic = 0) And Val(Dp_onetimestring) < 951 Then
                    taxErrArgs &= "#FORCEID$DTAA_Rate_ERROR|"
                End If
                If (modFunction2.DatabaseType And 1) = 1 Then
                    taxErrArgs &= "#IS_SQL$YES|"
                    modFunction3.save_connectionstr_sql(sqlConStr, False)
                End If
                If UCase(Trim(modFunction.GetWebConfigValue("AVOID_SUBTALBE_ERROR_REPORT"))) = "YES" Then
                    taxErrArgs &= "#AVOID_REPORT_EXCEL$YES|"
                End If
                taxErrArgs = taxErrArgs & "#CUST_SLNO$" & Label1(13).Text & "|"
                modTB.CheckAndShell(filemodule.curdir1 & "\WelrezoLic.exe", taxErrArgs, False, AppWinStyle.NormalNoFocus, -1, "")
                taxErrShellStarted = True
            End If
        ElseIf filemodule.DP_onetimeproc = 1 And filemodule.GST_Software = 1 Then
            ' GST one-time runs below marker 875 alter SQL column data types before the report
            ' step.
            If Val(Dp_onetimestring) < 875 Then
                gst_alter_sqldb_datatype()
            End If
            If UCase(Trim(ModProcessFormula.GetGlobalConstantValue("SpecialReportToWeb_TaxErr", ""))) = "YES" Then
                taxErrArgs = "#TAX_ERR$YES|#DPBATCH$" & Dp_onetimestring & "|#DP$" & filemodule.data_folder_path & "|#PRODUCT$GST|#IS_TEMP_DP$" & filemodule.isTempDP & "|"
                If filemodule.isTempDP = 1 Then
                    filemodule.Temp_data_folder_path = filemodule.data_folder_path
                End If
                If (modFunction2.DatabaseType And 1) = 1 Then
                    taxErrArgs &= "#IS_SQL$YES|"
                    modFunction3.save_connectionstr_sql(sqlConStr, False)
                End If
                taxErrArgs = taxErrArgs & "#CUST_SLNO$" & Label1(13).Text & "|"
                modTB.CheckAndShell(filemodule.curdir1 & "\WelrezoLic.exe", taxErrArgs, False, AppWinStyle.NormalNoFocus, -1, "")
            End If
            ' When none of the three subtable error reports exists and no lock file is present, a
            ' second instance of this program is launched with the subtable-error type argument.
            ' The second check below can start a separate instance on its own.
            If Not (fs.FileExists(filemodule.data_folder_path & "\OtherData\IT_Subtabledata_Error_New.txt") OrElse fs.FileExists(filemodule.data_folder_path & "\OtherData\IT_Subtabledata_Error_New_Report.txt") OrElse fs.FileExists(filemodule.data_folder_path & "\OtherData\IT_Subtabledata_Error_New_Report_Excel.txt")) Then
                If Not fs.FileExists(filemodule.data_folder_path & "\OtherData\IT_Subtabledata_Error_New_Lock.txt") Then
                    modFunction.ShellExecute(Me.Handle.ToInt32(), "Open", filemodule.curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "#TYPE$SUBTABLE_ERROR_HIDDEN|", "", 1)
                End If
            End If
            If Not (fs.FileExists(filemodule.data_folder_path & "\OtherData\ITR_subtomain_Details.txt") OrElse fs.FileExists(filemodule.data_folder_path & "\OtherData\ITR_subtomain_Details_Report.txt")) Then
                If Not fs.FileExists(filemodule.data_folder_path & "\OtherData\ITR_subtomain_Details_Lock.txt") Then
                    modFunction.ShellExecute(Me.Handle.ToInt32(), "Open", filemodule.curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "#TYPE$SUBTABLE_ERROR_HIDDEN|", "", 1)
                End If
            End If
        End If
        ' The framework download runs only when the report file exists, outside GST and one-time
        ' runs, for BigFirmLic 0, and when the internet check succeeds.
        If fs.FileExists(filemodule.data_folder_path & "\OtherData\Dotnet_download_report.txt") Then
            If Not (filemodule.GST_Software = 1 OrElse filemodule.DP_onetimeproc = 1) Then
                If filemodule.BigFirmLic = 0 Then
                    If IsInternetAvailable(True) Then
                        modFunction3.checkandDownloadDotnet()
                    End If
                End If
            End If
        End If
        ' ExeRunningInHiddenMode 12 ends here, after settings are saved and before the one-time
        ' marker is closed.
        If filemodule.ExeRunningInHiddenMode = 12 Then
            modTB.endProg("Subtable_error_case_opened_from_gst_end_here", True, False)
        End If
        If stDataMoved = 1 Then
            ' The helper is given the old and new service-tax folders, and the global then points
            ' at the folder inside the data path.
            stMoveArgs = "#ST_OLD$" & filemodule.ServiceTax_data_folder_path & "|#ST_NEW$" & fs.BuildPath(filemodule.data_folder_path, "\ServiceTaxData") & "|"
            modTB.CheckAndShell(filemodule.curdir1 & "\welrezoMisc.exe", stMoveArgs, False, AppWinStyle.Hide, -1, "")
            filemodule.ServiceTax_data_folder_path = fs.BuildPath(filemodule.data_folder_path, "\ServiceTaxData")
        End If
        ' Closes the one-time marker only after every gated step above has run.
        checkAndclose_DPOneTimeTxt(DP_onetimeFlag)
        If filemodule.OneTimeProc = 1 Then
            Checkchromedriverexist()
        End If
        If filemodule.bAppOTPRunning = 1 Then
            modFunction3.ReadtdsInfo("", False)
            checkchromeversion()
        End If
        fs = Nothing
        modFunction4.ChangeMDIcaption()
        ' Keeps the normal path from falling into the error handler.
        Exit Sub
ReportError:
        ' Error 3706 shows the repair dialog with the error text and ends the program.
        If Err.Number = 3706 Then
            ModFilter.saral_repair(2, Me, Err.Description & Space(10) & "loadInitialize", "SHOW", False, False, False)
            modTB.endProg("loadInitialize", False, False)
        End If
        If Err.Number = 35613 Then
            Resume Next
        End If
        ' Error 53 shows a reinstall message unless ExeRunningInHiddenMode is 4 or 8, then
        ' continues at the next statement.
        If Err.Number = 53 Then
            If Not (filemodule.ExeRunningInHiddenMode = 4) And Not (filemodule.ExeRunningInHiddenMode = 8) Then
                modFunction3.MsgBoxvb6(Err.Description & ". Reinstall 'Welrezo CA-ERP' to fix problem", MsgBoxStyle.Critical, "Welrezo")
            End If
            Resume Next
        End If
        ' Any other error is logged, and the routine ends without resuming, so the remaining
        ' start-up steps do not run.
        modFunction.msglog(Err.Description & Space(10) & "loadInitialize", True, True)
    End Sub
End Class
