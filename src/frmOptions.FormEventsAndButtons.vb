' Handles the options form's lifecycle and a few of its controls: the first activation after
' loading, closing, keeping a select-all box in step with a set of check boxes, and creating a
' folder under the directory browser. The handlers share module-level flags.
' frmOptions_loadcompleted gates activation, and AvoidfrmActivated suppresses Activated while the
' form selects itself. Before calling Close, the Cancel handlers set form_closed_in_code so that
' FormClosing can tell the close came from code. FormClosing then either prepares a temporary data
' path or releases the options lock file, depending on ShowOptionWindowForDP.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form
	
	Private Sub frmOptions_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
		On Error GoTo ErrHandler
		
		' Clearing the load flag means the rest of this handler runs only on the first activation
		' after each load, not on later focus changes.
		If AvoidfrmActivated = 1 Then Exit Sub
		If frmOptions_loadcompleted = 0 Then Exit Sub
		frmOptions_loadcompleted = 0
		
		' When the options window is already in use elsewhere, this instance closes at once.
		' AvoidfrmActivated is raised around Select so a nested Activated returns immediately.
		If AlreayInUse = True Then
			AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
			AvoidfrmActivated = 0
			Me.Close()
			Exit Sub
		End If
		
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "Form_Activate", False, True)
	End Sub
	
	Private Sub frmOptions_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The incoming Cancel value is kept and written back on every exit path except the
        ' transfer check, which forces the form to stay open.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		Dim isclosedincode As Boolean
		
		
        On Error GoTo ErrHandler
		
        isclosedincode = False
		
		' The flag is consumed here so that it does not carry over to a later close.
		If form_closed_in_code Then
			isclosedincode = True
			form_closed_in_code = False
        End If

        If DP_Transfering Then eventArgs.Cancel = True : Exit Sub
		
        ' If the window was opened for a data path and no new path was given, a missing old path
        ' leads to a temporary data path. A mode of 2 also sets TempDPtoAvoidDeskToServer.
        If ShowOptionWindowForDP > 0 Then
            If NewDpGiven = False Then
                If fs.FolderExists(Old_Data_Path) = False Then
                    If ShowOptionWindowForDP = 2 Then
                        TempDPtoAvoidDeskToServer = 1
                    End If
                    isTempDP = 1
                    CreateTempDatapath()
                Else
                    isTempDP = 0
                    TempDPtoAvoidDeskToServer = 0
                End If
            End If
        Else
            ' Only the instance that holds the lock releases it. It closes the file number in slot
            ' 11 when that slot is nonzero, then deletes the lock file.
            If AlreayInUse = False Then
                If ifreeLockfile(11) Then
                    FileClose(ifreeLockfile(11))
                End If
                DeleteFileNew(data_folder_path + "\OtherData\ConViewOptionsLock.txt", "Form_QueryUnload-frmoptions", "")
            End If
        End If
        ' Reset so that the next opening starts with no data-path mode.
        ShowOptionWindowForDP = 0
        eventArgs.Cancel = Cancel
        eventArgs.Cancel = Cancel
        Exit Sub
ErrHandler:
		msglog(Err.Description & Space(10) & "Form_QueryUnload_EH", False, True)
		If isclosedincode = True Then form_closed_in_code = False
        eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub chkselectall_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkselectall.CheckStateChanged
		
		
		On Error GoTo ErrHandler
		
		If IsInitializing = True Then Exit Sub
		
		Dim i As Integer
		' Only checking propagates. Unchecking select-all leaves the individual boxes as they are,
		' and each change below re-runs the check-box handler.
		If chkselectall.CheckState = System.Windows.Forms.CheckState.Checked Then
			For i = 0 To chktempset.Count - 1
				chktempset(i).CheckState = System.Windows.Forms.CheckState.Checked
			Next 
            chkselectall.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "chkselctall_Click", False, True)
	End Sub
	
	Private Sub chktempset_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktempset.CheckStateChanged
		Dim Index As Integer = chktempset.GetIndex(eventSender)
		
		Dim i As Integer
		Dim sel As Boolean
		
		On Error GoTo ErrHandler
		
		If IsInitializing = True Then Exit Sub
		
		sel = False
		
		' Any unchecked box clears select-all. For example, with 3 boxes and one unchecked,
		' select-all ends unchecked, and it becomes checked only when none are unchecked.
		For i = 0 To chktempset.Count - 1
			If chktempset(i).CheckState = System.Windows.Forms.CheckState.Unchecked Then
				sel = True
                If Not chkselectall.CheckState = System.Windows.Forms.CheckState.Unchecked Then chkselectall.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
		Next 
		
		If sel = False Then chkselectall.CheckState = System.Windows.Forms.CheckState.Checked
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "chktempset_Click", False, True)
	End Sub
	
	Private Sub cmdCancel_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdcancel.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo ErrHandler
		Dim isclosedincode As Boolean
		isclosedincode = True
        ' Set before Close so FormClosing sees a close from code. The error handler clears the
        ' flag if closing fails.
        form_closed_in_code = True
		
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
		Me.Close()
		
		isclosedincode = False
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmdCancel_MouseDown", False, True)
		If isclosedincode = True Then form_closed_in_code = False
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click

        On Error GoTo ErrHandler
        Dim iscloseincode As Boolean
        iscloseincode = True
        ' Same close path as the MouseDown handler, with the flag cleared again on error.
        form_closed_in_code = True

        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()

        iscloseincode = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
        If iscloseincode = True Then form_closed_in_code = False

    End Sub

    Private Sub cmdcreatfolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcreatfolder.Click

        On Error GoTo ErrHandler

        Dim VData As String
        Dim invalid As String
        VData = InputBox("Enter Folder name which you want to create", "Folder creation")

        ' These are characters not allowed in folder names. Because the second achpres result is
        ' used as Mid's start position, the message receives the single offending character.
        invalid = "\/:*?<>|"""
        Dim fl_olo As Byte

        If achpres(VData, invalid, fl_olo) > 0 Then
            MsgWelrezo("167", "charfolder", Mid(VData, achpres(VData, "\/:*?<>|""", 0), 1), "")
            Exit Sub
        End If

        ' A blank or whitespace-only name, including an empty result from a cancelled InputBox,
        ' creates nothing.
        If Len(Trim(VData)) = 0 Then Exit Sub

        fs = New Scripting.FileSystemObjectClass ' Create a FileSystemObject instance.
        If Not fs.FolderExists(dirpath.Path & "\" & VData) Then
            ' A separator is added only when the path lacks one: "C:\Work" with "Data" gives
            ' "C:\Work\Data", and "C:\" gives "C:\Data". The browser then moves into the new
            ' folder. An existing folder leaves everything unchanged.
            If Mid(dirpath.Path, Len(dirpath.Path), 1) <> "\" Then
                fs.CreateFolder(dirpath.Path & "\" & VData)
                dirpath.Path = dirpath.Path & "\" & VData
            Else
                fs.CreateFolder(dirpath.Path & VData)
                dirpath.Path = dirpath.Path & VData
            End If
        End If


        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdcreatfolder_Click", False, True)
    End Sub


End Class
