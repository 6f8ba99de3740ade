' Implements the main form's file commands. It opens a locked file read-only through a local copy
' and cleans up after it, gates opening behind a password dialog or marks protected files in the
' import grids, and builds the Open dialog. It also runs the save, print, Excel-export and
' minimize actions. Save, print and minimize first push entries into msfg1 and recompute it
' through processformula, tagging the caller in Processformula_calledproc and clearing the tag
' afterwards. The methods share form-level state such as rowsel, importall, printflag, caniE and
' Avoidformloadforvarref, so setting and resetting these values in order matters.
Option Strict Off
Option Explicit On

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bAction 1 asks the user, copies the file into a local folder and, on a successful copy,
    ''' rewrites the caller's filename to the copy and returns True. It returns False on No or on a
    ''' failed copy. bAction 2 tears down: it clears curfile, locks the form, closes the open file
    ''' number and deletes the file named by filename. Any other bAction does nothing and returns
    ''' False.
    ''' </summary>
    Public Function OpenFileInReadOnlyMode(ByRef filename As String, ByVal bAction As Byte) As Boolean
        On Error GoTo ErrHandler
        Dim objFileSystemObject As New Scripting.FileSystemObject
        Dim copyto_filename As String
        If bAction = 1 Then
            If (MsgboxVb6("File Already in Use. Do you want to open the File as Read Only?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProductTitle) = MsgBoxResult.Yes) Then
                ' LocalAppdataFolderPath is used only when STaxRunInNW is set and the path is not
                ' blank; every other case copies into Miscdb_Folder_Path under the same file name.
                If STaxRunInNW Then
                    If Trim(LocalAppdataFolderPath) <> "" Then
                        copyto_filename = LocalAppdataFolderPath & "\" & objFileSystemObject.GetFileName(filename)
                    Else
                        copyto_filename = Miscdb_Folder_Path & "\" & objFileSystemObject.GetFileName(filename)
                    End If
                Else
                    copyto_filename = Miscdb_Folder_Path & "\" & objFileSystemObject.GetFileName(filename)
                End If
                ' filename is redirected only after the copy reports success, so a failed copy
                ' leaves the caller's path unchanged and the result False.
                If CopyFileNew(filename, copyto_filename, True, "OpenFileInReadOnlyMode", 0) Then
                    filename = copyto_filename
                    OpenFileInReadOnlyMode = True
                End If
            End If
        ElseIf bAction = 2 Then
            curfile = ""
            setflags_forfile_edit(True)
            If islocked = False Then
                islocked = True
                lockform(Me, islocked)
            End If
            ' -120 marks "no file open"; it is restored after closing so a later call does not
            ' close the same number twice.
            If openfnumber <> -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If
            ' The delete comes after the handle is closed, since Windows refuses to delete a file
            ' that is still held open.
            DeleteFileNew(filename, "OpenFileInReadOnlyMode", "")
        End If
        objFileSystemObject = Nothing
        Exit Function
ErrHandler:
        ' Errors are only logged; the return value stays whatever was set before the fault.
        msglog((Err.Description & Space(10) & "OpenFileInReadOnlyMode"), False, True)
    End Function
	
	''' <summary>
	''' Returns True unless the file must be refused. With a file name and a password, mass-import
	''' modes (importall 2/3 and 5) mark the current grid row and return False without prompting.
	''' Otherwise the decoded sindex must match a fixed marker, or the file is reported as
	''' corrupted. Mode 8 accepts only when the SAVE_MIS setting is YES, and other modes show
	''' frmPassword in mode 3. Without a file name the dialog opens in mode 2 (password set) or mode
	''' 1 (none), and the result stays True.
	''' </summary>
	Private Function ShowPasswordForm(ByVal sPassword As String, ByVal sHint As String, ByVal sAnswer As String, Optional ByRef sFilename As String = "", Optional ByRef sindex As String = "", Optional ByRef MsgString As String = "") As Boolean
        On Error GoTo ErrHandler
		
        Dim caniE_this_time As Boolean
		
		
        ' caniE is saved here, cleared while decoding and restored on every exit path, including
        ' the error handler.
        caniE_this_time = caniE
        ShowPasswordForm = True
		
        If Trim(sFilename) <> "" Then
            If sPassword <> "" Then
                If importall = 2 Or importall = 3 Then
                    ' Column 2 is set to "1" here while the XML list below uses column 3 with 2;
                    ' each grid keeps its own status convention.
                    With CType(CType(Me, System.Windows.Forms.Form).Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
                        .set_TextMatrix(.Row, 1, "File is PassWord protected.")
                        .set_TextMatrix(.Row, 2, "1")
                    End With
                    ShowPasswordForm = False
                ElseIf importall = 5 Then
                    With MsfgInter(grdXMLFileList)
                        .set_TextMatrix(.Row, 2, "File is password-protected!")
                        .set_TextMatrix(.Row, 3, CStr(2))
                    End With
                    ShowPasswordForm = False
                Else
                    caniE = False
                    ' Any value other than the marker counts as corruption. When ExportDataToTDS
                    ' is 1, the message goes back through MsgString instead of the restore grid.
                    If Trim(Encrypt(sindex, 1)) <> "0.02.00.00.00.00" Then
                        caniE = caniE_this_time
                        If ExportDataToTDS = 1 Then
                            MsgString = "File has been corrupted"
                            ShowPasswordForm = False
                            Exit Function
                        End If
                        If importall = 8 Then
                            With frmmisrestore
                                .MSFG_dele_Rows.AddItem("")
                                .MSFG_dele_Rows.set_TextMatrix(.MSFG_dele_Rows.Rows - 1, 1, "File has been corrupted")
                            End With
                        End If
                        ShowPasswordForm = False
                        Exit Function
                    End If
                    If importall = 8 Then
                        ' In restore mode no dialog is shown: validPassword is 1 only when
                        ' SAVE_MIS is YES; otherwise the row is logged as password-protected and
                        ' validPassword stays 0.
                        validPassword = 0
                        If UCase(Trim(GetCurSetting(MsfgInter(0), "SAVE_MIS", 0, False, "", False))) = "YES" Then
                            validPassword = 1
                        Else
                            With frmmisrestore
                                .MSFG_dele_Rows.AddItem("")
                                .MSFG_dele_Rows.set_TextMatrix(.MSFG_dele_Rows.Rows - 1, 1, "Password protected file!")
                            End With
                        End If
                    Else
                        ' Avoidformloadforvarref is 1 only while frmPassword's members are being
                        ' set and is back to 0 before ShowDialog; the error handler also resets it
                        ' so a fault during setup cannot leave it at 1.
                        Avoidformloadforvarref = 1
                        frmPassword.strpassword = Trim(Encrypt(sPassword, 1))
                        frmPassword.strHintQuestion = Trim(Encrypt(sHint, 1))
                        frmPassword.strHintAnswer = Trim(Encrypt(sAnswer, 1))
                        frmPassword.strOpenFileName = sFilename
                        Avoidformloadforvarref = 0
                        caniE = caniE_this_time
                        Avoidformloadforvarref = 1
                        frmPassword.FormShowFor = 3
                        Avoidformloadforvarref = 0
                        ' validPassword is cleared before the dialog, so only a nonzero value set
                        ' while the dialog runs keeps the result True.
                        validPassword = 0
                        frmPassword.ShowDialog()
                        ' The form instance is disposed only when it is no longer loaded after the
                        ' dialog returns.
                        If (IsFormLoaded("frmPassword", "") = False) Then
                            frmPassword.Dispose()
                        End If
                    End If
                    If validPassword = 0 Then
                        ShowPasswordForm = False
                    End If
                End If
            End If
        Else
            'if the file is not selected ...
            If sPassword <> "" Then
                Avoidformloadforvarref = 1
                frmPassword.strpassword = Trim(sPassword)
                frmPassword.strHintQuestion = Trim(sHint)
                frmPassword.strHintAnswer = Trim(sAnswer)
                frmPassword.FormShowFor = 2
                Avoidformloadforvarref = 0
                frmPassword.ShowDialog()
                If (IsFormLoaded("frmPassword", "") = False) Then
                    frmPassword.Dispose()
                End If
            Else
                Avoidformloadforvarref = 1
                frmPassword.FormShowFor = 1
                Avoidformloadforvarref = 0
                frmPassword.ShowDialog()
                If (IsFormLoaded("frmPassword", "") = False) Then
                    frmPassword.Dispose()
                End If
            End If
        End If

        caniE = caniE_this_time
        Exit Function
ErrHandler:
        Avoidformloadforvarref = 0
        caniE = caniE_this_time
        msglog((Err.Description & Space(10) & "ShowPasswordForm"), False, True)
    End Function

    ''' <summary>
    ''' Configures and shows CommonDialog1Open. It returns "cdlCancel" on cancel, or the chosen name
    ''' and filter index joined by "///\\\", e.g. "a.tax///\\\1". Callers must split on that
    ''' separator. tflag selects template files (*.ttm), aychange selects the previous-year folder
    ''' and title, and sampleclick selects the Sample folder under curdir1.
    ''' </summary>
    Private Function commondilog(ByRef tflag As Boolean, ByRef aychange As Boolean) As String
        Dim file_path As String
        Dim dlgResult As System.Windows.Forms.DialogResult
        On Error GoTo ErrHandler
        CommonDialog1Open.FileName = ""
        Dim fInfo As New Scripting.FileSystemObject

        ' When Import is clicked, Open is called.
        ' When Import previous Years data is clicked, IMportall is called.
        ' Both should use this function
        ' Sometimes variable msampleclick gets True, but the First Time Import is clicked
        ' Because it is not reset. We need to reset that

        If sampleclick = False Then
            If tflag = False Then
                If GST_Software = 1 Then
                    CommonDialog1Open.Filter = "wgst (*.wgst)|*.wgst"
                    ' The start folder is the data folder (GST or tax) plus the year text in
                    ' txtname(2).
                    file_path = GSTdata_folder_path & "\" & txtname(2).Text
                Else
                    CommonDialog1Open.Filter = "Tax (*.tax)|*.tax"
                    file_path = data_folder_path & "\" & txtname(2).Text
                End If
                If aychange = True Then
                    If GST_Software = 1 Then
                        ' The previous-year folder is built from the first four characters:
                        ' "2016-2017" gives Val("2016") = 2016, so the folder becomes "2015-2016".
                        file_path = GSTdata_folder_path & "\" & CStr(Val(Mid(txtname(2).Text, 1, 4)) - 1) & "-" & CStr(Val(Mid(txtname(2).Text, 1, 4)))
                    Else
                        file_path = data_folder_path & "\" & CStr(Val(Mid(txtname(2).Text, 1, 4)) - 1) & "-" & CStr(Val(Mid(txtname(2).Text, 1, 4)))
                    End If
                End If
                CommonDialog1Open.FilterIndex = 1
                ' Only for setup option 2, a missing folder falls back to data_folder_path; other
                ' setups pass a possibly missing path to the dialog.
                If InstalledSetupOption = 2 Then
                    If Not fInfo.FolderExists(file_path) Then
                        file_path = data_folder_path
                    End If
                End If
            Else
                CommonDialog1Open.Filter = "Template(*.ttm)|*.ttm"
                file_path = data_folder_path & "\" & "Template"
            End If
        Else
            If GST_Software = 1 Then
                CommonDialog1Open.Filter = "wgst (*.wgst)|*.wgst"
            Else
                CommonDialog1Open.Filter = "Tax (*.tax)|*.tax"
            End If
            file_path = curdir1 & "\" & "Sample"
        End If
        CommonDialog1Open.InitialDirectory = file_path
        If tflag = False Then
            If GST_Software = 1 Then
                CommonDialog1Open.FileName = "*.wgst"
            Else
                CommonDialog1Open.FileName = "*.tax"
            End If
        Else
            CommonDialog1Open.FileName = "*.ttm"
        End If

        CommonDialog1Open.Title = IIf(aychange = True, "Import Previous Year Files", "Open")
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False
        ' From here, any error during the dialog jumps straight to the cancel check and skips
        ' checkAndChange_Curdir; dlgResult then keeps its default value and is not Cancel.
        On Error GoTo err_cancel
        dlgResult = CommonDialog1Open.ShowDialog()
        ' there is some confusion regarding Curdir, so it is fixed here
        checkAndChange_Curdir()
err_cancel:
        If dlgResult = System.Windows.Forms.DialogResult.Cancel Then
            commondilog = "cdlCancel"
            ' sampleclick is reset on cancel so the next Open does not start in the Sample folder.
            sampleclick = False
            Exit Function
        End If
        commondilog = CommonDialog1Open.FileName & "///\\\" & CStr(CommonDialog1Open.FilterIndex)

        Exit Function
ErrHandler:
        msglog((Err.Description & Space(10) & "commondilog"), False, True)
    End Function
	
	
	''' <summary>
	''' Saves the current return. When specialFBT_flag is nonzero, the sub-window context is swapped
	''' for the main grid's (flag 0, no ref table, 5 columns, main row and column selection). The
	''' saved values are put back on every exit: failed validation, after the save, and in the error
	''' handler. specialFBT_flag_copy = 1 records that the swap happened.
	''' </summary>
	Public Sub saveselect(ByRef tflag As Boolean, Optional ByRef SaveInFolder As String = "", Optional ByRef file_name As String = "", Optional ByRef avoid_BackTo_DataEntry_Zero As Boolean = False)
        Dim specialFBT_flag_copy As Byte
        Dim specialFBT_flag_saved As Byte
        Dim ref_table_name_copy As String = ""
        Dim totalsubwindowcolumns_copy As Integer
        Dim rowsel_copy As Integer
        Dim colsel_copy As Integer
        On Error GoTo ErrHandler
        If specialFBT_flag <> 0 Then
            specialFBT_flag_copy = 1
            specialFBT_flag_saved = specialFBT_flag
            totalsubwindowcolumns_copy = totalsubwindowcolumns
            ref_table_name_copy = ref_table_name
            rowsel_copy = rowsel
            colsel_copy = colsel
            specialFBT_flag = 0
            ref_table_name = ""
            totalsubwindowcolumns = 5
            rowsel = rowselmain
            colsel = colselmain
        End If

        ' The pending entry is closed first so inputvalidations sees the committed values.
        cmdclose_Click_Event(avoid_BackTo_DataEntry_Zero)
        Dim flag As Boolean
        flag = True
        flag = inputvalidations()
        ' In mass import, text already in column 2 of the current row means that row was flagged
        ' (for example as password-protected), so the save is skipped.
        If importall = 2 Or importall = 3 Then
            With CType(CType(Me, System.Windows.Forms.Form).Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
                If Trim(.get_TextMatrix(.Row, 2)) <> "" Then flag = False
            End With
        End If
        If flag = False Then
            If specialFBT_flag_copy = 1 Then
                specialFBT_flag = specialFBT_flag_saved
                totalsubwindowcolumns = totalsubwindowcolumns_copy
                ref_table_name = ref_table_name_copy
                rowsel = rowsel_copy
                colsel = colsel_copy
            End If
            Exit Sub
        End If


        Call formtogrid(Me, msfg1, -1, -1)
        Call makeinvisible()

        ' Row-count rule: for assessment years from 2015 outside fullmode, the recompute always
        ' covers 20 rows. Otherwise it covers rowsel or 20, whichever is larger. For example,
        ' rowsel 35 in fullmode recomputes 35 rows, and rowsel 12 recomputes 20.
        If ay_First_part >= 2015 And fullmode = False Then
            Processformula_calledproc = "saveselect1"
            Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If rowsel < 20 Then
                Processformula_calledproc = "saveselect2"
                Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Else
                Processformula_calledproc = "saveselect3"
                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""
        ' process_save receives the possibly swapped main-grid context; the sub-window values
        ' return only after it finishes.
        Call process_save(CommonDialog1Save, msfg1, tflag, SaveInFolder, file_name)

        If specialFBT_flag_copy = 1 Then
            specialFBT_flag = specialFBT_flag_saved
            totalsubwindowcolumns = totalsubwindowcolumns_copy
            ref_table_name = ref_table_name_copy
            rowsel = rowsel_copy
            colsel = colsel_copy
        End If

        Exit Sub
ErrHandler:
        If specialFBT_flag_copy = 1 Then
            specialFBT_flag = specialFBT_flag_saved
            totalsubwindowcolumns = totalsubwindowcolumns_copy
            ref_table_name = ref_table_name_copy
            rowsel = rowsel_copy
            colsel = colsel_copy
        End If

        msglog((Err.Description & Space(10) & "saveselect"), False, True)

    End Sub

	''' <summary>
	''' Prints the main report. It first kills any running report program. Setup option 2 without
	''' the CRYSTREP feature falls back to Excel export. It validates, recomputes, applies the
	''' unregistered-copy limits, then exports the grid to the report database and acts on
	''' printflag.
	''' </summary>
	Public Sub printselect()
        On Error GoTo err_Renamed

        CheckandKillExe("welrezo_report.exe", curdir1)
		
		If (InstalledSetupOption = 2) Then
			If (ChkFeatureAvailable(Me, "CRYSTREP", True, False) = False) Then
				Call mnuexporttoexcel_Click(mnuexporttoexcel, New System.EventArgs())
				Exit Sub
			End If
		End If
		
		cmdclose_Click_Event(False)
		If Not (inputvalidations()) Then Exit Sub
		
		' In fullmode the grid is recomputed only while txtinput is visible, after blank rows are
		' removed. Otherwise rowsel is forced to 20 and the form is pushed into the grid first.
		If fullmode Then
			If txtinput.Visible = True Then
				Call removeblankrow(msfg1, False, False, 0, False)
				If rowsel < 20 Then
                    Processformula_calledproc = "printselect1"
                    Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
                Else
                    Processformula_calledproc = "printselect2"
                    Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
				End If
			End If
		Else
			rowsel = 20
			Call formtogrid(Me, msfg1, -1, -1)
            Processformula_calledproc = "printselect3"
            Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
		End If
		Processformula_calledproc = ""
		Call makeinvisible()
		' Unregistered non-GST copies either check the DLL's saving limit or count prints locally.
		' demoremaindate moves from 15 to 16 only at exactly 15. A False from refreshdemolbl stops
		' the print.
		If UnRegister = True Then
			If GST_Software <> 1 Then
				If CommonObj.get_DemoExtentSavingLimit_fromDll > 0 Then
					If demoExtentCheck("PRINT", True) = False Then
						Exit Sub
					End If
				Else
					demoremainprint = demoremainprint + 1
					If demoremaindate = 15 Then
						demoremaindate = demoremaindate + 1
					End If
                    ' --  first refreshdemolbl should come
                    If (refreshdemolbl(1, "") = False) Then
                        Exit Sub
                    End If

                End If
			End If
		End If
	
		If ThisFeatureApplicable("PRINT", False, "") = False Then Exit Sub
		
		' printflag is cleared so the loop below waits for gridtodatabase's outcome: 1 runs the
		' report, 2 and 3 show messages, and 3 also falls back to Excel export.
		printflag = 0
		
		Call gridtodatabase(msfg1, MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols, 1, False)
		
		' The loop does not pump messages; it holds until printflag is no longer 0.
		Do While printflag = 0
		Loop 
		
		If printflag = 1 Then
            ' Rows marked space='True' are removed; the connection is then closed so this process
            ' does not hold the database while the report program runs, and it is reopened
            ' read-only afterwards.
            conRpt.Execute("Delete * from reportmorecolumns where space='True'")

            If conRpt.State = 1 Then conRpt.Close()
            conRpt = Nothing
            ' The report program receives "#Rpt_Type$MAIN|" as its argument.
            Call CheckAndShell(curdir1 & "\" & "welrezo_report.exe", "#Rpt_Type$" & "MAIN" & "|", False, AppWinStyle.NormalFocus, -1, "")

            conRpt = New ADODB.Connection
            OpenCon_ReadonlyMdb(conRpt, CurUserAPPpath & "\" & "RptTemplate.mdb", False, False, -1, False, False, 0)

            printflag = 0
        ElseIf printflag = 2 Then
            MsgWelrezo("1051", "", "", "")
            printflag = 0
        ElseIf printflag = 3 Then ' check welrezo_report.exe is have MAIN subRPT
            MsgWelrezo("2558", "", "", "")
            Call mnuexporttoexcel_Click(mnuexporttoexcel, New System.EventArgs())
            printflag = 0
        End If
        Exit Sub
err_Renamed: 
        msglog((Err.Description & Space(10) & "printselect"), False, True)
    End Sub
	
	''' <summary>
	''' Exports the grid for the Excel report without closing the pending entry first. Recompute
	''' rule: rowsel below 20 uses 20; otherwise fullmode uses rowsel, and any other mode forces
	''' rowsel to 20. printflag is read immediately after gridtodatabase, without waiting.
	''' </summary>
	Public Sub ExporttoExcelselect()
        On Error GoTo err_Renamed
        Dim valid As Boolean = True
        valid = inputvalidations()
		
		If valid = False Then Exit Sub
		
		
		If rowsel < 20 Then
            Processformula_calledproc = "ExporttoExcelselect1"
            Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If fullmode = True Then
                Processformula_calledproc = "ExporttoExcelselect2"
                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            Else
                rowsel = 20
                Processformula_calledproc = "ExporttoExcelselect3"
                Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""
        Call makeinvisible()
        
        If UnRegister = True Then
            If GST_Software <> 1 Then
                If CommonObj.get_DemoExtentSavingLimit_fromDll > 0 Then
                    If demoExtentCheck("PRINT", True) = False Then
                        Exit Sub
                    End If
                Else
                    demoremainprint = demoremainprint + 1
                    If demoremaindate = 15 Then
                        demoremaindate = demoremaindate + 1
                    End If
                    ' --  first refreshdemolbl should come
                    If (refreshdemolbl(1, "") = False) Then
                        Exit Sub
                    End If

                End If
            End If
        End If
        ' The salary item list is hidden before the export so it does not stay over the grid while
        ' frmReport is shown.
        lstsalaryitems.Visible = False
        printflag = 0

        Call gridtodatabase(msfg1, MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols, 0, True)

        If printflag = 1 Then
            ' frmReport opens only on printflag 1; on 2 a message is shown and the flag is
            ' cleared.
            frmReport.ShowDialog()
            If (IsFormLoaded("frmReport", "") = False) Then
                Disposeforms(frmReport)
            End If
        ElseIf printflag = 2 Then
            MsgWelrezo("1051", "", "", "")
            printflag = 0
        End If
        Exit Sub
err_Renamed:
        msglog((Err.Description & Space(10) & "ExporttoExcelselect"), False, True)
    End Sub
	
	''' <summary>
	''' Recomputes the grid with the same year and row rule as saveselect, then minimizes the MDI
	''' parent rather than this form.
	''' </summary>
	Public Sub minimizeselect()
        On Error GoTo ErrHandler
        If ay_First_part >= 2015 And fullmode = False Then
            Processformula_calledproc = "minimizeselect1"
            Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If rowsel < 20 Then
                Processformula_calledproc = "minimizeselect2"
                Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Else
                Processformula_calledproc = "minimizeselect3"
                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""
        MDIItax.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "minimizeselect"), False, True)
    End Sub
End Class
