' Runs the activation and shutdown logic of the main MDI window. Activation refreshes frmmain only
' after loading is done and no suppression flag is set. Closing runs a chain of checks that can
' cancel it: a renewal prompt, a redirect of the close to an active child entry form, an open
' registration dialog, and a running browser window. If closeselect also lets the close go ahead,
' it saves state, closes files, starts a follow-up program chosen by EndPrgFor, and releases
' shared objects. EndPrgFor is reset at the normal end and in the error handler, but not on the
' early cancel exits.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports VB6 = Microsoft.VisualBasic.Compatibility
Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' These menu items are declared WithEvents so that handlers with Handles clauses elsewhere in
    ''' the class can bind to them.
    ''' </summary>
    Public WithEvents _mnuToolsOthers_7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_47 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnueproceeding_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnueproceeding_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnueproceeding_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnueproceeding_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuProcessingStatusArray_4 As System.Windows.Forms.ToolStripMenuItem
#End Region

    ''' <summary>
    ''' The guards return silently until both load flags are set. They also return while
    ''' AvoidfrmActivated is 1, which the closing code sets around frmTB.Select to stop this refresh
    ''' from firing.
    ''' </summary>
    Public Sub MDIItax_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated

        On Error GoTo errhandler
        If MDIItax_loadcompleted = 0 Then Exit Sub
        If Frmmain_Loaded = False Then Exit Sub
        If AvoidfrmActivated = 1 Then Exit Sub
        ' The frmmain refresh is skipped in hidden mode and while an automatic MIS recreate is
        ' continuing.
        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            frmmain.liknTextBoxAction()
        End If
        Exit Sub
errhandler:
        msglog(Err().Description + Space(10) + "MDIForm_Activate", False, True)
    End Sub

    ''' <summary>
    ''' This has no Handles clause, so it runs only where it is attached with AddHandler or called
    ''' directly. Cancel is kept in a local, and every exit path writes it back to eventArgs.Cancel.
    ''' </summary>
    Public Sub MDIItax_FormClosing_Event(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs)
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim retCmnd As String
        Dim SQLstr As String

        On Error GoTo errhandler
        Dim fout2 As New Scripting.FileSystemObject
        retCmnd = ""

        ' The renewal prompt is skipped for the file-locked error case with EndPrgFor 10, which is
        ' the VC_ERR relaunch path.
        If Not ((FileLockedByError = 1) And (EndPrgFor = 10)) Then
            If AutoRegIECon = 1 Then
                ' Renewal runs only when IsRenewal_applicable returns 2 and PendingRenewal.txt
                ' exists in curdir1.
                If IsRenewal_applicable(False, False) = 2 And fout2.FileExists(curdir1 & "\PendingRenewal.txt") Then
                    'eg: condition to not call auto-renewal after kill.
                    '//////// Code to show msg for Registration .............
                    If GST_Software = 1 And IsFirtsCopyOpen_gst = 1 Or GST_Software = 0 And IsFirtsCopyOpen_saral = 1 Then
                        ' Hidden mode and the EndPrgFor 8 relaunch both skip the registration
                        ' call.
                        If ExeRunningInHiddenMode = 0 And EndPrgFor <> 8 Then
                            CommonObj.autoreg_fromDll("MDIForm_QueryUnload,  Renewalreg" + Space(2) + "bWebIndex:" + CStr(bWebIndex))
                        End If
                    End If
                End If
            End If
        End If

        '///////// code to check for prev inhanced windows. if open dont allow to close application
        '//////////////////Check frmforms status///////////////////////////
        If CurActiveForm <> "" Then
            ' An active frmforms takes over the close. Pending text input is committed first, then
            ' OK is pressed in a child window, or toolbar item 1 outside one. The application
            ' close is cancelled, so the user must close again.
            If CurActiveForm = "FRMFORMS" Then
                If IsFormLoaded("frmforms", "") Then
                    Cancel = True
                    If frmforms.txtinput.Visible Then frmforms.txtinput_Leave(Nothing, New System.EventArgs())

                    If inchildwindow = True Then
                        ' called_from_code is set to 1 before the click so that picok_Click runs
                        ' as a programmatic call.
                        called_from_code = 1
                        frmforms.picok_Click(Nothing, New System.EventArgs())
                    ElseIf inchildwindow = False Then
                        frmforms.Toolbar3_ButtonClick(frmforms.Toolbar3.Items.Item(1), New System.EventArgs())

                    End If
                    eventArgs.Cancel = Cancel
                    Exit Sub

                End If

            ElseIf CurActiveForm = "FRMFBT" Then
                ' For frmfbt, non-GST always cancels. Under GST, a visible import panel is
                ' cancelled and the close stops, a child window gets OK and the close stops, and
                ' otherwise Picexit runs and the application close carries on.
                If IsFormLoaded("frmfbt", special_sw_name) Then
                    If GST_Software <> 1 Then
                        Cancel = True
                        If frmfbt.txtinput.Visible Then frmfbt.txtinput_Leave(Nothing, New System.EventArgs())

                        If inchildwindow = True Then
                            called_from_code = 1
                            frmfbt.picok_Click(Nothing, New System.EventArgs())
                        ElseIf inchildwindow = False Then
                            frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                            ' If CurActiveForm still reads FRMFBT after Picexit, the form did not
                            ' close, and this is only logged.
                            If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                                SpecialErrorMsgLog("FRMFBT not closed properly", "MDIItax_FormClosing_Event1", "", Nothing, True, False, False, False, -1)
                            End If
                        End If
                        eventArgs.Cancel = Cancel
                        Exit Sub

                    Else
                        If frmfbt.fragetimport.Visible Then
                            frmfbt.cmd_getcancel_click_event()
                            Cancel = True
                            eventArgs.Cancel = Cancel
                            Exit Sub
                        End If
                        If frmfbt.txtinput.Visible Then frmfbt.txtinput_Leave(Nothing, New System.EventArgs())
                        If inchildwindow = True Then
                            Cancel = True
                            called_from_code = 1
                            frmfbt.picok_Click(Nothing, New System.EventArgs())
                            eventArgs.Cancel = Cancel
                            Exit Sub
                        ElseIf inchildwindow = False Then
                            frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                            If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                                SpecialErrorMsgLog("FRMFBT not closed properly", "MDIItax_FormClosing_Event2", "", Nothing, True, False, False, False, -1)
                            End If
                        End If
                    End If
                End If
            ElseIf CurActiveForm = "FRMTB" Then
                If IsFormLoaded("frmTB", "") Then
                    Cancel = True
                    ' AvoidfrmActivated keeps MDIItax_Activated from refreshing frmmain while
                    ' frmTB is selected. It is cleared again before frmTB closes.
                    AvoidfrmActivated = 1
                    If frmTB.IsHandleCreated = False Then
                        frmTB.Select()
                    End If
                    AvoidfrmActivated = 0
                    frmTB.Close()
                    eventArgs.Cancel = Cancel
                    Exit Sub
                End If
            End If
        End If

        If Not (FileLockedByError = 1 And EndPrgFor = 10) Then
            ' When both registration forms are open and Show_Reg_fromDll returns True, the close
            ' is cancelled.
            If IsFormLoaded("FrmCr", "") = True And IsFormLoaded("frmenterregcode", "") = True Then
                If CommonObj.Show_Reg_fromDll = True Then
                    Cancel = True
                    eventArgs.Cancel = Cancel
                    Exit Sub
                End If
            End If

            '*************** prevent to close software if wingst opens in browse mode.
            eventArgs.Cancel = Cancel
            Dim xTitleOrProcName As String = ""
            Dim xNoOfChrome As Integer = Nothing, xCurWinHwnd As Integer = Nothing
            Dim xChkCurWindow As Byte = Nothing
            ' xChkCurWindow is set to 1 for the browser check. When the check finds a browser, a
            ' message is shown (1679 for GST, 1527 otherwise) and the close is cancelled.
            xChkCurWindow = 1
            If IsChromeBrowserExeRunning(xNoOfChrome, xTitleOrProcName, xCurWinHwnd, 0, xChkCurWindow) = True Then
                If GST_Software = 1 Then
                    MsgWelrezo("1679", "", "", "")
                Else
                    MsgWelrezo("1527", "", "", "")
                End If
                Cancel = True
                eventArgs.Cancel = Cancel
                Exit Sub
            End If
            '***************
        End If

        ' Under GST, the stored login user and password are blanked in the VB program-settings
        ' registry area under TelvaNix\GST.
        If GST_Software = 1 Then
            SaveSetting("TelvaNix", "GST", "wnusr", "")  'gstlogin
            SaveSetting("TelvaNix", "GST", "wnpw", "")
        End If

        ' Cancel is passed to closeselect and read again afterwards. Shutdown work goes ahead only
        ' if it is still False.
        closeselect(Cancel)
        If Cancel = False Then
            SystemDatestoreToFile()
            msglog("  Program closing time : " & Now, False, False)
            CloseSoftwareOpenCount()

            ' Resume Next stops a file that is already closed from jumping to errhandler. The
            ' fixed file numbers 255 and 254 are also closed before normal error handling is
            ' restored.
            On Error Resume Next 'To prevent "File already close" error
            If ifree_frstcopy_Lockfile > 0 Then
                FileSystem.FileClose(ifree_frstcopy_Lockfile)
                ifree_frstcopy_Lockfile = 0
            End If
            FileSystem.FileClose(255)
            FileSystem.FileClose(254)
            On Error GoTo errhandler

            ' EndPrgFor picks the follow-up action. 3 jumps straight to Closebody, and any
            ' unmatched value runs the message program and the update check.
            If EndPrgFor = 1 Then
                ' With CommandForFAQ equal to X, SQLstr becomes *#ST*#FORMATWIZ*#X*#. FormatWiz is
                ' started only when it is not already running.
                SQLstr = "*#ST" & "*#FORMATWIZ"
                SQLstr = SQLstr & "*#" & CommandForFAQ & "*#"
                If IsExeRunning("FormatWiz.exe", curdir1, 0, 0, False, False) = False Then
                    PrepareTxtFileForFormatOpt()
                    CheckAndShell(curdir1 & "\FormatWiz.exe", SQLstr, False, AppWinStyle.NormalFocus, -1, "")
                End If
            ElseIf (EndPrgFor = 2) And (RestorePndgFiles <> "") Then
                ' If EndPrgFor is 2 but RestorePndgFiles is empty, no branch up to 10 matches, so
                ' the Else branch runs the message program and the update check.
                RestoreOpenFile()
            ElseIf EndPrgFor = 3 Then
                GoTo Closebody
            ElseIf EndPrgFor = 5 Then
                ' Me.Tag holds the new data path. It is saved before telvanix.exe is relaunched
                ' with the SELF argument, which also carries the GST type under GST.
                data_folder_path = Me.Tag
                save_Data_Path(False, False)
                If GST_Software = 1 Then
                    'Code added for taxtype GST
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$GST|", False, AppWinStyle.NormalFocus, -1, "")
                Else
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*#", False, AppWinStyle.NormalFocus, -1, "")
                End If
            ElseIf EndPrgFor = 6 Then
                ' Case 6 also clears data from the all-user data area, creates OtherData, and
                ' builds MISMDBname there from the template database before saving the path and
                ' relaunching.
                deleteFileFromAllUserData()
                data_folder_path = Me.Tag
                CreateFolderRecursive(data_folder_path + "\OtherData")
                CreateDBByCopyingTemplateDB(data_folder_path & "\otherdata\" & MISMDBname, "")
                save_Data_Path(False, False)
                If GST_Software = 1 Then
                    'Code added for taxtype GST
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$GST|", False, AppWinStyle.NormalFocus, -1, "")
                Else
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*#", False, AppWinStyle.NormalFocus, -1, "")
                End If
            ElseIf EndPrgFor = 8 Then
                If GST_Software = 1 Then
                    ' The relaunch argument carries AssYear between #AsmntYr$ and the following |
                    ' so the restarted program can resume the MIS recreate.
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$AUTORESUMERECREATEMIS|#AsmntYr$" & AssYear & "|#Type$GST|", False, AppWinStyle.NormalFocus, -1, "")
                Else
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$AUTORESUMERECREATEMIS|#AsmntYr$" & AssYear & "|", False, AppWinStyle.NormalFocus, -1, "")
                End If

            ElseIf EndPrgFor = 9 Then
                ''for repairing mshTaxb.dll
                saral_repair(60, Me, "Re-install vbMHWb.dll" & Space(10) & "MDIForm_QueryUnload", "SHOW", False, False, False)
            ElseIf EndPrgFor = 10 Then
                If GST_Software = 1 Then
                    ' The current file path curfile is appended after the VC_ERR marker.
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$GST|#Type$VC_ERR|" & curfile, False, AppWinStyle.NormalFocus, -1, "")
                Else
                    CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Type$VC_ERR|" & curfile, False, AppWinStyle.NormalFocus, -1, "")
                End If
            Else
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "REF1", False, False) Then
                        frmmain.retCmndLineForWINWEBMSG(retCmnd, False, False, "", False, "")
                        CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", retCmnd, False, AppWinStyle.NormalFocus, -1, "")
                    End If
                Else
                    ' Hidden modes 4 and 8 skip the WinWebMsg launch. With setup option 2, the
                    ' launch instead depends on feature REF1.
                    If ExeRunningInHiddenMode <> 4 And ExeRunningInHiddenMode <> 8 Then '4=download rto utility file.
                        frmmain.retCmndLineForWINWEBMSG(retCmnd, False, False, "", False, "")
                        CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", retCmnd, False, AppWinStyle.NormalFocus, -1, "")
                    End If
                End If
                ' The update check runs only in this default branch.
                CommonUpdate.CheckForUpdate(1, True, 0, Nothing, 0)
            End If 'EndPrgFor = 1 Then


Closebody:
            ' Recordsets are released and loaded forms unloaded through CommonObj before the
            ' shared objects are dropped. Any later use of CommonObj or CommonUpdate would fail.
            unset_Recordset()
            CommonObj.unload_allloaded_form()
            CommonObj = Nothing
            CommonUpdate = Nothing
            frmmainclosingstarted = 2
        End If

        ' EndPrgFor is reset on the cancel-or-continue path, so a later close attempt starts with
        ' no follow-up action.
        EndPrgFor = 0
        ' welrezo_report.exe is killed on every non-error pass, including cancelled closes.
        CheckandKillExe("welrezo_report.exe", curdir1)
        ' A cancelled close still reaches this point after the kill above, which sets
        ' eventArgs.Cancel from Cancel.
        eventArgs.Cancel = Cancel
        Exit Sub

errhandler:
        ' Cancel keeps whatever value it had when the error occurred. If the error came before any
        ' check set it, the close goes ahead.
        EndPrgFor = 0
        msglog(Err().Description & Space(10) & "MDIForm_QueryUnload", False, True)
        eventArgs.Cancel = Cancel
        Exit Sub
    End Sub

    Private Sub shiftCurrentUserdataToNewDP()
        Dim remainingPath As String
        Dim newdatapath As String
        Dim chkValidFirst As Boolean
        Dim xUserDatapath As String
        On Error GoTo errhandler
        Dim filesystemfile As Scripting.FileSystemObject
        filesystemfile = New Scripting.FileSystemObject

        remainingPath = Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1)
        newdatapath = data_folder_path & "\UserData"
        xUserDatapath = filesystemfile.GetParentFolderName(Miscdb_Folder_Path)
        If filesystemfile.FolderExists(newdatapath & "\" & remainingPath) = False Then
            chkValidFirst = False
            copyFolderWithoutPBar(Miscdb_Folder_Path, newdatapath & "\" & remainingPath, chkValidFirst)
            ' The source is deleted only when chkValidFirst is still False after
            ' copyFolderWithoutPBar returns.
            If chkValidFirst = False Then
                deleteFolderwithoutPbar(Miscdb_Folder_Path)
            End If
        Else

        End If


        ' The old parent folder is removed only if its total size is 0. That is the case when it
        ' is empty or holds only empty files.
        If filesystemfile.GetFolder(xUserDatapath).Size = 0 Then
            filesystemfile.DeleteFolder(xUserDatapath, True)
        End If
        filesystemfile = Nothing
        Exit Sub
errhandler:
        msglog(Err().Description + Space(10) + "shiftCurrentUserdataToNewDP", False, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Closing ends the whole process with Application.Exit and End. The exception is full mode on
    ''' an OS string containing Windows 7, where the handler returns early.
    ''' </summary>
    Private Sub MDIItax_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' OS_Version is filled lazily, on the first close, if it is still empty.
            If OS_Version = "" Then get_OS_Version("")
            If fullmode = True AndAlso InStr(1, OS_Version, "Windows 7", vbTextCompare) > 0 Then Exit Sub
            System.Windows.Forms.Application.Exit()
            End
        Catch ex As Exception
            msglog(Err().Description & Space(10) & "MDIItax_FormClosed", False, True)
        End Try
    End Sub
End Class
