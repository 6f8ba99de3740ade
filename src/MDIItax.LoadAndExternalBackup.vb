' Runs the main MDI container's lifecycle: it can block closing, loads the icon and shows frmmain
' as a child, keeps that child filling the window on resize, and shuts the program down. Load
' errors are sorted by the component name in the error text into saral_repair codes, and anything
' unmatched is logged. closeselect runs shutdown in a fixed order: it validates and prompts to
' save, syncs the MIS databases, reports logged errors, writes backups, closes every ADODB
' connection, and then may start an external compaction tool and wait for it. externabkupset reads
' or deletes the backup counter files, and mirror_bkup copies one file into a backup tree that
' mirrors its path under the data folder.
Option Strict Off
Option Explicit On
Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing is vetoed while avoidappclosedflg is 1, and any other value lets the close go ahead
    ''' with no further work here.
    ''' </summary>
    Private Sub MDIItax_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If avoidappclosedflg = 1 Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Errors are logged with the handler's name appended after ten spaces, the same
            ' pattern every handler in this class uses.
            msglog(Err.Description() & Space(10) & "MDIItax_FormClosing", False, True)
        End Try
    End Sub

    Public Sub MDIItax_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo MDIForm_Load_Error

        ' A GST_Software of 0 selects ico7ico.ico and any other value selects GSTMain.ico, both
        ' under curdir1\Icons. A missing icon file raises an error that goes to the handler below.
        If GST_Software = 0 Then
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\ico7ico.ico")
        Else
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\GSTMain.ico")
        End If

        Call set_Recordset()
        ' MdiParent is set before Show so frmmain opens inside this container rather than as a
        ' separate top-level window.
        frmmain.MdiParent = Me
        frmmain.Show()
        Me.CenterToScreen()

        ' This flag is set to 1 only when every step above succeeds, because any error jumps past
        ' it to the handler.
        MDIItax_loadcompleted = 1

        Exit Sub
MDIForm_Load_Error:
        ' Under error 339 the upper-cased description is searched for a component file name, and
        ' each match picks its own saral_repair code. An unmatched 339 falls to code 22.
        If Err.Number = 339 Then
            If InStr(1, UCase(Err.Description), "MSFLXGRD.OCX") > 0 Then
                Call saral_repair(11, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
            ElseIf InStr(1, UCase(Err.Description), "MSHFLXGD.OCX") > 0 Then
                Call saral_repair(55, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
            ElseIf InStr(1, UCase(Err.Description), "WINGRIDCAERPV1.OCX") > 0 Then
                Call saral_repair(64, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
            ElseIf (InStr(1, UCase(Err.Description), "MSINET.OCX") > 0 Or InStr(1, UCase(Err.Description), "MSWINSCK.OCX") > 0) And (STaxRunInNW) Then
                Call saral_repair(23, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
            Else
                Call saral_repair(22, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
            End If
        ElseIf InStr(1, UCase(Err.Description), "MSSTDFMT.DLL", vbTextCompare) > 0 Then
            Call saral_repair(14, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
        ElseIf InStr(1, UCase(Err.Description), "MSHFLXGD.OCX") > 0 Then
            Call saral_repair(55, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
        ElseIf InStr(1, UCase(Err.Description), "WINGRIDCAERPV1.OCX") > 0 Then
            Call saral_repair(64, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
        ElseIf InStr(1, UCase(Err.Description), "Retrieving the COM class factory for component with CLSID {0865EBB0-AA5B-4367-A730-EFFBB69236C1} failed due to the following error: 80040154 Class not registered (Exception from HRESULT: 0x80040154", vbTextCompare) > 0 Then 'Only for 64 Bit Version
            Call saral_repair(70, Me, Err.Description & Space(10) & "MDIForm_Load", "SHOW", False, False, False)
        Else
            ' An unmatched error is only logged, and MDIItax_loadcompleted stays unset.
            msglog(Err.Description() & Space(10) & "MDIForm_Load", False, True)
        End If
    End Sub

    Public Sub MDIItax_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo MDIForm_Resize_Error

        ' Resizing does nothing until frmmain has loaded and initialisation is over, since the
        ' body below sizes frmmain's controls.
        If Frmmain_Loaded = False Then Exit Sub
        If IsInitializing = True Then Exit Sub
        REM  *  * Check For Recurs.en
        REM  *  * If Yes Exit From Here
        Static sw As Boolean
        ' sw is Static, so it keeps its value between calls. Setting WindowState below raises
        ' Resize again, and this guard makes that nested call return at once.
        If sw = True Then Exit Sub
        REM  *  *  * Check Ends Here
        REM  *  * Set Sw To True At
        REM  *  * The Start Of SUb
        sw = True
        ' A minimised window is left alone, and any other state is forced to Maximized.
        If Not Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Maximized
            frmmain.Top = 0
            frmmain.Left = 0
            ' The child fills the client area less 4 pixels each way. For example, a 1024x768
            ' client area gives frmmain 1020x764 at 0,0.
            frmmain.Width = Me.ClientSize.Width - 4
            frmmain.Height = Me.ClientSize.Height - 4
            ' Each detail frame is hidden while ResizeWindow recalculates the layout and shown
            ' again afterwards. The GST frame gets the same treatment, with a second ResizeWindow
            ' pass, only when GST_Software is 1.
            frmmain.fradetail.Visible = False
            Call frmmain.ResizeWindow()
            frmmain.fradetail.Visible = True

            If GST_Software = 1 Then
                frmmain.fraGSTdetail.Visible = False
                Call frmmain.ResizeWindow()
                frmmain.fraGSTdetail.Visible = True
            End If

            ' State saved at minimise is moved into sPicMaximizeVariables and then cleared, so
            ' MaximizeSWAfterMinimize runs once per restore. ">ef" is recorded in proc_stack
            ' before the call.
            If sPicMinimizeVariables <> "" Then
                sPicMaximizeVariables = sPicMinimizeVariables
                sPicMinimizeVariables = ""
                proc_stack = proc_stack & ">ef"
                MaximizeSWAfterMinimize()
            End If


        End If

        ' sw is cleared on both the normal path and the error path; if it stayed True, every later
        ' resize would stop at the guard.
        sw = False

        Exit Sub
MDIForm_Resize_Error:

        msglog(Err.Description() & Space(10) & "MDIForm_Resize", False, True)
        sw = False
    End Sub

    ''' <summary>
    ''' Cancel is set True only by the first two checks. After those the steps run in order, and an
    ''' error at any point ends the sequence in the handler with Cancel left as it was passed in.
    ''' </summary>
    Private Sub closeselect(ByRef Cancel As Boolean)
        On Error GoTo closeselect_Error

        Dim currentcason As Byte
        Dim reader As String
        Dim filenumber, retval, i, j, k As Integer
        Dim ProcessID As Double
        Dim FileFullName As String
        Dim shellobj As Scripting.FileSystemObject

        Dim PCLanNetworkName As String = ""
        Dim bkup_path As String = ""

        ' Formula validation, and FileClosed_Event further down, are skipped when
        ' FileLockedByError is 1 and EndPrgFor is 10.
        If Not (FileLockedByError = 1 And EndPrgFor = 10) Then
            If frmmain.valid_formula_proces() = 0 Then
                Cancel = True
                Exit Sub
            End If
        End If

        ' Only a "cancel" answer stops the close; any other result carries on.
        If save_validate(frmmain.CommonDialog1Save, frmmain.msfg1, "Do you want to save the changes you made just now? ") = "cancel" Then
            Cancel = True
            Exit Sub
        End If

        ' MIS sync is skipped when bit 1 of DatabaseType is set or when isTempDP is not 0.
        ' Otherwise the common MIS and then the static MIS are each updated only when not busy and
        ' CommonMIS_CanBe_Updated returns 1.
        If (DatabaseType And 1) = 1 Then
            'Do Nothing 
        Else
            If isTempDP = 0 Then
                If ISCommonMISBusy(data_folder_path, False) = False Then
                    If CommonMIS_CanBe_Updated(ConCommonMIS, False, False) = 1 Then
                        UpdateDatapathMisData(True, True, False, False)
                        SetMisConnection("")
                    End If
                End If
                If ISCommonMISBusy(data_folder_path, True) = False Then
                    If CommonMIS_CanBe_Updated(ConStaticMIS, False, True) = 1 Then
                        UpdateDatapathMisData(True, True, True, False)
                    End If
                End If
            End If
        End If

        frmmain.liknTextBoxAction()

        shellobj = New Scripting.FileSystemObject

        ' A leftover SQLite error file is read, logged as a special error and then deleted, so
        ' each one is reported once.
        If shellobj.FileExists(Miscdb_Folder_Path & "\MsgSQLiteErr.txt") Then
            reader = ReadNetstatResult(Miscdb_Folder_Path & "\MsgSQLiteErr.txt")
            SpecialErrorMsgLog("SQLITE Error in Chrome: " & reader, "closeselect", "", Nothing, True, True, False, False, -1)
            DeleteFileNew(Miscdb_Folder_Path & "\MsgSQLiteErr.txt", "closeselect", "")
        End If

        ' A BigFirmLic of 0 also enables external_backup_process below and mirror_bkup; any other
        ' value uses the other reporting routine.
        If BigFirmLic = 0 Then
            ReportToWeb_SpecialErr()
        Else
            Tax_Error_ReportToWeb(False)
        End If

        If isTempDP = 0 Then
            update_featcount_inDP()
        End If

        save_uploadcount_to_txt()
        save_updatedigistlog_to_txt()

        ' MSFGsw is a control array, and elements 1 through UBound are unloaded while element 0 is
        ' kept. Resume Next lets the loop go on past an element that fails to unload.
        k = frmmain.MSFGsw.UBound
        For j = 1 To k
            On Error Resume Next
            frmmain.MSFGsw.Unload(j)
        Next

        ' The handler is restored so that later errors reach closeselect_Error again.
        On Error GoTo closeselect_Error

        ' Array.Clear resets every element of rssalaryitems but keeps the array's length.
        System.Array.Clear(rssalaryitems, 0, rssalaryitems.Length)

        If rstcolor.State = ADODB.ObjectStateEnum.adStateOpen Then rstcolor.Close()

        ' -120 marks "no file open" in openfnumber, and it is restored after closing so a later
        ' pass doesn't close the same number again.
        If openfnumber <> -120 Then
            FileClose(openfnumber)
            openfnumber = -120
        End If

        If Not (FileLockedByError = 1 And EndPrgFor = 10) Then
            Call FileClosed_Event(curfile)
        End If

        Call GetCompInfoFromGrid(Me.MSFG_DPList, "DP", PCLanNetworkName, "", Nothing)

        If BigFirmLic = 0 Then
            external_backup_process()
        End If

        Dim bkupfilname As String

        ' The backup grid is written to backup.dat at the periodic backup path taken from
        ' Msfg_ServerSetting and normalised by retutnbackUpPath.
        bkupfilname = GetFileOriginalPath("backup.dat", True)
        Call GetCompInfoFromGrid(Me.Msfg_ServerSetting, "PeriodicBackupPath", bkup_path, "", Nothing)
        bkup_path = retutnbackUpPath(bkup_path, False, "", "")
        Call bkup_grid_to_bkup_file(bkup_path, bkupfilname)

        ' The result of compact_db decides, at the end, whether the external compaction tool is
        ' started. The tool itself starts only after every connection below has been closed.
        currentcason = compact_db(False)

        If UnRegister Then demo_setting(False)

        If GST_Software = 1 Then
            Call SaveRecentGridToFile(GetRecentFileFolder() & "\TaxRecentGST.txt", MsfgRecent)
        Else
            Call SaveRecentGridToFile(GetRecentFileFolder() & "\TaxRecent.txt", MsfgRecent)
        End If

        If rstcolor.State = ADODB.ObjectStateEnum.adStateOpen Then rstcolor.Close()

        ' The autorecover file is removed when shutdown gets this far.
        autosavefile = CurUserAPPpath & "\" & AutorecoverStr
        If shellobj.FileExists(autosavefile) Then DeleteFileNew(autosavefile, "CloseSelect", "")

        'Close the access databases

        If condue.State = ADODB.ObjectStateEnum.adStateOpen Then condue.Close()
        condue = Nothing
        If con.State = ADODB.ObjectStateEnum.adStateOpen Then con.Close()
        con = Nothing
        If ConOtherAY.State = ADODB.ObjectStateEnum.adStateOpen Then ConOtherAY.Close()
        ConOtherAY = Nothing
        If conothers.State = ADODB.ObjectStateEnum.adStateOpen Then conothers.Close()
        conothers = Nothing
        If conPinCode.State = ADODB.ObjectStateEnum.adStateOpen Then conPinCode.Close()
        conPinCode = Nothing
        If conRpt.State = ADODB.ObjectStateEnum.adStateOpen Then conRpt.Close()
        conRpt = Nothing

        ' conmis and ConCommonMIS are closed and released only when GST_Software is 0.
        If GST_Software = 0 Then
            If conmis.State = ADODB.ObjectStateEnum.adStateOpen Then conmis.Close()
            conmis = Nothing
        End If

        ' ConOldMIS and ConStaticMIS are tested for Nothing before their State is read, unlike the
        ' connections above.
        If ConOldMIS IsNot Nothing Then
            If ConOldMIS.State = ADODB.ObjectStateEnum.adStateOpen Then ConOldMIS.Close()
        End If
        ConOldMIS = Nothing

        If GST_Software = 0 Then
            If ConCommonMIS.State = ADODB.ObjectStateEnum.adStateOpen Then ConCommonMIS.Close()
            ConCommonMIS = Nothing
        End If

        If ConStaticMIS IsNot Nothing Then
            If ConStaticMIS.State = ADODB.ObjectStateEnum.adStateOpen Then ConStaticMIS.Close()
        End If

        If conBill.State = ADODB.ObjectStateEnum.adStateOpen Then conBill.Close()
        conBill = Nothing


        ' The command file holds "#Key$value|" sections, with the folder list joined by "?". It is
        ' deleted first because a Binary-mode FilePut overwrites in place and would leave the tail
        ' of a longer old file behind.
        If currentcason = 1 Then
            If shellobj.FileExists(curdir1 & "\CompDBCmdLn.txt") Then shellobj.DeleteFile((curdir1 & "\CompDBCmdLn.txt"), False)
            reader = "#MdbFoldersForCompact$" & data_folder_path & "?" & curdir1 & "?" & ServiceTax_data_folder_path & "?" & Miscdb_Folder_Path & "|"

            reader = reader & "#Datapath$" & data_folder_path & "|" & "#Userpath$" & Miscdb_Folder_Path & "|#ServiceTaxMdbPath$" & ServiceTax_data_folder_path & "|"

            reader = reader & "#ExcelForAvoidCompact$" & curdir1 & "\miscdb\AvoidCompact.txt" & "|"

            filenumber = FreeFile()
            FileOpen(filenumber, curdir1 & "\CompDBCmdLn.txt", OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, -1)
            ' i keeps the open file number so the handler can close it if the write fails. It is
            ' reset to 0 after the close so the handler skips it.
            i = filenumber
            FilePut(filenumber, reader, -1, False)
            FileClose(filenumber)
            i = 0

            ' compdb.exe receives only the path of this command file, wrapped as a
            ' "#MdbPathForCompact$...|" argument.
            FileFullName = "#MdbPathForCompact$" & curdir1 & "\CompDBCmdLn.txt" & "|"

            FileFullName = curdir1 & "\SupportPrg\Compactdb\compdb.exe" & Space(1) & FileFullName
            ProcessID = Shell(FileFullName, AppWinStyle.NormalFocus, False, -1)

            ' Shell returns 0 when no process starts. Otherwise the process is opened with
            ' SYNCHRONIZE access and WaitForSingleObject with -1 (INFINITE) blocks until
            ' compaction finishes.
            If Not ProcessID = 0 Then
                retval = OpenProcess(&H100000, -1, CInt(ProcessID))
                Call WaitForSingleObject(retval, -1)
                Call CloseHandle(retval)
            End If
        End If

        shellobj = Nothing

        ' HideLines.exe is started hidden, with "?STCLOSE" added to the user path, only when
        ' HIDELINE_REQD trims and upper-cases to YES.
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "HIDELINE_REQD", 0, False, "", False))) = "YES" Then
            Call CheckAndShell(curdir1 & "\HideLines.exe", CurUserAPPpath & "?STCLOSE", False, AppWinStyle.Hide, -1, "")
        End If

        Exit Sub
closeselect_Error:
        ' This error number, or a description containing the read-only text, goes to saral_repair
        ' code 7 with "NO". Any other error is logged.
        If Err.Number = -2147217911 Or InStr(1, Err.Description, "Database or object is read-only") > 0 Then
            Call saral_repair(7, Me, Err.Description & Space(10) & "FrmOptions_Form_Load", "NO", False, False, False)
        Else
            msglog(Err.Description() & Space(10) & "closeselect", False, True)
        End If

        ' This closes the command file when the error happened between its open and close.
        If i <> 0 Then
            FileClose(i)
        End If
    End Sub

    ''' <summary>
    ''' When deletfile is 0, returns True only if the counter stored in counter.bkp is at least
    ''' filecount; for example, "5" against a filecount of 5 gives True. A non-zero deletfile
    ''' deletes counter.bkp and exfilelst.bkp and returns the default False.
    ''' </summary>
    Public Function externabkupset(ByRef filecount As Integer, Optional ByRef deletfile As Byte = 0) As Boolean
        On Error GoTo externabkupset_Error

        Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject

        Dim bkp_filelst_info As filecount_info
        Dim exfilelst As String
        Dim counterbkp As String
        Dim bkp_filecounter As Integer

        bkp_filelst_info = New filecount_info

        Dim fnumber As Integer
        Dim fnumbercount As Integer

        counterbkp = GetFileOriginalPath("counter.bkp", False)
        exfilelst = GetFileOriginalPath("exfilelst.bkp", False)
        If deletfile = 0 Then
            fnumber = FreeFile()
            ' The record length is the length of filecount_info, so FileGet reads one record from
            ' the start of the file.
            FileOpen(fnumber, counterbkp, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(bkp_filelst_info))
            fnumbercount = fnumber

            FileGet(fnumber, bkp_filelst_info)
            ' A blank counter counts as 0. Val stops at the first non-numeric character, so "12ab"
            ' gives 12.
            If Trim(bkp_filelst_info.filecounter) = "" Then
                bkp_filecounter = 0
            Else
                bkp_filecounter = Val(bkp_filelst_info.filecounter)
            End If

            FileClose(fnumber)
            fnumbercount = 0

            If bkp_filecounter >= filecount Then
                externabkupset = True
            End If
        Else
            If fso.FileExists(counterbkp) Then
                fso.DeleteFile(counterbkp, True)
            End If

            If fso.FileExists(exfilelst) Then
                fso.DeleteFile(exfilelst, True)
            End If
        End If

        fso = Nothing

        Exit Function
externabkupset_Error:
        msglog(Err.Description() & Space(10) & "externabkupset", False, True)
        ' fnumbercount is non-zero only while counter.bkp is open, so the handler closes it only
        ' when the error happened inside that window.
        If fnumbercount <> 0 Then
            FileClose(fnumbercount)
        End If

    End Function

    ''' <summary>
    ''' Copies fapth into bkup_path as name plus ".wb". bkup_path is ByVal, so the folders appended
    ''' below never change the caller's string.
    ''' </summary>
    Private Sub mirror_bkup(ByRef fapth As String, ByVal bkup_path As String)
        On Error GoTo mirror_bkup_Error

        Dim fso As Scripting.FileSystemObject
        Dim datafld As String

        If BigFirmLic > 0 Then Exit Sub
        fso = New Scripting.FileSystemObject
        If fso.FileExists(fapth) = False Then
            fso = Nothing
            Exit Sub
        End If

        Dim fname As String

        fname = fso.GetFileName(fapth) & ".wb"
        ' The data-folder test is case-insensitive and matches anywhere in the path. Files outside
        ' the data folder go to an "others" subfolder instead.
        If InStr(1, fapth, data_folder_path, vbTextCompare) > 0 Then
            datafld = Replace(fapth, data_folder_path, "", 1, -1, vbTextCompare)
            If Mid(datafld, 1, 1) = "\" Then
                datafld = Mid(datafld, 2)
            End If

            datafld = Replace(datafld, fname, "", 1, -1, vbTextCompare)

            ' With data folder C:\Data and file C:\Data\A\B\x.mdb, datafld starts as "A\B\x.mdb".
            ' The loop takes only segments that end in a backslash, so A and then B are appended
            ' and created, and the file name left over ends the loop.
            If datafld <> "" Then
                If InStr(1, datafld, "\") > 0 Then
                    Do While InStr(1, datafld, "\") > 0
                        bkup_path = bkup_path & "\" & Mid(datafld, 1, InStr(1, datafld, "\") - 1)
                        If fso.FolderExists(bkup_path) = False Then
                            fso.CreateFolder(bkup_path)
                        End If
                        datafld = Mid(datafld, InStr(1, datafld, "\") + 1)
                    Loop

                End If
            End If

            If fso.FileExists(bkup_path & "\" & fname) Then
                ' Setting Attributes to 0 clears read-only and hidden on an existing backup so
                ' CopyFile can overwrite it.
                fso.GetFile(bkup_path & "\" & fname).Attributes = 0
                fso.CopyFile(fapth, bkup_path & "\" & fname, True)
            Else
                fso.CopyFile(fapth, bkup_path & "\" & fname, True)
            End If
        Else
            bkup_path = bkup_path & "\others"

            If fso.FolderExists(bkup_path) = False Then
                fso.CreateFolder(bkup_path)
            End If

            bkup_path = bkup_path & "\"

            If fso.FileExists(bkup_path & fname) Then
                fso.GetFile(bkup_path & fname).Attributes = 0
                fso.CopyFile(fapth, bkup_path & fname, True)
            Else
                fso.CopyFile(fapth, bkup_path & fname, True)
            End If
        End If
        fso = Nothing

        Exit Sub
mirror_bkup_Error:
        ' This error number is reported as the not-enough-disk-space message, and any other error
        ' is logged.
        If Err.Number = -2147024784 Then
            MsgBoxvb6("Cannot backup. There is not enough free disk space", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, ProductTitle)
        Else
            msglog(Err.Description() & Space(10) & "mirror_bkup", False, True)
        End If

    End Sub

End Class
