' Decides whether a periodic backup is due and launches the external backup program, and runs
' one-time upgrade steps on the application's databases. BackupFilesMain compares the stored
' last-backup date with the configured frequency, checks the data folder and destination folder,
' saves the backup list and today's date, then starts backup.exe. SetOTPFlag reads OTP.txt to set
' the OneTimeProc counters and bAppOTPRunning, which one_time_process later checks to choose its
' upgrade steps. one_time_process picks a branch by ForMDB and CalledForDP_OTP and calls
' DoDataPathOTP_UserlistMdb to add tables and fields to the user list database.
Option Strict Off
Option Explicit On

Imports ADODB

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Microsoft.Win32
Imports Scripting
Imports System.Data.SqlClient

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region "form_controls"

    ''' <summary>
    ''' Returns True only when it reaches the launch of backup.exe. It exits with False in hidden
    ''' modes 4 and 8, when BigFirmLic is above zero, when no backup is due, or when the folder
    ''' checks fail.
    ''' </summary>
    Private Function BackupFilesMain() As Boolean

        Dim FirstOpen As Boolean
        Dim FirstLogicalDrive As String
        Dim DateDiffobj As String
        On Error GoTo BackupFilesMain_Error
        Dim FSO1 As New FileSystemObject

        ' The error handler never sets the result, so any runtime error also returns False.
        BackupFilesMain = False
        Dim returnval As Microsoft.VisualBasic.MsgBoxResult
        Dim DPCol As New Collection
        Dim DPPath As String, PeriodicBackupDate As String, DPCompacted As Boolean
        Dim PeriodicBackupFreq As String
        Dim PeriodicBackupPath As String
        Dim PeriodicBackupPathExists As Boolean
        Dim PeriodicBackupChks As String
        Dim backupfileCurFolPath As String
        Dim pcname As String
        Dim SharedPcName As String
        Dim SharedFolderPath As String
        pcname = UCase(modTB.pcname())
        If ExeRunningInHiddenMode = 4 Or ExeRunningInHiddenMode = 8 Then
            Exit Function
        End If
        If BigFirmLic > 0 Then
            Exit Function
        End If


        backupfileCurFolPath = ModProcessFormula.GetFileOriginalPath("backup.dat", True)

        Dim CurDate As String
        '**Function Created for sharing purpose
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", PeriodicBackupPath, "", Nothing)
        ' PeriodicBackupPathExists, SharedPcName and SharedFolderPath are never assigned anywhere
        ' else here, so whatever values they have come from this call. They decide the
        ' shared-folder message further down.
        PeriodicBackupPath = modFunction4.retutnbackUpPath(PeriodicBackupPath, PeriodicBackupPathExists, SharedPcName, SharedFolderPath)

        PeriodicBackupDate = ""
        GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PeriodicBackupDate", PeriodicBackupDate, "", Nothing)
        ' A missing or unparsable last-backup date falls back to today, which makes the day
        ' difference 0, so only the row-count rule below can start a backup.
        If (PeriodicBackupDate <> "") And (CommonObj.is_date_fromDLL(PeriodicBackupDate) = True) Then
            CurDate = datevalidity(PeriodicBackupDate)
        Else
            CurDate = VB6.Format(Today, "dd-mmm-yyyy")
        End If


        PeriodicBackupFreq = ""
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", PeriodicBackupFreq, "", Nothing)
        ' Only the text before the first comma is used as the frequency code, so "3,abc" gives
        ' "3". An empty setting defaults to "2", the weekly code.
        If PeriodicBackupFreq <> "" Then
            If InStr(1, PeriodicBackupFreq, ",") > 0 Then
                PeriodicBackupChks = Mid(PeriodicBackupFreq, 1, InStr(1, PeriodicBackupFreq, ",") - 1)
            Else
                PeriodicBackupChks = PeriodicBackupFreq
            End If
        Else
            PeriodicBackupChks = "2"
        End If
        bkup_file_to_bkup_grid(True)

        ' Days from the last backup to today. For example, a stored date of 01-Jan-2020 checked on
        ' 08-Jan-2020 gives 7.
        DateDiffobj = DateDiff(DateInterval.Day, CDate(datevalidity(CurDate)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
        FirstLogicalDrive = "1"

        ' Code "1" runs on any non-zero difference, code "2" at 7 days or more and code "3" at 30
        ' days or more. With a 7-day difference, codes "1" and "2" are due but "3" is not.
        If (PeriodicBackupChks = "1" And DateDiffobj <> 0) Or (PeriodicBackupChks = "2" And DateDiffobj >= 7) Or (PeriodicBackupChks = "3" And DateDiffobj >= 30) Then
            FirstLogicalDrive = "1"
            FirstOpen = True
        Else
            ' Even when the date rule says no, a backup is forced when msfg_bkup, just filled by
            ' bkup_file_to_bkup_grid, has more than 9 rows, unless the frequency code is "0".
            If MDIItax.msfg_bkup.Rows > 9 And PeriodicBackupChks <> 0 Then
                FirstLogicalDrive = "1"
                FirstOpen = True
            End If
        End If
        If FirstOpen = True Then

            ' DPCompacted first means the current data_folder_path is the registered data path.
            ' That holds if it matches DPCol(1), or if it matches DPPath and that path is a
            ' network folder or DPCol(3) equals this PC's name.
            GetCompInfoFromGrid(MDIItax.MSFG_DPList, "DP", DPPath, "", DPCol)

            If (DPCol(1) <> "") And (UCase(VB.Trim(data_folder_path)) = UCase(VB.Trim(DPCol(1)))) Then
                DPCompacted = True
            ElseIf UCase(VB.Trim(DPPath)) = UCase(VB.Trim(data_folder_path)) Then
                If UCase(VB.Trim(isNetworkfold(DPPath))) = "NETWORK" Then
                    DPCompacted = True
                ElseIf (UCase(VB.Trim(DPCol(3))) = UCase(VB.Trim(pcname))) Then
                    DPCompacted = True
                End If
            End If
            If DPCompacted = True Then
                ' When the backup path resolves to a shared location, message 1522 is shown with a
                ' sharing shortcut and the backup is cancelled. returnval stays unset here, so the
                ' backup dialog below does not open.
                If PeriodicBackupPathExists = True Then

                    DPCompacted = False

                    Dim ShortCutPath As String

                    ShortCutPath = CreateShortCutforsharing()

                    MsgWelrezo("1522", "folderpath|pcname|processname|shortcut|", SharedFolderPath & "|" & SharedPcName & "|backup|" & ShortCutPath)
                Else
                    ' A folder that cannot be created or does not exist shows message 1214, and
                    ' its answer decides whether the backup dialog opens.
                    If check_folder_create_if_not(PeriodicBackupPath, True) = True Then

                        If FSO1.FolderExists(PeriodicBackupPath) = False Then
                            DPCompacted = False
                            returnval = MsgWelrezo("1214", "tpath", PeriodicBackupPath)
                        ElseIf read_only_check(PeriodicBackupPath) = True Then
                            'Please Share thr folder path in your PC through WELREZO or please check your user permission

                            DPCompacted = False
                            ' For a read-only folder the user may agree to share it. The backup
                            ' then continues only if the path ends up shared and the permission
                            ' check passes. If the user declines, returnval is forced to Yes, so
                            ' the backup dialog opens instead.
                            If MsgWelrezo("1521", "folderpath|processname|softwarename", PeriodicBackupPath & "|" & "backup" & "|" & ProductTitle) = MsgBoxResult.Yes Then
                                ShareWelrezoFolders(False, True)
                                If ispathalreadyshared(PeriodicBackupPath) = True Then
                                    If CheckFolderPermission(PeriodicBackupPath) = True Then
                                        DPCompacted = True
                                    End If
                                End If
                            Else
                                returnval = MsgBoxResult.Yes
                            End If
                        End If
                    Else
                        DPCompacted = False
                        returnval = MsgWelrezo("1214", "tpath", PeriodicBackupPath)
                    End If
                End If
                ' The destination failed but the user chose to fix it. The dialog is opened with
                ' showperiod 2, and afterwards the new path is read from cell (0,0) of msfg_bkup.
                If DPCompacted = False Then
                    If returnval = MsgBoxResult.Yes Then

                        DPCompacted = True
                        showperiod = 2
                        frmperiodicbackup.ShowDialog()
                        If IsFormLoaded("frmperiodicbackup") = False Then
                            Disposeforms(frmperiodicbackup)
                        End If
                        ' An empty cell means no path was chosen, so no backup runs. A chosen path
                        ' is checked again and gives message 1215 if it cannot be created or is
                        ' read-only.
                        If Trim(MDIItax.msfg_bkup.get_TextMatrix(0, 0)) <> "" Then
                            PeriodicBackupPath = Trim(MDIItax.msfg_bkup.get_TextMatrix(0, 0))
                            If check_folder_create_if_not(PeriodicBackupPath, True) = True Then
                                If read_only_check(PeriodicBackupPath) = True Then DPCompacted = False : MsgWelrezo("1215", "tpath", PeriodicBackupPath)
                            Else
                                DPCompacted = False
                                MsgWelrezo("1215", "tpath", PeriodicBackupPath)
                            End If
                        Else
                            DPCompacted = False
                        End If
                    End If
                End If
            End If
        End If
        ' The grid is written to the backup file and cleared to one row, and today's date is
        ' stored before backup.exe starts. So the next due check counts from today whatever the
        ' external program does.
        If DPCompacted = True Then

            ' The flag is appended to the first argument, giving "1,`DoSTBkup`".
            If ChkServiceTaxBackup() = True Then FirstLogicalDrive = FirstLogicalDrive & ",`DoSTBkup`"

            MDIItax.bkup_grid_to_bkup_file(PeriodicBackupPath, backupfileCurFolPath)

            MDIItax.msfg_bkup.Rows = 1
            SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PeriodicBackupDate", VB6.Format(Today, "dd-mmm-yyyy"), "", Nothing, False, False, False)

            ' The argument carries the user app path relative to curdir1, removed
            ' case-insensitively. With curdir1 "C:\App" and CurUserAPPpath "C:\App\Users\x" the
            ' argument becomes "1%UP%\Users\x`$NOPB$`".
            CheckAndShell(curdir1 & "\backup.exe", FirstLogicalDrive & "%UP%" & Replace(CurUserAPPpath, curdir1, "", , , vbTextCompare) & "`$NOPB$`", False, AppWinStyle.NormalFocus, -1, "")
            BackupFilesMain = True
        End If
        DPCol = Nothing
        FSO1 = Nothing
        Exit Function
' Logs the error and leaves the function with its False result.
BackupFilesMain_Error:
        msglog(Err.Description & Space(10) & "BackupFilesMain", False, True)
    End Function


    ''' <summary>
    ''' Reads the first line of OTP.txt as "year,number" and turns it into the OneTimeProc counters,
    ''' each limited to 20. For GST, "3,5" gives OneTimeProc_gst 6 and OneTimeProc 6+3=9. Otherwise
    ''' it gives OneTimeProc_saral 4 and OneTimeProc 4+5=9.
    ''' </summary>
    Public Sub SetOTPFlag()

        'This Function will help in checking if the modules has to be upgraded or no.
        On Error GoTo Setonetimepath_Error

        Dim curdirvalpath As Boolean
        Dim OpenFileNum As Integer
        Dim year1 As String, number1 As String
        Dim filesys As New FileSystemObject
        Dim fileText1 As String

        Dim FileNum As Integer, allinputs As String


        ' When the program runs from a network path in network mode, the all-users OTP creation is
        ' skipped and bAppOTPRunning keeps its value.
        If STaxRunInNW = True Then
            If CurPathIsNetwork(curdir1) = True Then curdirvalpath = True
        End If
        If curdirvalpath = False Then

            If IsAppOneTime() = True Then
                create_OTP_inAllUsers()
                ' one_time_process checks this flag to run the extra-field and date-setting
                ' updates.
                bAppOTPRunning = 1
            End If
        End If

        fileText1 = CurUserAPPpath & "\OTP.txt"
        allinputs = ""

        If filesys.FileExists(fileText1) = True Then

            FileNum = FreeFile()
            FileOpen(FileNum, fileText1, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' OpenFileNum records the open handle so the error handler can close the file if
            ' reading fails. It is reset to 0 after a normal close.
            OpenFileNum = FileNum
            If EOF(FileNum) = False Then
                allinputs = LineInput(FileNum)
            End If
            FileClose(FileNum)
            OpenFileNum = 0

            If Trim(allinputs) <> "" Then
                number1 = Mid(allinputs, VB.InStr(1, allinputs, ",") + 1)
                year1 = Mid(allinputs, 1, VB.InStr(1, allinputs, ",") - 1)

                If GST_Software = 1 Then

                    ' A stored count of 0 becomes 1, and values from 1 to 19 go up by one, so each
                    ' run counts the step once more until it reaches 20.
                    If Val(number1) = 0 Then
                        OneTimeProc_gst = 1
                    ElseIf Val(number1) < 20 Then
                        OneTimeProc_gst = CByte(Val(number1) + 1)
                    Else
                        OneTimeProc_gst = 20
                    End If
                    OneTimeProc = CByte(Val(OneTimeProc_gst) + Val(year1))

                Else
                    If Val(year1) = 0 Then
                        OneTimeProc_saral = 1
                    ElseIf Val(year1) < 20 Then
                        OneTimeProc_saral = CByte(Val(year1) + 1)
                    Else
                        OneTimeProc_saral = 20
                    End If
                    OneTimeProc = CByte(Val(OneTimeProc_saral) + Val(number1))
                End If
                ' The sum can pass 20 when the other part is large, so the total is clamped as
                ' well.
                If OneTimeProc > 20 Then OneTimeProc = 20
            Else
                ' A missing file or a blank first line resets the counters to 1. one_time_process
                ' treats a counter of 1 as a reason to run its upgrade steps.
                OneTimeProc = 1
                If GST_Software = 1 Then
                    OneTimeProc_gst = 1
                Else
                    OneTimeProc_saral = 1
                End If
            End If
        Else
            OneTimeProc = 1
            If GST_Software = 1 Then
                OneTimeProc_gst = 1
            Else
                OneTimeProc_saral = 1
            End If
        End If
        filesys = Nothing
        Exit Sub
Setonetimepath_Error:

        msglog(Err.Description & Space(10) & "SetOTPFlag", False, True)
        If OpenFileNum <> 0 Then FileClose(OpenFileNum)
    End Sub


    ''' <summary>
    ''' With bUserData_OTP 0 it opens and owns Otherdata\UserList.mdb under data_folder_path. Any
    ''' other value works on the existing condue connection and passes an empty file path to
    ''' CREATE_TABLE_PCW.
    ''' </summary>
    Public Sub DoDataPathOTP_UserlistMdb(Optional ByVal bUserData_OTP As Byte = 0, Optional ByVal ForMDB As Byte = 0, Optional filePath As String = "")

        'Note:If Error happens in this Function probable way to repair : 
        'Manually delete the User list mdb file, then start the software. Then it will resolve the error.
        On Error GoTo DoDataPathOTP_UserlistMdb_Error

        Dim filesys As New FileSystemObject
        Dim filePaths As String
        Dim ModCon As ADODB.Connection
        ModCon = New ADODB.Connection
        If bUserData_OTP = 0 Then
            filePaths = data_folder_path & "\Otherdata\UserList.mdb"
            ' If the user list database cannot be opened, the sub returns and no schema steps run.
            If OpenDBConnection_Common(ModCon, filePaths, False, False, -1, False, 0, False, False, "DoDataPathOTP_UserlistMdb") = False Then Exit Sub
        Else
            filePaths = "" : ModCon = condue
        End If

        ' Big-firm licence 1 skips the table creation and the year and batch fields. The Extra
        ' fields and ListItem_versionconversion run in every case.
        If BigFirmLic <> 1 Then

            create_sublist_extracolumn(ModCon)

            CREATE_TABLE_PCW("citylist", "", filePaths, False)
            CREATE_TABLE_PCW("pinlist", "", filePaths, False)
            CREATE_TABLE_PCW("wardlist", "", filePaths, False)

            CREATE_TABLE_PCW("date_setting", "create table date_setting (asstyear text(250),windowname text(250),in_dex text(250),colnum text(250),status text(250),[values] text(250))", filePaths, False)
            CREATE_TABLE_PCW("234setting", "create table 234setting (asstyear text(250),windowname text(250),in_dex text(250),colnum text(250),status text(250),[values] text(250))", filePaths, False)
            CREATE_TABLE_PCW("listitemsfrm", "create table listitemsfrm ([mainfieldname] text(250),[index] text(250),[fieldname]  text(255),[input] text(250),[category] text(250),[inputvalidation] text(250),[formulaflow] text(250),[condition] text(250),[single] text(250),[status] text(250),[Forms] text(250))", filePaths, False)


            ' Field lists are comma-separated, and some names carry a type after "!".
            CreateFieldToGivenTable("ulistitem", "From_Year!Number,To_Year!Number,VCDone,BatchNum!FLOAT", ModCon, False)
            CreateFieldToGivenTable("listitemsfrm", "From_Year!Number,To_Year!Number,VCDone,BatchNum!FLOAT", ModCon, False)
            CreateFieldToGivenTable("ulistitemsub", "From_Year!Number,To_Year!Number,VCDone,BatchNum!FLOAT", ModCon, False)
            ' Runs only after From_Year and To_Year have been requested on the list tables above.
            SetUserListFromyear_Zero(ModCon)

        End If

        CreateFieldToGivenTable("ulistitemsub", "Extra1,Extra2,Extra3,Extra4,Extra5", ModCon)
        CreateFieldToGivenTable("listitemsfrm", "Extra1,Extra2,Extra3,Extra4,Extra5", ModCon)
        CreateFieldToGivenTable("ulistitem", "Extra1,Extra2,Extra3,Extra4,Extra5", ModCon)
        ListItem_versionconversion(, ModCon)

        ' Only the connection opened here is closed. condue stays open for its owner.
        If bUserData_OTP = 0 Then ModCon.Close()

        filesys = Nothing
        Exit Sub

DoDataPathOTP_UserlistMdb_Error:

        msglog(Err.Description & Space(10) & "DoDataPathOTP_UserlistMdb", False, True)
        ' The same ownership rule as on the normal exit, so the shared condue connection is never
        ' closed here.
        If bUserData_OTP = 0 Then close_adodbconnection_common(ModCon)

    End Sub

    ''' <summary>
    ''' ForMDB 0 runs either the data-path steps, when CalledForDP_OTP is 1, or the application
    ''' steps. ForMDB 1 updates the main database at filePath, 2 updates the user list and the main
    ''' database at filePath or con's data source, and 3 adds fields to the other database. Resume
    ''' Next logs a failing step and continues with the next statement.
    ''' </summary>
    Public Sub one_time_process(ByRef CalledForDP_OTP As Byte, Optional ByVal ForMDB As Byte = 0, Optional ByRef filePath As String = "", Optional ByVal ibatch As String = "")
        On Error GoTo one_time_process_Error
        Dim FSO4 As New FileSystemObject

        Dim currpath As String

        'ForMDB=1 Fields for audititem,citylist,audititemsprtsub,listitemfrm,date_setting,234setting,..etc..

        If ForMDB = 0 Then
            If CalledForDP_OTP = 1 Then
                ' Data-path steps run only when DP_onetimeproc is 1. Value 2 is handled in the
                ' application branch below instead.
                If DP_onetimeproc = 1 Then
                    'This function is moved from OTP since at the time of deletion of OTP with no value it takes time but shows to user as it is page fault (782d9)
                    If BigFirmLic <> 1 Then DoDataPathOTP_UserlistMdb()
                    If GST_Software <> 1 Then periodic_backup_settings()
                    set_latest_asst_yr_default()
                    ' The separator replacement is skipped when bit 1 of DatabaseType is set.
                    If Not ((DatabaseType And 1) = 1) Then
                        replace_seperator_inDB(ibatch)
                    End If

                End If
            Else


                If DP_onetimeproc = 2 Then DoDataPathOTP_UserlistMdb(1)

                ' The counters equal 1 only after SetOTPFlag reset or started them, so SetOTPFlag
                ' must run before this.
                If OneTimeProc_saral = 1 Or OneTimeProc_gst = 1 Or DoOneTimeProcess = True Then

                    If GST_Software <> 1 Then Createfields_Old_MIS_OTP()
                    chkuser_list_settings()

                    ' this has to be done bfore to 16.0 version as default there are no employee mdb created and code is available in employee form.
                    If BigFirmLic = 0 And BigFirmType = 0 Then
                        If GST_Software <> 1 Then EmployeeMdbRelatedOTP()
                    End If

                End If

                ' Set by SetOTPFlag when IsAppOneTime is True and the program is not running from
                ' a network path in network mode.
                If bAppOTPRunning = 1 Then

                    CheckAndCreateFieldToDBMain("Extra1,Extra2,Extra3,Extra4,Extra5")
                    CheckAndCreateExtraFieldsToDBOthers("Extra1,Extra2,Extra3,Extra4,Extra5")
                    ' Called once without and once with True, and the same pair repeats in the
                    ' ForMDB 1 and 2 branches.
                    user_datesettings_update_to_db()
                    user_datesettings_update_to_db(True)
                End If
            End If
        ElseIf ForMDB = 1 Then

            CheckAndCreateFieldToDBMain("Extra1,Extra2,Extra3,Extra4,Extra5", filePath)
            user_datesettings_update_to_db(, filePath)
            user_datesettings_update_to_db(True, filePath)

        ElseIf ForMDB = 2 Then
            DoDataPathOTP_UserlistMdb(1)

            If filePath = "" Then
                ' With no path given, the data source of the open filemodule.con connection
                ' becomes the target.
                currpath = GetADOPropertyUsingCon(filemodule.con, "Data Source")
            Else
                currpath = filePath
            End If
            CheckAndCreateFieldToDBMain("Extra1,Extra2,Extra3,Extra4,Extra5", currpath)
            user_datesettings_update_to_db(, currpath)
            user_datesettings_update_to_db(True, currpath)
            If BigFirmLic <> 1 Then DoDataPathOTP_UserlistMdb()

        ElseIf ForMDB = 3 Then

            If filePath = "" Then
                ' The same fallback, using the ConOtherAY connection.
                currpath = GetADOPropertyUsingCon(filemodule.ConOtherAY, "Data Source")
            Else
                currpath = filePath
            End If

            CheckAndCreateExtraFieldsToDBOthers("Extra1,Extra2,Extra3,Extra4,Extra5", currpath)

        End If
        FSO4 = Nothing

        Exit Sub
one_time_process_Error:
        msglog(Err.Description & Space(10) & "one_time_process", False, True)
        Resume Next
    End Sub

#End Region

End Class
