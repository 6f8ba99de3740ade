' Helper routines for settings, licensing, user data files and data-path bookkeeping, mostly
' working on grids held by frmmain and MDIItax and on folder paths rooted at curdir1. Option
' values are read from the company-info grids through GetCompInfoFromGrid, and matching rows in
' the settings grid are found by key text with getrownum, where -1 means the key is absent.
' Licence and server-licence work is passed to CommonObj. Every routine catches its own errors and
' logs the message with the routine's name through msglog, so failures are never raised to the
' caller.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4
    ''' <summary>
    ''' Copies four user-info options into the settings grid: each key is looked up in column 15 of
    ''' frmmain.MsfgInter(0). When the stored option is off, "No" or "NO" is written to column 3.
    ''' Only when something was written is the grid saved and column 3 copied to column 5 for every
    ''' row found. If CBool meets text that is not Boolean, the handler logs the error and the
    ''' remaining options are skipped.
    ''' </summary>
    Public Sub ShiftOptionsToSettings()
        On Error GoTo ErrHandler
        Dim FindColumnName As String
        Dim FetchStr As String
        Dim ColNo As Integer, GetColNo As Integer
        Dim rowin As Integer, startrowno As Integer
        Dim AUTO_FILLPATH_ROWIN As Integer
        Dim AUTO_ITRV_ROWIN As Integer
        Dim FINALISE_MSG_ROWIN As Integer
        Dim UPLOAD_ROWIN As Integer
        Dim ServerName As String
        Dim blnSetvalue As Byte
        ' The upload row is keyed "GST_EFILING_WINDOW" only when GST_Software = 1; any other value
        ' uses "EFILING_WINDOW".
        If GST_Software = 1 Then
            FindColumnName = "GST_EFILING_WINDOW"
        Else
            FindColumnName = "EFILING_WINDOW"
        End If

        GetColNo = 15
        startrowno = 5
        ColNo = 3
        AUTO_FILLPATH_ROWIN = getrownum("AUTO_FILLPATH", GetColNo, frmmain.MsfgInter(0), 1)
        AUTO_ITRV_ROWIN = getrownum("AUTO_ITRV_DOWNLOAD", GetColNo, frmmain.MsfgInter(0), 1)
        FINALISE_MSG_ROWIN = getrownum("FINALISE_MSG", GetColNo, frmmain.MsfgInter(0), 1)
        UPLOAD_ROWIN = getrownum(FindColumnName, GetColNo, frmmain.MsfgInter(0), 1)

        If AUTO_FILLPATH_ROWIN <> -1 Then
            FetchStr = ""
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "FP", FetchStr, "", Nothing)
            If Trim(FetchStr) <> "" Then
                If CBool(FetchStr) = False Then
                    frmmain.MsfgInter(0).set_TextMatrix(AUTO_FILLPATH_ROWIN, ColNo, "No")
                    blnSetvalue = 1
                End If
            End If
        End If

        If AUTO_ITRV_ROWIN <> -1 Then
            FetchStr = ""
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "FORMV", FetchStr, "", Nothing)
            If Trim(FetchStr) <> "" Then
                If CBool(FetchStr) = False Then
                    frmmain.MsfgInter(0).set_TextMatrix(AUTO_ITRV_ROWIN, ColNo, "No")
                    blnSetvalue = 1
                End If
            End If
        End If


        If FINALISE_MSG_ROWIN <> -1 Then
            FetchStr = ""
            ' Unlike FP and FORMV, this option comes back through the fourth argument and is
            ' tested numerically: a value of 1 means the message is turned off.
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "CURDATE_UNCHECK", "", FetchStr, Nothing)
            If Trim(FetchStr) <> "" Then
                If Val(Trim(FetchStr)) = 1 Then
                    frmmain.MsfgInter(0).set_TextMatrix(FINALISE_MSG_ROWIN, ColNo, "NO")
                    blnSetvalue = 1
                End If
            End If
        End If


        If UPLOAD_ROWIN <> -1 Then
            FetchStr = ""
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "WEB UPLOAD", "", FetchStr, Nothing)
            If Trim(FetchStr) <> "" Then
                If Val(Trim(FetchStr)) = 1 Then
                    frmmain.MsfgInter(0).set_TextMatrix(UPLOAD_ROWIN, ColNo, "NO")
                    blnSetvalue = 1
                End If
            End If
        End If

        ' The copy into column 5 runs after SaveAllFileSettings and covers all found rows,
        ' including those this call did not change.
        If blnSetvalue = 1 Then
            SaveAllFileSettings(frmmain.MsfgInter(0))
            If AUTO_FILLPATH_ROWIN <> -1 Then
                frmmain.MsfgInter(0).set_TextMatrix(AUTO_FILLPATH_ROWIN, startrowno, frmmain.MsfgInter(0).get_TextMatrix(AUTO_FILLPATH_ROWIN, ColNo))
            End If
            If AUTO_ITRV_ROWIN <> -1 Then
                frmmain.MsfgInter(0).set_TextMatrix(AUTO_ITRV_ROWIN, startrowno, frmmain.MsfgInter(0).get_TextMatrix(AUTO_ITRV_ROWIN, ColNo))
            End If
            If FINALISE_MSG_ROWIN <> -1 Then
                frmmain.MsfgInter(0).set_TextMatrix(FINALISE_MSG_ROWIN, startrowno, frmmain.MsfgInter(0).get_TextMatrix(FINALISE_MSG_ROWIN, ColNo))
            End If
            If UPLOAD_ROWIN <> -1 Then
                frmmain.MsfgInter(0).set_TextMatrix(UPLOAD_ROWIN, startrowno, frmmain.MsfgInter(0).get_TextMatrix(UPLOAD_ROWIN, ColNo))
            End If
        End If

        Exit Sub
ErrHandler:
        FetchStr = Err.Description & Space(10) & "ShiftOptionsToSettings"
        msglog(FetchStr, False, True)
    End Sub
    ''' <summary>
    ''' Delegates to CommonObj; LicType is passed ByRef so the DLL can update it. On error the
    ''' result stays at its Byte default of 0.
    ''' </summary>
    Function LicTypeCondChk(ByRef LicType As Byte, ByVal TypeID As String, Optional ByVal checkonly As Boolean = False) As Byte
        On Error GoTo ErrHandler
        LicTypeCondChk = CommonObj.LicTypeCondChk_fromDll(LicType, TypeID, checkonly)
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "LicTypeCondChk", False, True)
    End Function

    ''' <summary>
    ''' TBOpt holds a packed table that StringToGrid expands into a temporary grid using "&gt;", "#"
    ''' and "/" as separators. The upper-cased, trimmed SearchString is looked up in column 0, and
    ''' on a match OptioType receives column 1. With no TBOpt data or no match, OptioType is left as
    ''' the caller passed it.
    ''' </summary>
    Public Sub GetServerOrBigfirmTypeFromCompInfo(ByRef OptioType As String, ByRef SearchString As String)
        On Error GoTo ErrHandler
        Dim tmpGrid As winhidegrid
        Dim fetchStr As String
        Dim rowIN As String

        fetchStr = ""
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "TBOpt", fetchStr, "", Nothing)
        If fetchStr <> "" Then
            tmpGrid = New winhidegrid
            tmpGrid.Rows = 0
            tmpGrid.Cols = 0
            Call StringToGrid(tmpGrid, fetchStr, ">", "#", "/", True)
            rowIN = getrownum(UCase(Trim(SearchString)), 0, tmpGrid, 1)
            If CDbl(rowIN) <> -1 Then
                OptioType = tmpGrid.get_TextMatrix(rowIN, 1)
            End If
            tmpGrid = Nothing
        End If
        Exit Sub
ErrHandler:
        fetchStr = Err.Description & Space(10) & "GetServerOrBigfirmTypeFromCompInfo"
        Call msglog(fetchStr, False, True)
    End Sub

    ''' <summary>
    ''' The updater is launched only when the process command line lacks "#WINTAXSETUP$YES|"
    ''' (case-insensitive). The strCmdLine argument is replaced by "CA-ERP*" before the launch, so
    ''' the caller's value is not used.
    ''' </summary>
    Public Function StartWelrezoCheckupdateService(ByVal Form1 As Object, ByVal strCmdLine As String) As Boolean
        On Error GoTo ErrHandler
        Dim ErrDescription As String
        Dim sAction As String
        Dim CmdLn As String
        Dim CmdSep As String
        Dim ShowError As Boolean
        Dim bWaitTillFinish As Integer
        If InStr(1, Command(), "#WINTAXSETUP$YES|", vbTextCompare) = 0 Then
            strCmdLine = "CA-ERP*"
            sAction = "Open"
            CheckAndShellExecute(Form1, sAction, "update\WelrezoServiceAdd.exe", strCmdLine, "", 0, False, 0)
        End If

        Exit Function
ErrHandler:
        ErrDescription = Err.Description & Space(10) & "StartWelrezoCheckupdateService"
        msglog(ErrDescription, False, True)
    End Function
    ''' <summary>
    ''' All work is done in CommonObj; this wrapper only logs a failure.
    ''' </summary>
    Public Sub UpdateSrvrLicInfoFile()
        On Error GoTo ErrHandler
        CommonObj.UpdateSrvrLicInfoFile_fromDll()
        Exit Sub
ErrHandler:
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "UpdateSrvrLicInfoFile"
        Call msglog(errDesc, False, True)
    End Sub
    ''' <summary>
    ''' Does nothing when BigFirmLic = 1. Otherwise each query runs in argument order on
    ''' UserList.mdb under data_folder_path\Otherdata. Called with no arguments, UBound is -1 and
    ''' nothing executes. If one query fails, the later ones are skipped, the earlier ones stay
    ''' applied, and the handler closes the connection.
    ''' </summary>
    Public Sub UpdateTo_DP_UserListMDB(ByVal ParamArray strExecQry() As Object)
        On Error GoTo ErrHandler
        If BigFirmLic = 1 Then
            Exit Sub
        End If
        Dim ConMIS As New ADODB.Connection, i As Integer
        If OpenDBConnection_Common(ConMIS, data_folder_path & "\Otherdata\UserList.mdb", False, False, -1, True, 0, False, False, "UpdateTo_DP_UserListMDB") = False Then
            Exit Sub
        End If

        For i = 0 To UBound(strExecQry)
            Call ConMIS.Execute(strExecQry(i))
        Next
        Call ConMIS.Close() : ConMIS = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "UpdateTo_DP_UserListMDB", False, True)
        Call close_adodbconnection_common(ConMIS, True)
    End Sub
    Public Sub deleteFileFromAllUserData()
        On Error GoTo ErrHandler
        Dim FileObj As New Scripting.FileSystemObject
        Dim temppath As String, fldobj, FilObj, FilObj1
        ' Takes the parent of CurUserAPPpath, so "C:\Data\User1" gives "C:\Data" and every sibling
        ' user folder is visited. A path with no backslash makes Mid get length -1, which raises
        ' an error that is logged.
        temppath = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "\") - 1)

        For Each fldobj In FileObj.GetFolder(temppath).SubFolders
            If FileObj.FileExists(fldobj.path & "\" & MISMDBname) Then
                Call DeleteFileNew(fldobj.path & "\" & MISMDBname, "deleteFileFromAllUserData", "")
            End If
            If FileObj.FileExists(fldobj.path & "\Backup.dat") Then
                Call DeleteFileNew(fldobj.path & "\Backup.dat", "deleteFileFromAllUserData", "")
            End If
            If FileObj.FileExists(fldobj.path & "\counter.bkp") Then
                Call DeleteFileNew(fldobj.path & "\counter.bkp", "deleteFileFromAllUserData", "")
            End If
            If FileObj.FileExists(fldobj.path & "\exfilelst.bkp") Then
                Call DeleteFileNew(fldobj.path & "\exfilelst.bkp", "deleteFileFromAllUserData", "")
            End If

            ' MIS.mdb is replaced by a fresh copy from curdir1\miscdb only in folders that already
            ' had one; folders without it are not given a copy.
            If FileObj.FileExists(fldobj.path & "\MIS.mdb") Then
                Call DeleteFileNew(fldobj.path & "\MIS.mdb", "deleteFileFromAllUserData", "")
                Call CopyFileNew(curdir1 & "\miscdb\MIS.mdb", fldobj.path & "\MIS.mdb", True, "deleteFileFromAllUserData", 0)
            End If
        Next
        ' After all user folders are handled, the single serversettings.txt under
        ' curdir1\Mirror_Files is removed as well.
        If FileObj.FileExists(curdir1 & "\Mirror_Files\serversettings.txt") Then
            Call DeleteFileNew(curdir1 & "\Mirror_Files\serversettings.txt", "deleteFileFromAllUserData", "")
        End If
        FileObj = Nothing
        fldobj = Nothing
        Exit Sub
ErrHandler:
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "deleteFileFromAllUserData"
        Call msglog(errDesc, False, True)
    End Sub
    ''' <summary>
    ''' Reads a named entry from the connection's ADO Properties collection. An unknown name is
    ''' logged and leaves the function's default return value.
    ''' </summary>
    Public Function GetADOPropertyUsingCon(ByVal conTemp As ADODB.Connection, ByVal retProperty As String) As String
        On Error GoTo ErrHandler
        GetADOPropertyUsingCon = conTemp.Properties(retProperty).Value
        Exit Function
ErrHandler:
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "GetADOPropertyUsingCon"
        Call msglog(errDesc, False, True)
    End Function

    Public Function UpdateAppPathInDPList(ByVal DPListAppPaths As String, ByVal sAction As Byte) As String
        'sAction 0 => remvoe DP folder path from DPListAppPaths
        'sAction 1 => Add DP folder path from DPListAppPaths
        On Error GoTo ErrHandler
        Dim strArr() As String
        Dim i As Integer, U_bound As Integer, Find_App_Path As Boolean
        Dim strCompPath As String

        ' Setting the result first means any error returns the input list unchanged.
        UpdateAppPathInDPList = DPListAppPaths
        strArr = Split(DPListAppPaths, ">>")
        ' Split on an empty string still yields one empty element, so U_bound is forced to -1 to
        ' skip the search loops.
        If DPListAppPaths = "" Then
            U_bound = -1
        Else
            U_bound = UBound(strArr)
        End If

        For i = 0 To U_bound
            ' Entries are wrapped in "|" so only whole "|"-separated pieces match, either curdir1
            ' alone or "PCName?curdir1", ignoring case.
            If InStr(1, "|" & Trim(strArr(i)) & "|", "|" & curdir1 & "|", vbTextCompare) > 0 Or InStr(1, "|" & Trim(strArr(i)) & "|", "|" & GetAppPCName() & "?" & curdir1 & "|", vbTextCompare) > 0 Then
                If sAction = 0 Then
                    ' A removed entry becomes ">>" so the later Replace drops it. For example
                    ' ["A",">>","C"] joins to "A>>>>>>C", and removing ">>>>" leaves "A>>C".
                    strArr(i) = ">>" 'remvoe DP folder path
                End If
                Find_App_Path = True
                Exit For
            End If
        Next

        If Find_App_Path = False Then
            ' For a local (non-network) folder, the UNC form of curdir1 is also tried. An empty
            ' UNC name never matches.
            If isNetworkfold(curdir1) <> "NETWORK" Then
                strCompPath = CommonObj.GetGivenPathUNCname_InDll(curdir1)
                For i = 0 To U_bound
                    If InStr(1, "|" & Trim(strArr(i)) & "|", "|" & strCompPath & "|", vbTextCompare) > 0 And Trim(strCompPath) <> "" Then
                        If sAction = 0 Then
                            strArr(i) = ">>" 'remvoe DP folder path
                        End If
                        Find_App_Path = True
                        Exit For
                    End If
                Next
            End If
        End If

        If sAction = 1 Then
            If Find_App_Path = False Then
                ' Adding to an empty list with U_bound = -1 resizes the array to one element, so
                ' the result is just the new path.
                ReDim Preserve strArr(U_bound + 1)
                U_bound = UBound(strArr)
                strArr(U_bound) = GetPathsForFile(curdir1)
            End If
        End If
        UpdateAppPathInDPList = Join(strArr, ">>")
        UpdateAppPathInDPList = Replace(UpdateAppPathInDPList, ">>>>", "")
        ' Removing the only entry leaves ">>", which is cleared to an empty list.
        If Trim(UpdateAppPathInDPList) = ">>" Then
            UpdateAppPathInDPList = ""
        End If
        Erase strArr
        Exit Function
ErrHandler:
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "UpdateAppPathInDPList"
        Call msglog(errDesc, False, True)
    End Function
    ''' <summary>
    ''' Rebuilds the collection in order, replacing the 1-based item at GivenIndex. An index outside
    ''' 1 to Count replaces nothing. Items are re-added without keys, and the ByRef argument is
    ''' pointed at the new collection, so other references to the old collection still see the old
    ''' items.
    ''' </summary>
    Public Sub EditCollectionItem(ByRef GivenCollection As Collection, ByVal GivenIndex As Integer, ByVal NewItem As Object)
        On Error GoTo ErrHandler
        Dim TempCol As New Collection, i As Integer
        For i = 1 To GivenCollection.Count
            If i = GivenIndex Then
                TempCol.Add(NewItem)
            Else
                TempCol.Add(GivenCollection.Item(i))
            End If
        Next
        GivenCollection = TempCol
        TempCol = Nothing
        Exit Sub
ErrHandler:
        TempCol = Nothing
        Call msglog(Err.Description & Space(10) & "EditCollectionItem", False, True)
    End Sub
    ''' <summary>
    ''' Lock-file names come from the "LockedFileList" constant, separated by "%#%". Each name is
    ''' checked under OldDP\OtherData, skipping CONVIEWOPTIONSLOCK.TXT, and then every name is
    ''' checked under NewDP\OtherData. The first locked file stops the search: element 1 of the
    ''' string array read from it is shown through ShowDPBusyMsg, and the function returns True. An
    ''' empty constant means no checks and False.
    ''' </summary>
    Public Function DataPathBusy(ByVal NewDP As String, ByVal OldDP As String) As Boolean
        On Error GoTo ErrHandler
        Dim strArr() As String, i As Integer, U_bound As Integer
        Dim FileToBeLocked As String
        ' fileLockStr holds 26 strings (0 to 25); FileGet fills them from the lock file, and only
        ' element 1, the message, is used.
        Dim fileLockStr(25) As String, FNo As Integer, errDesc As String


        Dim ArrayLen As Integer, DPChangeinGivenCompMsg As String, tmprefresh As Byte
        DataPathBusy = False
        DPChangeinGivenCompMsg = GetGlobalConstantValue("LockedFileList", "")
        strArr = Split(DPChangeinGivenCompMsg, "%#%")
        If DPChangeinGivenCompMsg = "" Then
            U_bound = -1
        Else
            U_bound = UBound(strArr)
        End If
        For i = LBound(strArr) To U_bound
            If UCase(Trim(strArr(i))) <> "CONVIEWOPTIONSLOCK.TXT" Then
                FileToBeLocked = OldDP & "\OtherData\" & strArr(i)
                If ChekFileAlreadyLocked(FileToBeLocked) = True Then
                    ' The result is set before the file is read, so a failure while reading still
                    ' returns True after the handler logs it.
                    DataPathBusy = True
                    FNo = FreeFile()
                    FileOpen(FNo, FileToBeLocked, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    FileGet(FNo, fileLockStr)
                    DPChangeinGivenCompMsg = fileLockStr(1)
                    FileClose(FNo) : FNo = 0
                    Call ShowDPBusyMsg(strArr(i), DPChangeinGivenCompMsg)
                    Erase strArr
                    System.Array.Clear(fileLockStr, 0, fileLockStr.Length)
                    Exit Function
                End If
            End If
        Next

        For i = LBound(strArr) To U_bound
            FileToBeLocked = NewDP & "\OtherData\" & strArr(i)
            If ChekFileAlreadyLocked(FileToBeLocked) = True Then
                DataPathBusy = True
                FNo = FreeFile()
                FileOpen(FNo, FileToBeLocked, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                FileGet(FNo, fileLockStr)
                DPChangeinGivenCompMsg = fileLockStr(1)
                FileClose(FNo) : FNo = 0
                Call ShowDPBusyMsg(strArr(i), DPChangeinGivenCompMsg)
                Erase strArr
                System.Array.Clear(fileLockStr, 0, fileLockStr.Length)
                Exit Function
            End If
        Next

        Erase strArr
        System.Array.Clear(fileLockStr, 0, fileLockStr.Length)
        Exit Function

ErrHandler:
        DPChangeinGivenCompMsg = Err.Description & Space(10) & "DataPathBusy"
        Call msglog(DPChangeinGivenCompMsg, False, True)
        ' FNo is reset to 0 after every close, so the handler closes only a file left open by an
        ' error.
        If FNo <> 0 Then
            FileClose(FNo)
        End If
        Exit Function
    End Function

End Module
