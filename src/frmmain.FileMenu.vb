' File-menu actions for the main form: new, open grid, template or sample data, save, save as,
' save template, print, lock, a one-page report, the keyboard document, payment and registration.
' Most handlers pass the work to shared routines such as newselect, openselect, saveselect and
' printselect, and trap errors by logging the message with the handler's name through msglog.
' Results travel between these handlers and the routines they call through shared filemodule state
' such as curfile, printflag, templateflag, FileSaveFailureMsg and proc_stack. The code is
' compiled only when COMMON_GUI is not defined.
Option Strict Off
Option Explicit On

Imports reporter.ModProcessFormula
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form


#If Not COMMON_GUI Then
    ''' <summary>
    ''' Opens the Keyboard Option template as a new Word document through COM automation and leaves
    ''' Word visible and running for the user. If the template is missing, message 497 is shown
    ''' instead.
    ''' </summary>
    Private Sub mnukeyboard_Click()
        On Error GoTo ErrHandler
        Dim word As Object = Nothing 'Word Object

        Dim s As Object
        Dim objFSO_Common As New Scripting.FileSystemObject
        ' Under setup option 2 the handler leaves unless ChkFeatureAvailable reports the "OTHERS"
        ' feature as available.
        If filemodule.InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then
                Exit Sub
            End If
        End If
        If objFSO_Common.FileExists(filemodule.curdir1 + "\docs\Keyboard Option.dot") Then
            word = CreateObject("Word.Application")
            s = word.Documents.add(filemodule.curdir1 + "\docs\Keyboard Option.dot")
            word.Visible = True
        Else
            modTB.MsgWelrezo("497", "", "", "")
        End If

        Exit Sub
ErrHandler:
        ' The error number and text are copied first because On Error GoTo -1 clears the current
        ' error.
        Dim errNum As Integer = Err.Number
        Dim errDesc As String = Err.Description
        On Error GoTo -1
        On Error Resume Next
        ' Errors 429 (COM object cannot be created) and 91 (object variable not set) mean Word or
        ' the document was never created, so cleanup is skipped. Otherwise the document is closed
        ' without saving and Word is quit, and Resume Next stops a cleanup failure from
        ' re-entering the handler.
        If errNum <> 429 And errNum <> 91 Then
            s.Close(0)
            word.Quit(0)
        End If
        On Error GoTo 0
        modFunction.msglog(errDesc + Space(10) + "mnukeyboard_Click", False, True)
    End Sub

    ''' <summary>
    ''' Does nothing on a read-only file. If the lock routine leaves the form unlocked, it runs the
    ''' pending-check and after-unlock steps in that order.
    ''' </summary>
    Private Sub mnulock_Click()
        On Error GoTo ErrHandler
        If CheckReadOnlyFile() = True Then
            Exit Sub
        End If
        Call MnuLockClickEvent(3, "", False, True)
        If filemodule.UnlockedTheForm Then
            Call ChkAndCallPendingVC(False)
            Call modTB.ProcessAfterUnlocking(True)
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnulock_Click", False, True)
    End Sub


    Public Sub mnunew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnunew.Click
        On Error GoTo ErrHandler
        ' In GST mode an active FBT form must be closed first. Picexit runs once more when its
        ' msfg_fbt grid is visible. If FRMFBT is still the active form afterwards, the new-file
        ' request is dropped.
        If filemodule.GST_Software = 1 Then
            If Trim(filemodule.CurActiveForm) = "FRMFBT" Then
                If My.Forms.frmfbt.msfg_fbt.Visible Then
                    Call My.Forms.frmfbt.Picexit_Click(My.Forms.frmfbt.Picexit, New System.EventArgs())
                End If
                Call My.Forms.frmfbt.Picexit_Click(My.Forms.frmfbt.Picexit, New System.EventArgs())
                If Trim(filemodule.CurActiveForm) = "FRMFBT" Then
                    Exit Sub
                End If
            End If
        End If

        ' When showF6windowFornewfile returns True it has handled the request, so newselect is
        ' skipped.
        If modFunction3.showF6windowFornewfile() = True Then Exit Sub
        Call newselect(False, False, "")
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnunew_Click", False, True)
    End Sub


    ''' <summary>
    ''' Builds a one-page report. It validates the inputs, copies the form into msfg1, evaluates
    ''' formulas, writes the grid to the database and then acts on printflag.
    ''' </summary>
    Public Sub mnuonepage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuonepage.Click
        On Error GoTo ErrHandler
        Dim flg, oneflag As Boolean
        If filemodule.InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "CRYSTREP", True, False) = False Then
                Exit Sub
            End If
        End If
        ' Places the MSFGforms grid on the MDI form at a fixed size: 100 twips from the top and
        ' left, 5000 by 5000 twips, converted to pixels.
        My.Forms.MDIItax.MSFGforms.Top = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(100)
        My.Forms.MDIItax.MSFGforms.Left = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(100)
        My.Forms.MDIItax.MSFGforms.Height = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(5000)
        My.Forms.MDIItax.MSFGforms.Width = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(5000)
        flg = True
        ' The True set just above is overwritten; only the validation result decides whether to go
        ' on.
        flg = inputvalidations()
        If flg = False Then Exit Sub
        Call formtogrid(Me, msfg1, -1, -1)
        Call makeinvisible()
        '*********************************************************
        If filemodule.ay_First_part >= 2015 And filemodule.fullmode = False Then
            Processformula_calledproc = "mnuonepage_Click1" : Call processformula(Me.msfg1, 20, flg, False, oneflag, False, False, False, "", 0)
        Else
            If filemodule.rowsel < 20 Then
                Processformula_calledproc = "mnuonepage_Click2" : Call processformula(Me.msfg1, 20, flg, False, oneflag, False, False, False, "", 0)
            Else
                Processformula_calledproc = "mnuonepage_Click3" : Call processformula(Me.msfg1, filemodule.rowsel, flg, False, oneflag, False, False, False, "", 0)
            End If
        End If
        '*********************************************************
        Processformula_calledproc = ""
        ' printflag is reset to zero before gridtodatabaseonepage so the wait below acts only on a
        ' value set during this run.
        filemodule.printflag = Nothing
        Call gridtodatabaseonepage(Me.msfg1)

        ' Waits while printflag is 0. A value of 1 launches the report, and 2 shows message 1051;
        ' both reset the flag to zero.
        Do While filemodule.printflag = 0
        Loop
        If filemodule.printflag = 1 Then
            ' The report connection is closed and released before the external report program
            ' starts with the MAIN report type. Afterwards it is reopened read-only on
            ' RptTemplate.mdb in the user's application folder.
            If filemodule.conRpt.State = 1 Then filemodule.conRpt.Close()
            filemodule.conRpt = Nothing
            Call modTB.CheckAndShell(filemodule.curdir1 & "\Welrezo_report.exe", "#Rpt_Type$MAIN|", False, AppWinStyle.NormalFocus, -1, "")
            filemodule.conRpt = New ADODB.Connection
            Call ModFilter.OpenCon_ReadonlyMdb(filemodule.conRpt, CurUserAPPpath + "\RptTemplate.mdb", False, False, -1, False, False, 0)
            filemodule.printflag = Nothing
        ElseIf filemodule.printflag = 2 Then
            modTB.MsgWelrezo("1051", "", "", "")
            filemodule.printflag = Nothing
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnuonepage_Click", False, True)
    End Sub

    Public Sub mnuopengrid_Click()
        On Error GoTo ErrHandler
        txtname(2).Refresh()
        ' filetoopen is cleared before the dialog, so a non-empty value afterwards comes only from
        ' this dialog session. It is cleared again after opening so the next call starts empty.
        filetoopen = ""

        My.Forms.frmopengrid.ShowDialog()
        ' The dialog form is disposed once it is no longer loaded, so the next ShowDialog gets a
        ' fresh instance.
        If IsFormLoaded("frmopengrid", "") = False Then Disposeforms(My.Forms.frmopengrid)
        If filetoopen <> "" Then
            ' Each open path appends its own marker to proc_stack (">h" here, ">i" for templates,
            ' ">j" for sample data) before calling openselect.
            modFunction3.proc_stack = modFunction3.proc_stack + ">h"
            openselect(False, False, filetoopen, 0, "", 0)
            filetoopen = ""
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnuopengrid_Click", False, True)
    End Sub

    Private Sub mnuopentemplate_Click()
        On Error GoTo ErrHandler
        Dim objFSO_Common As New Scripting.FileSystemObject
        ' The Template folder under the data folder is created if missing before openselect runs
        ' with its first argument True; the grid and sample opens pass False.
        If objFSO_Common.FolderExists(filemodule.data_folder_path + "\Template") = False Then modFunction.check_folder_create_if_not(filemodule.data_folder_path + "\Template", True, "Nothing")
        modFunction3.proc_stack = modFunction3.proc_stack + ">i"
        openselect(True, False, "", 0, "", 0)
        objFSO_Common = Nothing
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnuopentemplate_Click", False, True)
    End Sub

    Private Sub mnupayment_Click()
        On Error GoTo ErrHandler
        ' Shows the payment dialog modally and disposes it if it has unloaded.
        My.Forms.frmpayment.ShowDialog()
        If IsFormLoaded("frmpayment", "") = False Then Disposeforms(My.Forms.frmpayment)
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnupayment_Click", False, True)
    End Sub

    Public Sub mnuprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuprint.Click
        On Error GoTo ErrHandler
        printselect()
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnuprint_Click", False, True)
    End Sub

    Private Sub mnuregcopy_Click()
        On Error GoTo ErrHandler
        ' frmAutoRegistration_flag 1 shows message 500 and 2 shows message 1440. Any other value
        ' opens the registration entry form from CommonObj.
        If frmAutoRegistration_flag = 1 Then
            modTB.MsgWelrezo("500", "", "", "")
        ElseIf frmAutoRegistration_flag = 2 Then
            modTB.MsgWelrezo("1440", "", "", "")
        Else
            CommonObj.ShowfrmEnterReg_fromdll()
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnuregcopy_Click", False, True)
    End Sub

    Private Sub mnusampledata_Click()
        On Error GoTo ErrHandler
        ' Uses the same FBT exit steps as mnunew_Click, but this check upper-cases the active form
        ' name before comparing it.
        If filemodule.GST_Software = 1 Then
            If Trim(filemodule.CurActiveForm) = "FRMFBT" Then
                If My.Forms.frmfbt.msfg_fbt.Visible Then
                    Call My.Forms.frmfbt.Picexit_Click(My.Forms.frmfbt.Picexit, New System.EventArgs())
                End If
                Call My.Forms.frmfbt.Picexit_Click(My.Forms.frmfbt.Picexit, New System.EventArgs())
                If Trim(UCase(filemodule.CurActiveForm)) = "FRMFBT" Then
                    Exit Sub
                End If
            End If
        End If
        ' sampleclick is set before openselect so this open is marked as the sample-data path.
        sampleclick = True
        modFunction3.proc_stack = modFunction3.proc_stack + ">j"
        openselect(False, False, "", 0, "", 0)
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnusampledata_Click", False, True)
    End Sub

    Private Sub mnusave_Click()
        On Error GoTo ErrHandler
        saveselect(False, "", "", False)
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnusave_Click", False, True)
    End Sub

    Private Sub mnusaveas_Click()
        On Error GoTo ErrHandler
        ' Grid cell (0,34) is cleared before the save-as dialog; mnusavetemplate_Click clears the
        ' same cell.
        msfg1.set_TextMatrix(0, 34, "")
        saveas_process()
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnusaveas_Click", False, True)
    End Sub

    ''' <summary>
    ''' Save As: checks demo and GST limits, builds a suggested folder and file name, runs the save
    ''' dialog, stamps a file key and licence tag into msfg1, saves, and adds the file to the recent
    ''' list. Each precondition failure exits before the dialog opens.
    ''' </summary>
    Private Sub saveas_process()
        On Error GoTo ErrHandler
        Dim yearLabel As String
        Dim path1, filename As String
        Dim objFSO_Common As Scripting.FileSystemObject
        Dim errmsgid_mnu As String = ""
        Dim dlgResult As System.Windows.Forms.DialogResult

        If CheckReadOnlyFile() = True Then
            Exit Sub
        End If


        ' For an unregistered non-GST copy, a positive DLL saving limit must pass demoExtentCheck
        ' before saving. Without such a limit the demo day count is incremented and refreshdemolbl
        ' must succeed. The same limit is checked again with True after the save.
        If UnRegister = True Then
            If GST_Software <> 1 Then 'Code added on 19-jul-07 to allow save in new window without any restriction on GST side
                If CommonObj.DemoExtentSavingLimit_fromDll > 0 Then
                    If ModFilter.demoExtentCheck("SAVE", False) = False Then
                        Exit Sub
                    End If
                Else
                    filemodule.demoremaindate = filemodule.demoremaindate + 1
                    If refreshdemolbl(0, "") = False Then Exit Sub
                End If
            End If
        End If
        ' When GST registration is off for both the current and previous year, the file count for
        ' the txtname(11) value with spaces removed must validate, or message 1842 is shown. The
        ' count is updated again after the save.
        If GST_Software = 1 And CommonObj.GST_reg_option_fromDll = 0 And CommonObj.PrevYearGST_reg_option_fromDll = 0 Then
            If modFunction3.ValidateGSTFileCount(Replace(txtname(11).Text, " ", ""), "", False, False, False, -1, -1, -1, -1) = False Then
                modTB.MsgWelrezo("1842", "", "", "")
                Exit Sub
            End If
        End If
        If modTB.ThisFeatureApplicable("SAVE", False, "") = True Then
            ' A file locked by an earlier error cannot be saved; the stored VC_errmsgid message
            ' explains why.
            If FileLockedByError = 1 Then '28 jun 2018
                modTB.MsgWelrezo(VC_errmsgid, "action", "save this file", "")
                Exit Sub
            End If
            yearLabel = Trim(txtname(2).Text)
            ' Takes characters 3-4 and 8-9 of the year text, so "2019-2020" becomes "19-20". A
            ' non-empty label from RevisedRetificationLabel is prefixed with an underscore, for
            ' example "label_19-20".
            yearLabel = VB.Mid(yearLabel, 3, 2) + "-" + VB.Mid(yearLabel, 8, 2)
            Dim tempmsg As String = ""
            modTB.RevisedRetificationLabel(tempmsg, True)
            If tempmsg <> "" Then
                yearLabel = tempmsg + "_" + yearLabel
            End If
            objFSO_Common = New Scripting.FileSystemObject
            ' GST files use the .wgst filter under the GST data folder, and others use .tax under
            ' the data folder, in a subfolder named by the year text. The folder is created if
            ' missing.
            If GST_Software = 1 Then
                CommonDialog1Save.Filter = "wgst (*.wgst)|*.wgst"
                path1 = objFSO_Common.BuildPath(filemodule.GSTdata_folder_path, txtname(2).Text)
            Else
                CommonDialog1Save.Filter = "Tax (*.tax)|*.tax"
                path1 = objFSO_Common.BuildPath(filemodule.data_folder_path, txtname(2).Text)
            End If
            modFunction.check_folder_create_if_not(path1, True, "Nothing")
            ' For non-GST years from 2018, judged by the numeric value of the first four
            ' characters, the folder goes one level deeper for each non-empty cell (7,6) and then
            ' (7,7). Each level is created if missing.
            If filemodule.GST_Software = 0 And Microsoft.VisualBasic.Val(Microsoft.VisualBasic.Mid(txtname(2).Text, 1, 4)) >= 2018 Then
                'Code to create tan folder inside same_location
                If msfg1.get_TextMatrix(7, 6) <> "" Then
                    path1 = objFSO_Common.BuildPath(path1, Trim(msfg1.get_TextMatrix(7, 6)))
                    modFunction.check_folder_create_if_not(path1, True, "Nothing")
                    'TANNumber wise PAN number folder creation
                    If msfg1.get_TextMatrix(7, 7) <> "" Then
                        path1 = objFSO_Common.BuildPath(path1, Trim(msfg1.get_TextMatrix(7, 7)))
                        modFunction.check_folder_create_if_not(path1, True, "Nothing")
                    End If
                End If
            End If
            '20 oct 2017
            CommonDialog1Save.InitialDirectory = path1
            ' A name is required before saving: txtname(0) for non-GST files (message 1177) and
            ' txtname(12) for GST files (message 1622).
            If filemodule.GST_Software = 0 And Trim(txtname(0).Text) = "" Then
                modTB.MsgWelrezo("1177", "", "", "")
                Exit Sub
            ElseIf GST_Software = 1 And Trim(txtname(12).Text) = "" Then
                modTB.MsgWelrezo("1622", "", "", "")
                Exit Sub
            End If
            If password_compulsory() = True Then
                Exit Sub
            End If
            If GST_Software = 1 Then
                ' The suggested name is the trimmed name, an underscore and the year label, for
                ' example "ABC_19-20", passed through GetValidTaxFileName.
                CommonDialog1Save.FileName = GetValidTaxFileName(Trim(txtname(12).Text) + "_" + yearLabel)
            Else
                CommonDialog1Save.FileName = GetValidTaxFileName(Trim(txtname(0).Text) + "_" + yearLabel)
            End If
            CommonDialog1Save.Title = "Save As"

            CommonDialog1Save.CheckPathExists = False
            CommonDialog1Save.OverwritePrompt = True
            CommonDialog1Save.RestoreDirectory = False
            ' While the dialog is shown and the overwrite check runs, errors jump to CheckCancel
            ' instead of the logging handler. The overwrite check runs only when the chosen path
            ' differs from the current file.
            On Error GoTo CheckCancel
            dlgResult = CommonDialog1Save.ShowDialog()
            If filemodule.curfile <> CommonDialog1Save.FileName Then
                If modTB.ChkFileForOverwrite(CommonDialog1Save.FileName) = False Then
                    Exit Sub
                End If
            End If
CheckCancel:
            If dlgResult = System.Windows.Forms.DialogResult.Cancel Then
                ' The user canceled.
                Exit Sub
            End If
            On Error GoTo ErrHandler
            If Trim(CommonDialog1Save.FileName) = "" Then
                Exit Sub
            End If
            ' Both failure flags are reset so that after SaveToFile they reflect only this save.
            filemodule.FileSaveFailureMsg = 0
            filemodule.CaseElseExecute_Error = 0
            ' Cell (6,5) receives the file key from the GETFILEKEY formula. Cell (0,19) receives
            ' the licence tag: with IsServerLic 2 and an empty cell it becomes "Server 2", and
            ' with an existing value "X" it becomes "X   Server 2".
            msfg1.set_TextMatrix(6, 5, get_result_from_formula(msfg1, "[GETFILEKEY()]"))
            If filemodule.BigFirmLic Then
                msfg1.set_TextMatrix(0, 19, "BigFirm-" & filemodule.BigFirmLic)
            End If
            If filemodule.IsServerLic > 0 Then
                If msfg1.get_TextMatrix(0, 19) <> "" Then
                    msfg1.set_TextMatrix(0, 19, msfg1.get_TextMatrix(0, 19) & Space(3) & "Server " & filemodule.IsServerLic)
                Else
                    msfg1.set_TextMatrix(0, 19, "Server " & filemodule.IsServerLic)
                End If
            End If
            ' curfile is set before saving. If the save reports failure and no file exists,
            ' curfile is cleared and the method leaves, skipping the recent list, the block count
            ' and the later demo checks.
            filemodule.curfile = Trim(CommonDialog1Save.FileName)
            Call SaveToFile(Me.msfg1, CommonDialog1Save.FileName, False, True, False, False)

            If filemodule.FileSaveFailureMsg = 1 Then
                If objFSO_Common.FileExists(filemodule.curfile) = False Then
                    filemodule.curfile = ""
                    filemodule.FileSaveFailureMsg = 0
                    objFSO_Common = Nothing
                    Exit Sub
                End If
            End If

            ' Only files whose extension matches File_Extnsn, ignoring case, go into the recent
            ' grid. "C:\d\ABC_19-20.tax" is listed as "ABC_19-20".
            If UCase(objFSO_Common.GetExtensionName(filemodule.curfile)) = UCase(Trim(File_Extnsn)) Then
                Dim fname As String
                fname = filemodule.curfile
                filename = Mid(fname, InStrRev(fname, "\") + 1)
                filename = Mid(filename, 1, InStrRev(filename, "." & filemodule.File_Extnsn, , CompareMethod.Text) - 1)
                Call SaveToRecentGrid(filename, fname, My.Forms.MDIItax.MsfgRecent)
            End If
            objFSO_Common = Nothing
            BlockCountSavetoRegFile("SAVE")
        End If
        If GST_Software = 1 Then
            Call modFunction3.ValidateGSTFileCount(Replace(txtname(11).Text, " ", ""), "", False, True, False, -1, -1, -1, -1)  'Code added on 17-jul-07
        End If
        ' These updates run even when the SAVE feature is not applicable. In GST mode the second
        ' call can return a message id, which is then shown.
        Call Setdemotempcounttolbl(False, False, "", Nothing)
        If GST_Software = 1 Then
            Call Setdemotempcounttolbl(True, False, errmsgid_mnu, Nothing)
            If errmsgid_mnu <> "" Then
                MsgBoxvb6(errmsgid_mnu, MsgBoxStyle.Information, ProductTitle)
            End If
        End If
        If UnRegister = True Then
            If GST_Software <> 1 Then 'Code added on 19-jul-07 to allow save in new window without any restriction on GST side
                If CommonObj.DemoExtentSavingLimit_fromDll > 0 Then
                    If ModFilter.demoExtentCheck("SAVE", True) = False Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "saveas_process", False, True)
    End Sub

    ''' <summary>
    ''' Saves the current grid as a template. templateflag stays True for the whole operation and is
    ''' reset on every exit, including the error handler.
    ''' </summary>
    Private Sub mnusavetemplate_Click()
        On Error GoTo ErrHandler
        Dim objFSO_Common As Scripting.FileSystemObject
        If filemodule.FileLockedByError = 1 Then '28 jun 2018
            modTB.MsgWelrezo(VC_errmsgid, "action", "save this file", "")
            Exit Sub
        End If
        objFSO_Common = New Scripting.FileSystemObject
        If objFSO_Common.FolderExists(filemodule.data_folder_path + "\Template") = False Then modFunction.check_folder_create_if_not(filemodule.data_folder_path + "\Template", True, "Nothing")
        filemodule.templateflag = True
        ' The template is not saved if formula validation returns 0 or the user cancels the
        ' pending-changes prompt.
        If valid_formula_proces() = 0 Then
            filemodule.templateflag = False
            Exit Sub
        End If

        If save_validate(CommonDialog1Save, Me.msfg1, "Do you want to save the changes you made just now? ") = "cancel" Then
            filemodule.templateflag = False
            Exit Sub
        End If
        ' Clears cells (0,34), (2,3), (2,4) and (2,11) so these values are not stored in the
        ' template, then saves through saveselect in template mode.
        msfg1.set_TextMatrix(0, 34, "")
        msfg1.set_TextMatrix(2, 3, "")
        msfg1.set_TextMatrix(2, 4, "")
        msfg1.set_TextMatrix(2, 11, "")
        saveselect(True, "", "", False)
        filemodule.templateflag = False
        objFSO_Common = Nothing
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description + Space(10) + "mnusavetemplate_Click", False, True)
        filemodule.templateflag = False
    End Sub
#End If

End Class
