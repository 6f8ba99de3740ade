' Restores a backup into the application's data folder and can also restore individual "other
' data" files listed in the MsfgOtherData grid. On load, form_load_manual reads the periodic
' backup path from the server settings and selects the first non-empty Buck1–Buck4 folder. The
' browse button, through Tax_BkupPath, and the option buttons, through ReplaceBuck, then change
' txtBackUpPath. cmdcontinue_Click checks the paths and free space, calls RestoreBkUp for tax data
' and ChkForRestoring_OtherFile for ticked grid rows; the latter calls RestoreOtherData per file
' or queues certain files in RestorePndgFiles. The form-level User_Path and forceSet flags tie
' these handlers together.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmRestore
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' True when the chosen backup folder is not resolved to a BuckN folder. ReplaceBuck then
	''' refuses to switch buckets, cmdcontinue skips the other-data restore and rebuilds the
	''' folder's sub-path under the data path.
	''' </summary>
	Dim User_Path As Boolean
	Dim CloseFrm As Boolean
	''' <summary>
	''' Set to 2 by ChkForRestoring_OtherFile when at least one file was queued in RestorePndgFiles
	''' instead of being copied.
	''' </summary>
	Dim RestoreOpenFile As Byte
	''' <summary>
	''' Set by ReplaceBuck just before it re-checks the previous option button, so the
	''' CheckedChanged event that this raises returns once without switching the path again.
	''' </summary>
	Dim forceSet As Boolean
	
	Private Sub chkOtherData_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOtherData.CheckStateChanged
		'This Function will prepare grid for keeping Other files Information in it
		On Error GoTo ErrHandler
		' Check-state changes raised while IsInitializing is set are ignored, so the grid is not
		' built before the form is set up.
		If IsInitializing Then Exit Sub
		
		If chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Rebuilding the grid for the current path also resets every row's tick in column 1 to
			' 0, so ticks never survive re-checking the box.
			Call Display_ExistingOtherDataFiles((txtBackUpPath.Text))
		Else
			' Only hidden; tick values stay in the grid, but they are read only when the box is
			' checked, because cmdcontinue calls ChkForRestoring_OtherFile only in that case.
			MsfgOtherData.Visible = False
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "chkOtherData_Click", 0)
	End Sub
	
	
	Private Sub cmdadvancesearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdadvancesearch.Click
		On Error GoTo commonerrhandler
		
		runfindfilesexe("", False, False)
		
		Exit Sub
commonerrhandler: 
		msglog(Err.Description & Space(10) & "cmdadvancesearch_Click", 0)
	End Sub
	
	Private Sub cmdbrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdbrowse.Click
		'Purpose : This Function will call BrowseFolderDialog for Folder selection and perform processing based on selected fold
		Dim Lastbuckno As Integer
		Dim TmpPath As String
		Dim TPath As String
		
		On Error GoTo ErrTrap
		
		
		' BrowseFolder returns "" when nothing is picked, which ends the handler with no change.
		TmpPath = BrowseFolder(fdbrowse, "Select a Backup folder")
		
		If TmpPath = "" Then Exit Sub
		
		' The comparison ignores case, so picking the folder already shown keeps the current
		' bucket and grid as they are.
		If UCase(TmpPath) <> UCase(txtBackUpPath.Text) Then
			User_Path = False
			' Tax_BkupPath resolves the picked folder to a Buck1–Buck4 folder, or returns "" when
			' it finds none.
			TPath = Tax_BkupPath(TmpPath)
			If TPath <> "" Then
				txtBackUpPath.Text = TPath
				' The last character of the resolved path is the bucket number: "...\Buck3" gives
				' 3 and checks OptBucket(3). The text box already holds that bucket, so the
				' ReplaceBuck call that the check triggers resolves to the same folder.
				Lastbuckno = Val(Mid(TPath, Len(TPath)))
				If Lastbuckno <> 0 Then OptBucket(Lastbuckno).Checked = True
			Else
				' An unrecognised folder is used as picked and marked as a user path.
				txtBackUpPath.Text = TmpPath
				User_Path = True
			End If
			' The grid's visible rows depend on the backup path, so it is rebuilt whenever the
			' path changes and the box is ticked.
			If chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then Call Display_ExistingOtherDataFiles((txtBackUpPath.Text))
		End If
		
		Exit Sub
ErrTrap: 
		msglog(Err.Description & Space(10) & "cmdbrowse_Click", 0)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		'Purpose : This Function will close frmrestore
		On Error GoTo ErrTrap
		
		If Me.IsHandleCreated = False Then Me.Select()
		
		Me.Close()
		
		Exit Sub
ErrTrap: 
		msglog(Err.Description & Space(10) & "frmRestore_cmdCancel_Click", 0)
	End Sub
	
	Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
		'Purpose : This Function will call frmoptions and ask for new datapath
		
		Dim i As Integer
		Dim Msg_str As String
		Dim cur_val As String
		Dim Msg_title_str As String
		Dim str_btn_name As String
		
		On Error GoTo ErrTrap
		
		Msg_str = "955"
		cur_val = ""
		Msg_title_str = ""
		str_btn_name = ""
		' The options dialog is opened only on a Yes answer; any other answer leaves the data path
		' untouched.
		If MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name) = MsgBoxResult.Yes Then
			temptabno = 0
			' Tab pages from index 1 up are disabled, so only the first page of the options dialog
			' can be used while it is titled "Restore".
			For i = 1 To frmOptions.SSTaboption.TabPages.Count - 1
				frmOptions.SSTaboption.TabPages(i).Enabled = False
			Next 
			frmOptions.Text = "Restore"
			frmOptions.ShowDialog()
			
			cur_val = "frmOptions"
			Msg_title_str = ""
			' IsFormLoaded is given the form name; the default frmOptions instance is disposed
			' only when it is no longer listed as loaded.
			If IsFormLoaded((cur_val), (Msg_title_str)) = False Then
				frmOptions.Dispose()
			End If
			' The options dialog may have changed the global data_folder_path, so the text box is
			' synced to it; a difference in case alone does not count as a change.
			If UCase(TxtDataPath.Text) <> UCase(data_folder_path) Then TxtDataPath.Text = data_folder_path
		End If
		
		Exit Sub
ErrTrap: 
		msglog(Err.Description & Space(10) & "cmdChange_Click")
	End Sub
	
	Private Sub cmdcontinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcontinue.Click
		'Purpose : This Function will call Restorebkup function with both source and destination path
		Dim Result As String
		Dim BkupFolderName As String
		Dim RestoreBkUp_stat As Boolean
		Dim Backup_path As String
		Dim DataPath As String
		Dim RestOth_stat As Boolean
		Dim rcvdStr As String
		Dim TextStr As String
		Dim Msg_str As String
		Dim cur_val As String
		Dim Msg_title_str As String
		Dim str_btn_name As String
		
		On Error GoTo ErrTrap
		Dim fso As New Scripting.FileSystemObject
		
		Backup_path = txtBackUpPath.Text
		DataPath = TxtDataPath.Text
		
		' At least one of the two kinds of data must be ticked, or a message is shown and nothing
		' is restored.
		If chkOtherData.CheckState = System.Windows.Forms.CheckState.Unchecked And ChkTaxData.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			Msg_str = "947"
			cur_val = ""
			Msg_title_str = ""
			str_btn_name = ""
			MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name)
			Exit Sub
		End If
		
		If chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Only the other-data restore is gated by CanEditInserverCopy; a tax-only restore
			' skips this check.
			If CanEditInserverCopy("RESTORE_BACKUP") = False Then
				Exit Sub
			End If
		End If
		
		' When DriveExists accepts the path as a drive, only its total size is tested. Otherwise
		' the folder must exist and report a non-zero size, so an empty or missing source stops
		' the restore before anything is touched.
		If fso.DriveExists(Backup_path) = True Then
			If fso.GetDrive(Backup_path).TotalSize = 0 Then
				Msg_str = "948"
				cur_val = "GetDriveName"
				Msg_title_str = fso.GetDriveName(Backup_path)
				str_btn_name = ""
				MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name)
				Exit Sub
			End If
		Else
			If fso.FolderExists(Backup_path) = False Then
				Msg_str = "949"
				cur_val = "backupPath"
				Msg_title_str = ""
				str_btn_name = ""
				MsgWelrezo(Msg_str, cur_val, Backup_path, str_btn_name)
				Exit Sub
			Else
				If fso.GetFolder(Backup_path).Size = 0 Then
					Msg_str = "950"
					cur_val = "backupPath"
					Msg_title_str = ""
					str_btn_name = ""
					MsgWelrezo(Msg_str, cur_val, Backup_path, str_btn_name)
					Exit Sub
				End If
			End If
		End If
		
		' For a bucket path where Buck1 is not the selected slot, the user must confirm, and a No
		' answer cancels the restore.
		If User_Path = False And OptBucket.Item(1).Checked = False Then
			Msg_str = "951"
			cur_val = ""
			Msg_title_str = ""
			str_btn_name = ""
			If MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name) = MsgBoxResult.No Then
				Exit Sub
			End If
		End If
		
		If isTempDP = 1 Then
			Msg_str = "952"
			cur_val = ""
			Msg_title_str = ""
			str_btn_name = ""
			' When isTempDP is 1, save_Data_Path is called only on a Yes answer; on any other
			' answer the restore continues without it.
			If MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name) = MsgBoxResult.Yes Then save_Data_Path()
		End If
		' The frame is hidden and the form repainted during the copy, then shown again before the
		' form closes.
		Frame3.Visible = False
		Me.Refresh()
		
		' For a custom folder inside a periodic backup tree, the part after "\BuckN\" is rebuilt
		' under the data path. The +7 skips the seven characters of "\BuckN\". For example,
		' "D:\welrezo_Backup\tax\Buck2\A\B" gives "A\B\", so DataPath\A and then DataPath\A\B are
		' created. The trailing "\" lets the loop end when the text becomes empty.
		If User_Path And InStr(1, Backup_path, "\welrezo_Backup\tax\buck", CompareMethod.Text) > 0 Then
			TextStr = Mid(Backup_path, InStr(1, Backup_path, "\buck", CompareMethod.Text) + 7) & "\"
			Do While TextStr <> ""
				BkupFolderName = Mid(TextStr, 1, InStr(1, TextStr, "\", CompareMethod.Binary) - 1)
				If fso.FolderExists(fso.BuildPath(DataPath, BkupFolderName)) = False Then
					fso.CreateFolder((fso.BuildPath(DataPath, BkupFolderName)))
				End If
				DataPath = fso.BuildPath(DataPath, BkupFolderName)
				TextStr = Mid(TextStr, InStr(1, TextStr, "\", CompareMethod.Binary) + 1)
			Loop 
		End If
		rcvdStr = ""
		' RestoreBkUp_stat stays False when tax data is not ticked, which the message selection
		' below relies on.
		If ChkTaxData.CheckState = System.Windows.Forms.CheckState.Checked Then
			RestoreBkUp_stat = RestoreBkUp(Backup_path, DataPath, PrgRestore)
		End If
		
		' For a user path the other-data restore is skipped, so RestOth_stat stays False and a
		' ticked box leads to an "could not be restored" message.
		If User_Path = False And chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then
			RestOth_stat = ChkForRestoring_OtherFile((txtBackUpPath.Text))
		End If
		
		' The first matching branch picks the message, so order matters. Tax ticked and restored
		' with other ticked and failed reaches the second branch; tax unticked with other failed
		' falls through to the last branch.
		If RestoreBkUp_stat = True And RestOth_stat = True Then
			rcvdStr = "'Tax/GST data' & 'Other data' Restored Successfully."
		ElseIf RestoreBkUp_stat = True And RestOth_stat = False And chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then 
			rcvdStr = "'Tax/GST data' Restored Successfully. But 'Other data' could not be restored."
		ElseIf RestoreBkUp_stat = True Then 
			rcvdStr = "'Tax/GST data' Restored Successfully."
		ElseIf RestOth_stat = True Then 
			rcvdStr = "'Other data' Restored Successfully."
		ElseIf RestoreBkUp_stat = False And ChkTaxData.CheckState = System.Windows.Forms.CheckState.Checked And RestOth_stat = False And chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then 
			rcvdStr = "Both 'Tax/GST data' & 'Other data' could not be restored."
		ElseIf RestoreBkUp_stat = False And ChkTaxData.CheckState = System.Windows.Forms.CheckState.Checked Then 
			rcvdStr = "'Tax/GST data' could not be restored."
		ElseIf RestOth_stat = False And chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then 
			rcvdStr = "'Other data' could not be restored."
		End If
		
		' RestorePndgFiles is non-empty when files were queued. On Yes, EndPrgFor is set to 2 and
		' frmmain's exit handler runs. On any other answer the queue is cleared, so the queued
		' files are not restored.
		If RestorePndgFiles <> "" Then
			Msg_str = "953"
			cur_val = "msg_str"
			Msg_title_str = ""
			Result = MsgWelrezo(Msg_str, cur_val, rcvdStr, Msg_title_str)
			
			' MsgWelrezo's result is held as a String, so Yes is compared in its string form.
			If Result = CStr(MsgBoxResult.Yes) Then
				EndPrgFor = 2
				frmmain.mnuexit_Click(Nothing, New System.EventArgs())
			Else
				RestorePndgFiles = ""
			End If
		Else
			MsgBoxvb6((rcvdStr), MsgBoxStyle.Information, "Welrezo")
		End If
		Frame3.Visible = True
		
		fso = Nothing
		
		If Me.IsHandleCreated = False Then Me.Select()
		
		Me.Close()
		
		Exit Sub
ErrTrap: 
		msglog(Err.Description & Space(10) & "cmdcontinue_Click", 0)
	End Sub
	
	Public Sub frmRestore_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo ErrHandler
		
		' form_load_manual is public and guarded by IsfrmRestoreLoad, so a second call returns at
		' once until the form is closed.
		form_load_manual()
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "frmRestore_Form_Load", 0)
	End Sub
	
	Private Sub MsfgOtherData_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgOtherData.ClickEvent
		'This Function is for MsfgOtherData Click event
		On Error GoTo ErrHandler
		Dim cellpic_no As Integer
		
		' Only clicks on column 0 of a data row count, because row 0 is the header. Column 1 holds
		' the tick as 0 or 1: a row holding 0 becomes 1 and shows check1.ico, and the next click
		' sets it back to 0 with check0.ico.
		If MsfgOtherData.Col = 0 And MsfgOtherData.Row > 0 Then
			If Val(MsfgOtherData.TextMatrix(MsfgOtherData.Row, 1)) = 0 Then
				cellpic_no = 1
			Else
				cellpic_no = 0
			End If
			MsfgOtherData.Row = MsfgOtherData.Row
			MsfgOtherData.Col = MsfgOtherData.Col
			MsfgOtherData.CellPicture = WingridCellPicture(curdir1 & "\Icons\check" & cellpic_no & ".ico")
			MsfgOtherData.TextMatrix(MsfgOtherData.Row, 1) = cellpic_no
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgOtherData_Click", 0)
	End Sub
	
    Private Sub OptBucket_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptBucket.CheckedChanged
        ' Unchecking the previous button also raises this event, so only the button that becomes
        ' checked is handled.
        If eventSender.Checked Then

            ' The control-array index (1 to 4) becomes the bucket name, so index 3 asks
            ' ReplaceBuck for "BUCK3".
            Dim index As Integer = OptBucket.GetIndex(eventSender)
            'Purpose : This Function will store Selected path into Buck1,2,3,4
            On Error GoTo ErrHandler

            If IsInitializing Then Exit Sub

            ' This run comes from ReplaceBuck restoring the previous selection, so the flag is
            ' consumed and nothing else is done.
            If forceSet = True Then
                forceSet = False
                Exit Sub
            End If

            Dim fso As New Scripting.FileSystemObject
            ' The grid is rebuilt only when ReplaceBuck has switched the path to an existing
            ' bucket folder.
            If ReplaceBuck("BUCK" & index) Then
                If chkOtherData.CheckState = System.Windows.Forms.CheckState.Checked Then Call Display_ExistingOtherDataFiles((txtBackUpPath.Text))
            End If


            fso = Nothing
            Exit Sub
ErrHandler:
            msglog(Err.Description & Space(10) & "OptBucket_Click", 0)
        End If
	End Sub
	
	Private Sub Display_ExistingOtherDataFiles(ByVal back_up_path As String)
		'Purpose : This Function will Display exists and Not exists Files in OtherData
		On Error GoTo ErrTrap
		
		Dim fso As New Scripting.FileSystemObject
		Dim org_pth As String
		
		
		Dim iCnt As Integer
		' The grid is hidden while rows are resized, then shown at the end.
		MsfgOtherData.Visible = False
		
		' Row 0 is the header, so data rows start at 1.
		For iCnt = 1 To MsfgOtherData.Rows - 1
			MsfgOtherData.Row = iCnt
			MsfgOtherData.Col = 0
			
			' Column 4 holds the backup-side file path with placeholders. %USERFOLDER% becomes the
			' last segment of Miscdb_Folder_Path, so "C:\Data\U1" gives "U1".
			org_pth = Replace(Trim(MsfgOtherData.TextMatrix(iCnt, 4)), "%BACKUPPATH%", back_up_path, , , CompareMethod.Text)
			org_pth = Replace(org_pth, "%USERFOLDER%", Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1), , , CompareMethod.Text)
			' Rows whose file is missing from this backup get height 0, so only files present in
			' the backup can be seen and ticked.
			If fso.FileExists((org_pth)) = False Then
				MsfgOtherData.CellPicture = ""
				MsfgOtherData.RowHeight(iCnt) = 0
			Else
				' Present files start unticked, showing check0.ico and holding 0 in column 1.
				MsfgOtherData.CellPicture = WingridCellPicture(curdir1 & "\Icons\check0.ico")
				MsfgOtherData.RowHeight(iCnt) = 280
			End If
			MsfgOtherData.TextMatrix(iCnt, 1) = 0
		Next iCnt
		
		MsfgOtherData.Visible = True
		fso = Nothing
		Exit Sub
ErrTrap: 
		msglog(Err.Description & Space(10) & "Display_ExistingOtherDataFiles")
	End Sub
	
    Public Function RestoreOtherData(ByRef back_up_path As String, ByRef Back_upFile As String, ByRef Org_path As String) As Boolean
        'Purpose : This Function will restore a selected other data file and keep a copy of the replaced one
        On Error GoTo ErrTrap

        Dim tmpfilename As String = ""
        Dim fso As New Scripting.FileSystemObject
        Dim cur_selected_buck As String
        Dim TmpPath As String


        ' Copies of replaced files go to Buck4\User_info. For example,
        ' "D:\welrezo_Backup\tax\Buck2" gives "D:\welrezo_Backup\tax\BUCK4\User_info". When
        ' restoring from Buck4 itself, they are staged in TempUser_info and moved into user_info
        ' at the end.
        cur_selected_buck = Cur_Buck()
        ' Cur_Buck names the checked option button. For Buck1–Buck3 that name in the backup path
        ' is swapped for BUCK4, and the BUCK4 folder is created when missing.
        If UCase(cur_selected_buck) = "BUCK4" Then
            TmpPath = back_up_path & "\TempUser_info"
        Else
            TmpPath = Replace(back_up_path, cur_selected_buck, "BUCK4", , , CompareMethod.Text)
            If fso.FolderExists(TmpPath) = False Then fso.CreateFolder((TmpPath))
            TmpPath = TmpPath & "\User_info"
        End If

        ' When the backup file is missing, nothing is copied or replaced, but the function still
        ' returns True.
        If fso.FileExists((Back_upFile)) Then
            ' Backup file is available / not
            If fso.FileExists((Org_path)) Then
                ' Current File is available / not
                If fso.FolderExists(TmpPath) = False Then fso.CreateFolder((TmpPath))
                ' The upper-cased file name of the backup file decides where the copy of the
                ' current file goes.
                tmpfilename = UCase(Mid(Back_upFile, InStrRev(Back_upFile, "\") + 1))
                ' These three files are copied into a subfolder named after the last segment of
                ' Miscdb_Folder_Path, for example User_info\U1\Employee.mdb.
                If tmpfilename = UCase("Employee.mdb") Or tmpfilename = UCase("MIS.mdb") Or tmpfilename = UCase("userlist.mdb") Then
                    Dim Tmp_path_str As String
                    Tmp_path_str = fso.BuildPath(TmpPath, Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1))
                    If fso.FolderExists(Tmp_path_str) = False Then fso.CreateFolder((Tmp_path_str))
                    fso.CopyFile(Org_path, Tmp_path_str & "\")
                ElseIf tmpfilename = UCase(MISMDBname) Then
                    fso.CopyFile(Org_path, TmpPath & "\" & MISMDBname)
                ElseIf tmpfilename = UCase("StaticMIS.mdb") Then
                    fso.CopyFile(Org_path, TmpPath & "\StaticMIS.mdb")
                Else
                    ' Other files are copied into the User_info folder under their own names.
                    fso.CopyFile(Org_path, TmpPath & "\")
                End If
                ' The current file is deleted only after its copy has been written, because an
                ' error in the copy jumps to the handler first.
                fso.DeleteFile((Org_path), True)
            End If
            ' Copy Fresh Original
            fso.CopyFile((Back_upFile), (Org_path), True)
            ' A restored file named TempMISMDBname is renamed to MISMDBname, and its marker text
            ' file in OtherData is deleted. The file is also copied into Miscdb_Folder_Path, with
            ' ConCommonMIS closed around the copy and then reopened.
            If UCase(fso.GetFileName(Org_path)) = UCase(TempMISMDBname) Then
                Rename(Org_path, fso.GetParentFolderName(Org_path) & "\" & MISMDBname)
                fso.DeleteFile((data_folder_path & "\OtherData\" & MISRenameTxt))
                ConCommonMIS.Close()
                fso.CopyFile(fso.GetParentFolderName(Org_path) & "\" & MISMDBname, Miscdb_Folder_Path & "\" & MISMDBname)
                ConCommonMIS.Open()
            End If
            ' The same rename-and-copy sequence as above, for TempStaticMIS.mdb with ConStaticMIS.
            If UCase(fso.GetFileName(Org_path)) = UCase("TempStaticMIS.mdb") Then
                Rename(Org_path, fso.GetParentFolderName(Org_path) & "\StaticMIS.mdb")
                fso.DeleteFile((data_folder_path & "\OtherData\StaticMISRename.txt"))
                ConStaticMIS.Close()
                fso.CopyFile(fso.GetParentFolderName(Org_path) & "\StaticMIS.mdb", Miscdb_Folder_Path & "\StaticMIS.mdb")
                ConStaticMIS.Open()
            End If

            If tmpfilename = UCase("userlist.mdb") Then
                ' Restoring userlist.mdb is followed by ListItem_versionconversion(True).
                Call ListItem_versionconversion(True)
            End If
            ' The bar steps once per restored file and wraps to 1 at its maximum, because the
            ' total number of files is not set here.
            If PrgRestore.Value = PrgRestore.Maximum Then
                PrgRestore.Value = 1
            Else
                PrgRestore.Value = PrgRestore.Value + 1
            End If
        End If

        ' When restoring from BUCK4 itself, the staged copies are merged into user_info and the
        ' staging folder is removed; an empty staging folder is left in place.
        If UCase(cur_selected_buck) = "BUCK4" And fso.FolderExists(TmpPath) Then
            If fso.GetFolder(TmpPath).Size > 0 Then
                fso.CopyFolder(TmpPath, back_up_path & "\user_info", True)
                fso.DeleteFolder((TmpPath), True)
            End If
        End If
        fso = Nothing
        Return True
' On error the message is logged and the function ends with its default False, which the caller
' counts as a failed file.
ErrTrap:
        msglog(Err.Description & Space(10) & "RestoreOtherData")
    End Function
	
    Private Function ReplaceBuck(ByRef Buck_nm As String) As Boolean
        'Purpose : This Function will Check "Buckup " Folder is available or not
        Dim TPath As String
        Dim Msg_str As String
        Dim cur_val As String
        Dim Msg_title_str As String
        Dim str_btn_name As String
        Dim BuckNo As Short

        On Error GoTo ErrHandler

        TPath = ""

        ' For a user path nothing is switched, and the default False return also stops the grid
        ' refresh.
        If User_Path = True Then Exit Function
        Dim fso As New Scripting.FileSystemObject
        ' The first of \Buck1–\Buck4 found in the current path, matched regardless of case, is
        ' replaced by the requested name. For example, "D:\b\tax\Buck2" with "BUCK3" gives
        ' "D:\b\tax\BUCK3".
        If InStr(1, txtBackUpPath.Text, "\Buck1", CompareMethod.Text) > 0 Then
            TPath = Replace(txtBackUpPath.Text, "\BUCK1", "\" & Buck_nm, , , CompareMethod.Text)
            ' BuckNo records the current slot, so the selection can be put back if the target
            ' folder is missing.
            BuckNo = "1"
        ElseIf InStr(1, txtBackUpPath.Text, "\Buck2", CompareMethod.Text) > 0 Then
            TPath = Replace(txtBackUpPath.Text, "\BUCK2", "\" & Buck_nm, , , CompareMethod.Text)
            BuckNo = "2"
        ElseIf InStr(1, txtBackUpPath.Text, "\Buck3", CompareMethod.Text) > 0 Then
            TPath = Replace(txtBackUpPath.Text, "\BUCK3", "\" & Buck_nm, , , CompareMethod.Text)
            BuckNo = "3"
        ElseIf InStr(1, txtBackUpPath.Text, "\Buck4", CompareMethod.Text) > 0 Then
            TPath = Replace(txtBackUpPath.Text, "\BUCK4", "\" & Buck_nm, , , CompareMethod.Text)
            BuckNo = "4"
        End If

        ' The switch happens only when the target bucket folder exists; otherwise the text box is
        ' left unchanged.
        If fso.FolderExists(TPath) Then
            txtBackUpPath.Text = TPath
            ReplaceBuck = True
        Else
            If txtBackUpPath.Text <> "" Then
                Msg_str = "957"
                cur_val = "Buck_nm"
                ' The message is given the bucket number as the last character of Buck_nm, for
                ' example "3" for "BUCK3".
                Msg_title_str = Strings.Right(Buck_nm, 1)
                str_btn_name = ""
                MsgWelrezo(Msg_str, cur_val, Msg_title_str, str_btn_name)
            End If
            ' Re-checking the old button raises CheckedChanged again, and forceSet makes that
            ' nested call return at once.
            forceSet = True
            OptBucket.Item(BuckNo).Checked = True

        End If
        fso = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "RestoreOtherData")
    End Function
	
    ''' <summary>
    ''' Returns a Buck1–Buck4 folder for the picked path, or "" when none is found.
    ''' </summary>
    Private Function Tax_BkupPath(ByVal UserPath As String) As String
        Dim idx As Integer
        Dim dirpath As String
        Dim pathisOK As Boolean

        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject

        Tax_BkupPath = ""
        ' Takes the text from "welrezo_Backup\" up to, but not including, the last character. For
        ' example, "D:\welrezo_Backup\tax\Buck2" gives start 4 and length 28-3-1=24, which is
        ' "welrezo_Backup\tax\Buck". So any folder picked directly at BuckN is accepted as it is.
        dirpath = UCase(Mid(UserPath, InStr(1, UserPath, "\welrezo_Backup\", CompareMethod.Text) + 1, Len(UserPath) - InStr(1, UserPath, "\welrezo_Backup\", CompareMethod.Text) - 1))

        If dirpath = UCase("welrezo_Backup\tax\buck") Then
            Tax_BkupPath = UserPath
        Else
            ' Looks for welrezo_Backup\tax first, then tax, and otherwise treats the folder
            ' itself as holding the Buck folders. If welrezo_Backup exists without a tax folder,
            ' pathisOK stays False and "" is returned.
            If fso.FolderExists(fso.BuildPath(UserPath, "\welrezo_Backup")) Then
                If fso.FolderExists(fso.BuildPath(UserPath, "\welrezo_Backup\tax")) Then
                    UserPath = fso.BuildPath(UserPath, "\welrezo_Backup\tax")
                    pathisOK = True
                End If
            ElseIf fso.FolderExists(fso.BuildPath(UserPath, "\tax")) Then 
                UserPath = fso.BuildPath(UserPath, "\tax")
                pathisOK = True
            Else
                pathisOK = True
            End If
            If pathisOK Then
                ' The first existing bucket in order 1 to 4 wins, so with Buck2 and Buck3 present,
                ' Buck2 is returned.
                For idx = 1 To 4
                    If fso.FolderExists(fso.BuildPath(UserPath, "\Buck" & idx)) Then
                        Tax_BkupPath = fso.BuildPath(UserPath, "\Buck" & idx)
                        Exit For
                    End If
                Next 
            End If
        End If
        fso = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Tax_BkupPath")
    End Function

    Private Function RestoreBkUp(ByRef BackUp_Path As String, ByRef Data_path As String, ByRef pb As ProgressBar) As Boolean
        Dim SizeOf, RestoreSize As Object
        Dim Result As Boolean
        Dim FolderName As String
        Dim RName As String
        Dim IsDirCreated As Boolean
        Dim Old_Tax_Data_path As String
        Dim Old_Tax_DataDest_path As String
        Dim old_bkup_done, old_dest_bkup_done As Byte

        On Error GoTo ErrHandler
        '   Source path     BackUp_Path
        '   Destination path        Data_path

        Old_Tax_Data_path = ""
        Old_Tax_DataDest_path = ""
        Dim fso As New Scripting.FileSystemObject
        old_bkup_done = 0
        old_dest_bkup_done = 0

        ' The size to compare is the backup folder's size, or the drive's total size when the path
        ' is accepted as a drive.
        If fso.DriveExists((BackUp_Path)) = True Then
            SizeOf = fso.GetDrive(BackUp_Path).TotalSize
        Else
            SizeOf = fso.GetFolder(BackUp_Path).Size
        End If

        RName = fso.GetDriveName(Data_path)
        RestoreSize = fso.GetDrive(RName).FreeSpace

        ' Free space on the data path's drive must be strictly larger. For example, a 2 GB backup
        ' with 5 GB free proceeds, and equal amounts are refused.
        If RestoreSize > SizeOf Then
            Result = True
            RestoreBkUp = True
        Else
            RestoreBkUp = False
            Result = False
            ' The drive name loses its colon in the message, so "C:" is passed as "C".
            Call MsgWelrezo("956", "drivepath", Replace(RName, ":", ""), "")
        End If

        If RestoreBkUp Then
            pb.Visible = True

            ' An empty data folder gets a plain copy of the backup. Otherwise the current data is
            ' saved first.
            If fso.GetFolder(Data_path).Size = 0 Then
                Call frmOptions.copy_folder(BackUp_Path, Data_path, pb, True)
            Else
                'Create and Move Old Tax Data from Given Path to App Data Path

                Old_Tax_Data_path = Mid(BackUp_Path, 1, InStrRev(BackUp_Path, "\", , CompareMethod.Binary)) & "Old Tax Data(Source)"

                Old_Tax_DataDest_path = Mid(Data_path, 1, InStrRev(Data_path, "\", , CompareMethod.Binary)) & "Old Tax Data(destination)"

                ' GetSpecialFolder(2) is the temporary folder. A timestamped snapshot of the whole
                ' current data folder is copied there before anything is replaced.
                FolderName = fso.GetSpecialFolder(2).Path & "\Welrezo"

                If fso.FolderExists(FolderName) = False Then fso.CreateFolder((FolderName))

                FolderName = FolderName & "\Old data " & Format(Now(), "dd-MMM-yyyy hh.mm.ss tt")

                ' A folder with the same timestamp is removed, so the snapshot starts empty.
                If fso.FolderExists(FolderName) = True Then fso.DeleteFolder(FolderName, True)
                fso.CreateFolder((FolderName))

                Call frmOptions.copy_folder(Data_path, FolderName, pb, True, False)
                ' If the base name is taken, suffixes (1) to (10) are tried and the first free one
                ' is used. If all ten exist, the loop leaves cnt_num at 11, so "(11)" is deleted
                ' if present and recreated.
                If fso.FolderExists(Old_Tax_Data_path) = False Then
                    fso.CreateFolder(Old_Tax_Data_path)
                Else
                    Dim cnt_num As Integer
                    IsDirCreated = False
                    For cnt_num = 1 To 10
                        If fso.FolderExists(Old_Tax_Data_path & "(" & cnt_num & ")") = False Then
                            Old_Tax_Data_path = Old_Tax_Data_path & "(" & cnt_num & ")"
                            fso.CreateFolder(Old_Tax_Data_path)
                            IsDirCreated = True
                            Exit For
                        End If
                    Next
                    If IsDirCreated = False Then
                        Old_Tax_Data_path = Old_Tax_Data_path & "(" & cnt_num & ")"
                        If fso.FolderExists(Old_Tax_Data_path) Then fso.DeleteFolder((Old_Tax_Data_path), True)
                        fso.CreateFolder(Old_Tax_Data_path)
                    End If
                End If
                ' The same naming rule as the source holding folder, applied to the destination
                ' side.
                If fso.FolderExists(Old_Tax_DataDest_path) = False Then
                    fso.CreateFolder(Old_Tax_DataDest_path)
                Else
                    Dim cnt_num As Integer
                    IsDirCreated = False
                    For cnt_num = 1 To 10
                        If fso.FolderExists(Old_Tax_DataDest_path & "(" & cnt_num & ")") = False Then
                            Old_Tax_DataDest_path = Old_Tax_DataDest_path & "(" & cnt_num & ")"
                            fso.CreateFolder(Old_Tax_DataDest_path)
                            IsDirCreated = True
                            Exit For
                        End If
                    Next
                    If IsDirCreated = False Then
                        Old_Tax_DataDest_path = Old_Tax_DataDest_path & "(" & cnt_num & ")"
                        If fso.FolderExists(Old_Tax_DataDest_path) Then fso.DeleteFolder((Old_Tax_DataDest_path), True)
                        fso.CreateFolder(Old_Tax_DataDest_path)
                    End If
                End If
                ' Both holding folders are passed to the copy routine. Afterwards only their sizes
                ' are checked here.
                Call frmOptions.copy_folders_to_new_datapath(BackUp_Path, Data_path, Old_Tax_Data_path, Old_Tax_DataDest_path, pb, True, False)
                ' A holding folder that received files is kept, with its empty subfolders pruned,
                ' and marked for opening; an empty one is deleted.
                If fso.GetFolder((Old_Tax_Data_path)).Size > 0 Then
                    Call frmOptions.delete_empty_subfolders(Old_Tax_Data_path)
                    old_bkup_done = 1
                Else
                    fso.DeleteFolder((Old_Tax_Data_path), True)
                End If
                If fso.GetFolder((Old_Tax_DataDest_path)).Size > 0 Then
                    Call frmOptions.delete_empty_subfolders(Old_Tax_DataDest_path)
                    old_dest_bkup_done = 1
                Else
                    fso.DeleteFolder((Old_Tax_DataDest_path), True)
                End If
                RestoreBkUp = True
            End If


            If RestoreBkUp = True Then
                ' Each kept holding folder is opened with the "open" verb and show command 3
                ' (maximized), so the user sees what was set aside.
                If old_bkup_done = 1 And old_dest_bkup_done = 1 Then
                    Call ShellExecute(Me.Handle.ToInt32, "open", Old_Tax_Data_path, Nothing, "", 3)
                    Call ShellExecute(Me.Handle.ToInt32, "open", Old_Tax_DataDest_path, Nothing, "", 3)
                ElseIf old_bkup_done = 1 Then
                    Call ShellExecute(Me.Handle.ToInt32, "open", Old_Tax_Data_path, Nothing, "", 3)
                ElseIf old_dest_bkup_done = 1 Then
                    Call ShellExecute(Me.Handle.ToInt32, "open", Old_Tax_DataDest_path, Nothing, "", 3)
                End If
            End If
        End If
        ' The progress bar is hidden on both the space-failure and success paths.
        pb.Visible = False
        fso = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "RestoreBkUp")
    End Function
	
    Private Function Cur_Buck() As String
        '   Purpose : Its returns Current selected buckup No.
        On Error GoTo ErrHandler
        ' Returns "" when no option button is checked. Callers compare these names without regard
        ' to case.
        Cur_Buck = ""

        If OptBucket.Item(1).Checked = True Then
            Cur_Buck = "Buck1"
        ElseIf OptBucket.Item(2).Checked = True Then 
            Cur_Buck = "Buck2"
        ElseIf OptBucket.Item(3).Checked = True Then 
            Cur_Buck = "Buck3"
        ElseIf OptBucket.Item(4).Checked = True Then 
            Cur_Buck = "Buck4"
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Cur_Buck")
    End Function
	
	Private Sub frmRestore_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo ErrHand
		
		' Clearing IsfrmRestoreLoad lets the next load run the setup in form_load_manual again.
		IsfrmRestoreLoad = 0
		Unset_loadedformslist(Me.Name)
		
		Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "frmRestore_Form_Unload")
	End Sub
	
    Private Function ChkForRestoring_OtherFile(ByRef back_up_path As String)
        'Purpose : This Function will Keep Other files and Tax data Files in Restoring Variable
        Dim cnt_rest_othr As Integer
        Dim org_pth As String
        Dim restpath As String

        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject

        Dim pend_file As Boolean
        Dim OtherRestoreFailed As Boolean
        ' Every data row is examined, but only rows ticked with "1" in column 1 are restored.
        For cnt_rest_othr = 1 To MsfgOtherData.Rows - 1
            ' The progress bar restarts at 1 for each row, and RestoreOtherData steps it once per
            ' file.
            PrgRestore.Value = 1
            If MsfgOtherData.TextMatrix(cnt_rest_othr, 1) = "1" Then
                ' Column 4 gives the file inside the backup. Column 3 gives the destination, with
                ' %DATAPATH%, %USERDATAPATH% and %APPPATH% replaced by the data path, the user
                ' data path and the application folder.
                org_pth = Replace(Trim(MsfgOtherData.TextMatrix(cnt_rest_othr, 4)), "%BACKUPPATH%", back_up_path, , , CompareMethod.Text)
                org_pth = Replace(org_pth, "%USERFOLDER%", Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1), , , CompareMethod.Text)
                restpath = Replace(Trim(MsfgOtherData.TextMatrix(cnt_rest_othr, 3)), "%DATAPATH%", data_folder_path, , , CompareMethod.Text)
                restpath = Replace(Trim(restpath), "%USERDATAPATH%", Miscdb_Folder_Path, , , CompareMethod.Text)
                restpath = Replace(Trim(restpath), "%APPPATH%", curdir1, , , CompareMethod.Text)

                ' These four files are not copied here. They are queued in RestorePndgFiles as the
                ' backup path, then "|", then "<source?destination>" entries, for example
                ' "D:\b\Buck1|<D:\b\Buck1\x\MIS.mdb?C:\Data\MIS.mdb>".
                If UCase(fso.GetFileName(org_pth)) = UCase("Employee.mdb") Or UCase(fso.GetFileName(org_pth)) = UCase("MIS.mdb") Or UCase(fso.GetFileName(org_pth)) = UCase("userlist.mdb") Or UCase(fso.GetFileName(org_pth)) = UCase("CompInfo.txt") Then
                    pend_file = True
                    If RestorePndgFiles = "" Then
                        RestorePndgFiles = back_up_path & "|<" & org_pth & "?" & restpath & ">"
                    Else
                        RestorePndgFiles = RestorePndgFiles & "<" & org_pth & "?" & restpath & ">"
                    End If
                Else
                    Dim can_Copy As Boolean
                    can_Copy = True
                    ' conBill is closed if open before the check. If BillInfoOpenedByOtherUser
                    ' changes returnstr from "RESTORE", the user is asked, and Cancel skips only
                    ' this file.
                    If UCase(fso.GetFileName(org_pth)) = UCase("Billinfo.mdb") Then
                        If conBill.State = ADODB.ObjectStateEnum.adStateOpen Then conBill.Close()
                        Dim returnstr As String
                        returnstr = "RESTORE"
                        frmmain.BillInfoOpenedByOtherUser((True), returnstr)
                        If returnstr <> "RESTORE" Then
                            If MsgWelrezo("284", "return_str", returnstr, "") = MsgBoxResult.Cancel Then can_Copy = False
                        End If
                    ElseIf UCase(fso.GetFileName(org_pth)) = UCase("ITR.mdb") Or UCase(fso.GetFileName(org_pth)) = UCase("MailId.xml") Or UCase(fso.GetFileName(org_pth)) = UCase("MailUserPwd.txt") Then 
                        Dim tmpstr, msg_str As String
                        tmpstr = "RESTORE"

                        frmmain.BillInfoOpenedByOtherUser((True), tmpstr, True, False, False)
                        If tmpstr <> "RESTORE" Then
                            If pcname() = tmpstr Then
                                msg_str = "'Intimations utility' is already kept open in your PC. Please close the 'Intimations Utility' and then click 'OK'."
                            Else
                                msg_str = "'Intimations Utility' is kept open by another user (i.e.'" & tmpstr & "' computer). Please close the 'Intimations Utility' and click then 'OK'."
                            End If

                            If MsgBoxvb6(msg_str, MsgBoxStyle.OkCancel, (ProductTitle)) = MsgBoxResult.Cancel Then can_Copy = False
                        End If
                    ElseIf UCase(fso.GetFileName(org_pth)) = UCase(MISMDBname) Then

                        ' MISMDBname is copied only after MakeCommonMISBusy succeeds. When it is
                        ' busy or the lock fails, the user is asked once, and after OK the lock is
                        ' tried once more; any other outcome skips the file.
                        can_Copy = False

                        If ISCommonMISBusy(data_folder_path) = True Then
                            If MsgWelrezo("286", "", "", "") = MsgBoxResult.Ok Then
                                If ISCommonMISBusy(data_folder_path) = False Then
                                    If MakeCommonMISBusy(data_folder_path) = True Then
                                        can_Copy = True
                                    End If
                                End If
                            End If
                        Else
                            If MakeCommonMISBusy(data_folder_path) = False Then
                                If MsgWelrezo("286", "", "", "") = MsgBoxResult.Ok Then
                                    If MakeCommonMISBusy(data_folder_path) = True Then
                                        can_Copy = True
                                    End If
                                End If
                            Else
                                can_Copy = True
                            End If
                        End If

                    ElseIf InStr(1, fso.GetFileName(org_pth), "Perm_Info", CompareMethod.Binary) > 0 Then 
                        MDIItax.MSFG_Pinfo.Tag = ""
                    End If
                    If can_Copy = True Then
                        ' A failed file is recorded and the loop moves on to the remaining rows.
                        If Not RestoreOtherData(back_up_path, org_pth, restpath) Then OtherRestoreFailed = True
                    End If
                End If
            End If
        Next cnt_rest_othr
        ' RestoreOpenFile is set only when at least one file was queued.
        If pend_file = True Then
            RestoreOpenFile = 2
        End If
        ' Returns True when the loop finishes, even if files were skipped or queued, unless a file
        ' failed to restore. On error it returns Nothing, which the caller's Boolean reads as False.
        If OtherRestoreFailed Then Return False
        Return True
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkForRestoring_OtherFile")
    End Function
	
	' Requires .net framework version 2.0
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function

    Public Sub form_load_manual()
        Dim BackUpPath As String
        Dim idx As Integer
        Dim BackUpTaxMainPath As String
        Dim msg_str As String
        Dim fso As Scripting.FileSystemObject

        On Error GoTo ErrTrap

        ' Registration runs before the guard. IsfrmRestoreLoad = 1 makes later calls exit until
        ' FormClosed resets it.
        set_loadedformslist((Me.Name))

        If IsfrmRestoreLoad = 1 Then Exit Sub

        IsfrmRestoreLoad = 1

        TxtDataPath.AutoSize = False
        txtBackUpPath.AutoSize = False
        ' The two text boxes get fixed heights given in twips and converted to pixels, so AutoSize
        ' is turned off first.
        TxtDataPath.Height = VB6.TwipsToPixelsY(375)
        txtBackUpPath.Height = VB6.TwipsToPixelsY(360)
        BackUpPath = ""
        msg_str = ""
        fso = New Scripting.FileSystemObject
        ' Loading always starts in bucket mode, so ReplaceBuck and the other-data restore are
        ' enabled.
        User_Path = False

        ' The PeriodicBackupPath setting is read from the server-settings grid into msg_str and
        ' converted by retutnbackUpPath only when it is not blank.
        Call GetCompInfoFromGrid((MDIItax.Msfg_ServerSetting), "PeriodicBackupPath", msg_str)

        If Trim(msg_str) <> "" Then
            BackUpPath = retutnbackUpPath(msg_str, False)
        End If
        Call LoadGrid(MsfgOtherData, False)

        ' Cuts the configured path back to the folder that holds welrezo_backup. For example,
        ' "E:\welrezo_backup\tax\Buck1" gives "E:", which then becomes "E:\welrezo_backup\tax".
        If InStr(1, UCase(BackUpPath), "\WELREZO_BACKUP\", CompareMethod.Binary) > 0 Then
            BackUpPath = Mid(BackUpPath, 1, InStr(1, UCase(BackUpPath), "\WELREZO_BACKUP\", CompareMethod.Binary) - 1)
        Else
            ' A path whose last segment is the backup root folder itself is cut back to its
            ' parent. For example, "E:\x\<root>" gives "E:\x".
            idx = InStrRev(BackUpPath, "\", -1, CompareMethod.Binary)
            If idx > 0 Then
                If UCase(Trim(Mid(BackUpPath, idx))) = "\WELREZO_BACKUP" Then
                    BackUpPath = Mid(BackUpPath, 1, idx - 1)
                End If
            End If
        End If
        ' A bare drive such as "E:" becomes "E:\", so BuildPath yields "E:\...\tax" rather than a
        ' drive-relative path.
        If Strings.Right(BackUpPath, 1) = ":" Then
            BackUpPath = BackUpPath & "\"
        End If
        BackUpTaxMainPath = fso.BuildPath(BackUpPath, "welrezo_backup\tax")
        ' Buck1 is the default even when it is missing or empty.
        BackUpPath = BackUpTaxMainPath & "\Buck1"

        ' The first bucket with a non-zero size is chosen. For example, an empty Buck1 and a
        ' non-empty Buck2 select Buck2. The text is set before the button is checked, so the
        ' ReplaceBuck call that the check triggers finds the same folder.
        For idx = 1 To 4
            If fso.FolderExists(BackUpTaxMainPath & "\Buck" & idx) Then
                If fso.GetFolder(BackUpTaxMainPath & "\Buck" & idx).Size <> 0 Then
                    BackUpPath = BackUpTaxMainPath & "\Buck" & idx
                    txtBackUpPath.Text = BackUpPath
                    OptBucket.Item(idx).Checked = True
                    Exit For
                End If
            End If
        Next

        ' When no bucket holds data, the Buck1 path is shown and this code checks no option
        ' button.
        txtBackUpPath.Text = BackUpPath
        TxtDataPath.Text = data_folder_path
        fso = Nothing
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\frmRestore.ico")

        Exit Sub
ErrTrap:
        msglog(Err.Description & Space(10) & "frmrestore_form_load_manual")
    End Sub
End Class
