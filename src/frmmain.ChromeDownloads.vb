' Hands work from the main form to a browser download window and to other helper windows.
' Offline_26AS_ThroughChrome checks that no other form is active, then opens frmVbBrowserPopUp
' with a zip path and, for assessment years from 2023, a prefill JSON path. MassItrXMLdownload
' runs several gating checks and can resume a pending mass run recorded in a status file.
' Otherwise it shows frmblankforms and starts itr_xml_pdf_download_chrome only if
' MassXMLdownloadstart is 1 afterwards. Two senders encrypt SQL connection strings and post them
' to another window through WM_SETTEXT. Each routine logs its errors through msglog and does not
' raise them.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.AccessControl
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public Sub Offline_26AS_ThroughChrome(ByVal ZipFilePath As String, Optional ByVal prefilljsonpath As String = "")
        On Error GoTo errhand
        Dim fso As Scripting.FileSystemObject
        Dim result As Integer
        Dim ario As String

        ' result stays 0 only when MDIItax can take focus, CurActiveForm is blank and Frmsal1 is
        ' not loaded. Any other combination shows message 3016 and the import stops.
        If MDIItax.CanFocus Then
            If Trim(CurActiveForm) <> "" Then
                result = 1
            Else
                If IsFormLoaded("Frmsal1", "") = False Then
                    result = 0
                Else
                    result = 1
                End If
            End If
        Else
            result = 1
        End If


        If result <> 0 Then
            ario = "FormID"
            MsgWelrezo("3016", ario, "26AS", "")
            Exit Sub
        End If

        fso = New Scripting.FileSystemObject

        ' When the zip path does not exist, the stored antivirus name is cleared and
        ' AV_CHECKED_DATE is saved blank in the user info grid.
        If fso.FileExists(ZipFilePath) = False Then
            antivirus_installed_name = ""
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "AV_CHECKED_DATE", "", "", Nothing, False, False, False)
        End If
        fso = Nothing

        Call ChkAndUnload_frmEreturnSubmitform()

        ' These globals are set before Show. txtfilepath and the prefill fields are filled only
        ' after Show, so the popup's Load handler runs before they hold these values.
        xml_submit_cur_task = "Form26ASDirectImport"
        Form26asTxtImprt = 2
        frmVbBrowserPopUp.Show()
        frmVbBrowserPopUp.txtfilepath.Text = ZipFilePath
        If ay_First_part >= 2023 Then
            frmVbBrowserPopUp.prefill_json_path = prefilljsonpath
            ' With no prefill JSON, the advance and self-assessment checkbox is unticked and
            ' disabled, and the note label gives the reason.
            If Trim(prefilljsonpath) = "" Then
                frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = System.Windows.Forms.CheckState.Unchecked
                frmVbBrowserPopUp.chkAdvSelfASSMNT.Enabled = False
                frmVbBrowserPopUp.lbl_note_26as.Text = "^ Advance tax/ SA tax details cannot be imported as it is not available in Form 26AS && current AY's pre-filled data is also unavailable."
            End If
        End If

        Exit Sub
errhand:
        msglog(Err.Description + Space(10) + "Offline_26AS_ThroughChrome" + Space(10), False, True)
    End Sub

    ''' <summary>
    ''' Returns an empty folder at CurUserAPPpath\TempChromeDownload, deleting any existing one
    ''' first so that older downloads do not remain in it. If an error occurs, it is logged and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function CreatePathForChrom26asDown() As String
        On Error GoTo errhand

        Dim TempDownloadChromeFolder As String
        Dim fso As New Scripting.FileSystemObject
        TempDownloadChromeFolder = CurUserAPPpath & "\TempChromeDownload"
        If fso.FolderExists(TempDownloadChromeFolder) = True Then
            deleteFolderNew(TempDownloadChromeFolder, "CreatePathForChrom26asDown")
        End If

        CreateFolderNew(TempDownloadChromeFolder, "CreatePathForChrom26asDown")
        Return TempDownloadChromeFolder

errhand:
        msglog(Err.Description + Space(10) + "CreatePathForChrom26asDown", False, True)
    End Function

    Private Sub PassSQL_ConnStrTo_ReadPDF(ByVal readpdf_cmdline As String)

        Dim hwnd As Integer
        On Error GoTo errhand
        ' The target window handle comes from the READPDF_HANDLE argument. Val gives 0 for a
        ' missing or non-numeric value, and the method then sends nothing.
        hwnd = CInt(Val(getArgColVal("READPDF_HANDLE", readpdf_cmdline)))
        If hwnd = 0 Then
            Exit Sub
        End If
        Dim str As String
        str = modFunction4.GetSQLConstrFrmSettingValues("", False, Nothing, False)
        If Trim(str) = "" Then
            Exit Sub
        Else
            ' caniE is saved, forced to False for the Encrypt call, and then restored, so the
            ' global keeps its earlier value after a normal run.
            Dim tmp_caniE As Boolean = caniE
            caniE = False
            str = ModFilter.Encrypt(str, 0)
            caniE = tmp_caniE
            SendMessageAsString(hwnd, WM_SETTEXT, 256, "#DBDetails$" & str & "|")
        End If
        Exit Sub
errhand:
        msglog(Err.Description + Space(10) + "PassSQL_ConnStrTo_ReadPDF", False, True)
    End Sub

    ''' <summary>
    ''' single_xml_import picks the single or mass path. diff_xml_import is passed through only when
    ''' a new run starts after the dialog.
    ''' </summary>
    Private Sub MassItrXMLdownload(Optional ByVal single_xml_import As Boolean = False, Optional ByVal diff_xml_import As Boolean = False)
        On Error GoTo errhand
        Dim fso As New Scripting.FileSystemObject
        Dim MsfgXMLimport As AxwingridCAERPV1.Axwingrid
        Dim tmpstr As String = ""
        Dim TempOpp(25) As String
        If GetGlobalConstantValue("BlockXMLDownload", "") = 1 Then
            MsgWelrezo("1869", "", "", "")
            Exit Sub
        End If

        MsfgXMLimport = Nothing
        ' The single path checks only the online-feature block and sets impcon to 39. The mass
        ' path also checks registration and the file lock, and may resume a pending run, before
        ' setting impcon to 31.
        If single_xml_import = True Then
            If BlockOnlineFeatures("SINGLE_XMLDOWNLOAD", "") = True Then
                fso = Nothing
                Exit Sub
            End If

            impcon = 39
        Else
            If UnRegister Then
                MsgWelrezo("250", "", "", "")
                fso = Nothing
                Exit Sub
            End If

            If BlockOnlineFeatures("MASS_XMLDOWNLOAD", "") = True Then
                fso = Nothing
                Exit Sub
            End If

            If CheckFileLock(6, False, False, "Mass ITR xml/json Download and Import") Then
                fso = Nothing
                Exit Sub
            End If

            If fso.FileExists(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt") Then
                addGridControl(Me, "MsfgXMLimport")
                ' The status file is read into a temporary grid. A trailing blank row is removed.
                ' Row 0 column 6 supplies the path for message 1501, and columns 5 and 7 give the
                ' years. For example, "2023" and "2024" become "#DOWNLOADAY$2023|#IMPORTAY$2024|".
                FileReadWrite(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", True, 25, "", "RA", TempOpp, "", CType(Me.Controls.Item("MsfgXMLimport"), AxwingridCAERPV1.Axwingrid), "", "", False, False, "MassItrXMLdownload", False, Nothing)
                MsfgXMLimport = Me.Controls.Item("MsfgXMLimport")
                If Trim(MsfgXMLimport.TextMatrix(0, 0)) <> "" Then
                    If MsfgXMLimport.TextMatrix(MsfgXMLimport.Rows - 1, 0) = "" Then
                        MsfgXMLimport.RemoveItem(MsfgXMLimport.Rows - 1)
                    End If
                    If MsfgXMLimport.Rows > 0 Then
                        tmpstr = MsfgXMLimport.TextMatrix(0, 6)
                        xmldwnldimport_ay = "#DOWNLOADAY$" & Trim(MsfgXMLimport.TextMatrix(0, 5)) & "|#IMPORTAY$" & Trim(MsfgXMLimport.TextMatrix(0, 7)) & "|"
                    End If
                    Me.Controls.Remove(Me.Controls.Item("MsfgXMLimport"))
                    ' Yes resumes the mass run and returns at once, leaving xmldwnldimport_ay set.
                    ' No deletes the status file and continues to a fresh run.
                    If MsgWelrezo("1501", "ExcelPath", tmpstr, "") = vbYes Then
                        itr_xml_pdf_download_chrome("XML", "XMLDOWNLOAD_IMPORT_MASS", False)
                        fso = Nothing
                        Exit Sub
                    Else
                        DeleteFileNew(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", "mnusubtools_Click_event", "")
                    End If
                Else
                    DeleteFileNew(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", "mnusubtools_Click_event", "")
                End If
            End If
            impcon = 31

        End If

        frmblankforms.ShowDialog()
        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If

        ' The flag is reset to 0 before the download starts, so a later call does not start again
        ' on an old value.
        If MassXMLdownloadstart = 1 Then
            MassXMLdownloadstart = 0
            If single_xml_import = True Then
                itr_xml_pdf_download_chrome("XML", "XMLDOWNLOAD_IMPORT_SINGLE", diff_xml_import)
            Else
                itr_xml_pdf_download_chrome("XML", "XMLDOWNLOAD_IMPORT_MASS", diff_xml_import)
            End If
        End If
        ' Clears the year string built while resuming, so a later run does not reuse it.
        xmldwnldimport_ay = ""
        fso = Nothing
        Exit Sub
errhand:
        msglog(Err.Description + Space(10) + "MassItrXMLdownload", False, True)
    End Sub
    Private Sub PassSQL_ConnStrTo_ChromeExe()
        On Error GoTo errhand
        Dim conStr As String
        conStr = GetSQLConstrFrmSettingValues("", False, Nothing, False)

        If Trim(conStr) = "" Then
            Exit Sub
        Else
            ' Packs both connection strings as "#CommonMIS$...|#StaticMIS$...|". The final True
            ' argument requests the static one. The packed text is encrypted and sent to
            ' hwndvalue.
            conStr = "#CommonMIS$" & conStr & "|#StaticMIS$" & GetSQLConstrFrmSettingValues("", False, Nothing, True) & "|"
            Dim tmp_caniE As Boolean = caniE
            caniE = False
            conStr = ModFilter.Encrypt(conStr, 0)
            caniE = tmp_caniE
            SendMessageString(hwndvalue, WM_SETTEXT, 256, conStr)
        End If
        Exit Sub
errhand:
        msglog(Err.Description + Space(10) + "PassSQL_ConnStrTo_ChromeExe", False, True)
    End Sub

    ''' <summary>
    ''' Returns the LINK_AADHAAR value for the PAN in txtname(6), after removing spaces and
    ''' converting it to upper case. It returns an empty string when the PAN is blank, no row
    ''' matches, the field is null, or an error occurs.
    ''' </summary>
    Private Function CheckLinkAadhaar() As String
        CheckLinkAadhaar = ""
        On Error GoTo ErrHand
        Dim rs As New ADODB.Recordset
        Dim panno As String
        panno = Trim(UCase(Replace(txtname.Item(6).Text, " ", "")))
        If Trim(panno) = "" Then
            Exit Function
        End If
        ' Single quotes in the PAN are doubled so that the value stays inside the SQL string
        ' literal.
        rs.Open("select * from static_MIS where PAN='" & Replace(panno, "'", "''") & "'", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If rs.EOF = False Then
            If IsDBNull(rs.Fields("LINK_AADHAAR").Value) = False Then
                CheckLinkAadhaar = rs.Fields("LINK_AADHAAR").Value
            End If
        End If
        rs.Close()
        rs = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description + Space(10) + "CheckLinkAadhaar", False, True)
        close_recordsetcommon(rs, 0, 0, False)

    End Function

End Class
