' Routes the main window's Tools and Views menu commands to their actions by the clicked item's
' Tag string. A Tools click records a trace marker in proc_stack and passes the item's Tag to
' mnusubtools_Click_event, which opens modal dialogs, starts helper programs or forwards to other
' menu handlers. mnusubviews_Click copies its item's Tag into MDIItax.mnuview.Tag before
' dispatching, so that tag is still there after the click. Each handler catches its own errors and
' logs them with msglog and the handler's name rather than passing them on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public Sub mnusubtools_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' Adds a marker to the shared proc_stack trail before dispatching. Nothing here removes it
        ' on exit.
        proc_stack = proc_stack & ">d"

        ' The action depends only on the menu item's Tag string, not on Index, so renaming a Tag
        ' breaks its case below.
        Call mnusubtools_Click_event(CStr(MDIItax.mnusubtools(Index).Tag))

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnusubtools_Click", False, True)
    End Sub
    Public Sub mnusubtools_Click_event(ByRef strtag As String)
        On Error GoTo ErrHandler
        Select Case strtag
            Case "STATUS_ASSTYEAR"
                If GST_Software = 1 Then
                    ' When the FBT form is active, the first Picexit_Click closes its grid if that
                    ' grid is showing, and the second closes the form. If the form is still active
                    ' afterwards, the close did not happen and the command is abandoned.
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then frmfbt.Picexit_Click(Nothing, New EventArgs())
                        frmfbt.Picexit_Click(Nothing, New EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If
                ' A result of 0 from valid_formula_proces cancels the year change before the
                ' dialog opens.
                If valid_formula_proces() = 0 Then Exit Sub
                frmassessmentyearchange.ShowDialog()
                ' After each modal dialog in this method, the form is disposed only if it is no
                ' longer loaded. The same instance is then not reused while it is still open.
                If IsFormLoaded("frmassessmentyearchange") = False Then frmassessmentyearchange.Dispose()
                If GST_Software = 1 Then
                    ' After a year change, focus goes back to the empty name field. Field 11 is
                    ' used in GST mode and field 0 otherwise, and only when not in full mode.
                    If Trim(txtname(11).Text) = "" And fullmode = False Then
                        txtname(11).Focus()
                        txtname(11).SelectionLength = 0
                    End If
                Else
                    If Trim(txtname(0).Text) = "" And fullmode = False Then
                        txtname(0).Focus()
                        txtname(0).SelectionLength = 0
                    End If
                End If
                ' Writes the form's fields into msfg1 first, so the permanent-info view that is
                ' reopened next works from current values.
                If PrevYear_PermInfo_Loaded = 1 Then
                    formtogrid(Me, msfg1, -1, -1)
                    Call mnusubviews_Click_event("PERMANENT INFO")
                End If
            Case "OPTIONS", "CHANGDATAPATH"
                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then frmfbt.Picexit_Click(Nothing, New EventArgs())
                        frmfbt.Picexit_Click(Nothing, New EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If
                temptabno = 0
                frmOptions.ShowDialog()
                If IsFormLoaded("frmOptions") = False Then frmOptions.Dispose()

                ' An EndPrgFor of 5 or 6 left set after the options dialog closes the whole
                ' program.
                If EndPrgFor = 5 Or EndPrgFor = 6 Then mnuexit_Click(mnuexit, New System.EventArgs())
            Case "PERIODIC_BACKUP"
                If CanEditInserverCopy("PERIODIC_BACKUP") = False Then Exit Sub
                frmperiodicbackup.ShowDialog()
                If IsFormLoaded("frmperiodicbackup") = False Then Disposeforms(frmperiodicbackup)
            Case "RESTORE"
                If newselect() = 1 Then Exit Sub
                frmRestore.ShowDialog()
                If IsFormLoaded("frmRestore") = False Then frmRestore.Dispose()
            Case "ADVANCEDSEARCHFILES"
                runfindfilesexe()
            Case "CHANGE_DATES"
                ' When CheckFileLock(10) reports true, the dates dialog is not opened.
                If CheckFileLock(10) = True Then Exit Sub
                frmdatesettings.ShowDialog()
                If IsFormLoaded("frmdatesettings") = False Then frmdatesettings.Dispose()
                ' The file handle stored at slot 10 is closed before the lock file is deleted,
                ' because deleting a file that is still open would fail.
                If ifreeLockfile(10) <> 0 Then FileClose(ifreeLockfile(10))

                Call DeleteFileNew(data_folder_path & "\OtherData\" & "ConDateChnageLock.txt", "mnusubtools_Click_event")
            Case "IO_CONVERSION"
                ' The flag is 1 only while the shared dates dialog is open, which lets that dialog
                ' tell this entry apart from CHANGE_DATES.
                chngdate_234IO_flag = 1
                frmdatesettings.ShowDialog()
                If IsFormLoaded("frmdatesettings") = False Then frmdatesettings.Dispose()
                chngdate_234IO_flag = 0
            Case "ADD_TO_LIST"
                Dim index1 As Integer
                ' In full mode, focus moves to the right grid before F3 is sent. SendKeys delivers
                ' the key to whatever control has focus when it is processed.
                If fullmode = True Then
                    If GST_Software = 1 And UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        frmfbt.msfg1.Focus()
                    Else
                        msfg1.Focus()
                    End If
                    System.Windows.Forms.SendKeys.Send("{F3}")
                Else
                    ' Outside full mode, F3 is passed straight to txtname_KeyDown, but only when
                    ' the active control is one of the txtname text boxes.
                    If TypeOf Me.ActiveControl Is TextBox Then
                        index1 = GetTxtIndex(CType(Me.ActiveControl, TextBox))
                        If CheckISActiveControl(Me, "TextBox", "_txtname_" & index1) = True Then

                            txtname_KeyDown(txtname(GetTxtIndex(CType(Me.ActiveControl, TextBox))), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F3))
                        End If
                    End If
                End If
            Case "CALC"
                mnucalculator_Click()
            Case "FIND_TEXT"
                If GST_Software = 1 And UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                    FrmFind.fndshow(FrmFind, frmfbt.msfg1, 1)
                Else
                    FrmFind.fndshow(FrmFind, msfg1, 20)
                End If
            Case "UTILITIES"
                mnuUtilities_Click()
            Case "SARAL_NOTES"
                Call frmsaralnote.ShowDialog()
                If IsFormLoaded("frmsaralnote") = False Then frmsaralnote.Dispose()
            Case "COMPUTATION OPTIONS"
                Call openmenusubwindow("MSG", "Computation Options")
            Case "SETTINGS"
                If GST_Software = 1 Then
                    ' In GST mode, settings open with argument 2; otherwise with 0.
                    MnuSettings_Click_Event(2)
                Else
                    MnuSettings_Click_Event(0)
                End If
            Case "PASSWORD_SECURITY"
                If CheckReadOnlyFile() = True Then Exit Sub
                If ThisFeatureApplicable("PASSWORD") = False Then Exit Sub
                ' Passes the password form the values in row 1, columns 4 to 6, of msfg1, then
                ' calls delete_password_db(True) once it returns.
                ShowPasswordForm(msfg1.get_TextMatrix(1, 4), msfg1.get_TextMatrix(1, 5), msfg1.get_TextMatrix(1, 6))
                delete_password_db(True)
            Case "UNREGISTER"
                CommonObj.mnuunregister_Click_fromDll()
            Case "FORMATWIZ"
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
                End If
                ' Stops if FormatWiz.exe is already running. For a registered copy, it also stops
                ' if the program is running on any client PC.
                If IsExeRunning("FormatWiz.exe", curdir1) Then MsgWelrezo("488") : Exit Sub
                If UnRegister = False Then
                    If AppRunninginAnyClientPC(CurUserAPPpath) Then MsgWelrezo("2008") : Exit Sub
                End If
                Dim fso As New Scripting.FileSystemObject
                ' A missing FormatWiz.exe is first copied from the reference location. If that
                ' copy fails, the command ends after a message.
                If fso.FileExists(curdir1 & "\FormatWiz.exe") = False Then
                    If CopyFileFromRef(curdir1 & "\FormatWiz.exe") = False Then
                        MsgWelrezo("1569")
                        fso = Nothing
                        Exit Sub
                    End If
                End If

                ' A return of 6, the value of MsgBoxResult.Yes, unregisters a registered copy. It
                ' then sets EndPrgFor to 1 and exits the program.
                If MsgWelrezo("489") = 6 Then
                    If UnRegister = False Then
                        Call CommonObj.Unregister_saral_fromDll("", True)
                    End If
                    EndPrgFor = 1
                    mnuexit_Click(mnuexit, New System.EventArgs())
                End If
                fso = Nothing
            Case "LOCK"
                mnulock_Click()
            Case "EXPORTTOTDS"
                ' Use of the feature is counted before the block check, so blocked attempts are
                ' counted as well.
                Call write_featurecount_inuserdata("EXPORTTOTDS", True)
                ' The export is blocked only when the global constant is 1 and the current
                ' assessment year's first part equals the first year in the literal. The message
                ' is filled with a short form of that year range and with the range one year
                ' earlier, made by subtracting one from each part.
                If Val(GetGlobalConstantValue("Block_ExportToTDS_XML")) = 1 And ay_First_part = Val(Mid("2024-2025", 1, 4)) Then
                    MsgWelrezo("1063", "FeatureName|HighAY|PrevAY", "Export to TDS|" & Mid("2024-2025", 1, 5) & Mid("2024-2025", 8) & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & CStr(Val(Mid("2024-2025", 8)) - 1))
                Else
                    proc_stack = proc_stack & ">e1"
                    mnuExporttoTds_Click()
                End If
            Case "XMLIMPORT"
                Call write_featurecount_inuserdata("XMLIMPORT", True)
                If Val(GetGlobalConstantValue("Block_XMLIMPORT_TDS")) = 1 And ay_First_part = Val(Mid("2024-2025", 1, 4)) Then
                    MsgWelrezo("1063", "FeatureName|HighAY|PrevAY", "Import data from Welrezo TDS|" & Mid("2024-2025", 1, 5) & Mid("2024-2025", 8) & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & CStr(Val(Mid("2024-2025", 8)) - 1))
                Else
                    proc_stack = proc_stack & ">e2"
                    mnuXmlImport_Click()
                End If
            Case "BANK_IFSC"
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
                End If
                ' A result of 0 from CheckDotnetFrameworkVersion starts the .NET download feature
                ' instead. Any other result launches BankCode.exe.
                Select Case CheckDotnetFrameworkVersion(False)
                    Case 0
                        CheckAndDownloadOtherfeature(Me, "DOTNET4Full")
                        Exit Sub
                    Case Else
                        Call CheckAndShell(curdir1 & "\SupportPrg\BankCode\BankCode.exe", "SARAL", False, AppWinStyle.NormalFocus)
                End Select
            Case "SHAREFOLDERSMANUALLY"
                ShareWelrezoFolders(True)
            Case "DATABASE_SETTINGS"
                database_settings()
        End Select
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnusubtools_Click_event", False, True)
    End Sub

    Public Sub mnusubviews_Click(ByRef Index As Integer)
        Dim ishavingmismt As Boolean
        On Error GoTo ErrHandler
        ' Storing the Tag on MDIItax.mnuview keeps the chosen view after this handler returns.
        MDIItax.mnuview.Tag = MDIItax.mnusubviews(Index).Tag
        Dim s_Path As String, str As String
        Select Case MDIItax.mnuview.Tag
            Case "FBT"
                Call mnuFBTCalc_Click()
            Case "WEALTH"
                Call mnuwealth_tax_Click()
            Case "ADVNEXT"
                Call mnuadvnextyear_Click()
            Case "PREVIOUSYEAR"
                ' PREVIOUSYEAR only sets fbtflag to 13 and starts nothing itself.
                fbtflag = 13
            Case "MIS_EXTRA_DET"
                ' Ret_MIS_Path returns the program path and sets ishavingmismt by reference. Only
                ' when that flag is true is the grid flushed to the database and the program
                ' launched.
                s_Path = Ret_MIS_Path(ishavingmismt)
                If ishavingmismt = True Then
                    Call MIS_UpdateFromGrdToDB()
                    ' The database name is wrapped in "?/?" markers. When field 6 is not empty,
                    ' every [PAN()] in the MISADDLCMDLN constant is replaced by its text, ignoring
                    ' case, and the result is added.
                    str = "?/?" & MIS_SQLDbName & "?/?"
                    If txtname(6).Text <> "" Then str = str & Replace(GetGlobalConstantValue("MISADDLCMDLN"), "[PAN()]", txtname(6).Text, 1, -1, CompareMethod.Text)

                    CheckAndShell(s_Path, str)

                End If
            Case "ADV_MIS"
                s_Path = Ret_MIS_Path(ishavingmismt)
                If ishavingmismt = True Then
                    Call MIS_UpdateFromGrdToDB()
                    ' ADV_MIS launches the same MIS program, flushing the grid first, but passes
                    ' the fixed fastqry argument.
                    CheckAndShell(s_Path, "?/?fastqry?/?")
                End If

        End Select
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnusubviews_Click", False, True)
    End Sub
End Class
