' Moves a program's data folders from an old data path to a new one, then records the move, and
' also holds a recursive pruner for empty folders, a grid lookup and a one-shot timer for the
' assessment-year drop-down. The transfer builds a comma-terminated list of folder names and walks
' it several times with the same peel-off loop. An empty destination takes a plain
' copy-then-delete path. A destination that already holds data is backed up, merged with the
' source, and has its source folders deleted. Both paths then compact the database, write
' ShiftedTo.txt into the old path and update the data-path log. The methods share the form-level
' fs object, the progress bar and its label, and DP_Transfering, which is reset on error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Copies the listed data folders from Old_Data_Path to New_Data_Path. When the destination
	''' already has data, both sides are backed up first. The copied source folders are then
	''' deleted, unless a file failed to copy, and a ShiftedTo.txt marker is left in the old path.
	''' </summary>
	Public Function transfer_to_new_datapath(ByRef Old_Data_Path As String, ByRef New_Data_Path As String, ByRef pb As System.Windows.Forms.ProgressBar, ByRef ShowMessage As Boolean, Optional ByRef bDontOverWrite As Byte = 0) As Boolean
        On Error GoTo ErrHandler

        Dim fldr As Object
        Dim str_list As String

        Dim Estimatedtime As String
        Dim freen As Integer
        Dim Str_to_sub As String = ""
        Dim Date_files_path As String
        Dim FromYr As Integer, ToYr As Integer
        Dim FromPath As String, ToPath As String
        Dim DatafoldersBackupPath As String
        Dim DestFolderPath As String
        Dim Notshiftedfiles_source As String = ""
        Dim overwrittenFiles_destination As String = ""
        Dim strMsgSrcOverWritten As String = ""
        Dim DelFile As Byte
        Dim ITkeptfile As Byte = 0
        Dim bCopyErr As Boolean

        Dim sfolderpath As String
        Dim sfolderpathfnm As String
        Dim srcfilepath As String
        Dim DestFilePath As String

        Dim any_Src_data_remained As Boolean
        Dim FetchTo_dest_Data_srcDP As Byte = 0
        Dim FetchTo_Src_Data_Destdp As Boolean

        Dim BkupFolderNm As String
        Dim SrcOld_DataPath As String
        Dim DestOld_DataPath As String
        Dim FiletoCopy As String
        Dim FiletoPaste As String
        Dim NewtPad As String = ""

        ' The folder list is built from one of two sources. If the old folder's own name is not
        ' TAX DATA (trimmed, case-insensitive), a fixed list of year folders and named folders is
        ' used. Otherwise every existing subfolder except Ref is used. Every entry ends in a
        ' comma, and the loops below depend on that.
        If UCase(Trim(GetFolderName(Old_Data_Path))) <> "TAX DATA" Then
            ' Mid from position 6 gives "2025", so ToYr is 2025. The loop then runs FromYr from
            ' 2003 to 2024 and adds 22 entries, from "2003-2004," up to "2024-2025,".
            ToYr = Int(Val(Mid("2024-2025", 6)))
            For FromYr = 2003 To ToYr - 1
                Str_to_sub = Str_to_sub & FromYr & "-" & (FromYr + 1) & ","
            Next FromYr
            Str_to_sub = Str_to_sub & "FormV,Template,XML,OtherData,INVOICE,Intimations,OtherMailDownloads,3CD_XML,29B_XML,MailDownloads,10B_XML,3CEB_XML,BB_XML,10BB_XML,ServiceTaxData,29C_XML,GstData,JSON,3CD_JSON,29B_JSON,10B_JSON,3CEB_JSON,BB_JSON,10BB_JSON,29C_JSON,"
        Else
            ' If the old folder is missing, the list stays empty and every loop below exits at
            ' once.
            If fs.FolderExists(Old_Data_Path) Then
                str_list = ",Ref,"
                For Each fldr In fs.GetFolder(Old_Data_Path).SubFolders
                    ' Both sides of the name are wrapped in commas, so only an exact name (any
                    ' case, with CompareMethod.Text) is excluded. A folder called Reference still
                    ' goes into the list.
                    If InStr(1, str_list, "," & fldr.Name & ",", CompareMethod.Text) = 0 Then
                        If Trim(Str_to_sub) = "" Then
                            Str_to_sub = fldr.Name & ","
                        Else
                            Str_to_sub = Str_to_sub & fldr.Name & ","
                        End If
                    End If
                Next fldr
            End If
        End If


        ' Paths that differ only in case count as the same. In that case nothing is copied, no
        ' marker is written and the log is not updated.
        If UCase(Old_Data_Path) <> UCase(New_Data_Path) Then
            If fs.FolderExists(Old_Data_Path) Then
                ' If the old folder is empty, all copying is skipped, but the ShiftedTo.txt marker
                ' is still written further down.
                If fs.GetFolder(Old_Data_Path).Size <> 0 Then
                    Call LoadDataPathMergelstToGrd(Old_Data_Path)
                    Estimatedtime = ShiftDP_EstimatedTime(Old_Data_Path, New_Data_Path)
                    LblPB.Text = "Files are being shifted to new data-path which may take about " & Estimatedtime & " minutes."
                    LblPB.Visible = True
                    pb.Visible = True
                    ' The bar wraps instead of overflowing. With Maximum 100 and Value 99, Value
                    ' is reset to 0 and then raised to 1, so Value never reaches Maximum. Every
                    ' progress step in this method uses the same pattern.
                    If pb.Value + 1 >= pb.Maximum Then
                        pb.Value = 0
                    End If
                    pb.Value = pb.Value + 1

                    ' New_Data_Path must exist here, because GetFolder raises an error for a
                    ' missing folder and control passes to ErrHandler. An empty destination gets
                    ' a plain copy and delete with no backups. Any other destination goes through
                    ' the backup-and-merge branch.
                    If fs.GetFolder(New_Data_Path).Size = 0 Then
                        sfolderpath = Str_to_sub  'sfolderpath = Other,Src,process
                        Do While InStr(1, sfolderpath, ",", CompareMethod.Binary) > 0
                            ' DoEvents lets the form repaint and process input between folders
                            ' during a long copy.
                            System.Windows.Forms.Application.DoEvents()
                            sfolderpathfnm = Mid(sfolderpath, 1, InStr(1, sfolderpath, ",", CompareMethod.Binary) - 1) ' sfolderpathfnm = Other
                            Date_files_path = Old_Data_Path & "\" & sfolderpathfnm  ' Date_files_path = Sourcepath(TAXDATA)\Other
                            DestFolderPath = New_Data_Path & "\" & sfolderpathfnm     ' Destination path(TAXDATA)\Other
                            ' A listed folder that is absent from the old path is skipped without
                            ' error. This matters for the fixed year list, where many years may
                            ' not exist.
                            If fs.FolderExists(Date_files_path) Then  ' Sourcepath(TAXDATA) exist & it contains "Other" folder
                                copy_folder(Date_files_path, DestFolderPath, pb, False, bCopyErr)
                            End If
                            sfolderpath = Mid(sfolderpath, InStr(1, sfolderpath, ",", CompareMethod.Binary) + 1)
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1
                        Loop
                        ' Source folders are deleted only after every folder has been copied, and
                        ' none when a file failed to copy (bCopyErr). DelFile = 1 adds the
                        ' files-in-use paragraph to the final message.
                        sfolderpath = Str_to_sub
                        Do While InStr(1, sfolderpath, ",", CompareMethod.Binary) > 0
                            sfolderpathfnm = Mid(sfolderpath, 1, InStr(1, sfolderpath, ",", CompareMethod.Binary) - 1)
                            sfolderpath = Mid(sfolderpath, InStr(1, sfolderpath, ",", CompareMethod.Binary) + 1)
                            Date_files_path = Old_Data_Path & "\" & sfolderpathfnm  ' Date_files_path = Sourcepath(TAXDATA)\Other
                            ' OrElse short-circuits. Once bCopyErr is True, DelFolder is not
                            ' called, so the folder is left in place and DelFile is still set.
                            If bCopyErr OrElse DelFolder(Date_files_path) = 1 Then
                                DelFile = 1
                            End If
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1
                        Loop

                        pb.Visible = False
                        LblPB.Visible = False
                        Call MsgWelrezo(1341, "NewDP", New_Data_Path)
                    Else
                        '******* If destination path contains files********

                        BkupFolderNm = fs.GetSpecialFolder(2).Path & "\" & "Welrezo"
                        If fs.FolderExists(BkupFolderNm) = False Then
                            fs.CreateFolder(BkupFolderNm)
                        End If
                        DatafoldersBackupPath = fGetSpecialFolder(0, frmMain) & "\" & "Welrezo_DataFolders_Backup"  ' For backuping old source and destination data path files
                        ' If the base backup folder already exists, a new folder is created with
                        ' the current time appended instead. Earlier backups are therefore never
                        ' reused. The time format uses dots because colons are not allowed in
                        ' Windows folder names.
                        If fs.FolderExists(DatafoldersBackupPath) Then
                            DatafoldersBackupPath = fGetSpecialFolder(0, frmMain) & "\" & "Welrezo_DataFolders_Backup " & (Format(Now, "dd-MMM-yyyy hh.mm.ss tt"))
                            fs.CreateFolder(DatafoldersBackupPath)
                        Else
                            fs.CreateFolder(DatafoldersBackupPath)
                        End If
                        ' The name is timestamped to the second. A leftover folder with the same
                        ' name is deleted and recreated, so it starts empty.
                        SrcOld_DataPath = BkupFolderNm & "\" & "Src Old data " & (Format(Now, "dd-MMM-yyyy hh.mm.ss tt"))
                        If fs.FolderExists(SrcOld_DataPath) Then
                            fs.DeleteFolder(SrcOld_DataPath, True)
                        End If
                        fs.CreateFolder(SrcOld_DataPath)
                        DestOld_DataPath = BkupFolderNm & "\" & "Dest Old data " & (Format(Now, "dd-MMM-yyyy hh.mm.ss tt"))
                        If fs.FolderExists(DestOld_DataPath) Then
                            fs.DeleteFolder(DestOld_DataPath, True)
                        End If
                        fs.CreateFolder(DestOld_DataPath)


                        ' Copy to new data path when files already exist in new data path
                        GetOldSourceAndDestDataPath(Notshiftedfiles_source, overwrittenFiles_destination, Old_Data_Path, New_Data_Path, DatafoldersBackupPath, FetchTo_Src_Data_Destdp)
                        sfolderpath = Str_to_sub  'sfolderpath = Other,Src,process
                        ' Before any merge, the destination's listed folders are copied into
                        ' DestOld\Tax Data. This keeps the destination's pre-merge state. False is
                        ' passed as the error flag, so a failure in this backup does not stop the
                        ' later deletions.
                        fs.CreateFolder(DestOld_DataPath & "\Tax Data")
                        Do While InStr(1, sfolderpath, ",", CompareMethod.Binary) > 0
                            System.Windows.Forms.Application.DoEvents()
                            sfolderpathfnm = Mid(sfolderpath, 1, InStr(1, sfolderpath, ",", CompareMethod.Binary) - 1) ' sfolderpathfnm = Other
                            sfolderpath = Mid(sfolderpath, InStr(1, sfolderpath, ",", CompareMethod.Binary) + 1)
                            srcfilepath = New_Data_Path & "\" & sfolderpathfnm
                            DestFilePath = DestOld_DataPath & "\Tax Data\" & sfolderpathfnm
                            If fs.FolderExists(srcfilepath) Then
                                copy_folder(srcfilepath, DestFilePath, pb, False, False)
                            End If
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1
                        Loop
                        ' A shortcut named DestinationOld is placed in the backup folder, pointing
                        ' at the timestamped destination backup.
                        CreateShortCutAtDest(GetLongPath(DestOld_DataPath), DatafoldersBackupPath, "DestinationOld")

                        sfolderpath = Str_to_sub  'sfolderpath = Other,Src,process
                        Do While InStr(1, sfolderpath, ",", CompareMethod.Binary) > 0
                            sfolderpathfnm = Mid(sfolderpath, 1, InStr(1, sfolderpath, ",", CompareMethod.Binary) - 1) ' sfolderpathfnm = Other
                            sfolderpath = Mid(sfolderpath, InStr(1, sfolderpath, ",", CompareMethod.Binary) + 1)
                            FiletoCopy = Old_Data_Path & "\" & sfolderpathfnm
                            FiletoPaste = New_Data_Path & "\" & sfolderpathfnm
                            FromPath = Notshiftedfiles_source & "\" & sfolderpathfnm
                            ToPath = overwrittenFiles_destination & "\" & sfolderpathfnm
                            If fs.FolderExists(FiletoCopy) = True Then
                                ' Folder names are compared trimmed and case-insensitive.
                                ' OtherData is the only folder that receives the backup path and
                                ' the message variable, so it is the only source of text in
                                ' strMsgSrcOverWritten. ServiceTaxData always passes 0 for the
                                ' no-overwrite setting and True in the argument before it. All
                                ' other folders use the caller's bDontOverWrite.
                                If Trim(UCase(GetFolderName(FiletoCopy))) = "OTHERDATA" Then
                                    copy_folders_to_new_datapath(FiletoCopy, FiletoPaste, FromPath, ToPath, pb, False, True, DatafoldersBackupPath, strMsgSrcOverWritten, False, bDontOverWrite)
                                ElseIf Trim(UCase(GetFolderName(FiletoCopy))) = "SERVICETAXDATA" Then
                                    '  History(2007 to 2011) may exit in both SourceODBC(for each of 268 i.e.2007 dsn's) & main source data path (Taxdata).
                                    copy_folders_to_new_datapath(FiletoCopy, FiletoPaste, FromPath, ToPath, pb, False, False, "", "", True, 0)
                                Else
                                    copy_folders_to_new_datapath(FiletoCopy, FiletoPaste, FromPath, ToPath, pb, False, False, "", "", False, bDontOverWrite)
                                End If
                            End If
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1
                        Loop

                        ' The whole old folder is backed up to SourceOld before the loop below
                        ' deletes its subfolders. Keep this step ahead of the deletions. When a file
                        ' failed to copy (bCopyErr), every subfolder is kept.
                        copy_folder(Old_Data_Path, SrcOld_DataPath & "\Tax Data", pb, False, bCopyErr)
                        ' A shortcut named SourceOld points at the full source backup made just
                        ' above.
                        CreateShortCutAtDest(GetLongPath(SrcOld_DataPath), DatafoldersBackupPath, "SourceOld")
                        sfolderpath = Str_to_sub  'sfolderpath = Other,Src,process
                        Do While InStr(1, sfolderpath, ",", CompareMethod.Binary) > 0
                            sfolderpathfnm = Mid(sfolderpath, 1, InStr(1, sfolderpath, ",", CompareMethod.Binary) - 1) ' sfolderpathfnm = Other
                            sfolderpath = Mid(sfolderpath, InStr(1, sfolderpath, ",", CompareMethod.Binary) + 1)
                            Date_files_path = Old_Data_Path & "\" & sfolderpathfnm  ' Date_files_path = Sourcepath(TAXDATA)\Other
                            If bCopyErr OrElse DelFolder(Date_files_path) = 1 Then
                                DelFile = 1
                            End If
                            If pb.Value + 1 >= pb.Maximum Then
                                pb.Value = 0
                            End If
                            pb.Value = pb.Value + 1
                        Loop
                        ' A skipped-files folder is kept only if it has content, and its empty
                        ' subfolders are pruned. An empty one is deleted. ITkeptfile then selects
                        ' the matching shortcut and Help.txt section.
                        If (fs.FolderExists(Notshiftedfiles_source)) Then
                            If fs.GetFolder(Notshiftedfiles_source).Size > 0 Then
                                delete_empty_subfolders(Notshiftedfiles_source)
                                ITkeptfile = 1
                                any_Src_data_remained = True
                            Else
                                DelFolder(Notshiftedfiles_source)
                            End If
                        End If
                        ' The overwritten-files folder is handled the same way.
                        ' FetchTo_dest_Data_srcDP records that it was kept.
                        If fs.FolderExists(overwrittenFiles_destination) Then
                            If fs.GetFolder(overwrittenFiles_destination).Size > 0 Then
                                delete_empty_subfolders(overwrittenFiles_destination)
                                FetchTo_dest_Data_srcDP = 1
                                any_Src_data_remained = True
                            Else
                                DelFolder(overwrittenFiles_destination)
                            End If
                        End If
                        ' Shortcuts for the skipped and overwritten folders are made only when
                        ' FetchTo_Src_Data_Destdp is False. The ladder creates one or both,
                        ' depending on which of the two folders survived.
                        If FetchTo_Src_Data_Destdp = False Then
                            If any_Src_data_remained = True Then
                                If (ITkeptfile = 1 And FetchTo_dest_Data_srcDP = 1) Then
                                    CreateShortCutAtDest(Notshiftedfiles_source, DatafoldersBackupPath, "Files_not_shifted(Source)")
                                    CreateShortCutAtDest(overwrittenFiles_destination, DatafoldersBackupPath, "Files_over_written(destination)")
                                ElseIf ITkeptfile = 1 Then
                                    CreateShortCutAtDest(Notshiftedfiles_source, DatafoldersBackupPath, "Files_not_shifted(Source)")
                                ElseIf FetchTo_dest_Data_srcDP = 1 Then
                                    CreateShortCutAtDest(overwrittenFiles_destination, DatafoldersBackupPath, "Files_over_written(destination)")
                                End If
                            End If
                        End If

                        ' Help.txt is written only when the backup folder has content. Its
                        ' optional sections match the flags set above, so it describes only the
                        ' folders that actually exist. OpenMode.Output replaces any earlier
                        ' Help.txt.
                        If fs.GetFolder(DatafoldersBackupPath).Size > 0 Then
                            freen = FreeFile()
                            FileOpen(freen, DatafoldersBackupPath & "\Help.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                            PrintLine(freen, "The contents of each folder are described below;" & vbCrLf)
                            PrintLine(freen, "DestinationOld:  Back-up of all files which were present in new data path before shifting." & vbCrLf)
                            PrintLine(freen, "SourceOld: Back-up of all files which were present in old data path before shifting." & vbCrLf)
                            If FetchTo_dest_Data_srcDP = 1 Then
                                PrintLine(freen, "Files_over_written(destination): Files in new data path which were overwritten while shifting." & vbCrLf)
                            End If
                            If ITkeptfile = 1 Then
                                PrintLine(freen, "Files_not_shifted(Source): Files in old data path which could not be shifted due to reasons like modified date of the file in the source folder is older than the modified date of the file in the destination folder." & vbCrLf)
                            End If
                            PrintLine(freen, vbCrLf & "Note: After shifting the data path, if there is any conflict in the files present in the new data path, you can verify the same with the files saved in the above folders. However, please do not open the files in the above folders directly, copy the file to another place/folder and then check the same." & vbCrLf)
                            FileClose(freen)
                        End If


                        ' The paragraphs are numbered by position. If OtherData produced text, the
                        ' in-use paragraph becomes item 3; otherwise it becomes item 2. The `$`
                        ' markers are passed through unchanged for the message routine to handle.
                        If DelFile = 1 Then
                            If strMsgSrcOverWritten <> "" Then
                                strMsgSrcOverWritten = vbCrLf & strMsgSrcOverWritten & vbCrLf & vbCrLf & "3) "
                            Else
                                strMsgSrcOverWritten = vbCrLf & "2) "
                            End If
                            strMsgSrcOverWritten = strMsgSrcOverWritten & "`$`bold=true`$`Some files in " & Old_Data_Path & " were in use`$` `$`. Therefore, such files could not be shifted to new data path. Please check and `$`bold=true`$`copy the same to new data path if required`$` `$` and `$`bold=true`$`delete the old data path`$` `$`. However, before deleting please ensure that, any new files created and saved by another copy of CA-ERP, after shifting the data path, is shifted to new data path."
                        End If
                        ' Any extra paragraph makes the main message item "1) " through the Num
                        ' placeholder. For example, with only the in-use paragraph, the result is
                        ' 1) main text, then 2) the in-use text. With no extra text, Num is empty.
                        If strMsgSrcOverWritten <> "" Then
                            NewtPad = "1) "
                            strMsgSrcOverWritten = vbCrLf & strMsgSrcOverWritten
                        End If

                        pb.Visible = False
                        LblPB.Visible = False
                        ' bDontOverWrite only changes the message code. The placeholders and
                        ' values are the same in both calls.
                        If bDontOverWrite = 1 Then
                            ' Placeholder names and values are paired by position on "|". Windows
                            ' paths cannot contain '|'. The Mid/InStrRev expression passes only
                            ' the last folder name of the backup path. For example,
                            ' "C:\X\Welrezo_DataFolders_Backup" gives
                            ' "Welrezo_DataFolders_Backup".
                            Call MsgWelrezo(1220, "NewDP|Num|BkupFolderNm|msgstr", New_Data_Path & "|" & NewtPad & "|" & Mid(DatafoldersBackupPath, InStrRev(DatafoldersBackupPath, "\") + 1) & "|" & strMsgSrcOverWritten)
                        Else
                            Call MsgWelrezo(1085, "NewDP|Num|BkupFolderNm|msgstr", New_Data_Path & "|" & NewtPad & "|" & Mid(DatafoldersBackupPath, InStrRev(DatafoldersBackupPath, "\") + 1) & "|" & strMsgSrcOverWritten)
                        End If
                    End If

                    ' The database is compacted after either copy path. This does not happen when
                    ' the old path is empty or missing.
                    MDIItax.compact_db(True)
                Else
                    Call MsgWelrezo(1341, "NewDP", New_Data_Path)
                End If
            Else
                Call MsgWelrezo(1341, "NewDP", New_Data_Path)
            End If

            ' The ServiceTaxData path is moved to the new data path whenever the two paths differ,
            ' even if nothing was copied.
            ServiceTax_data_folder_path = fs.BuildPath(New_Data_Path, "ServiceTaxData")

            ' ShiftedTo.txt holds two lines. The first is the new path, then "?", then the UNC
            ' name of that path. The second is the machine name from pcname(). "?" cannot appear
            ' in a Windows path, so it safely separates the two parts. Output mode replaces any
            ' earlier marker.
            If fs.FolderExists(Old_Data_Path) Then
                Dim pcinfo As String, objshiftedto As String  ' text file recording where and by which machine the data was shifted
                pcinfo = CommonObj.GetGivenPathUNCname_InDll(New_Data_Path)
                objshiftedto = New_Data_Path & "?" & pcinfo
                freen = FreeFile()
                FileOpen(freen, Old_Data_Path & "\ShiftedTo.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                PrintLine(freen, objshiftedto)
                PrintLine(freen, pcname())
                FileClose(freen)
            End If

            ' The data-path log is updated only when filemodule.UnRegister is False.
            If filemodule.UnRegister = False Then
                UpdateDPLogFile()
            End If
        End If

        ' No statement assigns the function's result, so callers receive the Boolean default,
        ' False.
        Exit Function
' Any run-time error jumps here and skips the remaining steps, including the marker file and the
' log update. It resets DP_Transfering and logs the error together with the method name.
ErrHandler:
        DP_Transfering = False
        msglog(Err.Description & Space(10) & "transfer_to_new_datapath", False, True)

    End Function
	''' <summary>
	''' Walks the folder tree depth-first. A subfolder whose total size is above zero is descended
	''' into. A subfolder of size zero is deleted outright with its contents, because a folder
	''' holding only empty subfolders also has size zero. The folder passed in is never deleted
	''' itself.
	''' </summary>
	Public Sub delete_empty_subfolders(ByRef fldr As String)
		
		On Error GoTo ErrHandler
			
		Dim f As Object
		Dim sf As Object
        Dim sf1 As Object
				
		f = fs.GetFolder(fldr)
		sf = f.SubFolders
		
		
		' The first error ends the whole walk. Folders not yet visited are left as they are, and
		' the error is logged.
		For	Each sf1 In sf
			If sf1.Size > 0 Then
                delete_empty_subfolders(sf1.path)
            Else
                fs.DeleteFolder(sf1.path, True)
			End If
		Next sf1
        f = Nothing
        sf = Nothing
        sf1 = Nothing
		Exit Sub
		
ErrHandler:
        f = Nothing
        sf = Nothing
        sf1 = Nothing
		msglog(Err.Description & Space(10) & "delete_empty_subfolders", False, True)
	End Sub
    ''' <summary>
    ''' Scans every row from 0, header row included, for the first row whose column 0 matches sCode
    ''' (trimmed, case-insensitive). It returns that row's text in column colnum. If no row matches,
    ''' or an error occurs, it returns "".
    ''' </summary>
    Private Function CheckGridChanges(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, colnum As Byte) As String

        ' The result is set to "" before error handling is enabled, so the error path also returns
        ' an empty string.
        CheckGridChanges = ""
        On Error GoTo ErrHandler
        Dim i As Integer

        For i = 0 To msfg1.Rows - 1
            If UCase(Trim(msfg1.TextMatrix(i, 0))) = UCase(Trim(sCode)) Then
                CheckGridChanges = msfg1.TextMatrix(i, colnum)
                Exit Function
            End If
        Next

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckGridChanges", False, True)

    End Function
	'=======================================================================
	
    Private Sub cmbassementyeardata_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbassementyeardata.DropDown
        On Error GoTo ErrHandler

        ' Opening the drop-down starts the timer. Its Tick handler stops it again, so each
        ' drop-down causes at most one tick.
        TimerAsstYrScroll.Enabled = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmbassementyeardata", False, True)
    End Sub
	Private Sub TimerAsstYrScroll_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerAsstYrScroll.Tick


        On Error GoTo ErrHandler
        ' The timer is disabled on its first tick, so it fires only once per start and does
        ' nothing else here.
        TimerAsstYrScroll.Enabled = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TimerAsstYrScroll_Timer", False, True)

    End Sub
End Class
