' Runs backup and housekeeping tasks for the MDI form: it writes the backup grid to a record file
' and mirrors flagged rows, decides when database compaction is due, deletes files by extension,
' saves the recent-files grid, replays pending restores, forwards two indexed menu clicks, handles
' a special error log and opens changed logs of helper programs. Each routine traps errors with On
' Error GoTo and passes the error text plus its own name to msglog instead of raising. Some
' routines share module-level state: FILNUM_BKPDAT and SpecialLOGNUM are closed here before files
' are overwritten or deleted, and RestorePndgFiles holds the restore queue. Grid loops start at
' row 1, so row 0 is never read as data.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the record file in a temp file and only then copies it over fname, so an error inside
    ''' the loop leaves fname as it was. The first record holds bkup_path and data_folder_path. Each
    ''' later record holds columns 0 and 1 of one grid row, in row order.
    ''' </summary>
    Public Sub bkup_grid_to_bkup_file(ByRef bkup_path As String, ByRef fname As String)
        On Error GoTo err_
        Dim temp_str As String
        Dim TMPNUM As Integer
        Dim bkupfilenum As Integer
        Dim bkup_path_tmp As String
        Dim data_base_opened As Byte
        Dim linpObj As backup_file_info

        ' A grid with only row 0 has nothing to write, so the target file stays unchanged.
        If msfg_bkup.Rows = 1 Then
            Exit Sub
        End If

        frmmain.Label4.Text = "Mirror backup process going on please wait"
        frmmain.Label2(2).Visible = False

        ' Centres the progress frame over this form as (Top + Height - frame height) / 2,
        ' converted through twips; for example, Top 0, Height 600 and frame 200 give 200.
        frmmain.fraprogress.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Top) + VB6.PixelsToTwipsY(Height) - VB6.PixelsToTwipsY(frmmain.fraprogress.Height)) / 2)
        frmmain.fraprogress.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Left) + VB6.PixelsToTwipsX(Width) - VB6.PixelsToTwipsX(frmmain.fraprogress.Width)) / 2)

        ' The loop adds only Rows - 1 steps, so the bar is set to Maximum after the copy.
        frmmain.ProgressBar2.Maximum = msfg_bkup.Rows + 1
        frmmain.ProgressBar2.Value = 0

        Dim bkupobj As New Scripting.FileSystemObject ' FileSystemObject
        Dim fnametmp As String

        ' Takes the first free name among tempbackup.dat and tempbackup1.dat up to
        ' tempbackup99.dat. If those all exist, the loop stops at TMPNUM 100 and uses
        ' tempbackup100.dat without checking it.
        fnametmp = CurUserAPPpath & "\tempbackup.dat"
        Do While TMPNUM < 100
            If bkupobj.FileExists(fnametmp) = True Then
                TMPNUM = TMPNUM + 1
                fnametmp = CurUserAPPpath & "\tempbackup" & TMPNUM & ".dat"
            Else
                Exit Do
            End If
        Loop
        TMPNUM = FreeFile()
        ' The record length is Len(linpObj), so each FilePut appends one fixed-size record.
        FileOpen(TMPNUM, fnametmp, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, Len(linpObj))
        bkupfilenum = TMPNUM
        Dim i As Integer

        With linpObj
            linpObj.bkup_filepath = bkup_path

            linpObj.bkup_file_modidate = data_folder_path
            FilePut(TMPNUM, linpObj)
            For i = 1 To msfg_bkup.Rows - 1
                linpObj.bkup_filepath = msfg_bkup.get_TextMatrix(i, 0)
                linpObj.bkup_file_modidate = msfg_bkup.get_TextMatrix(i, 1)
                ' Column 2 equal to "1" marks a row for mirroring. data_base_opened makes sure the
                ' mirror folder and its Tax subfolder are checked and created only once, on the
                ' first flagged row.
                If msfg_bkup.get_TextMatrix(i, 2) = "1" Then
                    If data_base_opened = 0 Then
                        bkup_path_tmp = bkupobj.BuildPath(get_available_drives(curdir1), "Welrezo's mir bkup")
                        If bkupobj.FolderExists(bkup_path_tmp) = False Then
                            bkupobj.CreateFolder((bkup_path_tmp))
                        End If
                        bkup_path_tmp = bkupobj.BuildPath(bkup_path_tmp, "Tax")
                        If bkupobj.FolderExists(bkup_path_tmp) = False Then
                            bkupobj.CreateFolder((bkup_path_tmp))
                        End If
                        data_base_opened = 1
                    End If
                    frmmain.fraprogress.Visible = True
                    mirror_bkup(msfg_bkup.get_TextMatrix(i, 0), bkup_path_tmp)
                End If
                FilePut(TMPNUM, linpObj)
                frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Value + 1
            Next i
        End With
        ' bkupfilenum is cleared so the error handler does not close a number that is already
        ' closed.
        FileClose(TMPNUM)
        bkupfilenum = 0

        ' Any file still open under FILNUM_BKPDAT is closed before the copy overwrites fname.
        If FILNUM_BKPDAT <> 0 Then
            FileClose(FILNUM_BKPDAT)
        End If
        CopyFileNew((fnametmp), fname, True, "bkup_grid_to_bkup_file", 5)
        bkupobj.DeleteFile((fnametmp), False)
        bkupobj = Nothing

        frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Maximum

        Exit Sub
err_:
        temp_str = Err.Description & Space(10) & "bkup_grid_to_bkup_file"
        msglog(temp_str, False, True)
        ' Only the handle is closed here, so the temp file stays on disk after an error.
        If bkupfilenum <> 0 Then FileClose(bkupfilenum)
    End Sub

    ''' <summary>
    ''' Returns 1 only when the stored COMPACT_DB date is at least 30 days old, and then stores
    ''' today's date; otherwise it returns 0. If compdb.exe is missing, the setting is left alone.
    ''' If no date is stored, today's date is stored without reporting compaction due. For example,
    ''' a stored date 30 days back gives DateDiff 30, so the result is 1.
    ''' </summary>
    Public Function compact_db(Optional ByRef Dpmerge As Boolean = False) As Byte
        On Error GoTo err_
        Dim compact_db_path As String
        Dim strServer As String

        Dim chkobj As New Scripting.FileSystemObject ' FileSystemObject
        compact_db_path = ""

        If chkobj.FileExists(curdir1 & "\SupportPrg\Compactdb\compdb.exe") = False Then
            chkobj = Nothing
            Exit Function
        End If
        chkobj = Nothing

        GetCompInfoFromGrid(Msfg_ServerSetting, "COMPACT_DB", compact_db_path, "", Nothing)
        If compact_db_path <> "" Then
            If Dpmerge Then
                ' Storing a date 30 days back makes the next call without Dpmerge find DateDiff >=
                ' 30 and report compaction due.
                compact_db_path = VB6.Format(DateAdd(DateInterval.Day, -30, CDate(VB6.Format(Today, "dd-mmm-yyyy"))), "dd-mmm-yyyy")
            Else
                If DateDiff(DateInterval.Day, CDate(datevalidity((compact_db_path), 0, 0)), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) >= 30 Then
                    compact_db = 1
                    compact_db_path = VB6.Format(Today, "dd-mmm-yyyy")
                Else
                    Exit Function
                End If
            End If
        Else
            If Dpmerge Then
                compact_db_path = VB6.Format(DateAdd(DateInterval.Day, -30, CDate(VB6.Format(Today, "dd-mmm-yyyy"))), "dd-mmm-yyyy")
            Else
                compact_db_path = VB6.Format(Today, "dd-mmm-yyyy")
            End If
        End If
        SaveCompInfoToGrid(Msfg_ServerSetting, "COMPACT_DB", compact_db_path, "", Nothing, False, False, False)

        Exit Function
err_:
        strServer = Err.Description & Space(10) & "compact_db"
        msglog(strServer, False, True)
    End Function

    ''' <summary>
    ''' Compares extensions without regard to case. ext is matched against GetExtensionName, which
    ''' gives the extension without its dot. Files are deleted with force set, so read-only files
    ''' are removed too. A missing folder is ignored.
    ''' </summary>
    Private Sub deletefiles(ByRef folderspec As String, ByRef ext As String)
        On Error GoTo err_

        Dim fs As Object
        Dim f As Object
        Dim f1 As Object
        Dim fc As Object
        Dim tmpstrext As String

        fs = CreateObject("Scripting.FileSystemObject")

        If fs.FolderExists(folderspec) = False Then
            fs = Nothing
            Exit Sub
        End If

        f = fs.GetFolder(folderspec)
        fc = f.Files

        For Each f1 In fc
            If UCase(fs.GetExtensionName(f1.Name)) = UCase(ext) Then
                fs.DeleteFile(folderspec & "\" & f1.Name, True)
            End If
        Next

        fs = Nothing
        f = Nothing
        fc = Nothing

        Exit Sub
err_:
        tmpstrext = Err.Description & Space(10) & "deletefiles"
        msglog(tmpstrext, False, True)
    End Sub

    ''' <summary>
    ''' Stores today's date as dd-mmm-yyyy under SYSDATECHK through SaveSetting, for the current
    ''' user.
    ''' </summary>
    Private Sub SystemDatestoreToFile()
        On Error GoTo err_
        Dim tmpsysdatetxt As String

        tmpsysdatetxt = VB6.Format(Today, "dd-mmm-yyyy")
        SaveSetting("TelvaNix", "PCWiseSetting", "SYSDATECHK", tmpsysdatetxt)
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "SystemDatestoreToFile", False, True)
    End Sub

    ''' <summary>
    ''' Rewrites RecentFile from scratch with at most five entries. Rows with an empty column 1 are
    ''' skipped and do not count toward the five. Each FilePut writes the whole ten-element strArr,
    ''' so elements 3 to 9 are written empty. For example, rows 1 to 8 with row 2 empty write rows
    ''' 1, 3, 4, 5 and 6.
    ''' </summary>
    Private Sub SaveRecentGridToFile(ByRef RecentFile As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid)

        On Error GoTo err_
        Dim i As Integer
        Dim iHis As Integer
        Dim strArr(9) As String
        Dim FFmenu As Integer
        Dim openFile As Integer
        Dim Fs As Scripting.FileSystemObject ' FileSystemObject

        Fs = New Scripting.FileSystemObject
        If Fs.FileExists(RecentFile) = True Then
            Fs.DeleteFile((RecentFile), True)
        End If

        FFmenu = FreeFile()
        FileOpen(FFmenu, RecentFile, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
        openFile = FFmenu
        i = 0
        For iHis = 1 To msfgMain.Rows - 1
            ' The check runs before a row is read, so the loop stops right after the fifth entry
            ' is written.
            If i = 5 Then
                Exit For
            End If
            If msfgMain.get_TextMatrix(iHis, 1) <> "" Then
                i = i + 1
                strArr(0) = msfgMain.get_TextMatrix(iHis, 0)
                strArr(1) = msfgMain.get_TextMatrix(iHis, 1)
                strArr(2) = msfgMain.get_TextMatrix(iHis, 2)
                FilePut(FFmenu, strArr)
            End If
        Next iHis
        FileClose(FFmenu)
        openFile = 0

        Fs = Nothing
        Array.Clear(strArr, 0, strArr.Length)
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "SaveRecentGridToFile", False, True)
        If openFile <> 0 Then FileClose(openFile)
    End Sub

    ''' <summary>
    ''' RestorePndgFiles is read as FilePath, then "|", then entries, each made of one leading
    ''' character, a path, "?", a date and "&gt;". For example, "F|&lt;x?y&gt;" gives FilePath "F",
    ''' OtherPath "x" and date "y". Each entry is passed to frmRestore.RestoreOtherData in order.
    ''' </summary>
    Private Sub RestoreOpenFile()
        On Error GoTo err_
        Dim Fs As Scripting.FileSystemObject ' FileSystemObject
        Dim FilePath As String
        Dim OtherPath As String
        Dim TempPath As String
        Dim bkup_mod_date As String

        Fs = New Scripting.FileSystemObject
        FilePath = Mid(RestorePndgFiles, 1, InStr(1, RestorePndgFiles, "|") - 1)
        TempPath = Mid(RestorePndgFiles, InStr(1, RestorePndgFiles, "|") + 1)

        While TempPath <> ""
            OtherPath = Mid(TempPath, 2, InStr(1, TempPath, "?") - 2)
            bkup_mod_date = Mid(TempPath, InStr(1, TempPath, "?") + 1, InStr(1, TempPath, ">") - 1 - InStr(1, TempPath, "?"))
            TempPath = Mid(TempPath, InStr(1, TempPath, ">") + 1)

            frmRestore.RestoreOtherData(FilePath, OtherPath, bkup_mod_date)
        End While
        Fs = Nothing
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "RestoreOpenFile", False, True)
    End Sub
    Public Sub mnu_e_way_pswd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_e_way_pswd.Click
        ' The control-array index picks the clicked item, whose Tag is passed on as a string.
        Dim Index As Int32 = mnu_e_way_pswd.GetIndex(eventSender)

        On Error GoTo err_
        mnu_gst_e_way_all_Click(CStr(mnu_e_way_pswd(Index).Tag))
        Exit Sub
err_:
        Dim temp_str As String = Err.Description & Space(10) & "mnu_e_way_pswd_Click"
        msglog(temp_str, False, True)
    End Sub

    Public Sub mnu_einvce_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_einvce.Click
        ' The clicked item's Tag is passed to mnu_einvce_online as a string.
        Dim Index As Int32 = mnu_einvce.GetIndex(eventSender)

        On Error GoTo err_
        mnu_einvce_online(CStr(mnu_einvce(Index).Tag))
        Exit Sub
err_:
        Dim temp_str As String = Err.Description & Space(10) & "mnu_einvce_Click"
        msglog(temp_str, False, True)
    End Sub


    ''' <summary>
    ''' Decides whether ErrReport.log must be offered to the user. It exits early when either block
    ''' check says so, or when the log is missing or empty. A sibling file named
    ''' ErrReportdelfail.txt holds "modified^size". If both values still match the log, the log and
    ''' the status file are deleted and no prompt is shown. If they differ, or the status file is
    ''' missing, the user is asked through frmAbout, subject to CanShowMessage.
    ''' </summary>
    Private Sub ReportToWeb_SpecialErr()
        Dim webBlocked As Boolean
        On Error GoTo err_

        Dim strError As String = ""
        Dim strErrfilepath As String
        Dim strstatusfile As String
        Dim arr() As String
        Dim Iubound As Integer
        Dim fs As Scripting.FileSystemObject

        Dim Blocked As Boolean = False
        Tax_Error_ReportToWeb(Blocked)
        If Blocked Then GoTo finish_

        If CheckWebfeatureBlocked_new("AVOID_REPORTTOWEB", "AUTO-SeriousNew", webBlocked, "") Then GoTo finish_

        Dim closefile As Boolean = False
        fs = New Scripting.FileSystemObject

        strErrfilepath = CurUserAPPpath & "\ErrReport.log"
        If fs.FileExists(strErrfilepath) = False Then
            GoTo finish_
        End If

        If fs.GetFile(strErrfilepath).Size <= 0 Then
            GoTo finish_
        End If

        strstatusfile = fs.GetParentFolderName(strErrfilepath) & "\" & fs.GetBaseName(strErrfilepath) & "delfail.txt"
        If fs.FileExists(strstatusfile) = False Then
            GoTo askuser_
        End If

        strError = readcontentfromfile(Trim(strstatusfile))
        arr = Split(strError, Chr(94))
        ' Split of an empty string still gives one element, so an empty status file is forced to
        ' -1 here.
        If strError = "" Then
            Iubound = -1
        Else
            Iubound = UBound(arr)
        End If
        ' At least two fields are needed and the first must parse as a date; "abc^5" fails and
        ' leads to a prompt.
        If Iubound < 1 OrElse Not IsDate(arr(0)) Then
            GoTo show_
        End If

        ' Both times are formatted to whole seconds before comparing, so differences below one
        ' second are ignored.
        If Format(fs.GetFile(strErrfilepath).DateLastModified, "dd-MMM-yyyy hh:mm:ss tt") <> Format(CDate(arr(0)), "dd-MMM-yyyy hh:mm:ss tt") Then
            GoTo show_
        End If

        If Val(fs.GetFile(strErrfilepath).Size) <> Val(arr(1)) Then
            GoTo show_
        End If

        closefile = True

        ' The log is closed before DeleteFileNew so it is not held open while being deleted.
        If SpecialLOGNUM <> 0 Then
            FileClose(SpecialLOGNUM)
            SpecialLOGNUM = 0
        End If

        DeleteFileNew(strErrfilepath, "ReportToWeb_SpecialErr", "")
show_:
        DeleteFileNew(strstatusfile, "ReportToWeb_SpecialErr", "")
askuser_:

        If Not closefile Then
            If CanShowMessage("IMP_ERR_REPORT", 1, 2) = False Then GoTo finish_

            ' ForSplErrReport is set to 1 only around the report call and then reset to 0.
            frmAbout.ForSplErrReport = 1
            If IsFormLoaded("frmAbout", "") = False Then
                frmAbout.form_load_manual()
            End If
            frmAbout.imgicon_DblClick_Event(False)
            frmAbout.PrepareUserReport(True, True, True, False, 0, False, "Registration", "", False, False, "AUTO-Serious", webBlocked)
            frmAbout.ForSplErrReport = 0

            If IsFormLoaded("frmAbout", "") Then
                If frmAbout.IsHandleCreated = False Then
                    frmAbout.Select()
                End If
                frmAbout.Close()
            End If
        End If
' Every path that does not fail ends here, so SpecialLOGNUM is closed and reset.
finish_:
        If SpecialLOGNUM <> 0 Then
            FileClose(SpecialLOGNUM)
            SpecialLOGNUM = 0
        End If
        fs = Nothing
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "ReportToWeb_SpecialErr", False, True)
    End Sub

    ''' <summary>
    ''' Uses the last-modified time of Used.cnt as the reference. ErrLogFile_Path is a "|"-separated
    ''' list in which %APPPATH% and %USERDATA% are replaced without regard to case. Each listed file
    ''' that exists, is non-empty and is newer than the reference is opened with the shell "Open"
    ''' verb. One message follows if any file was opened. A missing Used.cnt makes GetFile fail,
    ''' which goes to the error handler.
    ''' </summary>
    Private Sub ShowErrLogsOfSupportingExes()
        On Error GoTo err_
        Dim arr() As String
        Dim i As Integer
        Dim Err_Log As String

        Dim Fs As New Scripting.FileSystemObject
        Dim bookOpened As Boolean

        Dim synctime As Date
        Dim files_count As Integer
        synctime = Fs.GetFile((CurUserAPPpath & "\Used.cnt")).DateLastModified

        Err_Log = GetGlobalConstantValue("ErrLogFile_Path", "")
        Err_Log = Replace(Err_Log, "%APPPATH%", curdir1, , , CompareMethod.Text)
        Err_Log = Replace(Err_Log, "%USERDATA%", Miscdb_Folder_Path, , , CompareMethod.Text)

        arr = Split(Err_Log, "|")
        ' Split("") gives one empty element, so files_count is set to -1 and the loop is skipped.
        If Err_Log = "" Then
            files_count = -1
        Else
            files_count = UBound(arr)
        End If

        For i = LBound(arr) To files_count
            If Fs.FileExists(arr(i)) = True Then
                If Fs.GetFile(arr(i)).DateLastModified > synctime And Fs.GetFile(arr(i)).Size > 0 Then
                    bookOpened = True
                    ShellExecute(Me.Handle.ToInt32, "Open", arr(i), "", "", 1)
                End If
            End If
        Next
        If bookOpened Then MsgBoxvb6("Error Log Files are kept open. Please Check", MsgBoxStyle.Information, "Welrezo CA-ERP")

        Fs = Nothing
        Exit Sub
err_:
        Fs = Nothing
        msglog(Err.Description & Space(10) & "ShowErrLogsOfSupportingExes", False, True)
    End Sub

End Class
