' Supports an options form's data-path and template settings and copies folders recursively with
' progress. The txtdatapath text box and the dirpath directory control mirror each other:
' dirpath_Change writes the text box and raises data_path_change_flag, while browsing or leaving
' the text box pushes a usable path back into dirpath. tempsetting is shared state built from the
' chktempset checkboxes. The fs object is used for the folder checks and copying, and it is
' released when the form closes. Each handler traps its own errors and logs them with its name.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	
	
	Private Sub tempset()
		On Error GoTo PROC_ERR
		Dim i As Integer
		
		' Builds one digit per checkbox in index order from the numeric CheckState, so Checked,
		' Unchecked, Checked, Unchecked gives "1010".
		tempsetting = ""
		For i = 0 To chktempset.Count() - 1
			tempsetting = tempsetting & chktempset(i).CheckState
		Next 
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "templatseting"), False, True)
	End Sub
	
	Private Sub cmdtemplatedefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdtemplatedefault.Click
		On Error GoTo PROC_ERR
		Dim i As Integer
		
		' Sets the stored string to four zeros directly instead of rebuilding it through tempset
		' after the loop.
		tempsetting = "0000"
		For i = 0 To chktempset.Count() - 1
			chktempset(i).CheckState = System.Windows.Forms.CheckState.Unchecked
		Next 
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "cmdtemplatedefault_Click"), False, True)
	End Sub
	
	
	Private Sub dirpath_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dirpath.Change
		On Error GoTo PROC_ERR
		
		txtdatapath.Text = dirpath.Path
		data_path_change_flag = True
		cmdcreatfolder.Enabled = True
		lbldummydir.Visible = False
		lblDPnotfound.Visible = False
		dirpath.Visible = True
		
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "dirpath_Change"), False, True)
	End Sub
	
	
	Private Sub frmOptions_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' Dividing by &H10000 leaves the modifier bits (Shift 1, Control 2, Alt 4), so Shift = 2
		' means Ctrl is the only modifier held.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo PROC_ERR
		If KeyCode = System.Windows.Forms.Keys.Tab And Shift = 2 Then
			' Mod wraps the index, so with three tabs, Ctrl+Tab on index 2 returns to 0.
			SSTaboption.SelectedIndex = (SSTaboption.SelectedIndex + 1) Mod SSTaboption.TabPages.Count
			
		End If
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "frmOptions_KeyDown"), False, True)
	End Sub
	
	
	Private Sub cmdbrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdbrowse.Click
		On Error GoTo PROC_ERR
		
		Dim tmppath, retpath As String
		tmppath = txtdatapath.Text
		If isNetworkfold(tmppath) <> "" Then 'if tempath <> mdf folder then check in Mapped drives
			retpath = BrowseFolder(fdBrowse, "Browse For Data Folder", "", tmppath, 0)
		Else
			retpath = CommonObj.GetGivenPathUNCname_InDll(tmppath)
			If retpath <> "" Then 'check tmpath in Mapped drives
				retpath = BrowseFolder(fdBrowse, "Browse For Data Folder", "", retpath, 0)
			Else 'if retpath is empty go for drivemapping if possible
				retpath = BrowseFolder(fdBrowse, "Browse For Data Folder", "", "\\" & pcname(), 1)
			End If
		End If
		' An empty result, as when browsing is cancelled, restores the path that was typed before
		' browsing.
		If Trim(retpath) <> "" Then
			txtdatapath.Text = retpath
			dirpath.Path = txtdatapath.Text
		Else
			txtdatapath.Text = tmppath
		End If
		Exit Sub
PROC_ERR: 
		' Error 68 and "not ready" or "device unavailable" descriptions show message 989 and
		' restore the old path instead of being logged.
		If Err.Number = 68 OrElse InStr(1, UCase(Err.Description), "NOT READY") > 0 Then
			MsgWelrezo("989", "", "", "")
			txtdatapath.Text = tmppath
		ElseIf InStr(1, UCase(Err.Description), "DEVICE UNAVAILABLE") > 0 Then 
			MsgWelrezo("989", "", "", "")
			txtdatapath.Text = tmppath
		Else
			msglog((Err.Description & Space(10) & "cmdbrowse_Click"), False, True)
		End If
	End Sub
	
	
	Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo PROC_ERR
		form_load_manual()
		' Reached only when form_load_manual raises no error, because an error jumps straight to
		' PROC_ERR.
		frmOptions_loadcompleted = 1
		Exit Sub
PROC_ERR: 
		' Read-only database errors go to saral_repair. All other errors are only logged.
		If Err.Number = -2147217911 Or InStr(1, Err.Description, "Database or object is read-only") > 0 Then
			saral_repair(7, Me, (Err.Description & Space(10) & "FrmOptions_Form_Load"), "NO", False, False, False)
		Else
			msglog((Err.Description & Space(10) & "frmOptions_Load"), False, True)
		End If
	End Sub
	
	
	Private Sub frmOptions_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo PROC_ERR
		IsFrmOptionsLoad = 0
		Unset_loadedformslist(Me.Name)
		
		fs = Nothing
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "frmOptions_Unload"), False, True)
	End Sub
	
	Private Sub txtdatapath_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdatapath.Leave
		
		On Error GoTo PROC_ERR
		
		' A folder that does not exist leaves dirpath unchanged. An existing folder is applied
		' only when read_only_check returns False.
		If Not (fs.FolderExists(txtdatapath.Text)) Then Exit Sub
		If Not read_only_check(txtdatapath.Text) Then
			dirpath.Path = txtdatapath.Text
		End If
		Exit Sub
PROC_ERR: 
		msglog((Err.Description & Space(10) & "txtdatapath_LostFocus"), False, True)
	End Sub
	
	Public Sub copy_folder(ByRef sor As String, ByRef dest As String, ByRef pb As System.Windows.Forms.ProgressBar, Optional ByRef Restore As Boolean = False, Optional ByRef bErrOccured As Boolean = False)
		
		On Error GoTo PROC_ERR
		
		' Creates only the top level of dest. Deeper levels are created by the recursive calls
		' below.
		If Not (fs.FolderExists(dest)) Then
			fs.CreateFolder(dest)
		End If
		
		Dim i As Object
		Dim f As Object
		Dim f1 As Object
		Dim f2, s1 As Object
		
		f1 = fs.GetFolder(sor)
		
		f2 = f1.SubFolders
		f = f1.Files
		' In normal mode every file is copied and any existing target is deleted first. In restore
		' mode, only files with a WB extension are copied, with that extension stripped.
		If Restore = False Then
			For Each i In f
				System.Windows.Forms.Application.DoEvents()
				If fs.FileExists(dest & "\" & i.Name) Then
					fs.DeleteFile(dest & "\" & i.Name, True)
				End If
				' Copying each file to desired folder
				fs.CopyFile(i.path, dest & "\" & i.Name)
				' Wraps the bar instead of exceeding Maximum: with Maximum 10 it climbs to 9, then
				' resets and shows 1.
				If pb.Value + 1 < pb.Maximum Then
					pb.Value = pb.Value + 1
				Else
					pb.Value = 0
					pb.Value = pb.Value + 1
				End If
			Next 
		Else
			Dim s As String
			For Each i In f
				s = i.Name
				If UCase(Mid(s, InStrRev(s, ".") + 1)) = "WB" Then
					' For example, "data.mdb.wb" is restored as "data.mdb".
					s = Mid(s, 1, InStrRev(s, ".") - 1)
					If fs.FileExists(dest & "\" & s) Then
						fs.DeleteFile((dest & "\" & s), True)
					End If
					' Copying each file to desired folder
					fs.CopyFile(i.path, dest & "\" & s, True)
					If pb.Value + 1 < pb.Maximum Then
						pb.Value = pb.Value + 1
					Else
						pb.Value = 0
						pb.Value = pb.Value + 1
					End If
				End If
			Next 
		End If
		For Each s1 In f2
			' In restore mode a subfolder named ReF, matched in any case, is skipped.
			If UCase(s1.Name) = UCase("ReF") And Restore = True Then
			Else
				' A nested call handles its own errors, so the parent continues with the next
				' subfolder. bErrOccured is passed ByRef, so a failure at any depth reaches the
				' first caller.
				copy_folder(s1.path, dest & "\" & s1.Name, pb, Restore, bErrOccured)
				If pb.Value + 1 < pb.Maximum Then
					pb.Value = pb.Value + 1
				Else
					pb.Value = 0
					pb.Value = pb.Value + 1
				End If
			End If
		Next 
		' make rest objects inside this function to nothing
		i = Nothing
		f = Nothing
		f1 = Nothing
		f2 = Nothing
		s1 = Nothing
		Exit Sub
PROC_ERR: 
		bErrOccured = True
		i = Nothing
		f = Nothing
		f1 = Nothing
		f2 = Nothing
		s1 = Nothing
		' Only this error number gets the no-space message. Every error is logged.
		If Err.Number = -2147024784 Then
			MsgBoxvb6("No space in Target folder." & "(" & dest & ")", MsgBoxStyle.OkOnly, "Welrezo")
		End If
		msglog((Err.Description & Space(10) & "copy_folder"), False, True)
	End Sub
End Class
