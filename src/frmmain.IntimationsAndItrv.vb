' Code behind the main form's intimation menu, e-filing password dialog, saved ITR-V opening, link
' actions, error links and expand/collapse menu. Menu handlers set the global impcon before
' showing frmblankforms modally, dispose it if it is no longer loaded, and some reset impcon
' afterwards. Mail download writes a command file and launches an external program that reads it.
' openSavedITRV finds or picks an ITR-V PDF and tries to open it with a password built from PAN
' and date of birth. Where no PAN and date of birth are found, it falls back to
' show_PANDOBinterface, which collects them in frmblankforms.
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on MenuTag; unrecognised tags do nothing, and any runtime error jumps to schkerr,
    ''' which only logs it.
    ''' </summary>
    Private Sub mnuintimations_ClickEvent(ByVal MenuTag As String, Optional ByRef AvoidMsg As Boolean = False, Optional ByRef username As String = "")
        Dim DWNLD_MAIL As Boolean = False
        On Error GoTo schkerr
        Dim fso As New Scripting.FileSystemObject
        Dim strAll As String
        Dim temp2(10) As String
        Dim path_reconcilation As String

        ' Under setup option 2 the whole menu is gated by the "OTHERS" feature check.
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
        End If

        If MenuTag = "HELP" Then Exit Sub
        If MenuTag = "IMPORT" Then
            impcon = 15
            frmblankforms.ShowDialog()
            If IsFormLoaded("frmblankforms", "") = False Then
                Disposeforms(frmblankforms)
            End If


        ElseIf (MenuTag = "DOWNLOAD" Or MenuTag = "MAILSETTINGS" Or MenuTag = "AUTODOWNLOADMAILS") Then
            If MenuTag = "AUTODOWNLOADMAILS" Then
                DWNLD_MAIL = True
            Else
                If CanEditInserverCopy("MAILDOWNLOAD_OR_AUTO", False) = True Then
                    DWNLD_MAIL = True
                End If
            End If
            If (DWNLD_MAIL = True) Then
                ' A result of 0 sends the user to the framework download and stops here, so no
                ' command file is written.
                If CheckDotnetFrameworkVersion(True, False) = 0 Then

                    CheckAndDownloadOtherfeature(Me, "DOTNET4Full", True, False, False)
                    Exit Sub
                End If
                If (CheckAndOpenBillinfo(False, True, AvoidMsg) = True) Then
                    path_reconcilation = curdir1 & "\SupportPrg\ReadPDF\ReadPDF.exe"

                    ' The command line is a "?"-separated prefix followed by "#KEY$value|" pairs;
                    ' the MENU pair tells the external program which of the three tags started it.
                    strAll = "1?" & data_folder_path & "?" & AssYear & "?Saral?" & path_reconcilation & "?" & "#MISCPATH$" & Miscdb_Folder_Path & "|" & "#MENU$" & MenuTag & "|" & "#HIGHEST_AY$2024-2025" & "|#BATCH$" & batchno & "|"

                    ' Passes the window handle of txtname(10) as a plain integer inside the
                    ' command text.
                    strAll = strAll & "#SARALTDSTXTHWND$" & txtname(10).Handle.ToInt32 & "|"
                    If MenuTag = "AUTODOWNLOADMAILS" Then
                        ' The WS and Username pairs are added only for the automatic download.
                        strAll = strAll & "#WS$1|#Username$" & username & "|"
                    End If
                    ' Bit test on DatabaseType; IsSQL is YES only when the SQL connection string
                    ' built from settings is not blank, and the pair is omitted entirely for
                    ' non-SQL databases.
                    If ((DatabaseType And DatabaseTypes.IsSQLdatabase) = DatabaseTypes.IsSQLdatabase) = True Then
                        Dim sqlConstr As String
                        sqlConstr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
                        If Trim(sqlConstr) <> "" Then
                            strAll = strAll & "#IsSQL$YES|"
                        Else
                            strAll = strAll & "#IsSQL$NO|"

                        End If
                    End If
                    strAll = strAll & "#PrdctNameForFAQ$" & CommandForFAQ & "|"
                    ' FileReadWrite writes from temp2, and the text is placed at index 1, not 0.
                    temp2(1) = strAll
                    FileReadWrite(curdir1 & "\DownldMailCmdLn.txt", False, 10, "", "W", temp2, "", Nothing, 0, "", False, False, "mnuintimations_ClickEvent", False, Nothing)
                    ' The file must be written first, because the launched program receives only
                    ' its path after "1?", not the data itself.
                    CheckAndShell(curdir1 & "\SupportPrg\Mails\DownloadMail.exe", "1?" & curdir1 & "\DownldMailCmdLn.txt", False, AppWinStyle.NormalFocus, -1, "")
                End If
            End If


        ElseIf MenuTag = "ALLASSESSE" Then
            ExecuteReadPdfExe(Me, "ALLASSESSE", "", "", "", False)

        ElseIf MenuTag = "CURASSESSE" Then
            ' Processing the current assessee needs the PAN box txtname(6) filled; otherwise
            ' message 653 is shown and nothing runs.
            If Trim(txtname(6).Text) = "" Then
                MsgWelrezo("653", "", "", "")
                Exit Sub
            End If
            ExecuteReadPdfExe(Me, "CURASSESSE", "", "", "", False)

        End If
        fso = Nothing
        Exit Sub
schkerr:
        msglog(Err.Description & Space(10) & "mnuintimations_ClickEvent", False, True)
    End Sub

    ''' <summary>
    ''' If both flags are True the e-way bill mode wins, because it is tested first.
    ''' </summary>
    Public Sub DeleteEfilingPassword(Optional ByVal is_e_way_bill As Boolean = False, Optional ByVal is_einvoice_pass As Boolean = False)
        On Error GoTo OpenSwerr
        If (is_e_way_bill) Then
            impcon = 40
        ElseIf (is_einvoice_pass) Then
            impcon = 50
        Else
            impcon = 11
        End If

        frmblankforms.ShowDialog()
        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If


        ' impcon goes back to 0 only on the normal path; the error path logs without resetting it.
        impcon = 0
        Exit Sub
OpenSwerr:
        msglog(Err.Description & "DeleteEfilingPassword", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only when a PDF was opened by one of the lookups below; cancel, a non-PDF file
    ''' or an icon click with no stored file all return False.
    ''' </summary>
    Private Function openSavedITRV(Optional ByVal bIconClick As Boolean = False) As Boolean
        Dim ParentLoaded As Boolean
        On Error GoTo schkerr
        Dim ackNo As String
        Dim fileExtension As String
        Dim efilingDate As String
        Dim getITRVlink As String
        Dim filePdfToBeopened As String
        Dim sreason As String
        Dim fso As New Scripting.FileSystemObject
        Dim result As System.Windows.Forms.DialogResult

        Dim YY1 As Integer
        Dim YY2 As Integer
        Dim sAssPath As String
        Dim ay As String
        Dim fso_path_Ack As String
        Dim FiliName As String, strTemp As String

        Dim Rs As ADODB.Recordset
        Dim flg1 As Boolean
        Dim flgAvoidErrMsgInITRv_PasswordProtect As Byte

        ackNo = "" : efilingDate = ""
        ay = ""

        'B.Open saved ITR-V option: This should open a pre-filled page with the last used [PAN, DOB and File path] 
        'and depending on what is already available in the DB,The user should be able to change the details.
        getITRVlink = msfg1.TextMatrix(2, 19)
        ' Grid cell (2,19) stores the path with data_folder_path replaced by the $DataPath$
        ' placeholder, so it is expanded here and dropped if the file is gone.
        If getITRVlink <> "" Then
            getITRVlink = Replace(getITRVlink, "$DataPath$", data_folder_path, , , vbTextCompare)
            If fso.FileExists(getITRVlink) = False Then getITRVlink = ""
        End If
        ' A stored path is ignored for rectified returns, and the user picks a file instead.
        If Trim(getITRVlink) <> "" And Trim(UCase(msfg1.TextMatrix(2, 4))) <> "RECTIFIED" Then
            filePdfToBeopened = getITRVlink
        Else
            ' An icon click never opens a file dialog; without a usable stored path it just
            ' returns False.
            If bIconClick = True Then
                openSavedITRV = False : Exit Function
            End If

            With CommonDialog1Open
                .Filter = "pdf Files(*.pdf)|*.pdf"
                .FileName = ""
                ' Starts browsing in FormV\<AssYear> when it exists, else FormV, else wherever the
                ' dialog defaults.
                If fso.FolderExists(data_folder_path & "\FormV\" & AssYear) = True Then
                    .InitialDirectory = data_folder_path & "\FormV\" & AssYear
                Else
                    If fso.FolderExists(data_folder_path & "\FormV\") = True Then
                        .InitialDirectory = data_folder_path & "\FormV\"
                    End If
                End If
                .FileName = "*.pdf"


                .Title = "Open"
                .ShowReadOnly = False
                .CheckFileExists = True
                .CheckPathExists = True
                .RestoreDirectory = False
                result = .ShowDialog()
            End With

            If result = System.Windows.Forms.DialogResult.Cancel Then
                fso = Nothing : Exit Function
            End If

            On Error GoTo schkerr

            filePdfToBeopened = CommonDialog1Open.FileName

        End If
        Dim fll As String
        fileExtension = LCase(fso.GetExtensionName(filePdfToBeopened))
        ' A non-PDF choice shows message 642 and reopens the picker by recursion; this call then
        ' returns False regardless of what the nested call does.
        If fileExtension <> "pdf" Then
            If bIconClick = True Then
                openSavedITRV = False
                Exit Function
            Else
                Call MsgWelrezo("642", "", "", "")
                Call openSavedITRV(False)
            End If

            fso = Nothing : Exit Function
        End If
        ' Files under data_folder_path\FormV take the assessment year from their first subfolder:
        ' for ...\FormV\1234-5678\x.pdf, YY1 points past "FormV\", YY2 finds the next backslash
        ' and ay becomes "1234-5678".
        If InStr(1, filePdfToBeopened, (data_folder_path & "\FormV\"), vbTextCompare) = 1 Then
            YY1 = Len(data_folder_path & "\FormV\") + 1
            YY2 = InStr(YY1, filePdfToBeopened, "\", vbBinaryCompare)
            If YY2 > 0 Then ay = Mid(filePdfToBeopened, YY1, YY2 - YY1)
            If InStr(1, ay, "-") > 0 Then
                If Val(Mid(ay, 1, InStr(1, ay, "-") - 1)) > 0 Then
                    If checkAYformat(ay) = True Then


                        ' With ay "1234-5678", Mid(ay,3,2) is "34" and Mid(ay,8,2) is "78", giving
                        ' table Efiling3478; a shorter ay would give a shorter table name.
                        sAssPath = "Efiling" & Mid(ay, 3, 2) & Mid(ay, 8, 2)
                        If returnAckNo_filingDate(ackNo, efilingDate, fso.GetFileName(filePdfToBeopened)) = True Then
                            Rs = New ADODB.Recordset
                            Rs.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
                            ' Matches on either the stored PDF name or the acknowledgement number,
                            ' and single quotes are doubled so names containing them stay valid
                            ' SQL.
                            Rs.Open("select * from " & sAssPath & " where [ITRVpdfFileName]='" & Replace(fso.GetFileName(filePdfToBeopened), "'", "''") & "' or  [ACKno]='" & Replace(ackNo, "'", "''") & "' ", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                            If Rs.EOF = False Then
                                openSavedITRV = getPAN_DOB_shellExcute(ackNo, efilingDate, filePdfToBeopened, ay, Rs.Fields("PAN").Value, bIconClick)
                                ' OrElse stops before comparing a DBNull value, and the name is
                                ' stored only when it is missing or different.
                                If IsDBNull(Rs.Fields("ITRVpdfFileName").Value) OrElse Rs.Fields("ITRVpdfFileName").Value <> fso.GetFileName(filePdfToBeopened) Then
                                    fll = fso.GetFileName(filePdfToBeopened)
                                    ' Longer names are only logged, so the row keeps its old name
                                    ' and timestamp.
                                    If Len(fll) > 255 Then
                                        sreason = "ITRVpdfFileName column Update text length is >255" & Space(10) & "openSavedITRV"
                                        msglog(sreason, False, True)
                                    Else
                                        Rs.Fields("ITRVpdfFileName").Value = fll


                                        Rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")

                                        ' The flag stays 1 if Update raises an error, and the
                                        ' handler passes it to close_recordsetcommon.
                                        flgAvoidErrMsgInITRv_PasswordProtect = 1
                                        Rs.Update()
                                        flgAvoidErrMsgInITRv_PasswordProtect = 0


                                        ' The change is written to the updation log only for
                                        ' non-SQL databases.
                                        If ((DatabaseType And DatabaseTypes.IsSQLdatabase) = DatabaseTypes.IsSQLdatabase) = False Then
                                            SaveMisUpdationINUpdationLog(sAssPath, Trim(ackNo) & "|" & Trim(Rs.Fields("PAN").Value.ToString()), "Update", "ITRVpdfFileName", False, False)
                                        End If
                                    End If
                                End If

                                ParentLoaded = True

                            End If
                            Rs.Close()
                        End If
                    End If
                End If
            End If
        ElseIf Trim(txtname(6).Text) <> "" And txtname(3).Text <> "" Then
            ' Fallback for files outside FormV: with PAN ABCDE1234F, strTemp is XXXDE1234X, and
            ' the file name must contain that text, ignoring case.
            Dim sPan As String : sPan = Trim(UCase(Replace(txtname(6).Text, " ", "", , , vbBinaryCompare)))
            strTemp = "XXX" & Mid(sPan, 4, 6) & "X"
            If InStr(1, filePdfToBeopened, strTemp, vbTextCompare) > 0 Then
                ParentLoaded = True
                Dim sDOB As String
                ' Password candidate is the lowercased, space-free PAN followed by the date from
                ' txtname(3) formatted with the ddmmyyyy pattern.
                sDOB = LCase(Replace(UCase(txtname(6).Text), " ", "", , , vbBinaryCompare)) & get_required_format(txtname(3).Text & ",ddmmyyyy)")
                ' A True result from the validity check ends the function and returns True without
                ' opening the file.
                If CheckITRV_PDFfile_InValid(filePdfToBeopened, sDOB, sPan, txtname(3).Text, txtname(0).Text, "") = True Then
                    openSavedITRV = True
                    Exit Function
                End If

                If shellExecute_fillPassword_ITRv(Me, filePdfToBeopened, sDOB, False, False) = True Then
                    FiliName = fso.GetFileName(filePdfToBeopened)


                    fso_path_Ack = data_folder_path & "\FormV\" & AssYear & "\"
                    ' After a successful open, a copy goes into FormV\<AssYear> if not already
                    ' there. The grid path is recorded only when cell (2,19) is empty and the
                    ' return is not rectified.
                    If fso.FileExists(fso_path_Ack & FiliName) = False Then
                        CreateFolderRecursive(data_folder_path & "\FormV\" & AssYear)
                        fso.CopyFile(filePdfToBeopened, fso_path_Ack, True)
                        If Trim(msfg1.TextMatrix(2, 19)) = ("") Then
                            If Trim(UCase(msfg1.TextMatrix(2, 4))) <> "RECTIFIED" Then
                                setflags_forfile_edit(False)
                                msfg1.TextMatrix(2, 19) = Replace(fso_path_Ack & FiliName, data_folder_path, "$DataPath$", , , vbTextCompare)
                            End If
                        End If

                    End If

                End If
            End If
        End If

        ' Any case not handled above, including a failed table lookup, falls back to asking for
        ' PAN and date of birth, except on icon clicks.
        If ParentLoaded = False Then
            If bIconClick = False Then
                Call show_PANDOBinterface("", ackNo, efilingDate, filePdfToBeopened, ay)
            End If
        End If

        Rs = Nothing
        fso = Nothing
        Exit Function
schkerr:
        ' On this one error number the handler creates the efiling files for sAssPath, reopens
        ' ConCommonMIS and retries the failing statement with Resume. flg1 limits this to one
        ' retry.
        If Err.Number = -2147217865 And flg1 = False Then
            Dim tblName As String
            tblName = Miscdb_Folder_Path & "\" & MISMDBname
            createFilesForEfilingProcessingStatusCheck(tblName, "efiling", sAssPath, "")
            ConCommonMIS.Close()
            ConCommonMIS.Open()
            flg1 = True
            If ((DatabaseType And DatabaseTypes.IsSQLdatabase) = DatabaseTypes.IsSQLdatabase) = False Then
                SaveMisUpdationINUpdationLog(sAssPath, "", "CreateEfilingTable", "", False, False)
            End If
            Resume
        End If
        msglog(Err.Description & Space(10) & "openSavedITRV", False, True)
        close_recordsetcommon(Rs, flgAvoidErrMsgInITRv_PasswordProtect, 0, False)

    End Function

    ''' <summary>
    ''' Unprotected PDFs are validated and opened directly; only protected ones reach the
    ''' frmblankforms dialog.
    ''' </summary>
    Private Sub show_PANDOBinterface(ByVal sPAN As String, ByVal ackNo As String, ByVal efilingDate As String, ByVal flName As String, ByVal ay As String)
        Dim flg As Integer
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        If IsPdfPwProtected(flName) = False Then
            If CheckITRV_PDFfile_InValid(flName, "", sPAN, "", "", Mid(ay, 3, 2)) = True Then
                Exit Sub
            End If

            If CheckAndShellExecute(Me, "open", flName, "", "", 3, True, flg) = False Then
                ' A 31 in flg from the failed open shows message 643; other failures return
                ' silently.
                If flg = 31 Then
                    MsgWelrezo("643", "", "", "")
                End If
                Exit Sub

            End If
            Exit Sub
        End If
        impcon = 10
        ' Avoidformloadforvarref is 1 only while the first argument is written, and the error
        ' handler also resets it to 0.
        Avoidformloadforvarref = 1
        ' Passing an empty existing string starts a fresh argument list; each later call adds to
        ' the one returned before.
        frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("PAN", sPAN, "", False)
        Avoidformloadforvarref = 0
        frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("ITRVfileName", flName, frmblankforms.argumentStr_ITRv, False)
        frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("ACKno", ackNo, frmblankforms.argumentStr_ITRv, False)
        frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("FILINGDATE", efilingDate, frmblankforms.argumentStr_ITRv, False)

        ' The year falls back to the global AssYear when none was derived from the path.
        If ay <> "" Then
            frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("AY", ay, frmblankforms.argumentStr_ITRv, False)

        Else
            frmblankforms.argumentStr_ITRv = Add_OR_Remove_Arg("AY", AssYear, frmblankforms.argumentStr_ITRv, False)
        End If

        frmblankforms.Text = "Open ITR-V"
        frmblankforms.ShowDialog()

        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If


        Exit Sub

ErrHandler:
        Avoidformloadforvarref = 0
        msglog(Err.Description & Space(10) & "show_PANDOBinterface", False, True)
    End Sub

    ''' <summary>
    ''' Defaults to True; it turns False only when no date of birth is stored for the PAN and year,
    ''' or the file fails the validity check. It stays True even if the password open itself fails.
    ''' </summary>
    Private Function getPAN_DOB_shellExcute(ByRef ackNo As String, ByRef efilingDate As String, ByRef filName As String, ByRef ay As String, sPAN As String, Optional ByVal bIconClick As Boolean = False) As Boolean
        On Error GoTo catch_err
        getPAN_DOB_shellExcute = True
        Dim sDOBstring As String, sPassworDOB As String
        sDOBstring = get_set_MIS_Data(sPAN, ay, False, "", "")
        If Trim(sDOBstring) = "" Then
            getPAN_DOB_shellExcute = False
            If bIconClick = False Then
                Call show_PANDOBinterface(sPAN, ackNo, efilingDate, filName, ay)
            End If
        Else

            ' The password is built as the PAN with spaces removed and lowercased, followed by the
            ' stored date in ddmmyyyy form.
            sPassworDOB = LCase(Replace(sPAN, " ", "", , , vbBinaryCompare))
            sPassworDOB = sPassworDOB & get_required_format(sDOBstring & ",ddmmyyyy)")
            If CheckITRV_PDFfile_InValid(filName, sPassworDOB, sPAN, sDOBstring, "", Mid(ay, 3, 2)) = True Then
                getPAN_DOB_shellExcute = False
                Exit Function
            End If

            shellExecute_fillPassword_ITRv(Me, filName, sPassworDOB, False, False)
        End If
        Exit Function
catch_err:
        msglog(Err.Description & Space(10) & "getPAN_DOB_shellExcute", False, True)
    End Function

    ''' <summary>
    ''' Acts only when this form is the enabled active MDI child, so link actions raised for other
    ''' windows wait.
    ''' </summary>
    Public Sub liknTextBoxAction()
        Dim DtChk As Byte
        On Error GoTo Msgerr

        If MDIItax.ActiveMdiChild Is Nothing = False Then
            If MDIItax.ActiveMdiChild.Name = Me.Name And Me.Enabled = True Then
                DtChk = 1
            End If
        End If
        If DtChk = 0 Then Exit Sub

        If isBitSet(linkActions, 0) Then
            ' Bit 0 of linkActions is cleared before the prompt, so the request is handled once
            ' even if the user declines.
            setBitsTo_1_or_0(linkActions, 0, False)

            ' Only a return value of 6 starts automatic online registration; any other answer
            ' shows message 645.
            If MsgWelrezo("644", "", "", "") = 6 Then
                mnuHelpArray_Click_event("REGONLINE_AUTO")
            Else
                MsgWelrezo("645", "", "", "")
            End If

        End If
        Exit Sub
Msgerr:
        msglog(Err.Description & Space(10) & "liknTextBoxAction", False, True)
    End Sub

    Public Sub OpenSwForErrorLink(ByVal row As Integer)
        Dim bindToFBTform As Boolean
        On Error GoTo ErrHndlr
        Dim tem As Integer

        ' The marker in column 27 sends the row to the FBT form via menu_sw_save; otherwise the
        ' grid is driven by simulated keys.
        If InStr(1, msfg1.TextMatrix(row, 27), "$%FRMFBT$%", vbTextCompare) > 0 Then
            bindToFBTform = True
        End If

        If bindToFBTform = False Then
            If fullmode = False Then
                ' Simulating F5 puts the form into full mode before the row is selected.
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F5))
            End If
            msfg1.Row = row
            msfg1.Col = 1
            rowsel = row
            colsel = 1
            ' The ">z" entry is appended to proc_stack before the simulated F11 on row and column
            ' 1.
            proc_stack = proc_stack & ">z"
            MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(Keys.F11, 0))


        Else
            menu_sw_save(msfg1.TextMatrix(row, 8), Nothing, True, False)
        End If

        If (bindToFBTform = False) Then
            ' When xml_err_view Mod 15 is not 3, the XML error panel is shown. Full mode briefly
            ' uses view 1 for the F5 refresh and then restores the saved value.
            If ((xml_err_view Mod 15 = 3) <> True) Then
                If fullmode = True Then
                    tem = xml_err_view
                    xml_err_view = 1
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F5))
                    xml_err_view = tem
                End If
                Me.FrmXML.Visible = True
            Else
                ' Otherwise the value is rounded down to a multiple of 15: 18 becomes 15 and 33
                ' becomes 30, removing the remainder of 3.
                xml_err_view = 15 * (xml_err_view \ 15)
            End If
        End If

        Exit Sub
ErrHndlr:
        msglog(Err.Description & Space(10) & "OpenSwForErrorLink", False, True)
    End Sub

    Public Sub mnuexpndCollapse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexpndCollapse.Click
        ' The control-array index of the clicked item selects the Tag string passed on with the
        ' grid.
        Dim Index As Integer = mnuexpndCollapse.GetIndex(eventSender)
        On Error GoTo Clickerr
        mnuexpndCollapse_Click_event(CStr(mnuexpndCollapse(Index).Tag), msfg1, 0)
        Exit Sub
Clickerr:
        msglog(Err.Description & "mnuexpndCollapse_Click", False, True)
    End Sub
End Class
