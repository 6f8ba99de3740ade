' Handles the OK button of the options form: it checks and normalises the typed data path, decides
' whether a path change needs a program restart, a confirmed in-place transfer or no transfer,
' then saves the template, default year, default status and auto-repair settings. Control runs top
' to bottom through validation, normalisation, server-type checks, the transfer block and the
' settings save, and any branch can leave early through Exit Sub. Form-level state (Old_Data_Path,
' data_path_change_flag, ShowOptionWindowForDP, isTempDP) chooses the branches, while EndPrgFor
' and MDIItax.Tag carry the new path out when the form closes for a restart. Every runtime error
' goes to err_exit, which resets the transfer flag and the buttons.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ADODB
Imports System.Linq
Imports Microsoft.VisualBasic.FileIO.FileSystem
#End Region

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

#Region "CmdOk_Click"
    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click

        ' Errors go to err_exit, so any failing file, folder or grid call below ends the click
        ' with both buttons enabled again and the error logged.
        On Error GoTo err_exit
        ' fs must be assigned here before any of the folder and path checks below use it.
        fs = New Scripting.FileSystemObjectClass

#Region "Variables"

        Dim path1 As String
        Dim wrch3 As String
        Dim wrch1 As String
        Dim wrch2 As String
        Dim wrch As String
        Dim rd1 As String

        Dim vnretval As String
        Dim vncurrdp As String
        Dim i As Byte
        Dim j As Byte
        Dim ResultServer1 As Byte
        Dim t4 As Byte
        Dim temp_Var As Byte
        Dim Target_Path_Server_Type As Byte
        Dim Src_Path_Server_Type As Byte
        Dim Src_path_more_than_1_DP_User As Byte
        Dim obj_frmmain As frmmain
        Dim isSharedGuy As Boolean
        Dim tempwriteflag As Boolean
        Dim last_backslash_loc As Integer
        Dim jk As Integer
        Dim ldptarget As Boolean

        Dim lSrc_DPU_File As Boolean

        Dim tempSource As String
        Dim lGSTSoftware As Boolean

        Dim Result_M As MsgBoxResult
        Dim vlfilepath As String
        Dim IsFromCancelClick As Boolean = False

#End Region

#Region "Check Multiuser Path"

        Dim vnretfilenames() As String

#End Region

#Region "Variables for reading Comp Info"

        Dim lArrayList As Collection
        Dim line_Write_A As String
        Dim isReadonly As Boolean
        Dim Start_Path_Out_Flag As Boolean = False

#End Region

        ' The typed folder must already exist; the drive-root case further down is the only place
        ' where folders are created for the user. Tab 0 is selected first so the path box is
        ' visible when it takes focus.
        If Not fs.FolderExists((txtdatapath.Text)) Then

            SSTaboption.SelectedIndex = 0

            rd1 = "1191"

            MsgWelrezo(rd1, "", "", "")


            txtdatapath.Focus()

            txtdatapath.SelectionLength = 0

            Exit Sub
        End If

        Dim ppath As String
        ppath = txtdatapath.Text

        ' A read-only target is rejected. The message gets the pipe-free placeholder name
        ' "folderpath" and the typed path as its value.
        If read_only_check(ppath) = True Then

            rd1 = "1461"
            wrch1 = ("folderpath")
            wrch2 = txtdatapath.Text

            MsgWelrezo(rd1, wrch1, wrch2, "")

            txtdatapath.Focus()

            txtdatapath.SelectionLength = 0

            Exit Sub
        End If
        ' The drive check runs only when the path was marked as changed. A failure returns before
        ' Cmdok is disabled, so the button needs no restoring.
        If data_path_change_flag = True Then
            If IsDataPathDriveOk() = False Then
                Exit Sub
            End If
        End If

        ' line_Write_A first holds the product word used in the close-file prompts further down.
        ' It is reused later for grid values read back by CheckGridChanges.
        If GST_Software = 0 Then
            line_Write_A = "CA-ERP"
        Else
            line_Write_A = "GST"
        End If
        ' When the form was not opened just to pick a data path, CompInfo data is loaded into the
        ' user-info grid (0) and the server-settings grid (1). The change checks and the saves
        ' near the end read these two grids.
        If ShowOptionWindowForDP = False Then
            LoadCompInfoFileToGrid(MDIItax.Msfg_UserInfo, 0)
            LoadCompInfoFileToGrid(MDIItax.Msfg_ServerSetting, 1)
        End If

        ' Disabled to block a second click while the long checks and the transfer run. Each early
        ' exit that leaves the form open enables it again.
        Cmdok.Enabled = False

        isReadonly = True

        ' Early guard. When the path differs from the old one, the old folder is non-empty and the
        ' new path lies inside it, the path is reset to Old_Data_Path and fully selected. This
        ' happens when Check_DestPath_Within_SrcPath returns True and temp_Var is 0 afterwards.
        If (UCase(Old_Data_Path) <> UCase(txtdatapath.Text)) Then
            If (fs.FolderExists(Old_Data_Path) = True) Then
                If (fs.GetFolder(Old_Data_Path).Size <> 0) Then
                    If (Check_DestPath_Within_SrcPath(Old_Data_Path, txtdatapath.Text, True, temp_Var) = True) Then
                        If temp_Var = 0 Then
                            wrch3 = "1017"
                            MsgWelrezo(wrch3, "", "", "")
                            txtdatapath.Text = Old_Data_Path
                            SSTaboption.SelectedIndex = 0
                            txtdatapath.SelectionStart = 0
                            txtdatapath.SelectionLength = Len(txtdatapath.Text)
                            txtdatapath.Focus()
                            cmdcancel.Enabled = True
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        Dim l_CmdOk_click As String

        l_CmdOk_click = "TOOLS_OPTIONS"
        Dim l_Arg As Boolean = True

        ' The result of this first call (argument True) is kept in lGSTSoftware. It picks which of
        ' the two branch families below is used once the target already holds DPUsers.txt.
        If CanEditInserverCopy(l_CmdOk_click, l_Arg) = False Then
            lGSTSoftware = False
        Else
            lGSTSoftware = True
        End If
        ' Gets the data folder name used for every path match below, and falls back to "Tax Data"
        ' when blank.
        vncurrdp = ChkFor_TAXDATA_folder(txtdatapath.Text)

        If Trim(vncurrdp) = "" Then
            vncurrdp = "Tax Data"
        End If


        ' jk is the length of a bare drive root. For "D:\" GetDriveName gives "D:", so jk = 2 + 1
        ' = 3 and Len("D:\") = 3 matches. A UNC share has no colon, so jk is just the length of
        ' the share name.
        If InStr(1, txtdatapath.Text, ":", vbBinaryCompare) > 0 Then
            jk = Len(fs.GetDriveName(txtdatapath.Text)) + 1
        Else
            jk = (Len(fs.GetDriveName(txtdatapath.Text)))
        End If

        ' Data is never kept at a drive root. Welrezo_Data and then Tax Data are appended and
        ' created, e.g. "D:\" becomes "D:\Welrezo_Data\Tax Data".
        If Len(txtdatapath.Text) = jk Then      ' if drive was selected
            ' Welrezo_Data is added only when neither it nor the data folder name already appears
            ' in the text. The next If then adds the data folder itself.
            If (InStr(1, txtdatapath.Text, "\Welrezo_Data", CompareMethod.Text) = 0) And (InStr(1, txtdatapath.Text, "\" & vncurrdp, CompareMethod.Text) = 0) Then
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "Welrezo_Data")
                If (fs.FolderExists(txtdatapath.Text) = False) Then
                    fs.CreateFolder((txtdatapath.Text))
                End If
            End If

            If (InStr(1, txtdatapath.Text, "\" & vncurrdp, CompareMethod.Text) = 0) Then
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "Tax Data")
                vncurrdp = "Tax Data"
                If (fs.FolderExists(txtdatapath.Text) = False) Then
                    fs.CreateFolder((txtdatapath.Text))
                End If
            Else
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "Welrezo_Data")
                If (fs.FolderExists(txtdatapath.Text) = False) Then
                    fs.CreateFolder((txtdatapath.Text))
                End If
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "Tax Data")
                vncurrdp = "Tax Data"
                If (fs.FolderExists(txtdatapath.Text) = False) Then
                    fs.CreateFolder((txtdatapath.Text))
                End If
            End If
        End If


        ' Runs only when the new path is not inside the old one and the data folder name is
        ' followed by further subfolders. t4 becomes 1 when those subfolders sit under
        ' Welrezo_Data\<data folder>\, or when the last folder name is not the data folder name.
        If (Check_DestPath_Within_SrcPath(Old_Data_Path, txtdatapath.Text, True, 0) = False) Then
            If (InStr(1, txtdatapath.Text, "\" & vncurrdp & "\", CompareMethod.Text) > 0) Then

                If (InStr(1, txtdatapath.Text, "\Welrezo_Data\" & vncurrdp & "\", CompareMethod.Text) > 0) Then
                    t4 = 1
                Else

                    If (UCase(Trim(GetFolderName(txtdatapath.Text))) <> UCase(vncurrdp)) Then
                        t4 = 1
                    End If
                End If

                If (t4 = 1) Then
                    ' Trims everything after the data folder name. For example,
                    ' "D:\Welrezo_Data\Tax Data\Sub" becomes "D:\Welrezo_Data\Tax Data". The
                    ' text is left as typed when the trimmed path equals Old_Data_Path.
                    last_backslash_loc = InStr(1, txtdatapath.Text, "\" & vncurrdp & "\", CompareMethod.Text)
                    If (last_backslash_loc > 0) Then
                        If Mid(txtdatapath.Text, 1, (last_backslash_loc - 1)) & "\" & vncurrdp = Old_Data_Path Then

                        Else
                            txtdatapath.Text = Mid(txtdatapath.Text, 1, (last_backslash_loc - 1)) & "\" & vncurrdp
                        End If
                    End If
                End If
            End If
        End If

        ' Last normalisation when the path still does not end in the data folder name. With "Tax
        ' Data" present and no OtherData, the path moves into "Tax Data". With neither present,
        ' "Tax Data" is created and used, so "E:\Data" becomes "E:\Data\Tax Data". With OtherData
        ' present, the path stays as typed.
        If (UCase(Trim(GetFolderName(txtdatapath.Text))) <> UCase(vncurrdp)) Then
            If (fs.FolderExists((txtdatapath.Text & "\Tax Data"))) And (fs.FolderExists((txtdatapath.Text & "\OtherData")) = False) Then
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "\Tax Data")
            ElseIf (fs.FolderExists((txtdatapath.Text & "\Tax Data")) = False) And (fs.FolderExists((txtdatapath.Text & "\OtherData")) = False) Then
                txtdatapath.Text = fs.BuildPath(txtdatapath.Text, "\Tax Data")
                If fs.FolderExists((txtdatapath.Text)) = False Then
                    fs.CreateFolder((txtdatapath.Text))
                End If
            End If
        End If

        ' Server-type checks apply only to a changed path whose target already holds
        ' OtherData\DPUsers.txt. Both the target and the old path are read from their
        ' ServerSettings.txt into the two type bytes.
        If (UCase(Old_Data_Path) <> UCase(txtdatapath.Text)) Then
            If fs.FileExists(txtdatapath.Text & "\OtherData\DPUsers.txt") = True Then
                ChkTargetPathServerType(txtdatapath.Text & "\OtherData\ServerSettings.txt", Target_Path_Server_Type)
                ChkTargetPathServerType(Old_Data_Path & "\OtherData\ServerSettings.txt", Src_Path_Server_Type)

                ' A target of type 1 or 3 is refused (message 1348) when the source is type 2, or
                ' when the source is type 1 and the target is type 3. A type-3 source is refused
                ' only when DataPathUsedByAnotherServer reports the target in use.
                If Target_Path_Server_Type = 1 Or Target_Path_Server_Type = 3 Then

                    If Src_Path_Server_Type = 3 Then
                        If DataPathUsedByAnotherServer(txtdatapath.Text, False) Then
                            rd1 = "1348"
                            MsgWelrezo(rd1, "", "", "")
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                    ElseIf Src_Path_Server_Type = 2 Then

                        ' *** Data path is in use (or previously used) by a server
                        rd1 = "1348"
                        MsgWelrezo(rd1, "", "", "")
                        Cmdok.Enabled = True
                        Exit Sub

                    ElseIf Src_Path_Server_Type = 1 Then

                        If Target_Path_Server_Type = 3 Then

                            ' *** Data path is in use (or previously used) by a server
                            rd1 = "1348"
                            MsgWelrezo(rd1, "", "", "")
                            Cmdok.Enabled = True
                            Exit Sub

                        End If
                    End If

                Else

                    ' For any other target type, only a type-2 target with a type-3 source can be
                    ' refused here, with message 1347 when the target is used by another server.
                    If Target_Path_Server_Type = 2 Then
                        If Src_Path_Server_Type = 3 Then
                            If DataPathUsedByAnotherServer(txtdatapath.Text, False) Then
                                rd1 = "1347"
                                MsgWelrezo(rd1, "", "", "")
                                Cmdok.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If

                End If

                ' ResultServer1 is a Byte that starts at 0. In this branch it becomes 2 (restart
                ' needed) only for source type 0 or 2 with a target type not below the source. For
                ' example, source 2 with target 2 gives 2, while source 2 with target 1 stays 0
                ' and must pass CanEditInserverCopy(False).
                If Not lGSTSoftware Then

                    If Src_Path_Server_Type = 0 Or Src_Path_Server_Type = 2 Then
                        If Not Target_Path_Server_Type < Src_Path_Server_Type Then
                            ResultServer1 = 2
                        End If
                    End If

                    If ResultServer1 <> 2 Then
                        Dim l_CmdOk_click1 As String
                        l_CmdOk_click1 = "TOOLS_OPTIONS"
                        Dim l_Arg1 As Boolean = False
                        If CanEditInserverCopy(l_CmdOk_click1, l_Arg1) = False Then
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                    End If
                Else

                    ' With lGSTSoftware set, ResultServer1 is 1 (transfer in place). Message 1217
                    ' is asked only for power-user mode 2, a source with more than one DP user and
                    ' no server licence, and it sets lSrc_DPU_File so the later 1218 question is
                    ' skipped.
                    ResultServer1 = 1

                    If PowerUserLoggedIn_ForAll = 2 Then

                        If (morethan1DPuserExists(Old_Data_Path) = True And IsServerLic = 0) Then
                            lSrc_DPU_File = True
                            wrch3 = "1217"
                            wrch1 = "CURR_DP|NEW_DP"
                            wrch2 = Old_Data_Path & "|" & txtdatapath.Text
                            wrch = ""
                            If MsgWelrezo(wrch3, wrch1, wrch2, wrch) = MsgBoxResult.No Then
                                Cmdok.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If

                    ' A source type below the target type marks the transfer so that all file
                    ' settings are reloaded and the program restarts after the transfer.
                    If Src_Path_Server_Type < Target_Path_Server_Type Then
                        Src_path_more_than_1_DP_User = 1
                    End If

                End If

            Else

                ' Target has no DPUsers.txt. Without lGSTSoftware, a missing server licence means
                ' restart (3); otherwise CanEditInserverCopy(False) must allow the change.
                If Not lGSTSoftware Then

                    If IsServerLic = 0 Then
                        ResultServer1 = 3
                    Else

                        Dim l_CmdOk_click1 As String

                        l_CmdOk_click1 = "TOOLS_OPTIONS"
                        Dim l_Arg1 As Boolean = False
                        If CanEditInserverCopy(l_CmdOk_click1, l_Arg1) = False Then
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                    End If
                Else
                    ' lSrc_DPU_File is set here, so the later 1218 confirmation never shows in
                    ' this branch. In message 1219, Cancel aborts, No switches to restart mode 3,
                    ' and Yes keeps the in-place transfer.
                    ResultServer1 = 1
                    lSrc_DPU_File = True
                    If PowerUserLoggedIn_ForAll = 2 Then

                        If (morethan1DPuserExists(Old_Data_Path) = True And IsServerLic = 0) Then
                            wrch3 = "1219"
                            wrch1 = "CURR_DP|NEW_DP"
                            wrch2 = Old_Data_Path & "|" & txtdatapath.Text
                            wrch = ""
                            Result_M = MsgWelrezo(wrch3, wrch1, wrch2, wrch)
                            If Result_M = MsgBoxResult.Cancel Then
                                Cmdok.Enabled = True
                                Exit Sub
                            ElseIf Result_M = MsgBoxResult.No Then
                                ResultServer1 = 3
                            End If
                        End If
                    End If
                End If

            End If

            ' Restart path. An open file is closed first, and newselect returning 1 aborts. Then,
            ' for a new path outside the old one, the path is announced, stored in MDIItax.Tag and
            ' EndPrgFor is set to 5 or 6 before the form closes.
            If ResultServer1 = 2 Or ResultServer1 = 3 Then

                If ShowOptionWindowForDP = False Then
                    obj_frmmain = frmmain
                    tempwriteflag = False
                    isSharedGuy = False
                    If obj_frmmain.newselect(isSharedGuy, tempwriteflag, "To change data path, software needs to close the " & line_Write_A & " file which is kept open." & vbCrLf & vbCrLf & "Do you want to save the changes you made? ") = 1 Then
                        Cmdok.Enabled = True
                        Exit Sub
                    End If
                End If

                If (UCase(Old_Data_Path) <> UCase(txtdatapath.Text)) Then
                    If (Check_DestPath_Within_SrcPath(Old_Data_Path, txtdatapath.Text, True, 0) = False) Then

                        wrch3 = "1212"
                        wrch1 = "NewDP"
                        wrch2 = txtdatapath.Text
                        wrch = ""
                        MsgWelrezo(wrch3, wrch1, wrch2, wrch)

                        MDIItax.Tag = txtdatapath.Text

                        If ResultServer1 = 2 Then

                            EndPrgFor = 5

                        ElseIf ResultServer1 = 3 Then

                            EndPrgFor = 6

                        End If

                        'to unload form
                        IsFromCancelClick = True

                        ' form_closed_in_code marks the close as coming from code, and
                        ' IsFromCancelClick lets err_exit undo that mark if Close fails.
                        form_closed_in_code = True
                        ' AvoidfrmActivated is 1 only around the Select call and is back to 0
                        ' before Close runs.
                        AvoidfrmActivated = 1
                        If Me.IsHandleCreated = True Then
                        Else
                            Me.Select()
                        End If
                        AvoidfrmActivated = 0

                        Me.Close()

                        IsFromCancelClick = False
                        Exit Sub
                    End If
                End If

            ElseIf ResultServer1 = 1 Then
                ' In-place transfer: unless the path is temporary, an existing old folder needs
                ' confirmation 1218. That confirmation was skipped when a DP-user message was
                ' already answered.
                If Not isTempDP = 1 Then
                    If (fs.FolderExists((Old_Data_Path)) = True) Then
                        If Not lSrc_DPU_File Then
                            rd1 = "1218"
                            wrch1 = "CURR_DP|NEW_DP"
                            wrch2 = Old_Data_Path & "|" & txtdatapath.Text
                            wrch = ""
                            If MsgWelrezo(rd1, wrch1, wrch2, wrch) = MsgBoxResult.No Then
                                Cmdok.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If

                End If
            End If

        End If

        'check for block existing for the status/AY.
        If ShowOptionWindowForDP = False Then
            ' A status or assessment-year block returns to tab 1 before anything is saved or
            ' moved.
            If stat_as_yr_block(cmbStatus.Text, cmbassementyeardata.Text, False) = True Then
                SSTaboption.SelectedIndex = 1
                cmbStatus.Focus()
                Cmdok.Enabled = True
                Exit Sub
            End If
        End If

        ' From here on, the path-change work runs only when the path change flag is set. i = 1
        ' marks that the settings files must be written at the end, whatever the grid comparisons
        ' find.
        If data_path_change_flag = True Then

            If ShowOptionWindowForDP = False Then
                obj_frmmain = frmmain
                tempwriteflag = False
                isSharedGuy = False

                If obj_frmmain.newselect(tempwriteflag, isSharedGuy, "To change data path, software needs to close the " & line_Write_A & " file which is kept open." & vbCrLf & vbCrLf & "Do you want to save the changes you made? ") = 1 Then
                    Cmdok.Enabled = True
                    Exit Sub
                End If
            End If

            cmdcancel.Enabled = False
            i = 1

            ldptarget = True

            ' ldptarget stays True only for a real move: a different path that is not inside a
            ' non-empty old folder. The same path, compared without case, sets it False and skips
            ' the transfer.
            If (UCase(Old_Data_Path) <> UCase(txtdatapath.Text)) Then
                If (fs.FolderExists((Old_Data_Path)) = True) Then
                    If (fs.GetFolder(Old_Data_Path).Size <> 0) Then
                        If Check_DestPath_Within_SrcPath(Old_Data_Path, txtdatapath.Text, False, 0) = True Then
                            If txtdatapath.Text <> Old_Data_Path Then
                                wrch3 = "1017"
                                MsgWelrezo(wrch3, "", "", "")
                                txtdatapath.Text = Old_Data_Path
                                SSTaboption.SelectedIndex = 0
                                txtdatapath.SelectionStart = 0
                                txtdatapath.SelectionLength = Len(txtdatapath.Text)
                                txtdatapath.Focus()
                                cmdcancel.Enabled = True
                                Cmdok.Enabled = True
                                Exit Sub
                            Else
                                ldptarget = False

                            End If

                        End If
                    End If
                End If
            Else
                ldptarget = False
            End If

            If ldptarget = True Then
                pb.Visible = True

                ' The progress bar advances once before and once after the busy and merge checks.
                ' Either check can abort with the bar hidden again.
                IncrmtProgressBar(pb, 1, Nothing)

                If Not isTempDP = 1 Then
                    If (fs.FolderExists((Old_Data_Path))) = True Then
                        If DataPathBusy(txtdatapath.Text, Old_Data_Path) = True Then
                            pb.Visible = False
                            cmdcancel.Enabled = True
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                        If Not ChkAndContinueDPMerge(Old_Data_Path, txtdatapath.Text) Then
                            pb.Visible = False
                            cmdcancel.Enabled = True
                            Cmdok.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If

                IncrmtProgressBar(pb, 1, Nothing)

                ' Closes lock file slot 11 when it is open and deletes the old path's
                ' ConViewOptionsLock.txt before the data moves.
                If ShowOptionWindowForDP = False Then
                    If ifreeLockfile(11) <> 0 Then
                        FileClose(ifreeLockfile(11))
                    End If
                    Call DeleteFileNew(Old_Data_Path & "\OtherData\ConViewOptionsLock.txt", "Form_QueryUnload-frmoptions", "")
                End If

                ' A temporary path whose old folder is gone gets no transfer. OtherData is created
                ' at the new path and the program is set to restart with EndPrgFor 5.
                If (fs.FolderExists((Old_Data_Path)) = False And isTempDP = 1) Then
                    If (fs.FolderExists((txtdatapath.Text & "\OtherData")) = False) Then

                        wrch3 = "1212"
                        wrch1 = "NewDP"
                        wrch2 = txtdatapath.Text
                        wrch = ""
                        MsgWelrezo(wrch3, wrch1, wrch2, wrch)

                        MDIItax.Tag = txtdatapath.Text

                        check_folder_create_if_not(txtdatapath.Text & "\OtherData", True, "Nothing")

                        EndPrgFor = 5
                        'to unload form

                        IsFromCancelClick = True

                        form_closed_in_code = True
                        AvoidfrmActivated = 1
                        If Me.IsHandleCreated = True Then
                        Else
                            Me.Select()
                        End If
                        AvoidfrmActivated = 0

                        Me.Close()

                        IsFromCancelClick = False

                        Exit Sub
                    End If
                End If

                ' When datapathsetting fails, RenametempCommonMisBack is called with False and
                ' then True before the user is sent back to the path box, and nothing is saved.
                If datapathsetting(txtdatapath.Text, AssYear, False) = False Then
                    If ShowOptionWindowForDP = False Then
                        RenametempCommonMisBack(Old_Data_Path, txtdatapath.Text, False)
                    End If
                    If ShowOptionWindowForDP = False Then
                        RenametempCommonMisBack(Old_Data_Path, txtdatapath.Text, True)
                    End If
                    pb.Visible = False
                    SSTaboption.SelectedIndex = 0
                    txtdatapath.SelectionStart = 0
                    txtdatapath.SelectionLength = Len(txtdatapath.Text)
                    txtdatapath.Focus()
                    cmdcancel.Enabled = True
                    Cmdok.Enabled = True
                    Exit Sub
                End If

                If BigFirmLic = 0 Then
                    If Not (UCase(Trim(Old_Data_Path)) = UCase(Trim(txtdatapath.Text))) And Not (Trim(Old_Data_Path) = "") Then
                        If ispathalreadyshared(Old_Data_Path) Then
                            ' The parent of the new data folder is shared, e.g. "D:\Welrezo_Data"
                            ' for "D:\Welrezo_Data\Tax Data". This runs only when the old path
                            ' was shared and BigFirmLic is 0.
                            vlfilepath = fs.GetParentFolderName(txtdatapath.Text)
                            checkandsharefolder(vlfilepath, "data path", True, False)
                        End If
                    End If
                End If

                ' ShowOptionWindowForDP is numeric here; False compares as 0, so mode 2 saves with
                ' a second argument of False and every other mode saves with True.
                If (ShowOptionWindowForDP = 2) Then
                    save_Data_Path(False, False)
                Else
                    save_Data_Path(False, True)
                End If

                NewDpGiven = True

                ' The transfer runs only in normal mode. DP_Transfering is True just for its
                ' duration, and err_exit clears it if the transfer raises.
                If (ShowOptionWindowForDP = False) Then
                    DP_Transfering = True
                    transfer_to_new_datapath(Old_Data_Path, txtdatapath.Text, pb, True, Src_path_more_than_1_DP_User)
                    DP_Transfering = False
                    RenametempCommonMisBack(Old_Data_Path, txtdatapath.Text, False)
                    RenametempCommonMisBack(Old_Data_Path, txtdatapath.Text, True)
                End If
                cmdcancel.Enabled = True

                ' Repair task 56 runs after every move, whether or not the transfer ran in this
                ' mode.
                saral_repair(56, Me, "Add Welrezo Datapath to Trust Location of MS Office", "NO", False, False, False)

                ' In GST mode the GstData path is rebuilt from data_folder_path, which is read
                ' after save_Data_Path has run.
                If GST_Software = 1 Then
                    GSTdata_folder_path = fs.BuildPath(data_folder_path, "\GstData")
                End If

                ' Set earlier when the source server type was below the target's. Settings are
                ' reloaded and the program restarts through EndPrgFor 5 instead of returning to
                ' the form.
                If Src_path_more_than_1_DP_User = 1 Then
                    ReloadAllFileSettings(frmmain.MsfgInter(0))
                    MDIItax.Tag = txtdatapath.Text
                    'to unload form
                    EndPrgFor = 5
                    IsFromCancelClick = True

                    form_closed_in_code = True
                    AvoidfrmActivated = 1
                    If Me.IsHandleCreated = True Then
                    Else
                        Me.Select()
                    End If
                    AvoidfrmActivated = 0

                    Me.Close()

                    IsFromCancelClick = False
                    Exit Sub
                End If
            Else
                ' No move is needed, but a temporary path still gets its OtherData folder.
                If (isTempDP = 1 And Not (fs.FolderExists((txtdatapath.Text & "\OtherData")) = True)) Then
                    check_folder_create_if_not(txtdatapath.Text & "\OtherData", True, "Nothing")
                End If
            End If
        End If

        ' In data-path-only modes (any value above 0) the form closes here. The template, year,
        ' status and repair settings below are then left unsaved.
        If ShowOptionWindowForDP > 0 Then

            Cmdok.Enabled = True
            IsFromCancelClick = True

            form_closed_in_code = True
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = True Then
            Else
                Me.Select()
            End If
            AvoidfrmActivated = 0

            Me.Close()

            IsFromCancelClick = False
            Exit Sub
        End If

        tempset()

        ' When no path change set i, each setting is compared with its stored grid value. The
        ' first difference sets i to 1, and later checks are skipped. tempsetting is compared
        ' after tempset has run.
        If i = 0 Then
            tempSource = "Template_Settings"

            line_Write_A = CheckGridChanges(MDIItax.Msfg_UserInfo, tempSource, 1)
            If line_Write_A <> tempsetting Then
                i = 1
            End If
        End If
        SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "Template_Settings", tempsetting, "", Nothing, True, False, False)

        If i = 0 Then

            If GST_Software = 1 Then
                tempSource = "DefaultAYGSTNew"
                line_Write_A = CheckGridChanges(MDIItax.Msfg_ServerSetting, tempSource, 1)
            Else
                tempSource = "DefaultAY"
                line_Write_A = CheckGridChanges(MDIItax.Msfg_ServerSetting, tempSource, 1)
            End If
            If line_Write_A <> cmbassementyeardata.Text Then
                i = 1
            End If
        End If

        If GST_Software = 1 Then
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", cmbassementyeardata.Text, "", Nothing, True, False, False)
        Else
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", cmbassementyeardata.Text, "", Nothing, True, False, False)
        End If

        ' The stored status is the code from get_status_name. The status text is added with a "?"
        ' prefix in the collection, and the menu tag keeps "code?text".
        vnretval = get_status_name(cmbStatus.Text, True)

        lArrayList = New Collection
        If GST_Software = 0 Then
            If i = 0 Then
                tempSource = "DefaultStatus"
                line_Write_A = CheckGridChanges(MDIItax.Msfg_ServerSetting, tempSource, 4)
                If line_Write_A <> cmbStatus.Text Then
                    i = 1
                End If
            End If
            lArrayList.Add("?" & cmbStatus.Text)

            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", vnretval, "", lArrayList, True, False, False)
            frmmain.mnunew.Tag = vnretval & "?" & cmbStatus.Text

        End If
        ' Writes CompInfo (through GetFileOriginalPath) and ServerSettings.txt from the two grids.
        ' j makes sure message 1211 appears at most once when both writes fail.
        If i = 1 Then
            i = 0
            Start_Path_Out_Flag = False
            path1 = GetFileOriginalPath("CompInfo.txt", Start_Path_Out_Flag)
            If Not FileReadWrite(path1, False, 7, "", "WA", vnretfilenames, "", MDIItax.Msfg_UserInfo, "", "", True, False, "frmoptions_Cmdok_Click", False, Nothing) Then
                rd1 = "1211"
                MsgWelrezo(rd1, "", "", "")
                j = 1
            End If

            If Not FileReadWrite(data_folder_path & "\OtherData\ServerSettings.txt", False, 7, "", "WA", vnretfilenames, "", MDIItax.Msfg_ServerSetting, "", "", True, False, "frmoptions_Cmdok_Click1", False, Nothing) Then
                If j = 0 Then
                    rd1 = "1211"
                    MsgWelrezo(rd1, "", "", "")
                End If
            End If

        End If

        ' A checked box stores 2 and an unchecked box stores 1. AutoRepair_Option_Get(True) is
        ' then called with the new value.
        If ChKDisableRepair.CheckState = System.Windows.Forms.CheckState.Checked Then
            AutoRepairOption = 2
        Else
            AutoRepairOption = 1
        End If
        AutoRepair_Option_Get(True)

        Cmdok.Enabled = True

        IsFromCancelClick = True

        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = True Then
        Else
            Me.Select()
        End If
        AvoidfrmActivated = 0

        Me.Close()

        IsFromCancelClick = False
        Exit Sub
' Clears DP_Transfering and enables both buttons so a failed click never leaves the form locked or
' the transfer flag stuck.
err_exit:
        DP_Transfering = False
        Cmdok.Enabled = True
        cmdcancel.Enabled = True
        ' An error matching this number, or a description containing the read-only text, goes to
        ' repair task 7. All other errors are only logged.
        If Err.Number = -2147217911 Or InStr(1, Err.Description, "Database or object is read-only") > 0 Then
            saral_repair(7, Me, Err.Description & Space(10) & "FrmOptions_cmdOK_Click", "NO", False, False, False)
        Else
            msglog(Err.Description & Space(10) & "cmdOK_Click", False, True)
        End If

        ' IsFromCancelClick is True only during a close sequence, so an error raised by Close
        ' clears the closed-in-code mark again.
        If IsFromCancelClick = True Then
            form_closed_in_code = False
        End If

    End Sub
#End Region

End Class
