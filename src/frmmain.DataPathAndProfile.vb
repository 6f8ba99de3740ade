' Manages the data folder and related start-up settings for the main form. It loads the Msg table
' into a hidden grid, and it follows ShiftedTo.txt redirect files to find a usable data folder, or
' flags a temporary data path when none is found. It launches the WinWebMsg helper to edit the
' profile and can wait for it to finish. It opens the permanent info window under a file lock, and
' it copies server, login and port values from a SQL connection string into the stored settings.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO
Imports Microsoft.VisualBasic.Collection
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports VBA = Microsoft.VisualBasic.Compatibility.VB6


Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Global Structure Variavble Are Declared in modulemain.frm"

    ''' <summary>
    ''' Copies every record of the Msg table, in Id order, into a new hidden grid on MDIItax. Each
    ''' record becomes one grid row and each field one column. CallingProc is used only in log text
    ''' so failures can be traced back to the caller.
    ''' </summary>
    Private Sub mDbMsgsToGrid(ByRef ConOthersMain As ADODB.Connection, Optional ByRef CallingProc As String = "")
        On Error GoTo ErrPart
        
        Dim i As Integer
        Dim j As Integer
        Dim rsv As ADODB.Recordset

        rsv = New ADODB.Recordset
        ' A fresh grid replaces any earlier one, so a reload never mixes old rows with new ones.
        MDIItax.MsfgMsg = New winhidegrid

        With rsv
            .Open("select * from Msg order by [Id]", ConOthersMain, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF And Not .BOF Then
                .MoveFirst()
                With MDIItax.MsfgMsg
                    ' Clearing the rows before setting Cols lets the column count follow the
                    ' table's field count. The rows are then preallocated so records can be
                    ' written by index without growing the grid each time.
                    .Rows = 0
                    .Cols = rsv.Fields.Count
                    .Rows = 10000
                    Do While Not rsv.EOF
                        For i = 0 To .Cols - 1
                            ' A null field is skipped, so its cell stays empty instead of holding
                            ' a converted null.
                            If [IsDBNull](rsv.Fields(i).Value) = False Then
                                .set_TextMatrix(j, i, rsv.Fields(i).Value)
                            End If
                        Next i
                        rsv.MoveNext()
                        j = j + 1
                    Loop
                    ' Trims the preallocated rows to the number of records read. For example, 37
                    ' records leave j = 37 and rows 0 to 36.
                    .Rows = j
                End With
            End If
            .Close()
        End With
        rsv = Nothing
        ' Logs when the table gave no rows, since later lookups against this grid would find
        ' nothing.
        If MDIItax.MsfgMsg.Rows = 0 Then
            SpecialErrorMsgLog("Zero rows in Msg Table", "mDbMsgsToGrid", "Calling Proc:" & CallingProc, Nothing, True, True, False, False, -1)
        End If
        Exit Sub
ErrPart:
        ' The row count in the log shows how far loading got before the error. The recordset is
        ' then closed through the shared helper.
        SpecialErrorMsgLog(Err.Description, "mDbMsgsToGrid", "Calling Proc:" & CallingProc & ", Total Messages:" & MDIItax.MsfgMsg.Rows, Nothing, True, True, False, False, -1)
        close_recordsetcommon(rsv, 0, 0, False)
    End Sub
    ''' <summary>
    ''' Follows a chain of ShiftedTo.txt redirects starting at sDatapth, taking at most five hops.
    ''' It returns True only when a target has an OtherData folder and read_only_check reports it
    ''' writable; that target becomes data_folder_path and is saved. A read-only target stops the
    ''' chain and comes back through return_temp_str and DataPathPC with a False result. A missing
    ''' file or an empty target also ends the search with False.
    ''' </summary>
    Private Function CheckShiftedTofileRecursively(ByVal sDatapth As String, ByRef return_temp_str As String, ByRef DataPathPC As String) As Boolean
        On Error GoTo Err_
        Dim fnameShiftedTo As String
        Dim objfso As New Scripting.FileSystemObject

        Dim tempDP As String
        Dim rf_count As Integer
        Dim file_no_sf As Integer
        Dim file_nosf As Integer
        Dim retdir As String
        Dim temp_DP_pcname As String

        temp_DP_pcname = ""
        ' The five-hop limit stops redirect files that point at each other from looping forever.
        For rf_count = 1 To 5

            ' The redirect file is looked for inside the folder first, then beside it in the
            ' parent folder. The parent path is everything up to and including the last backslash.
            If objfso.FileExists(sDatapth & "\ShiftedTo.txt") Then
                fnameShiftedTo = sDatapth & "\ShiftedTo.txt"
            Else
                fnameShiftedTo = Mid(sDatapth, 1, InStrRev(sDatapth, "\")) & "ShiftedTo.txt"
            End If
            If objfso.FileExists(fnameShiftedTo) Then
                tempDP = ""
                retdir = ""
                file_no_sf = FreeFile
                FileOpen(file_no_sf, fnameShiftedTo, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                ' file_nosf mirrors the open handle so the error handler closes the file only
                ' while it is open. It is reset to 0 right after the close.
                file_nosf = file_no_sf
                If Not EOF(file_no_sf) Then
                    tempDP = (LineInput(file_no_sf))
                    ' A non-empty first line without "?" gets one appended, so a bare path is
                    ' handled as "path?" with nothing after the mark.
                    If InStr(1, tempDP, "?") = 0 Then
                        If Trim(tempDP) <> "" Then
                            tempDP = tempDP & "?"
                        End If
                    End If

                    If Not EOF(file_no_sf) Then
                        temp_DP_pcname = (LineInput(file_no_sf))
                    End If
                End If

                FileClose(file_no_sf)

                file_nosf = 0
                ' The target is the text after the last "?". Only when that is empty is the text
                ' before it used, and then only for a UNC path, a blank PC-name line, or a PC name
                ' equal to this machine's pcname. For example, "D:\Data?" with a matching second
                ' line gives "D:\Data", while "\\srv\a?E:\b" gives "E:\b".
                retdir = Mid(tempDP, InStrRev(tempDP, "?") + 1)
                If retdir = "" Then
                    If Mid(tempDP, 1, 2) = "\\" Then
                        retdir = Mid(tempDP, 1, InStrRev(tempDP, "?") - 1)
                    Else
                        If Trim(temp_DP_pcname) <> "" Then
                            If UCase(Trim(temp_DP_pcname)) = UCase(Trim(pcname)) Then
                                retdir = Mid(tempDP, 1, InStrRev(tempDP, "?") - 1)
                            End If
                        Else
                            retdir = Mid(tempDP, 1, InStrRev(tempDP, "?") - 1)
                        End If
                    End If
                End If

                If retdir <> "" Then
                    If objfso.FolderExists(retdir & "\OtherData") = True Then


                        If read_only_check(retdir) = False Then
                            data_folder_path = retdir
                            Call save_Data_Path(False, False)
                            Return True
                        End If

                        DataPathPC = temp_DP_pcname
                        return_temp_str = retdir
                        Exit For
                    Else
                        DataPathPC = temp_DP_pcname
                        return_temp_str = retdir
                        sDatapth = retdir
                    End If
                Else
                    Exit For
                End If
            Else
                Exit For
            End If

        Next rf_count
        Exit Function
Err_:
        If file_nosf <> 0 Then
            FileClose(file_nosf)
        End If
        msglog(Err.Description & Space(10) + "CheckShiftedTofileRecursively" & Space(10), False, True)

    End Function
    ''' <summary>
    ''' Decides what to do when the current data path cannot be used. The outcome is either isTempDP
    ''' = 1 (keep working on a temporary path) or SetNewDPforTmpDP = 1 (the user agreed to choose a
    ''' new path). CalledFor 1 asks directly, and CalledFor 2 first tries ShiftedTo.txt redirects.
    ''' Any other value does nothing.
    ''' </summary>
    Private Sub SetDataPath_NEW(ByVal CalledFor As Byte, ByVal DataPathPC As String, ByRef SetNewDPforTmpDP As Byte)
        On Error GoTo Err_
        Dim NetPath As Boolean
        Dim fnameShiftedTo As String
        Dim objfso As New Scripting.FileSystemObject
        Dim rf_str As String = ""
        Dim file_no_sf As Integer
        Dim file_nosf As Integer
        Dim rf_str2 As String = ""
        Dim tempDP_recur As Boolean
        Dim ReadOnlyDP As Boolean

        If CalledFor = 1 Then
            'For Temproray Data Path
            If ExeRunningInHiddenMode = 4 _
            Or ExeRunningInHiddenMode = 8 Then
                isTempDP = 1
                GoTo ExitProcess
            Else
                If Not MsgWelrezo("1460", "VData_Path|VDP_PCNAME", data_folder_path & "|" & DataPathPC, "") = vbYes Then
                    isTempDP = 1
                    GoTo ExitProcess
                Else
                    SetNewDPforTmpDP = 1
                    GoTo ExitProcess
                End If
            End If
        ElseIf CalledFor = 2 Then


            If objfso.FileExists(data_folder_path & "\ShiftedTo.txt") Then
                fnameShiftedTo = data_folder_path & "\ShiftedTo.txt"
            Else
                fnameShiftedTo = Mid(data_folder_path, 1, InStrRev(data_folder_path, "\")) & "ShiftedTo.txt"
            End If
            If objfso.FileExists(fnameShiftedTo) = False Then
                NetPath = False
                ' A path counts as network only if it starts with "\\" and CurPathIsNetwork
                ' confirms it. Network paths get message 1460 with the owning PC name, and other
                ' paths get message 1156.
                If Mid(data_folder_path, 1, 2) = "\\" Then
                    If CurPathIsNetwork(data_folder_path) Then
                        NetPath = True
                    End If
                End If
                If ExeRunningInHiddenMode = 4 _
                Or ExeRunningInHiddenMode = 8 Then
                    isTempDP = 1
                    GoTo ExitProcess
                Else
                    If NetPath = True Then
                        If Trim(DataPathPC) = "" Then
                            ' When the caller supplied no PC name, it is looked up from the path
                            ' so the prompt can show it.
                            DataPathPC = CommonObj.GetPcName_fromdll(data_folder_path)
                        End If
                        If Not MsgWelrezo("1460", "VData_Path|VDP_PCNAME", data_folder_path & "|" & DataPathPC, "") = vbYes Then
                            isTempDP = 1
                            GoTo ExitProcess
                        Else
                            SetNewDPforTmpDP = 1
                            GoTo ExitProcess
                        End If
                    Else
                        If Not MsgWelrezo("1156", "VData_Path", data_folder_path, "") = vbYes Then
                            isTempDP = 1
                            GoTo ExitProcess
                        Else
                            SetNewDPforTmpDP = 1
                            GoTo ExitProcess
                        End If
                    End If
                End If
            Else
                Dim retdir As String

                file_no_sf = FreeFile
                FileOpen(file_no_sf, fnameShiftedTo, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                file_nosf = file_no_sf
                If Not EOF(file_no_sf) Then
                    rf_str = (LineInput(file_no_sf))
                    If InStr(1, rf_str, "?") = 0 Then
                        If Trim(rf_str) <> "" Then
                            rf_str = rf_str & "?"
                        End If
                    End If

                    If Not EOF(file_no_sf) Then
                        rf_str2 = (LineInput(file_no_sf))
                    End If
                End If

                FileClose(file_no_sf)

                file_nosf = 0
                ' Parses the redirect file with the same rules as CheckShiftedTofileRecursively:
                ' target after the last "?", otherwise the text before it, limited by the UNC and
                ' PC-name checks.
                retdir = Mid(rf_str, InStrRev(rf_str, "?") + 1)

                '---------For Network Path 
                If retdir = "" Then
                    If Mid(rf_str, 1, 2) = "\\" Then
                        retdir = Mid(rf_str, 1, InStrRev(rf_str, "?") - 1)
                    Else
                        If Trim(rf_str2) <> "" Then
                            If UCase(Trim(rf_str2)) = UCase(Trim(pcname)) Then
                                retdir = Mid(rf_str, 1, InStrRev(rf_str, "?") - 1)
                            End If
                        Else
                            retdir = Mid(rf_str, 1, InStrRev(rf_str, "?") - 1)
                        End If
                    End If
                End If
                '---------END ofr Network Path 
                If retdir <> "" Then
                    DataPathPC = rf_str2

                    If objfso.FolderExists(retdir & "\OtherData") = True Then
                        ' A read-only target is not adopted. tempDP_recur stays False, so the user
                        ' is prompted below with that target.
                        If read_only_check(retdir) = True Then
                            ReadOnlyDP = True
                        Else
                            data_folder_path = retdir
                            Call save_Data_Path(False, False)
                            tempDP_recur = True
                        End If
                    Else
                        ' When the target lacks OtherData, the remaining hops are followed. That
                        ' call saves the data path itself when it finds a writable folder.
                        If CheckShiftedTofileRecursively(retdir, retdir, DataPathPC) = True Then
                            tempDP_recur = True
                        End If
                    End If
                Else
                    ' With no usable target, the prompt falls back to naming the current data
                    ' path.
                    retdir = data_folder_path
                End If

                If tempDP_recur = False Then
                    If ExeRunningInHiddenMode = 4 _
                        Or ExeRunningInHiddenMode = 8 Then
                        isTempDP = 1
                        GoTo ExitProcess
                    Else
                        If Not MsgWelrezo("1156", "VData_Path", retdir, "") = vbYes Then
                            isTempDP = 1
                            GoTo ExitProcess
                        Else
                            SetNewDPforTmpDP = 1
                            GoTo ExitProcess
                        End If
                    End If
                End If
            End If
        End If
ExitProcess:
        objfso = Nothing
        Exit Sub
Err_:
        Call msglog(Err.Description & Space(10) + "SetDataPath_NEW", False, True)

        If file_nosf <> 0 Then
            FileClose(file_nosf)
        End If
    End Sub
    ''' <summary>
    ''' Starts the WinWebMsg helper in profile-edit mode. Command text is built as "#Key$Value|"
    ''' pairs appended to the base text from retCmndLineForWINWEBMSG. With waitprofile set and
    ''' lngWait = -1, it blocks until the helper ends or custinforowid or Slnofrom_rep is set.
    ''' </summary>
    Public Sub EditPfofilePageNavigate(Optional ByVal lngWait As Integer = -1, Optional ByVal waitprofile As Boolean = False, Optional ByVal Auto_show As Boolean = False, Optional ByVal fromrepreg As Byte = 0)
        On Error GoTo Err_
        Dim hProcess As Integer
        Dim RtnValue As Integer
        Dim cmdtext As String = ""
        Dim appreceivermst As String = ""
        Dim temppid As Double

        ' In setup option 2, the REF1 feature must be available or nothing is launched.
        If InstalledSetupOption = 2 Then
            If Not ChkFeatureAvailable(Me, "REF1", True, False) Then
                Exit Sub
            End If
        End If

        retCmndLineForWINWEBMSG(cmdtext, True, True, "", False, appreceivermst)
        cmdtext = cmdtext & "#EditProfile$YES|"
        cmdtext = cmdtext & "#AppPath_PcName$" & GetAppPCName() & "|"
        cmdtext = cmdtext & "#ServerType$" & ServerType & "|"
        If fromrepreg = 1 Then
            cmdtext = cmdtext & "#RepREG$YES|"
        End If
        If Auto_show = True Then
            cmdtext = cmdtext & "#Auto_Show$YES|"
        End If


        ' The assembled command text is handed to Create_CmdTxtFile_ForWinWeb, and its return
        ' value, not the raw pairs, is passed on the helper's command line.
        cmdtext = Create_CmdTxtFile_ForWinWeb(cmdtext, appreceivermst)
        temppid = CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", cmdtext, False, AppWinStyle.NormalFocus, lngWait, "")

        If waitprofile = True And lngWait = -1 Then
            If temppid <> 0 Then
                ' Opens the process with the SYNCHRONIZE right (&H100000), which is all
                ' WaitForSingleObject needs.
                hProcess = OpenProcess(&H100000, -1, CInt(temppid))
                RtnValue = WaitForSingleObject(hProcess, 100)
                ' Polls every 100 ms while the wait times out (258 is WAIT_TIMEOUT) and pumps
                ' messages with DoEvents so the form stays responsive. The wait ends when either
                ' global becomes non-empty; the value "ERROR" is cleared before leaving, so
                ' callers see an empty string.
                Do While RtnValue = 258
                    RtnValue = WaitForSingleObject(hProcess, 100)
                    Application.DoEvents()
                    If UCase(Trim(custinforowid)) = "ERROR" Then
                        custinforowid = ""
                        Exit Do
                    End If
                    If UCase(Trim(Slnofrom_rep)) = "ERROR" Then
                        Slnofrom_rep = ""
                        Exit Do
                    End If
                    If Trim(custinforowid) <> "" Then Exit Do
                    If Trim(Slnofrom_rep) <> "" Then Exit Do
                Loop
                CloseHandle(hProcess)
            End If
        End If
        Exit Sub
Err_:
        msglog(Err.Description + Space(10) + "EditPfofilePageNavigate", False, True)
    End Sub

    ''' <summary>
    ''' Opens the permanent info window for the menu item tagged strtag while holding lock 9. The
    ''' lock handle is closed and ConPermInfoLock.txt deleted on both the normal and the error path.
    ''' ForAutoOpen is passed to CheckFileLock and openmenusubwindow, and a True result from the
    ''' lock check aborts.
    ''' </summary>
    Public Sub Open_Permenentinfo(ByVal strtag As String, Optional ByRef ForAutoOpen As Boolean = False)
        On Error GoTo Err_
        Dim j As Integer
        Dim retobj As Object
        Dim csha As String
        Dim csaa As String

        If Not ForAutoOpen Then
            If CheckFileLock(9, False, False, "") = True Then
                Exit Sub
            End If
        Else
            If CheckFileLock(9, True, False, "") = True Then
                Exit Sub
            End If
        End If


        ' The body runs at most once because of Exit For, and only if mnusubviews has at least one
        ' item.
        For j = 0 To MDIItax.mnusubviews.Count() - 1
            retobj = return_mnuobject(strtag, MDIItax.mnuview)
            get_Permanent_info(MDIItax.MSFG_Pinfo)
            ' The window key is the caption in upper case with spaces and "&" removed, while the
            ' title only drops "&". For example, "&Permanent Info" gives key "PERMANENTINFO" and
            ' title "Permanent Info".
            csha = UCase(Replace(Trim(retobj.Text), " ", ""))
            csha = Replace(Trim(csha), "&", "")
            csaa = Replace(Trim(retobj.Text), "&", "")
            Call openmenusubwindow(csha, csaa, False, 1, "", ForAutoOpen)
            Exit For
        Next

        If ifreeLockfile(9) Then
            FileClose(ifreeLockfile(9))
        End If
        Call DeleteFileNew(data_folder_path & "\OtherData\ConPermInfoLock.txt", "mnusubviews_Click_event", "")
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) + "Open_Permenentinfo" & Space(10), False, True)
        If ifreeLockfile(9) Then
            FileClose(ifreeLockfile(9))
        End If
        Call DeleteFileNew(data_folder_path & "\OtherData\ConPermInfoLock.txt", "mnusubviews_Click_event", "")
    End Sub

    ''' <summary>
    ''' Migrates a SQL connection string into the stored settings the first time, meaning when
    ''' SVRNAME is still empty. It returns True only in that case. When a server is already stored,
    ''' or an error occurs, it returns False and changes nothing further.
    ''' </summary>
    Private Function RestructurSqlConnectionSetting(ByVal sqlconnectionstring As String) As Boolean
        On Error GoTo Err_
        Dim RestructurForOldData As Boolean
        RestructurForOldData = False

        Dim FMdbTA As String
        Dim FMrdcTA As String
        Dim retsqlDBname As String
        Dim sqlSvrname As String

        Dim msfgEnterCalPrms As AxwingridCAERPV1.Axwingrid

        Dim SqlPortnum As String = "", SqlUname As String = "", SqlPasswd As String = ""
        Dim bunchSqlSetting() As String
        Dim intSepvalue As Integer
        Dim intSqlPortVal As Integer

        FMdbTA = ""
        FMrdcTA = ""

        msfgEnterCalPrms = MsfgInter(0)
        retsqlDBname = Trim(GetCurSetting(msfgEnterCalPrms, GST_saral_Variables("SQL_DBNAME"), 0, False, "", False))
        msfgEnterCalPrms = MsfgInter(0)
        sqlSvrname = Trim(GetCurSetting(msfgEnterCalPrms, "SVRNAME", 0, False, "", False))

        ' A missing database name marks older data. The default MIS database name is used and
        ' later stored together with the file paths returned by GetFilePaths.
        If retsqlDBname = "" Then
            RestructurForOldData = True
            retsqlDBname = MIS_SQLDbName_Default
        End If

        If sqlSvrname = "" Then
            ' If the normal open fails, the older connection method is tried with a "Temp"
            ' prefixed name.
            If Not openSqlConnection(sqlconnectionstring, ConCommonMIS, "RestructurSqlConnectionSetting", False) Then
                ChkAndOpenSqlDbConnectionInOldMethod(sqlconnectionstring, ConCommonMIS, "Temp" & retsqlDBname, retsqlDBname, "loadInitialize")
            End If
            If RestructurForOldData = True Then
                Call GetFilePaths(ConCommonMIS, FMrdcTA, FMdbTA)
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "SQL_DBNAME", 1, True, retsqlDBname, False)
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "SQL_MDF", 1, True, FMrdcTA, False)
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "SQL_LDF", 1, True, FMdbTA, False)
            End If
            Call SaveSQLExtendedProperty(ConCommonMIS)
            bunchSqlSetting = Split(sqlconnectionstring, ";")
            Dim sepvalue As Integer
            ' An empty connection string sets the upper bound to -1 so the parsing loop is
            ' skipped, instead of treating the single empty element from Split as a setting.
            If sqlconnectionstring = "" Then
                intSepvalue = -1
            Else
                intSepvalue = UBound(bunchSqlSetting)
            End If
            For sepvalue = LBound(bunchSqlSetting) To intSepvalue
                ' Each value starts just after the segment's first "=". Keys are matched
                ' case-insensitively anywhere in the segment.
                intSqlPortVal = InStr(1, bunchSqlSetting(sepvalue), "=") + 1
                If InStr(1, bunchSqlSetting(sepvalue), "server=", CompareMethod.Text) > 0 Or InStr(1, bunchSqlSetting(sepvalue), "data source=", CompareMethod.Text) > 0 Then
                    sqlSvrname = Mid(bunchSqlSetting(sepvalue), intSqlPortVal)
                    ' A comma in the server value separates the port. For example, "Data
                    ' Source=SRV,1500" stores server "SRV" and port "1500".
                    If InStr(1, sqlSvrname, ",") > 0 Then
                        SqlPortnum = Mid(sqlSvrname, InStr(1, sqlSvrname, ",") + 1)
                        sqlSvrname = Replace(sqlSvrname, "," & SqlPortnum, "", , , CompareMethod.Text)
                    End If
                ElseIf InStr(1, bunchSqlSetting(sepvalue), "uid", CompareMethod.Text) > 0 Then
                    SqlUname = Mid(bunchSqlSetting(sepvalue), intSqlPortVal)
                ElseIf InStr(1, bunchSqlSetting(sepvalue), "pwd", CompareMethod.Text) > 0 Then
                    SqlPasswd = Mid(bunchSqlSetting(sepvalue), intSqlPortVal)
                End If
            Next
            ' A non-empty password selects SQL authentication, and otherwise Windows
            ' authentication is stored.
            If Trim(SqlPasswd) <> "" Then
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "AUTHENTICATION_OPT", 1, True, "SQL", False)
            Else
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "AUTHENTICATION_OPT", 1, True, "WINDOWS", False)
            End If
            RestructurSqlConnectionSetting = True
            msfgEnterCalPrms = MsfgInter(0)
            Call GetCurSetting(msfgEnterCalPrms, "SVRNAME", 1, True, sqlSvrname, False)
            msfgEnterCalPrms = MsfgInter(0)
            Call GetCurSetting(msfgEnterCalPrms, "UNAME", 1, True, SqlUname, False)
            msfgEnterCalPrms = MsfgInter(0)
            Call GetCurSetting(msfgEnterCalPrms, "PASSWORD", 1, True, SqlPasswd, False)
            ' PORTNUM is written only when the server value carried a port, so a port stored
            ' earlier is kept otherwise.
            If SqlPortnum <> "" Then
                msfgEnterCalPrms = MsfgInter(0)
                Call GetCurSetting(msfgEnterCalPrms, "PORTNUM", 1, True, SqlPortnum, False)
            End If
        End If
        Exit Function
Err_:
        Call msglog(Err.Description & Space(10) + "RestructurSqlConnectionSetting", False, True)
        Exit Function
    End Function

#End Region

End Class
