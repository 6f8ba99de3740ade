' Code behind the main form: closing a tooltip panel, accepting a raised value from a heading
' combo box, starting a new file and opening an existing one. newselect and openselect follow the
' same sequence: close the active sub-window, check formula processing, offer to save the current
' work, then clear the form state shared with the rest of the form (curfile, ReadOnlyFile,
' cmbResVal, DDEstring_var and others). openselect then resolves a path, checks it with
' checkFileforOpen and falls back to read-only mode when the file is in use. It loads the file
' into msfg1, refreshes due dates and runs a series of follow-up checks that depend on the import,
' export and software-mode flags. Each routine catches its own errors and logs the message
' together with its own name through msglog.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' KeyAscii is compared with Keys.Escape (27); Escape hides the tooltip the same way losing
    ''' focus does.
    ''' </summary>
    Private Sub pictooltip_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrHand

        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            lstsalaryitems_position(0, lbltooltip)

        End If

        Exit Sub

ErrHand:

        msglog(Err.Description & Space(10) & "pictooltip_KeyPress")

    End Sub

    ''' <summary>
    ''' Hiding here as well as on Escape means the tooltip panel never stays up once focus moves to
    ''' another control.
    ''' </summary>
    Private Sub pictooltip_LostFocus()
        On Error GoTo ErrHand

        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub

ErrHand:

        msglog(Err.Description & Space(10) & "pictooltip_LostFocus")
    End Sub


    ''' <summary>
    ''' Returns False on a refused value or on any error, because the return value is only ever set
    ''' to True.
    ''' </summary>
    Private Function headsel(ByRef cmb As System.Windows.Forms.ComboBox, ByRef oldval As Integer, ByRef txthead As String, ByRef headconst As String) As Boolean

        On Error GoTo ErrHand


        ' An emptied combo is treated as unchanged by putting the old value back.
        If cmb.Text = "" Then cmb.Text = CShort(oldval)

        ' A value lower than the old one is refused, the old value is restored and the function
        ' returns False. An unchanged value returns True; a higher one reaches comboclick first.
        If Val(cmb.Text) < oldval Then
            ' Example: oldval 5 and text "3" shows message 570, puts "5" back and exits with
            ' False.
            MsgWelrezo("570")
            cmb.Text = CShort(oldval)
            cmb.Focus()
            Exit Function
        End If

        ' Val compares numerically, so "5" and "5.0" both count as unchanged and skip comboclick.
        If oldval = Val(cmb.Text) Then
            headsel = True
            Exit Function
        End If

        ' comboselected must be set before comboclick runs.
        comboselected = txthead

        comboclick(msfg1, cmb, oldval, headconst)

        ' The combo is rewritten from oldval after comboclick instead of keeping the typed text.
        cmb.Text = CStr(oldval)
        headsel = True

        Exit Function

ErrHand:
        msglog(Err.Description & "     headsel" & Space(10))
    End Function


    ''' <summary>
    ''' Returns 1 only when the user cancels the save prompt; every other exit, including errors and
    ''' refusals, returns 0.
    ''' </summary>
    Public Function newselect(Optional ByRef no_forstatus_chng As Boolean = False, Optional ByRef FrmChkTop20Index As Boolean = False, Optional ByVal strmsg As String = "") As Byte

        ' Multiple click on toolbar file icon fixed
        Dim OLd_curfile As String

        On Error GoTo ErrHand

        Dim save As String
        Dim tdsstatus As String, condition As String

        ' The open sub-window is closed first, so its edits are in place before the save prompt.
        cmdclose_Click_Event()

        ' When FrmChkTop20Index is set, the formula check and the save prompt are both skipped.
        If Not FrmChkTop20Index Then
            If valid_formula_proces() = 0 Then
                Exit Function
            End If

            ' A blank or whitespace-only strmsg falls back to the standard save question.
            If Trim(strmsg) = "" Then
                strmsg = "Do you want to save the changes you made just now? "
            End If

            save = save_validate(CommonDialog1Save, msfg1, strmsg)

            If save = "cancel" Then
                newselect = 1
                Exit Function
            End If
        End If

        ' When new files are not allowed, only the FrmChkTop20Index path carries on, after logging
        ' why; an ordinary request just stops.
        If Not ThisFeatureApplicable("NEW") Then
            If FrmChkTop20Index Then
                Dim str As String = "The file trying to open was corrupted and also new file creation is not possible."
                msglog(str, True, True)
            Else
                Exit Function
            End If
        End If

        specialerr_msg_proclist = ""

        ' The previous name is kept so that FileClosed_Event can be told which file was closed
        ' after curfile is cleared.
        OLd_curfile = curfile
        curfile = ""
        ReadOnlyFile = ""
        ereturnsatge_icons_hide()

        ' mnunew.Tag is expected as "status?condition". For example, "Company?X" gives tdsstatus
        ' "Company" and condition "X". Without a "?" the Mid length becomes -1, which raises an
        ' error that ErrHand logs.
        tdsstatus = Mid(mnunew.Tag, 1, InStr(1, mnunew.Tag, "?") - 1)
        condition = Mid(mnunew.Tag, InStr(1, mnunew.Tag, "?") + 1)

        ' The block check runs on the condition when there is one, otherwise on the status; a
        ' blocked result blanks the status.
        If Trim(condition) <> "" Then
            If stat_as_yr_block(condition, AssYear, True) Then tdsstatus = ""
        Else
            If stat_as_yr_block(tdsstatus, AssYear, True) Then tdsstatus = ""
        End If

        ' A blank status falls back to "Individual" and drops any condition.
        If tdsstatus = "" Then tdsstatus = "Individual" : condition = ""


        If no_forstatus_chng = False Then
            forstatuschange(tdsstatus, False, True, condition)

        End If

        makeinvisible()
        ClearUndoGrid(Me)
        cmbResSelectedIndex_val = ""
        DDEstring_var = ""
        Last_EreturnData = ""
        cmbResVal = ""
        setflags_forfile_edit(True)
        ' -120 marks that no file handle is held; the handle is closed once and the marker
        ' restored, so a second call does not close it again.
        If Not openfnumber = -120 Then
            FileClose(openfnumber)
            openfnumber = -120
        End If

        FileClosed_Event(OLd_curfile)
        XlClxn_SwMoreDet = Nothing
        frabetaedit.Visible = False

        Exit Function

ErrHand:
        msglog(Err.Description & Space(10) & "newselect_EH")

    End Function

    ''' <summary>
    ''' tflag, aychange, ShowPasswordWindow, MsgString and AvoidPasswordChk are passed on to the
    ''' open and load helpers. opengid bypasses the file dialog. Whenever the user answered "no" to
    ''' the save prompt, each early exit calls setflags_forfile_edit(False).
    ''' </summary>
    Public Sub openselect(ByRef tflag As Boolean, Optional ByRef aychange As Boolean = False, Optional ByRef opengid As String = "", Optional ByRef ShowPasswordWindow As Byte = 0, Optional ByRef MsgString As String = "", Optional ByVal AvoidPasswordChk As Byte = 0)
        Dim FileInUse As Boolean
        Dim SavePassword As Boolean

        On Error GoTo ErrHand

        Dim open1 As String
        Dim fnumber As Integer
        Dim fopen As String
        Dim fs As Scripting.FileSystemObject
        Dim fndspc As Integer
        Dim ActFilePrompt As String
        Dim msfg As AxwingridCAERPV1.Axwingrid
        Dim msgstr As String

        Dim SCV As Boolean
        ' The caniE value at entry is kept so that ErrHand can restore it.
        SCV = caniE
        open1 = ""

        cmdclose_Click_Event()

        If valid_formula_proces() = 0 Then
            Exit Sub
        End If

        msgstr = save_validate(CommonDialog1Save, msfg1, "Do you want to save the changes you made just now? ")

        If msgstr = "cancel" Then
            Exit Sub
        End If

        fullmode = True
        Toolbar.Item(1).Items.Item(toolbar_index(Toolbar.Item(1), "HOME")).Enabled = True
        modechange()

        If Trim(opengid) = "" Then
            ' commondilog returns either a string starting "cdlCancel" or "path///\\\n". For
            ' example, "C:\a.tds///\\\2" gives fopen "C:\a.tds" and fndspc 2.
            fopen = commondilog(tflag, aychange)

            If Mid(fopen, 1, 9) = "cdlCancel" Then
                If msgstr = "no" Then setflags_forfile_edit(False)
                Exit Sub
            End If

            fndspc = CShort(Mid(fopen, InStr(fopen, "///\\\") + 6))
            fopen = Mid(fopen, 1, InStr(fopen, "///\\\") - 1)

        Else
            ' With a given path, fndspc stays 0.
            fopen = opengid
        End If

        specialerr_msg_proclist = ""
        cmbResSelectedIndex_val = ""
        DDEstring_var = ""
        Last_EreturnData = ""
        cmbResVal = ""

        ' Cleared so that only a password picked up during this open is written into the grid
        ' further down.
        filepassword = ""
        fnumber = FreeFile()
        fs = New Scripting.FileSystemObject

        ' Where a missing file is reported depends on the caller mode: the mass-import grids
        ' (importall 2, 3 or 5), MsgString (export or importall 9), the restore grid (8), or
        ' message 571.
        If Not fs.FileExists(fopen) Then
            fs = Nothing
            If importall = 2 Or importall = 3 Then
                msfg = Me.Controls.Item("PyMassImprtGrd")
                msfg.set_TextMatrix(msfg.Row, 1, "File does not exist...!")
                msfg.set_TextMatrix(msfg.Row, 2, CStr(1))

            ElseIf ExportDataToTDS = 1 Then
                MsgString = "File does not exist...!"
            ElseIf importall = 5 Then
                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "File does not exist!")
                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, CByte(1))
            ElseIf importall = 8 Then
                frmmisrestore.MSFG_dele_Rows.AddItem("")
                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "File does not exist...")
            ElseIf importall = 9 Then
                MsgString = "File does not exist...!"
            Else
                MsgWelrezo("571")
            End If
            If msgstr = "no" Then setflags_forfile_edit(False)
            Exit Sub
        End If

        ' On success the file opens writable. On failure, FileInUse and open1 decide between the
        ' read-only route, a redirect to another file, or giving up.
        If checkFileforOpen(fopen, msgstr, False, ShowPasswordWindow, MsgString, False, Nothing, AvoidPasswordChk, False, "", FileInUse, aychange, True, open1, tflag, False, Nothing, Nothing, False, "") Then
            ReadOnlyFile = ""
        Else
            If FileInUse Then
                ' Reopening the file that is already current is refused.
                If curfile = fopen Then
                    MsgBoxvb6("File Already kept Open", MsgBoxStyle.Exclamation, ProductTitle)
                    If msgstr = "no" Then setflags_forfile_edit(False)
                    Exit Sub
                End If
                ' An in-use file cannot be opened read-only for a year change or when tflag is
                ' set.
                If aychange Or tflag Then
                    MsgWelrezo("574")
                    If msgstr = "no" Then setflags_forfile_edit(False)
                    Exit Sub
                End If

                If Not OpenFileInReadOnlyMode(fopen, 1) Then
                    If msgstr = "no" Then setflags_forfile_edit(False)
                    Exit Sub
                End If

                ' If the second check fails after switching to read-only mode, DeleteFileNew is
                ' called on fopen before giving up.
                If Not checkFileforOpen(fopen, msgstr, False, ShowPasswordWindow, MsgString, False, Nothing, AvoidPasswordChk, False, "", FileInUse, aychange, False, "", False, False, Nothing, Nothing, False, "") Then
                    DeleteFileNew(fopen, "openselect")
                    If msgstr = "no" Then setflags_forfile_edit(False)
                    Exit Sub
                End If

                ' Keeps only the file name. For example, "C:\x\a.tds" gives "a.tds (Read-Only)".
                ReadOnlyFile = Mid(fopen, InStrRev(fopen, "\", Len(fopen)) + 1) & " (Read-Only)"

            Else
                ' A non-empty open1 names another file to open instead. The call recurses with it
                ' as opengid, and ">p1" is appended to proc_stack to record the path taken.
                If open1 <> "" Then
                    proc_stack = proc_stack & ">p1"
                    openselect(False, False, open1, 0, "", 0)
                    Exit Sub
                Else
                    If msgstr = "no" Then setflags_forfile_edit(False)
                    Exit Sub
                End If
            End If
        End If

        totalsubwindowcolumns = 5
        rowselmain = 0
        colselmain = 0
        Me.Cursor = Cursors.WaitCursor
        ' A value of 2 is left as is; otherwise the flag is 1 only while getfromfile runs.
        If Not bAvoid_Name_Address = 2 Then bAvoid_Name_Address = 1
        ' Fileopening stays 1 until ChkTop20Index finishes, and ErrHand clears it if an error
        ' occurs first.
        Fileopening = 1

        getfromfile(msfg1, fopen, aychange, tflag, MsgString)

        If Not bAvoid_Name_Address = 2 Then bAvoid_Name_Address = 0
        Me.Cursor = Cursors.Default

        sampleclick = False

        Dim DueDateChange As Boolean

        duedatestolist(msfg1, False, True, Nothing, False, DueDateChange)

        ' A due-date change is saved straight away only for a plain interactive open of a
        ' writable, unlocked file.
        If (importall = 0 And ExportDataToTDS = 0 And Not sampleclick And tflag = False And aychange = False) Then
            If DueDateChange = True And FileLockedByError <> 1 And ReadOnlyFile = "" Then
                SaveToFile(msfg1, fopen, tflag, True, False, False)
                duechange = True
            End If
        End If


        ' A tflag open or a dialog result of 2 leaves the grid unnamed. The filing date comes from
        ' the year before "-" in txtname(2): with "2024-25", a day before 1-Apr-2024 gives that
        ' date, and otherwise today.
        If tflag Or fndspc = 2 Then
            curfile = ""
            ReadOnlyFile = ""
            ActFilePrompt = Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-") - 1)
            If Today < CDate("1-Apr-" & ActFilePrompt) Then
                txtfildate.Text = VB6.Format("1-Apr-" & ActFilePrompt, "dd-mmm-yyyy")
            Else
                txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
            End If

        End If

        ' A pending message ID is shown once and then cleared.
        If VCmsgID <> "" Then MsgWelrezo(VCmsgID)
        VCmsgID = ""

        If fullmode Then
            msfg1.Visible = True
        End If

        hidetoprows()
        showrowswhilefromulaprocess(msfg1, 20, msfg1.Rows - 1)
        ' duechange is a form-level flag, so its current value decides the edit flags here.
        setflags_forfile_edit(duechange)

        ' The password goes into cell (1,4) only when the grid has that cell.
        If filepassword <> "" And msfg1.Rows > 1 And msfg1.Cols > 4 Then
            msfg1.set_TextMatrix(1, 4, Trim(filepassword))
            setflags_forfile_edit(False)
        End If

        If fullmode Then
            nextinputbox(msfg1, txtinput, 20, 1)
        End If
        PANimageshow("MAIN", txtname(6).Text)
        proc_stack = proc_stack & ">p2"

        If TDSSWVersionConversionFlag = 1 Then
            CheckAndDeleteOldTDSSubWindow(fs.GetFileName(fopen)) 'This line should be before calling ChkTop20Index on precautionary basis, so that it is not deleted after due window has re-opened by ChkTop20Index. 
        End If

        ' A failed ChkTop20Index ends the open, skipping every later step.
        If Not ChkTop20Index(msfg1, , tflag, MsgString) Then
            Fileopening = 0
            Exit Sub
        Else
            Fileopening = 0
        End If

        If aychange = False Or ay_First_part < 2015 Then
            If SettingsChanged(MsfgInter(0)) Then
                MnuSettings_Click_Event()
            End If
        End If

        Form3CDToolBarImageLoad()

        ' With a file name set and fullmode off, an ITSHEET value of TRUE in cell (1,10) runs the
        ' IT toolbar action. In the 2050 interactive case, the pincode check must pass first.
        If Trim(curfile) <> "" And fullmode = False Then
            If importall = 5 Then
                'do not call IT function
            ElseIf getArgColVal("ITSHEET", msfg1.get_TextMatrix(1, 10)) = "TRUE" Then
                If ay_First_part = "2050" And ExeRunningInHiddenMode = 0 And GST_Software = 0 And RecreateMISAutoContinue = False And importall = 0 And ExportDataToTDS = 0 Then
                    If Check_PincodeMsgShown() Then
                        Toolbar4_ButtonClick(Toolbar.Item(4).Items.Item(toolbar_index(Toolbar.Item(4), "IT")), False)
                    End If
                Else
                    Toolbar4_ButtonClick(Toolbar.Item(4).Items.Item(toolbar_index(Toolbar.Item(4), "IT")), False)
                End If
            Else
                If ay_First_part = "2050" And ExeRunningInHiddenMode = 0 And GST_Software = 0 And RecreateMISAutoContinue = False And importall = 0 And ExportDataToTDS = 0 Then
                    Check_PincodeMsgShown()
                End If

            End If
        Else
            ' A year change opened without tflag runs only the pincode check, and is skipped
            ' during import modes 2 and 5.
            If aychange = True And tflag = False Then

                If GST_Software = 0 Then

                    If importall = 5 Or importall = 2 Then
                    ElseIf ay_First_part = "2050" And ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
                        Check_PincodeMsgShown(True)
                    End If
                End If
            End If
        End If

        ' In GST mode the setting held in cell (7,29) is reapplied through menu_sw_save.
        If importall = 0 AndAlso GST_Software = 1 Then

            If Trim(msfg1.get_TextMatrix(7, 29)) <> "" Then
                menu_sw_save(msfg1.get_TextMatrix(7, 29), Nothing, True, False)
            End If
        End If


        ' The undo grid is cleared after all of the post-load edits above, so none of them can be
        ' undone.
        ClearUndoGrid(Me)
        ' Read-only mode is applied in its second stage only after the load is complete.
        If Not ReadOnlyFile = "" Then
            OpenFileInReadOnlyMode(fopen, 2)
        End If


        If GST_Software = 0 Then
            If FileLockedByError = 0 And ReadOnlyFile = "" Then
                If importall = 0 And ExportDataToTDS = 0 And Not sampleclick And tflag = False And aychange = False And Trim(curfile) <> "" And Not FileInUse Then
                    ' A saved password is exported, removed from the database, and the user is
                    ' told where it is kept.
                    If avoid_password_save(SavePassword) Then
                        If SavePassword Then
                            If PassworExportToXl(True) Then
                                delete_password_db(False)

                                MsgWelrezo("2099", "SETTING_GTI", currformat(Trim(GetCurSetting(MsfgInter(0), "EFILE_PSWD_GTI", 0, False, "", False)), True, "", False, False), "")
                            End If
                        End If
                    End If
                End If
            End If
        End If


        If GST_Software = 0 Then
            If ay_First_part >= 2022 Then
                If FileLockedByError = 0 And ReadOnlyFile = "" Then
                    If Not RecreateMISAutoContinue Then
                        If ExeRunningInHiddenMode = 0 Then

                            ' The path check is case-insensitive and skips files whose path
                            ' contains AutorecoverStr.
                            If importall = 0 And ExportDataToTDS = 0 And Not sampleclick And tflag = False And aychange = False And Trim(curfile) <> "" And Not FileInUse And InStr(1, UCase(fopen), UCase(AutorecoverStr)) = 0 Then
                                showmsgfordoubticon()
                            End If
                        End If
                    End If
                End If
            End If
        End If


        Exit Sub

' The caniE value from entry, Fileopening and the cursor are all restored before logging, so a
' failed open does not leave the form in its loading state.
ErrHand:
        caniE = SCV
        Fileopening = 0


        msglog(Err.Description & Space(10) & "openselect")
        Me.Cursor = Cursors.Default

    End Sub

End Class
