' Rebuilds the MIS summary table for one assessment year. It reopens each saved return file under
' that year's data folder and writes the file's details into a new target store: a temporary
' Access MIS file, a separate Recreate_ SQL Server database, or the standalone MIS.mdb when
' IsCommonmdb is 0. The frmmisrestore.msfg_files grid drives the whole job: row 0 holds the year,
' a resume tag and the backup name, and each later row holds a file path, a done flag in column 2
' and a failure reason in column 3. Unless recreateMISFast is 1, the grid is saved to a list file
' so work can resume, and a run of more than 200 files stops after 200, saves progress and closes
' the program so it can continue on the next start. A fresh run first backs up the live MIS data,
' and the last run swaps the rebuilt data into place, exports it and removes the list file and
' working copies.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2
    'created on 08/08/2012
    'created for: NEED TO SETUP FOR PRODUCTS ONLY HAVE MIS DB FILE AND OTHERDATA->SARAL.MDB
    ' updated on 17/06/2014
    '----Recreate_MIS()-----'
    'Description :Recreates the MIS.mdb from the Saved Returns in a specific Folder
    'Started on: 08/08/2012 as 'Recreate_MIS'
    Public Sub Recreate_MIS(ByVal recreateAssyr As String, ByVal IsCommonmdb As Byte)

        ' Any runtime error jumps to ErrHandler, which logs it and closes what is open, but does
        ' not undo files already copied, renamed or deleted.
        On Error GoTo ErrHandler
        Dim mispath As String, Temp_MISDB As ADODB.Connection, sql1 As String
        Dim Shortyr As String, IntMIS As String, fso As New Scripting.FileSystemObject
        Dim recnt As Integer, recnt1 As Integer, number_of_rows As Integer, listfile As Integer
        Dim which_file_path As String, ex_fl_path As Integer
        Dim RetaintempMIS As String = ""
        ' ProceedIfEqual200 is True only on a fresh start, with no list file to resume, and it
        ' gates target creation, backup and table clearing. ProceedIfLessThan200 is True when this
        ' pass must stop after a batch of 200 files.
        Dim ProceedIfLessThan200 As Boolean, ProceedIfEqual200 As Boolean, startingRow As Integer, motofsaved As Integer
        Dim tmp_fl_no As Integer, LoopEndCondition As Integer
        Dim RetainDBConstr As String, BackupPath As String = ""
        Dim TempColName(2) As String, formularegs1 As ADODB.Recordset
        ' One record of the list file is five strings read straight into one grid row, and columns
        ' 0 to 3 are used here.
        Dim TempColValues(4) As String
        Dim amco As ADODB.Recordset
        Dim New_CommonConnect As ADODB.Connection
        ' RetainTotGrid and GEfiling are filled only in fast mode, from the existing target MIS
        ' and Efiling tables, and are passed to checkFileforOpen for each file.
        Dim RetainTotGrid As winhidegrid = Nothing
        Dim GEfiling As winhidegrid = Nothing
        Dim ConCommonMIS1 As ADODB.Connection = Nothing

        '                                                    MIS_DATABASE= 1 EFILING_DATABASE=2   DSCFILING_DATABASE= 4
        '                                                                        BOTH EF+MIS=3    BOTH DSC+MIS=5
        '                                                      'DSC+EF=6     ALL = 7
        amco = New ADODB.Recordset
        IntMIS = ""
        New_CommonConnect = New ADODB.Connection
        Temp_MISDB = Nothing
        Dim mis_split_recreatePath As String
        ' This marker file under the data folder is deleted whenever a SQL-store run ends, stops
        ' or is cancelled.
        mis_split_recreatePath = GST_saral_Variables("SQLRecreation")
        Dim recremislist As String
        recremislist = GST_saral_Variables("RecreateMISList")

        ' The grid starts with a header row and one empty data row, and both the resume and the
        ' fresh branches fill it from row 0.
        frmmisrestore.msfg_files.Cols = 5
        frmmisrestore.msfg_files.Rows = 2
        ' Resume path: a list file left by an earlier cancelled or batched run exists, so the grid
        ' is rebuilt from it instead of rescanning the folder. Fast mode never resumes, because it
        ' never writes that file.
        If fso.FileExists(curdir1 + recremislist) = True And recreateMISFast = 0 Then
            Dim RecreateMisGrd As AxwingridCAERPV1.Axwingrid
            RecreateMisGrd = frmmisrestore.msfg_files
            number_of_rows = FreeFile()
            FileOpen(number_of_rows, curdir1 + recremislist, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            listfile = number_of_rows
            LoopEndCondition = 0
            Do While Not EOF(number_of_rows)
                ' Records whose first field is blank are skipped, so LoopEndCondition counts only
                ' non-blank records and is also the grid row each one goes into.
                FileGet(number_of_rows, TempColValues)
                If Trim(TempColValues(0)) <> "" Then


                    RecreateMisGrd.TextMatrix(LoopEndCondition, 0) = TempColValues(0)
                    RecreateMisGrd.TextMatrix(LoopEndCondition, 1) = TempColValues(1)
                    If Trim(TempColValues(2)) <> "" Then
                        RecreateMisGrd.TextMatrix(LoopEndCondition, 2) = TempColValues(2)
                    End If
                    ' startingRow becomes the first row after row 0 whose done flag is not "1".
                    ' Row 0's column 2 holds the backup name, so startingRow is set to 0 there and
                    ' the test still passes for the next unfinished row. Example: column 2 values
                    ' name, "1", "1", "" for rows 0 to 3 give startingRow 3.
                    If Trim(TempColValues(2)) <> "1" And startingRow = 0 Then
                        startingRow = LoopEndCondition
                    End If
                    RecreateMisGrd.TextMatrix(LoopEndCondition, 3) = TempColValues(3)
                    LoopEndCondition += 1
                    ' The grid already has two rows, so a row is added only from the second record
                    ' onward. This always leaves one spare empty row at the end, which the check
                    ' after the loop removes.
                    If LoopEndCondition >= 2 Then
                        RecreateMisGrd.Rows = RecreateMisGrd.Rows + 1
                    End If
                End If
            Loop

            FileClose(number_of_rows)
            listfile = 0
            System.Array.Clear(TempColValues, 0, TempColValues.Length)
            If Trim(RecreateMisGrd.TextMatrix(RecreateMisGrd.Rows - 1, 0)) = "" Then
                RecreateMisGrd.RemoveItem(RecreateMisGrd.Rows - 1)
            End If


            ' Counts the rows still to do, from startingRow to the last row, and above 200 only
            ' 200 are done in this pass. Example: Rows 451 and startingRow 201 leave 250 files, so
            ' number_of_rows becomes 400 and the pass stops after row 400.
            If RecreateMisGrd.Rows - 1 - startingRow + 1 > 200 Then
                ProceedIfLessThan200 = True
                number_of_rows = startingRow + 200 - 1
            Else
                number_of_rows = RecreateMisGrd.Rows - 1
            End If
            RecreateMisGrd = Nothing
        Else
            ' Fresh path: row 0 records the assessment year, the resume tag and the MIS folder
            ' name, and its column 2 later receives the backup name.
            frmmisrestore.msfg_files.TextMatrix(0, 0) = recreateAssyr
            If recreateMISFast = 0 Then
                frmmisrestore.msfg_files.TextMatrix(0, 1) = "#Type$RESUMERECREATEMIS|#AsmntYr$" + recreateAssyr + "|#AVOIDMSG$FALSE|"
            End If
            ' Mid after InStrRev keeps only the text after the last backslash, that is, the last
            ' folder name of Miscdb_Folder_Path.
            frmmisrestore.msfg_files.TextMatrix(0, 3) = Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1)
            frmmisrestore.msfg_files.Row = 1
            If GST_Software = 1 Then
                ' total_files fills the grid from the year folder under the GST data path for GST
                ' software, and under the normal data path otherwise.
                frmmisrestore.total_files(GSTdata_folder_path + "\" + recreateAssyr, True)
            Else
                frmmisrestore.total_files(data_folder_path + "\" + recreateAssyr, True)
            End If
            If Trim(frmmisrestore.msfg_files.TextMatrix(frmmisrestore.msfg_files.Rows - 1, 0)) = "" Then
                frmmisrestore.msfg_files.RemoveItem(frmmisrestore.msfg_files.Rows - 1)
            End If
            startingRow = 1
            ' Marks a fresh run, so that further down the target store is created, the live data
            ' is backed up and the target tables are cleared.
            ProceedIfEqual200 = True
            number_of_rows = frmmisrestore.msfg_files.Rows - 1
            If recreateMISFast = 0 Then
                ' Fast mode is never split; only a normal run caps this pass at rows 1 to 200 and
                ' sets the stop flag.
                If frmmisrestore.msfg_files.Rows - 1 > 200 Then
                    number_of_rows = 200
                    ProceedIfLessThan200 = True
                End If
                ' Saves the grid to the list file before any file is processed, so a restart or a
                ' cancel can resume from it.
                FileReadWrite(curdir1 + recremislist, False, 4, "", "WA", TempColValues, "", frmmisrestore.msfg_files, "", "", False, False, "Recreate_MIS", False, Nothing)
            End If
        End If
        If frmmisrestore.msfg_files.Rows > 1 Then
            frmmisrestore.msfg_files.Row = 1
        End If
        ' Only the header row is left, so the year has no files. The routine reports this, removes
        ' the SQL marker file or the MIS rename text file and the list file, and leaves.
        If frmmisrestore.msfg_files.Rows = 1 Then
            MsgWelrezo("42", "AY", recreateAssyr)
            If IsCommonmdb = 1 Then
                ' Throughout this routine, bit 1 of DatabaseType selects the SQL Server MIS store;
                ' when the bit is clear, the common MIS lives in an Access file under otherdata.
                If (DatabaseType And 1) = 1 Then
                    DeleteFileNew(data_folder_path + mis_split_recreatePath, "Recreate_MIS")
                Else
                    fso.DeleteFile(data_folder_path + "\OtherData\" + MISRenameTxt, False)
                End If
            End If
            frmmain.FraMassImport.Visible = False
            New_CommonConnect = Nothing
            RecreateMISAutoContinue = False
            If (fso.FileExists(curdir1 + recremislist)) Then
                DeleteFileNew(curdir1 + recremislist, "Recreate_MIS")
            End If
            Exit Sub
        End If
        Shortyr = Mid(recreateAssyr, 3, 2) + Mid(recreateAssyr, 8, 2)
        frmmain.LblMassImport.Text = "Recreation process is about to start. Please wait....."
        If recreateMISFast = 0 Then
            frmmain.lblResumeRecreateMIS.AutoSize = False
            ' Widens the note label to the progress bar width plus 2000 twips, converting through
            ' twips because the bar width is held in pixels.
            frmmain.lblResumeRecreateMIS.Width = TwipsToPixelsX(PixelsToTwipsX(frmmain.PbarMassImport(0).Width) + 2000)
            frmmain.lblResumeRecreateMIS.Text = "Note: In case of large data, after recreation of every 200 files, the software will be closed && re-opened and thereafter the recreation process will be continued." + Chr(13) + Chr(10) + Chr(13) _
                + Chr(10) + "If Recreate MIS Data process is cancelled then the process will continue when you click 'Recreate MIS Data' menu or close and re-open the software."
            modfunction3.SetlblHeight_Wordwrap(frmmain.lblResumeRecreateMIS)
            frmmain.lblResumeRecreateMIS.Top = TwipsToPixelsY(PixelsToTwipsY(frmmain.CmdCancelMI.Top) + PixelsToTwipsY(frmmain.CmdCancelMI.Height) + 200)
        End If
        frmmain.FraMassImport.Top = 0
        frmmain.FraMassImport.Visible = True
        frmmain.FraMassImport.BringToFront()
        frmmain.PbarMassImport(0).Visible = True
        frmmain.PbarMassImport(0).Maximum = 100
        frmmain.PbarMassImport(0).Value = 0
        frmmain.PbarMassImport(1).Visible = False
        frmmain.CmdCancelMI.Visible = True
        frmmain.CmdCancelMI.Text = "Cancel"
        If recreateMISFast = 0 Then
            frmmain.lblResumeRecreateMIS.Visible = True
        End If
        frmmain.Refresh()
        frmmain.PbarMassImport(0).Style = ProgressBarStyle.Continuous
        Dim MDFPathCommon As String = "", LDFPathCommon As String = "", MasterSql_Conn As ADODB.Connection = Nothing
        ' Builds the table name from characters 4 and 9 of the year. For a year written
        ' "abcd-efgh", TempNewEFDB is "MISdh", NewEFDB_FY is "cdgh" for the Efiling table names,
        ' and the first year abcd is passed numerically to CREATE_TABLE_MIS.
        Dim TempNewEFDB As String = "MIS" + Mid(recreateAssyr, 4, 1) + Mid(recreateAssyr, 9, 1)
        Dim NewEFDB_FY As String = Mid(recreateAssyr, 3, 2) + Mid(recreateAssyr, 8, 2)

        If IsCommonmdb = 1 Then
            ' Access common store: the work goes into a temporary MIS file under otherdata, which
            ' is renamed over the real MIS file only when the run ends, stops or is cancelled.
            If Not (DatabaseType And 1) = 1 Then
                Temp_MISDB = New ADODB.Connection
                RetainDBConstr = data_folder_path + "\otherdata\" + TempMISMDBname
                ' If the temporary file cannot be opened, nothing has changed yet, so the routine
                ' only hides the progress frame and returns.
                If OpenDBConnection_Common(Temp_MISDB, RetainDBConstr, False, False, -1, True, 0, False, False, "Recreate_MIS") = False Then
                    frmmain.FraMassImport.Visible = False
                    frmReport.Label2(3).Visible = True
                    Temp_MISDB = Nothing
                    New_CommonConnect = Nothing
                    importall = 0
                    Exit Sub
                End If
                RetaintempMIS = data_folder_path + "\otherdata\" + TempMISMDBname
                If Not GST_Software = 1 Then
                    ' Timestamped name for the backup copy of the Access MIS file; the GST product
                    ' uses its own prefix.
                    IntMIS = "CommonMIS(" + Format(Now, "dd-MMMM-yyyy hh-mm tt") + ").mdb"
                Else
                    IntMIS = "GSTMIS(" + Format(Now, "dd-MMM-yyyy hh-mm tt") + ").mdb"
                End If
            Else
                ' SQL store: the master connection is used to drop and create the Recreate_
                ' database here and to drop it again later.
                MasterSql_Conn = New ADODB.Connection
                MasterSql_Conn.ConnectionString = GetConStr("MASTER")
                MasterSql_Conn.Open()
                If ProceedIfEqual200 = True Then
                    ' A fresh run always starts from a new Recreate_ database, dropping any
                    ' leftover one first; SINGLE_USER WITH ROLLBACK IMMEDIATE disconnects other
                    ' sessions so the DROP can run. On resume, the existing database keeps the
                    ' rows written by earlier batches.
                    If CheckDbExist("Recreate_" + MIS_SQLDbName, MasterSql_Conn) Then
                        MasterSql_Conn.Execute("ALTER DATABASE [Recreate_" + MIS_SQLDbName + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE;" + _
                        "DROP DATABASE [Recreate_" + MIS_SQLDbName + "]")
                    End If
                    GetFilePaths(ConCommonMIS, MDFPathCommon, LDFPathCommon)
                    ' The new database takes its file locations from ConCommonMIS through
                    ' GetFilePaths and uses the SIMPLE recovery model.
                    createNewDb("Recreate_" + MIS_SQLDbName, MDFPathCommon, LDFPathCommon, "SIMPLE")
                End If

                New_CommonConnect.ConnectionString = GetConStr("Recreate_" + MIS_SQLDbName)
                New_CommonConnect.Open()

                If ProceedIfEqual200 = True Then
                    If recreateMISFast = 0 Then
                        ' Normal mode calls DeleteAllTable on the new database first; fast mode
                        ' skips it because it copies the existing rows in after the table is
                        ' created.
                        DeleteAllTable(TempNewEFDB, New_CommonConnect)
                    End If
                    formularegs1 = New ADODB.Recordset
                    formularegs1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    formularegs1.Open(Formula_Tbl, conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, 2)
                    ' The formula table recordset, positioned on its 'dummy' AssesseeKey row, is
                    ' handed to CREATE_TABLE_MIS to build the year's MIS table.
                    formularegs1.Find("AssesseeKey='dummy'")

                    CREATE_TABLE_MIS(TempNewEFDB, New_CommonConnect, formularegs1, CInt(Val(Mid(recreateAssyr, 1, 4))))
                    formularegs1.Close()
                    formularegs1 = Nothing

                    If recreateMISFast = 1 Then
                        ' Fast mode seeds the new table with the rows the common MIS database
                        ' already holds for this year.
                        InsertInto_RecreateMIS_From_CommonMISDB(TempNewEFDB, New_CommonConnect, NewEFDB_FY)
                    End If

                End If
            End If
        Else
            ' Standalone mode: the backup source is MIS.mdb in the MIS folder.
            RetaintempMIS = Miscdb_Folder_Path + "\MIS.mdb"
            IntMIS = "MIS(" + Format(Now, "dd-MMM-yyyy hh-mm tt") + ").mdb"
        End If
        Dim Totaldetails() As String, SaralTemp As String
        If ProceedIfEqual200 = True Then
            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", BackupPath, "", Nothing)
            BackupPath = retutnbackUpPath(BackupPath, False, "", "")
            ' With no periodic backup path configured, or one whose folder does not exist, backups
            ' go under the current user's application folder.
            If Trim(BackupPath) = "" Then

                mispath = CurUserAPPpath
            Else
                which_file_path = BackupPath
                mispath = create_win_folder(which_file_path, True, 0)
                If Not (fso.FolderExists(BackupPath)) Then
                    mispath = CurUserAPPpath
                End If
            End If
            ' Access stores are backed up by file copy, once into MIS_Restore and once into
            ' otherdata. The otherdata copy is the one later used for the grid load and export,
            ' and it is deleted at the end.
            If ((DatabaseType And 1) <> 1) Or IsCommonmdb <> 1 Then
                Shortyr = fso.BuildPath(mispath, ("\MIS_Restore"))
                If Not (fso.FolderExists(Shortyr)) Then
                    fso.CreateFolder(Shortyr)
                End If
                mispath = (Shortyr + "\") + IntMIS
                fso.CopyFile(RetaintempMIS, mispath, True)
                mispath = data_folder_path + "\otherdata\" + IntMIS
                fso.CopyFile(RetaintempMIS, mispath, True)
            Else
                ' SQL store: a full BACKUP DATABASE of the live MIS database is written to
                ' otherdata, and it is copied into MIS_Restore only when BigFirmLic is 0.
                IntMIS = MIS_SQLDbName + "_" + Format(Now, "dd-MMM-yy hh-mm tt") + ".bak"
                RetaintempMIS = data_folder_path + "\otherdata\" + IntMIS
                sql1 = "BACKUP DATABASE [" + MIS_SQLDbName + "] TO  DISK = N'" + RetaintempMIS + _
                "' WITH NOFORMAT, NOINIT,  NAME = N'" + MIS_SQLDbName + "-Full Database Backup', SKIP, NOREWIND, " + _
                "NOUNLOAD,  STATS = 10"
                ConCommonMIS.Execute(sql1)
                If BigFirmLic = 0 Then
                    Shortyr = fso.BuildPath(mispath, ("\MIS_Restore"))
                    If Not (fso.FolderExists(Shortyr)) Then
                        fso.CreateFolder(Shortyr)
                    End If
                    mispath = (Shortyr + "\") + IntMIS
                    fso.CopyFile(RetaintempMIS, mispath, True)
                End If
            End If
            ' The backup name in row 0, column 2 is saved with the list file, so a resumed run can
            ' still find the otherdata copy and delete it at the end.
            frmmisrestore.msfg_files.TextMatrix(0, 2) = IntMIS
        End If

        IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
        frmmain.LblMassImport.Text = "MIS recreation process is going on for AY '" + recreateAssyr + "'."
        ' The bar counts only this pass's rows; for example, startingRow 201 and number_of_rows
        ' 400 give a maximum of 200.
        frmmain.PbarMassImport(0).Maximum = (number_of_rows - startingRow) + 1
        ' The target table is emptied only on a fresh run, and resumed runs add to what earlier
        ' batches wrote. A new SQL database needs no clearing, and fast Access runs keep their
        ' seeded rows.
        If ProceedIfEqual200 = True Then
            If IsCommonmdb = 0 Then
                ConOldMIS.Execute("Delete * From " + TempNewEFDB)
            Else
                If Not (DatabaseType And 1) = 1 Then
                    If recreateMISFast = 0 Then
                        Temp_MISDB.Execute("Delete * From " + TempNewEFDB)
                    End If

                End If
            End If
        End If
        recnt1 = frmmisrestore.msfg_files.Rows - 1 - startingRow + 1
        ' The time estimate uses every data row, not just this pass.
        recnt1 = frmmisrestore.msfg_files.Rows - 1

        motofsaved = 4 * recnt1
        ' The estimate is four seconds per file, rounded to minutes. 300 files give 1200 / 60 = 20
        ' minutes, while 20 files give 80 / 60 ≈ 1.33, which rounds to 1 and shows the few-seconds
        ' text.
        motofsaved = CShort(motofsaved / 60)
        If motofsaved > 1 Then
            frmmain.LblMassImport.Text = "MIS recreation process is going on for AY '" & recreateAssyr & "'. It may take " & motofsaved & " minutes. Please wait..."
        Else
            frmmain.LblMassImport.Text = "MIS recreation process is going on for AY '" + recreateAssyr + "'. It may take few seconds. Please wait..."
        End If
        ' The failure grid has header row 0 plus one row per failed file, and ex_fl_path counts
        ' those rows. So Rows = ex_fl_path + 1 holds whenever no new failure is pending.
        frmmisrestore.MSFG_dele_Rows.Rows = 0
        frmmisrestore.MSFG_dele_Rows.Cols = 2
        frmmisrestore.MSFG_dele_Rows.AddItem("")
        frmmisrestore.MSFG_dele_Rows.TextMatrix(0, 0) = "File Path"
        frmmisrestore.MSFG_dele_Rows.TextMatrix(0, 1) = "Reason"
        ' can_pro is cleared here and tested after each DoEvents, so anything that sets it during
        ' event processing stops the loop at the next file.
        importall = 8
        can_pro = False
        ' In fast mode ConCommonMIS1 refers to the target connection, from which the current MIS
        ' rows (three columns) and, if there are any, this year's Efiling rows are loaded.
        If recreateMISFast = 1 Then
            ConCommonMIS1 = New ADODB.Connection
            If Not (DatabaseType And 1) = 1 Then
                ConCommonMIS1 = Temp_MISDB
            Else
                ConCommonMIS1 = New_CommonConnect
            End If
            RetainTotGrid = New winhidegrid
            RetainTotGrid.Rows = 0
            RetainTotGrid.Cols = 3
            AddRowsfrmTbltoGrid(TempNewEFDB, RetainTotGrid, ConCommonMIS1, False)
            If RetainTotGrid.Rows > 0 Then

                GEfiling = New winhidegrid
                GEfiling.Rows = 0
                GEfiling.Cols = 1
                AddRowsfrmTbltoGrid("Efiling" + NewEFDB_FY, GEfiling, ConCommonMIS1, True)
            End If
        End If
        ' Walks this pass from startingRow; a batched pass leaves through the batch stop at
        ' number_of_rows rather than reaching the last row.
        For recnt1 = startingRow To frmmisrestore.msfg_files.Rows - 1
            frmmisrestore.msfg_files.Row = recnt1
            ' Lets pending UI events, such as a click on the visible Cancel button, run before
            ' each file.
            Application.DoEvents()
            If can_pro = True Then
                can_pro = False
                If recreateMISFast = 0 Then
                    ' Cancel path: a normal run rewrites the list file with the current done
                    ' flags, so a later resume continues with the rows not yet marked "1".
                    frmmisrestore.msfg_files.TextMatrix(0, 1) = "#Type$RESUMERECREATEMIS|#AsmntYr$" + recreateAssyr + "|#AVOIDMSG$FALSE|"
                    FileReadWrite(curdir1 + recremislist, False, 4, "", "WA", TempColValues, "", frmmisrestore.msfg_files, "", "", False, False, "Recreate_MIS1", False, Nothing)
                    For tmp_fl_no = recnt1 To (frmmisrestore.msfg_files.Rows - 1)
                        If Not UCase(Trim(frmmisrestore.msfg_files.TextMatrix(tmp_fl_no, 2))) = "1" Then
                            Exit For
                        End If
                    Next
                    RecreateMISAutoContinue = False
                End If

                ' For SQL, the Recreate_ database is kept for a later resume, except in fast mode,
                ' which cannot resume and drops it. For Access, the temporary file is renamed over
                ' the MIS file at once.
                If IsCommonmdb = 1 Then
                    If (DatabaseType And 1) = 1 Then
                        New_CommonConnect.Close()
                        If recreateMISFast = 1 Then
                            MasterSql_Conn.Execute("ALTER DATABASE [Recreate_" + MIS_SQLDbName + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE;" + _
                          "DROP DATABASE [Recreate_" + MIS_SQLDbName + "]")
                        End If
                        MasterSql_Conn.Close()
                        MasterSql_Conn = Nothing
                        DeleteFileNew(data_folder_path + mis_split_recreatePath, "Recreate_MIS")
                    Else
                        Temp_MISDB.Close()
                        ' The Access swap closes the temporary file and renames it to the MIS
                        ' name, then deletes the rename marker text. It then closes ConCommonMIS
                        ' so the copy into the MIS folder can overwrite the file, and reopens it.
                        Rename(data_folder_path + "\otherdata\" + TempMISMDBname, data_folder_path + "\otherdata\" + MISMDBname)
                        fso.DeleteFile(data_folder_path + "\OtherData\" + MISRenameTxt, False)
                        ConCommonMIS.Close()
                        fso.CopyFile(data_folder_path + "\otherdata\" + MISMDBname, Miscdb_Folder_Path + "\" + MISMDBname, True)
                        ConCommonMIS.Open()
                    End If
                End If
                New_CommonConnect = Nothing
                importall = 0
                frmmain.FraMassImport.Visible = False
                Exit Sub
            Else
                If Not frmmisrestore.msfg_files.TextMatrix(recnt1, 0) = "" Then
                    Dim FOLDER_df As String
                    FOLDER_df = data_folder_path + frmmisrestore.msfg_files.TextMatrix(recnt1, 0)
                    ' A listed file that no longer exists is logged as a failure and still marked
                    ' done, so resumes do not retry it.
                    If Not fso.FileExists(FOLDER_df) Then
                        ex_fl_path = ex_fl_path + 1
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File does not exist..."
                        frmmisrestore.msfg_files.TextMatrix(recnt1, 3) = "File does not exist..."
                        frmmisrestore.msfg_files.TextMatrix(recnt1, 2) = "1"
                    Else
                        Dim CheckOK As Boolean
                        CheckOK = False
                        If recreateMISFast = 1 Then
                            If RetainTotGrid.Rows > 0 Then
                                IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                                ' In fast mode with existing rows, checkFileforOpen sets CheckOK,
                                ' and a False result marks the row done without opening the file.
                                ' With no existing rows, every file is opened.
                                frmmain.checkFileforOpen(FOLDER_df, "", True, 0, "", False, Nothing, 0, False, "", False, False, False, "", False, True, RetainTotGrid, GEfiling, CheckOK, "Efiling" + NewEFDB_FY)
                                If CheckOK = False Then
                                    frmmisrestore.msfg_files.TextMatrix(recnt1, 2) = "1"
                                End If

                            Else
                                CheckOK = True
                            End If
                        Else
                            CheckOK = True
                        End If
                        If CheckOK = True Then
                            IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                            proc_stack = proc_stack + ">fm"
                            ' openselect loads the file into frmmain.msfg1; the count test below
                            ' treats any new row in MSFG_dele_Rows as a failure to load.
                            frmmain.openselect(False, False, FOLDER_df, 0, "", 0)
                            IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                            If ex_fl_path + 1 = frmmisrestore.MSFG_dele_Rows.Rows Then
                                ' Column 3 of msfg1 row 0 is compared with the year being rebuilt,
                                ' and a file of another year is logged as a failure instead of
                                ' being written.
                                If Not Trim(frmmain.msfg1.TextMatrix(0, 3)) = Trim(recreateAssyr) Then
                                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                                    frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File not of the Recreated Assessment Year"
                                End If
                            End If
                            ' If Rows still equals ex_fl_path + 1, no failure was added for this
                            ' file, so its details are copied from msfg1 and written into the
                            ' current target store. Otherwise the pending failure row is
                            ' completed.
                            If ex_fl_path + 1 = frmmisrestore.MSFG_dele_Rows.Rows Then
                                Save_Details_for_MIS(frmmain.msfg1)

                                If IsCommonmdb = 1 Then
                                    If (DatabaseType And 1) = 1 Then
                                        IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                                        MIS_UpdateFromGrdToDB(True, New_CommonConnect, ex_fl_path)
                                    Else
                                        MIS_UpdateFromGrdToDB(True, Temp_MISDB, ex_fl_path)
                                    End If
                                Else
                                    MIS_UpdateFromGrdToDB(True, ConOldMIS, ex_fl_path)
                                End If
                            Else
                                ' Counting the failure restores Rows = ex_fl_path + 1 for the next
                                ' file. The path comes from the grid's current Row, which was set
                                ' to recnt1 at the top of the loop, and the reason is copied into
                                ' column 3.
                                ex_fl_path += 1
                                frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 0) = data_folder_path + frmmisrestore.msfg_files.TextMatrix(frmmisrestore.msfg_files.Row, 0)
                                frmmisrestore.msfg_files.TextMatrix(recnt1, 3) = frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1)
                            End If

                            ' Efiling rows go to the live common connection for SQL and standalone
                            ' stores, and to the temporary file for the Access common store.
                            If ((DatabaseType And 1) = 1) Or IsCommonmdb <> 1 Then
                                add_details_to_efilingtable(ConCommonMIS)
                                add_details_to_othersefilingtable(ConCommonMIS)
                            Else
                                add_details_to_efilingtable(Temp_MISDB)
                                add_details_to_othersefilingtable(Temp_MISDB)
                            End If
                            setflags_forfile_edit(True)
                            ' In GST software an active FBT form is closed before the file is
                            ' closed, twice when its grid is showing, and a special error is
                            ' logged if it is still active afterwards.
                            If GST_Software = 1 And modTB.IsFormLoaded("frmfbt") = True Then

                                If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                                    If frmfbt.msfg_fbt.Visible = True Then
                                        frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                                    End If
                                    frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                                        Call SpecialErrorMsgLog("FRMFBT not closed properly", "Recreate_MIS1", "", Nothing, True, False, False, False, -1)
                                    End If

                                End If

                            End If
                            frmmain.imgclosefile_ClickEvent()
                            ' Marks the row done, so a resumed run starts after it.
                            frmmisrestore.msfg_files.TextMatrix(recnt1, 2) = "1"
                            IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                            frmmain.PbarMassImport(0).Refresh()
                        End If
                    End If
                            ' The batch stop sits outside the file checks, so missing files also
                            ' count toward the 200. At number_of_rows, progress is saved, the
                            ' stores are closed as on cancel (the Recreate_ database is kept), and
                            ' the program exits through the menu handler with EndPrgFor = 8.
                            If ProceedIfLessThan200 = True Then
                                If recnt1 = number_of_rows Then
                                    frmmisrestore.msfg_files.TextMatrix(0, 1) = "#Type$RESUMERECREATEMIS|#AsmntYr$" + recreateAssyr + "|#AVOIDMSG$TRUE|"
                                    FileReadWrite(curdir1 + recremislist, False, 4, "", "WA", TempColValues, "", frmmisrestore.msfg_files, "", "", False, False, "Recreate_MIS2", False, Nothing)
                                    can_pro = False
                                    If IsCommonmdb = 1 Then
                                        If (DatabaseType And 1) = 1 Then
                                            New_CommonConnect.Close()
                                            MasterSql_Conn.Close()
                                            MasterSql_Conn = Nothing
                                            DeleteFileNew(data_folder_path + mis_split_recreatePath, "Recreate_MIS")
                                        Else

                                            Temp_MISDB.Close()
                                            Rename(data_folder_path + "\otherdata\" + TempMISMDBname, data_folder_path + "\otherdata\" + MISMDBname)
                                            fso.DeleteFile(data_folder_path + "\OtherData\" + MISRenameTxt, False)
                                            ConCommonMIS.Close()
                                            fso.CopyFile(data_folder_path + "\otherdata\" + MISMDBname, Miscdb_Folder_Path + "\" + MISMDBname, True)
                                            ConCommonMIS.Open()
                                        End If

                                    End If
                                    New_CommonConnect = Nothing
                                    importall = 0
                                    frmmain.FraMassImport.Visible = False
                                    EndPrgFor = 8
                                    frmmain.mnuexit_Click(Nothing, New System.EventArgs())
                                    EndPrgFor = 0
                                    Exit Sub
                                End If
                            End If
                End If
            End If
        Next
        ' Fast mode passes the rows it loaded before the loop to Delete_Rows_MIS on the same
        ' target connection.
        If recreateMISFast = 1 Then
            If Not (DatabaseType And 1) = 1 Then
                Delete_Rows_MIS(Temp_MISDB, RetainTotGrid, TempNewEFDB)
            Else
                Delete_Rows_MIS(New_CommonConnect, RetainTotGrid, TempNewEFDB)
            End If
        End If
        importall = 0
        ' Path of the otherdata backup copy named in row 0, used for the grid load, the export and
        ' the final delete.
        mispath = data_folder_path + "\otherdata\" + frmmisrestore.msfg_files.TextMatrix(0, 2)

        ' Rebuilds the failure list from column 3 of every row, so failures logged in earlier
        ' batches and saved in the list file are reported too.
        frmmisrestore.MSFG_dele_Rows.Rows = 1
        For recnt1 = 1 To frmmisrestore.msfg_files.Rows - 1
            If Not Trim(frmmisrestore.msfg_files.TextMatrix(recnt1, 3)) = "" Then
                frmmisrestore.MSFG_dele_Rows.AddItem("")
                frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 0) = data_folder_path + frmmisrestore.msfg_files.TextMatrix(recnt1, 0)

                frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = frmmisrestore.msfg_files.TextMatrix(recnt1, 3)
            End If
        Next

        ' Outside GST, Msfg_mis is filled here for Access and standalone stores; SQL stores fill
        ' it later, after the swap.
        frmmisrestore.Msfg_mis.Rows = 0
        If GST_Software = 0 Then
            If IsCommonmdb = 1 Then
                If Not (DatabaseType And 1) = 1 Then
                    writetogrid(frmmisrestore.Msfg_mis, mispath, recreateAssyr)
                    load_mis_details(frmmisrestore.Msfg_mis, Temp_MISDB, True, recreateAssyr)
                End If
            Else
                writetogrid(frmmisrestore.Msfg_mis, mispath, recreateAssyr)
                load_mis_details(frmmisrestore.Msfg_mis, ConOldMIS, False, recreateAssyr)
            End If


        End If
        frmmain.PbarMassImport(0).Value = frmmain.PbarMassImport(0).Maximum

        ' Exports to Excel here only for Access and standalone stores; SQL stores export during
        ' the swap.
        If ((DatabaseType And 1) <> 1) Or IsCommonmdb <> 1 Then
            If IsCommonmdb = 1 Then
                frmmisrestore.exporttoxl(mispath, Temp_MISDB, recreateAssyr)
            Else
                frmmisrestore.exporttoxl(mispath, ConOldMIS, recreateAssyr)
            End If
        End If
        If IsCommonmdb = 1 Then
            If Not (DatabaseType And 1) = 1 Then
                Temp_MISDB.Close()
                Rename(data_folder_path + "\otherdata\" + TempMISMDBname, data_folder_path + "\otherdata\" + MISMDBname)
                fso.DeleteFile(data_folder_path + "\OtherData\" + MISRenameTxt, False)
                ConCommonMIS.Close()
                fso.CopyFile(data_folder_path + "\otherdata\" + MISMDBname, Miscdb_Folder_Path + "\" + MISMDBname, True)
                ConCommonMIS.Open()
            Else
                ' The SQL swap closes ConCommonMIS and drops any leftover TempMIS database.
                ' renameDb is called once here and again at the end with True, and between the two
                ' calls the code works on TempMIS_SQLDbName.
                ConCommonMIS.Close()
                ' A cancelled or failed renameDb abandons the swap. ConCommonMIS is reopened on the
                ' live database and the recreation database is left in place.
                If CheckDbExist(MIS_SQLDbName, MasterSql_Conn) Then
                    If CheckDbExist(TempMIS_SQLDbName, MasterSql_Conn) Then
                        Sqlretry("ALTER DATABASE [" + TempMIS_SQLDbName + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE;" + _
                         "DROP DATABASE [" + TempMIS_SQLDbName + "]", MasterSql_Conn, "Recreate_MIS", Nothing, 2)
                    End If
                    If renameDb(MIS_SQLDbName, recreateAssyr) <> "" Then
                        frmmain.FraMassImport.Visible = False
                        If ConCommonMIS.State = ADODB.ObjectStateEnum.adStateClosed Then
                            ConCommonMIS.ConnectionString = GetSQLConstrFrmSettingValues("")
                            ConCommonMIS.Open()
                        End If
                        If New_CommonConnect.State = ADODB.ObjectStateEnum.adStateOpen Then
                            New_CommonConnect.Close()
                        End If
                        MasterSql_Conn.Close()
                        MasterSql_Conn = Nothing
                        importall = 0
                        New_CommonConnect = Nothing
                        DeleteFileNew(data_folder_path + mis_split_recreatePath, "Recreate_MIS")

                        Exit Sub
                    End If
                End If
                ConCommonMIS.ConnectionString = GetConStr(TempMIS_SQLDbName)
                ConCommonMIS.Open()
                IncrmtProgressBar(frmmain.PbarMassImport(0), 10)
                TempNewEFDB = "MIS" + Mid(recreateAssyr, 4, 1) + Mid(recreateAssyr, 9, 1)
                If CheckTableExist(ConCommonMIS, "[Temp" + TempNewEFDB + "]", 1) Then
                    ConCommonMIS.Execute("drop  table [Temp" + TempNewEFDB + "] ")
                End If
                ' Keeps the old year table as Temp plus its name for the export, then drops the
                ' original before InsertInto_CommonMIS_From_RecreateMISDB is called with that
                ' name; fast mode does the same for the Efiling table.
                ConCommonMIS.Execute("Select * into [Temp" + TempNewEFDB + "] from [" + TempNewEFDB + "]")
                ConCommonMIS.Execute("Drop table [" + TempNewEFDB + "]")
                If recreateMISFast = 1 Then
                    If CheckTableExist(ConCommonMIS, "[TempEfiling" + NewEFDB_FY + "]", 1) Then
                        ConCommonMIS.Execute("drop  table [TempEfiling" + NewEFDB_FY + "]")
                    End If
                    ConCommonMIS.Execute("Select * into [TempEfiling" + NewEFDB_FY + "] from [Efiling" + NewEFDB_FY + "]")
                    ConCommonMIS.Execute("Drop table [Efiling" + NewEFDB_FY + "]")
                End If
                InsertInto_CommonMIS_From_RecreateMISDB(TempNewEFDB)
                If recreateMISFast = 1 Then
                    InsertInto_CommonMIS_From_RecreateMISDB("Efiling" + NewEFDB_FY)
                End If
                If GST_Software = 0 Then
                    writetogrid(frmmisrestore.Msfg_mis, " ", recreateAssyr, "Temp" + TempNewEFDB)
                    load_mis_details(frmmisrestore.Msfg_mis, ConCommonMIS, True, recreateAssyr)
                    'MIS FROM ADDITIONAL DATA -STARTS 
                    Totaldetails = Split("MISAddlData", "|")
                    ' Splitting the literal text yields one element, "MISAddlData", so the loop
                    ' body runs at most once.
                    recnt1 = UBound(Totaldetails)
                    For recnt = 0 To recnt1
                        If Not Trim(Totaldetails(recnt)) = "" Then
                            ' VB evaluates And before Or, and the only element equals
                            ' "MISAddlData", so the update runs only when the ADV_MIS_ENABLE
                            ' setting is YES.
                            If (Not UCase(Trim(Totaldetails(recnt))) = UCase(Trim("MISAddlData"))) Or (UCase(Trim(Totaldetails(recnt))) = UCase(Trim("MISAddlData"))) And (UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ADV_MIS_ENABLE"))) = "YES") Then
                                SaralTemp = "[" + Totaldetails(recnt) + NewEFDB_FY + "]"

                                ' For each row of the year table, Update_Each_MISExtraTables is
                                ' called with that row's Name, PAN and Assesseekey and the
                                ' additional-data table, for example "[MISAddlDatacdgh]".
                                amco.Open("Select * from [" + TempNewEFDB + "]", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
                                If Not amco.EOF Then
                                    amco.MoveFirst()
                                End If

                                While Not amco.EOF
                                    Update_Each_MISExtraTables(SaralTemp, amco.Fields("Name").Value, amco.Fields("PAN").Value, amco.Fields("Assesseekey").Value, True, 1)
                                    amco.MoveNext()
                                End While
                                amco.Close()
                            End If
                        End If
                    Next
                End If
                'MIS FROM ADDITIONAL -ENDS
                frmmisrestore.exporttoxl("Temp" + TempNewEFDB, ConCommonMIS, recreateAssyr)
                ' The temporary copies are dropped once the export has used them.
                ConCommonMIS.Execute("drop  table [Temp" + TempNewEFDB + "] ")
                If recreateMISFast = 1 Then
                    ConCommonMIS.Execute("drop  table [TempEfiling" + NewEFDB_FY + "] ")
                End If
                ConCommonMIS.Close()
                frmmain.PbarMassImport(0).Visible = False
                frmmain.LblMassImport.Text = "Few seconds remaining. Please wait till a successful message appears."
                ' Second renameDb call with True, then the rename text is checked and ConCommonMIS
                ' reconnects using the saved settings.
                Call renameDb(MIS_SQLDbName, recreateAssyr, True)
                Call CheckOrRead_SQlRenametext(0)
                ConCommonMIS.ConnectionString = GetSQLConstrFrmSettingValues("")
                ConCommonMIS.Open()

                If New_CommonConnect.State = ADODB.ObjectStateEnum.adStateOpen Then
                    New_CommonConnect.Close()
                End If
                DeleteFileNew(data_folder_path + mis_split_recreatePath, "Recreate_MIS")
                ' Once the swap is done, the Recreate_ database is dropped through the master
                ' connection.
                MasterSql_Conn.Execute("ALTER DATABASE [Recreate_" + MIS_SQLDbName + "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE;" + _
                "DROP DATABASE [Recreate_" + MIS_SQLDbName + "]")
                MasterSql_Conn.Close()
                MasterSql_Conn = Nothing
            End If

        End If
        ' On success the list file is removed, so the next run starts fresh, and the otherdata
        ' backup copy is deleted while the MIS_Restore copy stays.
        If fso.FileExists(curdir1 + recremislist) Then
            DeleteFileNew(curdir1 + recremislist, "Recreate_MIS")
        End If
        frmmisrestore.msfg_files.Rows = 0
        DeleteFileNew(mispath, "Recreate_MIS")
        MsgWelrezo("1173")
        amco = Nothing
        New_CommonConnect = Nothing
        frmmain.FraMassImport.Visible = False
        frmReport.Label2(3).Visible = True
        frmmain.lblResumeRecreateMIS.Visible = False
        importall = 0
        RecreateMISAutoContinue = False
        If recreateMISFast = 1 Then
            close_adodbconnection_common(ConCommonMIS1, True)
        End If

        Exit Sub
' listfile is non-zero only while the list file is being read, so only that handle is closed here;
' recordsets and connections go through the common close helpers.
ErrHandler:
        Call modFunction.msglog(Err.Description + Space(10) + "Recreate_MIS", False, True)
        If listfile <> 0 Then FileClose(listfile)
        frmmain.FraMassImport.Visible = False
        frmReport.Label2(3).Visible = True
        importall = 0
        close_recordsetcommon(formularegs1, 0, 0, True)
        close_recordsetcommon(amco, 0, 0, True)
        close_adodbconnection_common(New_CommonConnect, True)
        close_adodbconnection_common(MasterSql_Conn, True)
        close_adodbconnection_common(Temp_MISDB, True)
        close_adodbconnection_common(ConCommonMIS1, True)
    End Sub
End Module
