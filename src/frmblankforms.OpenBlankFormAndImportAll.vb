' Event handlers for a form that switches between a database-path layout and a server-login
' layout, relabels assessee inputs, dispatches a strip of indexed buttons, blocks toggling of
' certain list items, opens blank form documents and drives imports into frmmain.
' cmdImportAll_Click does most of the work. It hides frmmain's toolbar, shows a progress frame,
' feeds each lstnew item through newselect, converted_to_form and saveselect, then restores the
' main window and closes this form. The handlers share module-level state such as impcon,
' importall, chk, can_pro, imported_count and form_closed_in_code. Every handler sends errors to
' msglog, tagged with its own name.
Option Strict Off
Option Explicit On
Imports Scripting
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays the form out for a database file: the browse button is shown and every SQL login
    ''' control is hidden. cmdMerge is then placed 300 twips below txtMISPath, the frame ends 300
    ''' twips below cmdMerge, and the form is 300 twips taller than the frame. Values are converted
    ''' from pixels to twips and back so the 300-twip gaps stay in twips.
    ''' </summary>
    Private Sub Opt_ACCESS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_ACCESS.CheckedChanged
        ' CheckedChanged fires for the option being unchecked as well as the one being checked, so
        ' only the newly selected option rebuilds the layout; the late-bound Checked call relies
        ' on Option Strict Off.
        If eventSender.Checked Then
            On Error GoTo opt_ACCESS_Click
            If IsInitializing Then Exit Sub
            lblACCESSPAth.Text = "Database path"
            cmdMISBrws.Visible = True
            CMBAUTHENTICATION.Visible = False
            TXTSQLLOGIN.Visible = False
            TXT_sqlPWD.Visible = False
            cmbdbname.Visible = False
            lblauthentication.Visible = False
            lbllogin.Visible = False
            lblPassWord.Visible = False
            lblsqldb.Visible = False
            ' Example: if txtMISPath.Top is 1200 twips and its Height is 300, cmdMerge.Top becomes
            ' 1800 twips and the frame height becomes 1800 plus cmdMerge's height plus 300.
            cmdMerge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtMISPath.Top) + VB6.PixelsToTwipsY(txtMISPath.Height) + 300)
            fraMISMerge.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdMerge.Top) + VB6.PixelsToTwipsY(cmdMerge.Height) + 300)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraMISMerge.Height) + 300)
            Exit Sub
opt_ACCESS_Click:
            msglog(Err.Description & Space(10) & "Opt_ACCESS_Click", False, True)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the database-path layout for a server: the path label becomes a server-name label,
    ''' the SQL controls are shown, and cmdMerge is anchored below cmbdbname instead of txtMISPath.
    ''' </summary>
    Private Sub opt_sql_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt_sql.CheckedChanged
        If eventSender.Checked Then
            On Error GoTo opt_sql_Click
            If IsInitializing Then Exit Sub
            lblACCESSPAth.Text = "Server Name"
            cmdMISBrws.Visible = False
            CMBAUTHENTICATION.Visible = True
            TXTSQLLOGIN.Visible = True
            TXT_sqlPWD.Visible = True
            cmbdbname.Visible = True
            lblauthentication.Visible = True
            lbllogin.Visible = True
            lblPassWord.Visible = True
            lblsqldb.Visible = True
            cmdMerge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmbdbname.Top) + VB6.PixelsToTwipsY(cmbdbname.Height) + 300)
            fraMISMerge.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdMerge.Top) + VB6.PixelsToTwipsY(cmdMerge.Height) + 300)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraMISMerge.Height) + 300)
            Exit Sub
opt_sql_Click:
            msglog(Err.Description & Space(10) & "opt_sql_Click", False, True)
        End If
    End Sub

    ''' <summary>
    ''' For an existing assessee, the labels switch to Legal Name and GSTIN, the free-text name and
    ''' PAN boxes are hidden, and the read-only name label is shown. Nothing in this handler shows
    ''' those boxes again.
    ''' </summary>
    Private Sub optexistAssessee_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optexistAssessee.CheckedChanged
        If eventSender.Checked Then
            On Error GoTo optexistAssessee_Click
            If IsInitializing Then Exit Sub
            lblGSTAssesseeName.Text = "Legal Name"
            lblpannumber.Text = "GSTIN"
            If txtassesseename.Visible = True Then
                txtassesseename.Visible = False
            End If
            If txtPANnum.Visible = True Then
                txtPANnum.Visible = False
            End If
            lbl_AssesseeName.Visible = True
            lbl_PANcompulsory.Visible = False
            Exit Sub
optexistAssessee_Click:
            msglog(Err.Description & Space(10) & "optexistAssessee_Click", False, True)
        End If
    End Sub
    ''' <summary>
    ''' Runs one action per button index. The clicked button is disabled while its action runs so it
    ''' cannot be re-entered. It is re-enabled only if the form is still loaded, because indexes 4
    ''' and 6 close the form.
    ''' </summary>
    Private Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserBtns.Click
        Dim Index As Integer = PicUserBtns.GetIndex(eventSender)
        Dim b_main As Boolean
        On Error GoTo PicUserBtns_err
        PicUserBtns(Index).Enabled = False
        Select Case Index
            Case 0
                cmdImport_Click()
            Case 1
                cmdCancel_Click()
            Case 2 'download xml excel template
                ' With impcon 39 the template download gets an empty path and True; otherwise it
                ' gets the login-details path and False.
                If impcon = 39 Then
                    Mass_XML_Download("", True)
                Else
                    Mass_XML_Download(txtLoginDetails.Text, False)
                End If
            Case 3
                BrowseExcelFile(txtLoginDetails)
            ' Close path. form_closed_in_code marks the close as started from code. b_main records
            ' that the flag was set, so the error handler can clear it again if Close throws.
            Case 4, 6
                b_main = True
                form_closed_in_code = True
                ' When impcon is 31, the file number held in ifreeLockfile(6) is closed if it is
                ' nonzero, and the lock file in OtherData is then deleted.
                If impcon = 31 Then
                    If ifreeLockfile(6) <> 0 Then
                        FileClose(ifreeLockfile(6))
                    End If
                    DeleteFileNew(data_folder_path & "\OtherData\ConEfilngStausAllLock.txt", "txtname_Change", "")
                End If
                If Not Me.IsHandleCreated() Then
                    Me.Select()
                End If
                Me.Close()
                b_main = False
            Case 5, 7 'COPY Excel Template
                CopyExcelTemplate()
            Case 8 'browse button
                BrowseExcelFile(txtPWdetails)
            Case 9 'import button
                Import_IT_Password(txtPWdetails.Text)
            Case 10 'Mass Import GSTINs
                CmdGSTLogin_Click()
        End Select
        ' The form may already be closed here (cases 4 and 6), so the button is touched only while
        ' the form is still loaded.
        If IsFormLoaded("frmblankforms", "") Then
            PicUserBtns(Index).Enabled = True
        End If
        Exit Sub
PicUserBtns_err:
        msglog(Err.Description & Space(10) & "frmblankforms-PicUserBtns_Click_" & Index, False, True)
        If IsFormLoaded("frmblankforms", "") Then
            PicUserBtns(Index).Enabled = True
        End If
        ' b_main is True only between setting form_closed_in_code and Close returning, so the flag
        ' is reset only when the failure happened during closing.
        If b_main Then form_closed_in_code = False
    End Sub

    ''' <summary>
    ''' Items whose stored status in CHKListbox is "1" keep their current check state here. An
    ''' index with no entry keeps status -1 and changes freely.
    ''' </summary>
    Private Sub Lstcmp_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lstcmp.ItemCheck
        On Error GoTo Lstcmp_ItemCheck_Err
        Dim ChkStatus As Integer = -1
        If (CHKListbox.ContainsKey(eventArgs.Index)) Then
            ChkStatus = CHKListbox(eventArgs.Index)
        End If
        ' Assigning CurrentValue to NewValue cancels the user's toggle for that item.
        If ChkStatus = 1 Then eventArgs.NewValue = eventArgs.CurrentValue
        Exit Sub
Lstcmp_ItemCheck_Err:
        msglog(Err.Description & Space(10) & "Lstcmp_ItemCheck", False, True)
    End Sub


    ''' <summary>
    ''' The name is matched case-insensitively on "ITR-". After upper-casing, the prefix is removed
    ''' and Val reads the number that remains. Example: "itr-4" gives 4, which passes the test, so
    ''' "Form4" is entered; "ITR-8" gives 8, which fails it. Val stops at the first non-digit, so
    ''' "ITR-2A" passes and sends "Form2A". converterToITR and the enter-details toolbar call run
    ''' whether or not a form was entered.
    ''' </summary>
    Private Function fillITRdetails(ByVal ITRFormname As String) As Boolean
        On Error GoTo fillITRdetails_Err
        If InStr(1, Trim(ITRFormname), "ITR-", CompareMethod.Text) > 0 Then
            If Val(Trim(Replace(UCase(Trim(ITRFormname)), "ITR-", ""))) <= 6 Or Val(Trim(Replace(UCase(Trim(ITRFormname)), "ITR-", ""))) = 7 Then
                frmmain.EnterITRForms("Form" & Trim(Replace(UCase(Trim(ITRFormname)), "ITR-", "")), False, False, True)
            End If
        End If
        converterToITR = 1
        frmmain.toolbar_enterdetailsclick(False, False, "")
        Exit Function
fillITRdetails_Err:
        msglog(Err.Description & Space(10) & "fillITRdetails", False, True)
    End Function
    ''' <summary>
    ''' A path ending in ".PDF" (any case) is opened through its file association; error code 31
    ''' from that attempt shows message 238. Any other file is first launched with winword, and if
    ''' that fails it falls back to a plain ShellExecute "open".
    ''' </summary>
    Private Sub OpenBlankForm(ByRef strDocname As String)
        On Error GoTo opendoc_Err
        Dim objfsopener As New FileSystemObject
        If UCase(VB.Right(strDocname, 4)) = ".PDF" Then
            Dim Errcode As Integer
            If Not CheckAndShellExecute(Me, "Open", strDocname, "", "", 1, True, Errcode) Then
                If Errcode = 31 Then
                    MsgWelrezo("238", "", "", "")
                End If
            End If
        Else
            ' The document path is wrapped in quotes so a path with spaces reaches Word as a
            ' single argument.
            If Not CheckAndShellExecute(Me, "Open", "winword", """" & strDocname & """", "", 1, True, 0) Then
                ShellExecute(Me.Handle.ToInt32(), "open", strDocname, "", "", 1)
            End If
        End If
        objfsopener = Nothing
        Exit Sub
opendoc_Err:
        msglog(Err.Description & Space(10) & "OpenBlankForm", False, True)
    End Sub

    ''' <summary>
    ''' Acts only when impcon is 2. Mass mode (m_mbar) applies when lstnew has more than one item.
    ''' It also applies when there is exactly one item, no 3CD JSON import, and XMLBlockDetail.txt
    ''' exists in the Miscdb folder. That last case also sets dialoguebox, which later skips the
    ''' close-file call and the Open-toolbar step.
    ''' </summary>
    Public Sub cmdImportAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImportAll.Click
        Dim dialoguebox As Boolean
        Dim m_mbar As Boolean
        Dim TotalCntr As Integer
        Dim Timetaken As Integer
        Dim ProgrssIncr As Integer
        Dim b_main As Boolean
        On Error GoTo imall_err
        If impcon = 2 Then
            ' Returns at once when there is nothing to import: the list is empty and no 3CD JSON
            ' import is pending.
            If lstnew.Items.Count = 0 And Is_3cdjsonImport = 0 Then Exit Sub
            If lstnew.Items.Count > 1 Then
                m_mbar = True
            End If
            If Not m_mbar And lstnew.Items.Count = 1 And Is_3cdjsonImport = 0 Then
                Dim objfsImport As New FileSystemObject
                If objfsImport.FileExists(Miscdb_Folder_Path & "\" & "XMLBlockDetail.txt") Then
                    m_mbar = True
                    dialoguebox = True
                End If
                objfsImport = Nothing
            End If
            Dim recordcount As Integer
            ' can_pro is cleared before the loop. The loop reads it after each DoEvents and stops,
            ' clearing it again, once it becomes True.
            can_pro = False
            frmmain.Timer1.Enabled = False
            ' The toolbar items stay hidden for the whole import and are shown again both after
            ' the loop and in the error handler.
            For recordcount = 0 To frmmain.Toolbar.Count() - 1
                frmmain.Toolbar.Item(recordcount).Visible = False    '// Hide all Toolbar items...
            Next recordcount
            imported_count = 0
            ExcelReportShown = False
            FileSameName = 0
            ' Empties the imported grid (4 columns) and the not-imported grid (6 columns) so that
            ' the later Excel export reflects only this run.
            With msfgImported
                .Cols = 4
                .Rows = 0
            End With
            With msfgNotImport
                .Cols = 6
                .Rows = 0
            End With
            Me.Hide()
            Me.Select()
            ' A hidden grid object and a grid control named Msfg3cdDet are added to frmmain for
            ' this run. Both are removed at the end and in the error handler.
            MsfgComputationDet = New winhidegrid()
            ModFilter.addGridControl(frmmain, "Msfg3cdDet")
            If m_mbar Then
                TotalCntr = lstnew.Items.Count
                ' The estimate allows 14 seconds per file, converted to minutes by CShort, which
                ' rounds. For 4 files, 56/60 rounds to 1, so the "few seconds" text is shown. For
                ' 100 files, 1400/60 gives 23 minutes. For 300 files, 4200/60 gives 70, which is
                ' shown as 1:10 hours.
                Timetaken = 14 * Val(CStr(TotalCntr))
                Timetaken = CShort(Timetaken / 60)
                If Timetaken <= 1 Then
                    frmmain.LblMassImport.Text = "Data of " & TotalCntr & " Assessees are being imported to AY " & ay_First_part & "-" & Mid(LTrim(AssYear), 8, 2) & ". It may take a few seconds. Please wait....."
                ElseIf Timetaken <= 60 Then
                    frmmain.LblMassImport.Text = "Data of " & TotalCntr & " Assessees are being imported to AY " & ay_First_part & "-" & Mid(LTrim(AssYear), 8, 2) & ". It may take " & Timetaken & " minutes. Please wait....."
                Else
                    Dim Timetakenmin As Short = Timetaken Mod 60, Timetakenhr As Short = Timetaken \ 60
                    frmmain.LblMassImport.Text = "Data of " & TotalCntr & " Assessees are being imported to AY " & ay_First_part & "-" & Mid(LTrim(AssYear), 8, 2) & ". It may take " & Timetakenhr & ":" & Format(Timetakenmin, "00") & " hours. Please wait....."
                End If
                frmmain.LblMassImport.Left = frmmain.PbarMassImport.Item(0).Left
                frmmain.FraMassImport.Top = 0
                frmmain.FraMassImport.Visible = True
                frmmain.FraMassImport.BringToFront()
                frmmain.PbarMassImport.Item(0).Visible = True
                frmmain.PbarMassImport.Item(1).Visible = True 'msg progress bar
                frmmain.CmdCancelMI.Visible = True
                frmmain.Refresh()
                ' The per-item step is the bar maximum divided by count+1, with a minimum of 1.
                ' Example: a maximum of 100 with 9 items gives a step of 10.
                ProgrssIncr = (frmmain.PbarMassImport.Item(0).Maximum / (lstnew.Items.Count + 1))
                If ProgrssIncr = 0 Then ProgrssIncr = 1
                frmmain.PbarMassImport.Item(0).Value = 1
            Else
                ' Single-item mode: full mode is switched on, a fixed 0–100 bar is used, and the
                ' secondary bar and cancel button are hidden because there is nothing to cancel
                ' between items.
                fullmode = True
                frmmain.modechange()
                frmmain.LblMassImport.Text = "Data is being imported.It may take few seconds. Please wait....."
                frmmain.FraMassImport.Top = 0
                frmmain.FraMassImport.Visible = True
                frmmain.FraMassImport.BringToFront()
                frmmain.PbarMassImport.Item(0).Visible = True
                frmmain.PbarMassImport.Item(0).Maximum = 100 'msg progress bar
                frmmain.PbarMassImport.Item(0).Value = 0
                frmmain.PbarMassImport.Item(1).Visible = False 'msg progress bar
                frmmain.CmdCancelMI.Visible = False
                frmmain.Refresh()
            End If
            ' 3CD JSON path: one conversion runs with chk set to 1, and its result is kept in
            ' Is3cdImported_succflly for the check after the export.
            If Is_3cdjsonImport = 1 Then
                chk = 1
                setflags_forfile_edit(True)
                proc_stack &= ">de"
                Is3cdImported_succflly = converted_to_form(False)
            Else
                For recordcount = 0 To lstnew.Items.Count - 1
                    If m_mbar Then
                        ' DoEvents keeps frmmain responsive and lets a cancel click set can_pro
                        ' between items.
                        System.Windows.Forms.Application.DoEvents()
                        If can_pro = True Then
                            can_pro = False
                            Exit For
                        End If
                        ' The remaining-files text is refreshed after every tenth import (10, 20,
                        ' …), and only when the estimate is over one minute.
                        If imported_count > 9 And imported_count Mod 10 = 0 Then '<== progress bar
                            If Timetaken > 1 Then
                                If Timetaken <= 60 Then
                                    frmmain.LblMassImport.Text = "Out of " & TotalCntr & " files, " & TotalCntr - imported_count & " files are yet to be imported. Time required " & Timetaken & " minutes. Please wait....."
                                Else
                                    Dim Timetakenmin As Short = Timetaken Mod 60, Timetakenhr As Short = Timetaken \ 60
                                    frmmain.LblMassImport.Text = "Out of " & TotalCntr & " files, " & TotalCntr - imported_count & " files are yet to be imported. Time required " & Timetakenhr & ":" & Format(Timetakenmin, "00") & " hours. Please wait....."
                                End If
                            End If
                        End If
                        pBarIncrement(frmmain.PbarMassImport.Item(0), ProgrssIncr)
                        pBarIncrement(frmmain.PbarMassImport.Item(1), 10)
                    End If
                    setflags_forfile_edit(True)
                    ' An item is processed only when newselect does not return 1. Its ItemData is
                    ' put into chk before conversion.
                    If frmmain.newselect(True, False, "") <> 1 Then
                        chk = VB6.GetItemData(lstnew, recordcount)
                        proc_stack &= ">df"
                        converted_to_form(m_mbar)
                        If m_mbar Then 'mass import
                            ' In mass mode, a non-empty chk after conversion causes a save.
                            ' importall 4 then stops the loop; otherwise the count is increased
                            ' and chk is cleared for the next item.
                            If chk <> "" Then
                                frmmain.saveselect(False, "", "", False)
                                If importall = 4 Then
                                    Exit For
                                Else
                                    imported_count = imported_count + 1
                                    pBarIncrement(frmmain.PbarMassImport.Item(1), 10)
                                    chk = ""
                                End If
                            End If
                        End If
                    End If
                Next recordcount
            End If
            ' After a JSON import the progress frame is left visible; every other path hides it
            ' here.
            If Is_3cdjsonImport = 0 Then
                frmmain.FraMassImport.Visible = False
            End If
            If m_mbar Then
                If Not dialoguebox Then frmmain.imgclosefile_Click(Nothing, New System.EventArgs())
            End If
            For recordcount = 0 To frmmain.Toolbar.Count() - 1
                frmmain.Toolbar.Item(recordcount).Visible = True
            Next recordcount
            ' A visible frapanel is hidden and shown again once the toolbar has been restored.
            If frmmain.frapanel.Visible = True Then
                frmmain.frapanel.Visible = False
                frmmain.frapanel.Visible = True
            End If
            ExpNotImpDetailsFrmGridtoExcel(m_mbar)
            ' Status 1 becomes 2 when the not-imported Excel report was shown during the export.
            If Is3cdImported_succflly = 1 And ExcelReportShown = True Then
                Is3cdImported_succflly = 2
            End If
            If m_mbar Then
                If Not dialoguebox Then

                    ' The Open toolbar action runs after a mass import only if at least one item
                    ' was saved or importall reached 4, and not in the single-item XMLBlockDetail
                    ' case.
                    If imported_count > 0 Or importall = 4 Then
                        proc_stack &= ">dg"
                        frmmain.Toolbar1_ButtonClick(frmmain.Toolbar.Item(1).Items.Item(toolbar_index(frmmain.Toolbar.Item(1), "OPEN")), False, False)
                    End If
                End If
            End If

            ' Shared state is reset for the next run: the temporary grid is released, importall is
            ' zeroed, the main timer is restarted and frmmain's grid selection returns to row and
            ' column 0.
            MsfgComputationDet = Nothing
            frmmain.Controls.Remove(frmmain.Controls.Item("Msfg3cdDet"))
            importall = 0
            frmmain.Timer1.Enabled = True
            rowselmain = 0 '' initailsing of grid selection rows  to zero to avoid selection of exising grid .
            colselmain = 0 '' initailsing of grd selection columns to zero.
            b_main = True
            Me.form_closed_in_code = True
            If Not Me.IsHandleCreated() Then
                Me.Select()
            End If
            Me.Close()
            b_main = False
        End If
        Exit Sub
' The error path repeats the end-of-run cleanup. It also shows this form again if it is hidden but
' not disposed, so the user gets the form back after a failed import.
imall_err:
        Dim intcntr As Integer
        For intcntr = 0 To frmmain.Toolbar.Count() - 1
            frmmain.Toolbar.Item(intcntr).Visible = True
        Next intcntr
        frmmain.FraMassImport.Visible = False
        If frmmain.frapanel.Visible = True Then
            frmmain.frapanel.Visible = False
            frmmain.frapanel.Visible = True
        End If
        importall = 0
        frmmain.Timer1.Enabled = True
        MsfgComputationDet = Nothing
        frmmain.Controls.Remove(frmmain.Controls.Item("Msfg3cdDet"))
        If Not Me.IsDisposed AndAlso Not Me.Visible Then Me.Show()
        msglog(Err.Description & Space(10) & "cmdImportAll_Click", False, True)
        If b_main Then Me.form_closed_in_code = False
    End Sub


    ''' <summary>
    ''' Only a non-blank folder choice replaces the path, so cancelling the dialog keeps the current
    ''' text.
    ''' </summary>
    Private Sub cmdbrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdbrowse.Click
        On Error GoTo cmdbrowse_Click
        Dim buffer As String
        buffer = BrowseFolder(fdBrowse, "Browse For Data Folder", "", Trim(TxtPYFolderPath.Text), 0)
        If Trim(buffer) <> "" Then
            TxtPYFolderPath.Text = buffer
        End If
        Exit Sub
cmdbrowse_Click:
        msglog(Err.Description & Space(10) & "cmdbrowse_Click", False, True)
    End Sub
    ''' <summary>
    ''' While the pointer moves over the browse control, its border is set to 3D.
    ''' </summary>
    Private Sub cmdbrowse_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdbrowse.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo cmdbrowse_MouseMove
        cmdbrowse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Exit Sub
cmdbrowse_MouseMove:
        msglog(Err.Description & Space(10) & "cmdbrowse_MouseMove", False, True)
    End Sub
End Class
