' Runs the e-return submit form's activation and closing, its period option buttons, and the
' saving of downloaded acknowledgement PDFs. Activation runs only once per form instance and
' closes the form early when a module-level flag asks for it; closing shuts the browser and resets
' the shared upload state so the next instance starts clean. NewOpenPdfFile chooses a target
' folder, checks the PDF, and hands it to MoveFileToOrgPath, which copies it and records its path
' in the main form's grid. It then deletes the source and opens the copy with its password.
' Avoidformloadforvarref is set to 1 only while frmVbBrowserPopUp is being read and is put back to
' 0 afterwards, including on errors.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Browser instance that FormClosed shuts down without a prompt and then releases.
    ''' </summary>
    Private WithEvents Web As SHDocVw.InternetExplorer

    Private Sub frmEreturnSubmit_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        Dim rsMis As ADODB.Recordset
        rs = New ADODB.Recordset
        rsMis = New ADODB.Recordset
        Dim resp As Byte

        ' AvoidfrmActivated is set to 1 around Me.Select below, so an Activated event raised by
        ' that call exits here instead of running again.
        If AvoidfrmActivated = 1 Then Exit Sub
        If unloadurl_flag = 1 Then
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then Me.Select()
            AvoidfrmActivated = 0
            Call Me.Close()

            Exit Sub
        End If
        ' The Tag works as a run-once marker, so the rest runs only on the first activation and
        ' not on later focus changes.
        If Me.Tag = "ACTIVATED" Then Exit Sub
        If Me.Tag = "ITRVERROR" Then
            Me.EreturnTimer.Enabled = False
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then Me.Select()
            AvoidfrmActivated = 0
            Call Me.Close()
        End If
        Me.Tag = "ACTIVATED"
        FromToolbar26AS = 0

        rs = Nothing
        rsMis = Nothing

        ' AppActivate finds the window by its caption, so this only runs while the form is shown.
        If Me.Visible = True Then VB.AppActivate(Me.Text)
        If Me.Cmdlogin.Visible = True Then
            Me.Cmdlogin.Focus()
        End If
        Exit Sub
errHandler:
        ' In VB, And binds tighter than Or. A missing-table error from Jet, or "invalid object
        ' name" when bit 1 of DatabaseType is set, shows message 257 and skips logging and the
        ' reconnect.
        If (Err.Number = -2147217865) And (InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query", vbTextCompare) > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.", vbTextCompare) > 0) Or _
                  InStr(1, UCase(Err.Description), "INVALID OBJECT NAME") > 0 And (DatabaseType And 1) = 1 Then
            Call MsgWelrezo("257", "", "", "")
        Else
            Call msglog(Err.Description & Space(10) & "FrmEret_FrmEreturnSubmit_Activate")
            ' resp limits the reconnect to one try. Resume stays in the same call and goes back to
            ' the failing statement, so resp is still 1 if that statement fails again.
            If resp = 0 Then
                resp = 1
                If ConCommonMIS.State = ADODB.ObjectStateEnum.adStateClosed And Not ((DatabaseType And 1) = 1) Then
                    If OpenMdbConnection(ConCommonMIS, Miscdb_Folder_Path & "\" & MISMDBname) = True Then
                        Call SpecialErrorMsgLog("Connection Opened", "FrmEreturnSubmit_Activate", "DB Name = " & Miscdb_Folder_Path & "\" & MISMDBname, Nothing)
                        Resume
                    End If
                End If
            End If
        End If
        close_recordsetcommon(rs)
        close_recordsetcommon(rsMis)
    End Sub
    Private Sub frmEreturnSubmit_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandler
        tmrDialogboxfill.Enabled = False
        tmrDialogboxfill.Tag = ""
        ' If the web-page error timer is still pending, it is stopped and its handler is run once
        ' now, so its work happens before the form is torn down.
        If tmr_webPage_error.Enabled Then
            tmr_webPage_error.Enabled = False
            Call tmr_webPage_error_Tick(tmr_webPage_error, New System.EventArgs())
        End If
        TaxFileClosedForFileLockError = ""
        bJavaErrWebPageOpen = 0
        ' The ITRVERROR path leaves here, so unload_flag, the browser, and the task variables
        ' below stay as they are.
        If Me.Tag = "ITRVERROR" Then Exit Sub
        unload_flag = 1
        ' web_quit 0 means the browser has not quit yet. Any error from closing it is ignored so
        ' teardown can go on.
        If web_quit = 0 Then
            On Error Resume Next
            Call Web.ExecWB(SHDocVw.OLECMDID.OLECMDID_CLOSE, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            On Error GoTo ErrHandler
        End If

        ' Ends the external fill helper only if its executable is running from the SupportPrg
        ' folder.
        If IsExeRunning("fillpath.exe", curdir1 & "\SupportPrg\fillpath") = True Then
            Call EndTask("FillXml")
        End If

        ' Date unchecking happens only when no submit task is set or the task is Defect_Rectified.
        If xml_submit_cur_task = "" Or xml_submit_cur_task = "Defect_Rectified" Then

            On Error Resume Next
            If UseVbWeb = True Then
                Me.Hide()
            Else
                Web.Visible = False
            End If

            On Error GoTo ErrHandler

            If bERITried = 0 And ereturnclosed = False Then
                Call UncheckCurDate(1, False)
            End If

            ' From assessment year 2020, if the file just uploaded is the file open in the main
            ' form, UncheckCurDate is called again with its other argument set.
            If ay_First_part >= 2020 Then
                If Trim(ereturnupload_curfile) <> "" Then
                    If Trim(ereturnupload_curfile) = Trim(curfile) Then
                        Call UncheckCurDate(0, False, 0, True)
                    End If

                End If
            End If
        End If

        ' Clearing these shared values stops the next submission from picking up this one's task,
        ' file, or ERI attempt.
        xml_submit_cur_task = ""
        ereturnupload_curfile = ""
        bERITried = 0

        Web = Nothing

        ' The skip flag is cleared first so the prompt shows only once. Answering yes opens item 0
        ' of the online menu.
        If SkipButtonClicked = True Then
            SkipButtonClicked = False
            If MsgWelrezo("1847", "", "", "") = vbYes Then
                frmmain.mnuOnlineArray_Chrome_Click(0)
            End If

        End If

        Call Me.Dispose()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FrmEret_FrmEreturnSubmit_Unload")

    End Sub
    Private Sub OptAnnual_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptAnnual.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked
        ' button is handled.
        If eventSender.Checked Then

            Dim Index As Int16 = OptAnnual.GetIndex(eventSender)
            On Error GoTo ErrHandler
            If IsInitializing = True Then Exit Sub
            ' Choosing annual makes import option 0 available again after the quarterly choice
            ' turned it off.
            OptImport(0).Enabled = True

            Exit Sub
ErrHandler:
            Call msglog(Err.Description & Space(10) & "OptAnnual_Click")
        End If
    End Sub
    Private Sub OptQuater_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptQuater.CheckedChanged
        If eventSender.Checked Then

            Dim Index As Int16 = OptQuater.GetIndex(eventSender)
            On Error GoTo ErrHandler
            If IsInitializing = True Then Exit Sub
            ' Quarterly index 1 does not allow import option 0. If that option was selected, the
            ' user is warned and export option 2 is selected in its place.
            If Index = 1 Then
                If OptImport(0).Checked = True Then
                    Call MsgWelrezo("1135", "", "", "")
                    OptXlExport(2).Checked = True
                End If
                OptImport(0).Checked = False
                OptImport(0).Enabled = False
            End If

            Exit Sub
ErrHandler:
            Call msglog(Err.Description & Space(10) & "OptQuater_Click")
        End If
    End Sub

    Public Sub NewOpenPdfFile(ByRef frm As Object, ByRef ZipPath As String, ByRef TempPwd As String, panstr As String, DOBstr As String, Namestr As String, Optional ERI_ITRV_Down As Boolean = False, Optional isChromeBrowser As Boolean = False, Optional ByRef openfile_avoid As Boolean = False, Optional ByRef savein_invalidfoldr As Boolean = False)
        On Error GoTo 1000

        Dim fs As New Scripting.FileSystemObject
        ' An empty path means there is nothing to save, so the method returns before any folder is
        ' made.
        If Trim(ZipPath) = "" Then Exit Sub

        Avoidformloadforvarref = 1
        Dim tempPath As String
        ' When the download-ID flag is 0, files go under the FormV year folder (or its
        ' InValidFiles subfolder). Otherwise they go to a folder from fGetSpecialFolder.
        If frmVbBrowserPopUp.ERI_ITRV_Download_ID_Blank = 0 Then
            tempPath = data_folder_path & "\FormV\" & AssYear
            If savein_invalidfoldr Then
                tempPath = tempPath & "\InValidFiles"
            End If
        Else
            tempPath = fGetSpecialFolder(0, Me)
        End If
        Avoidformloadforvarref = 0

        Dim ishdmPDF As Boolean  ''to check hdms PDF for file
        If savein_invalidfoldr = False Then
            ' The last argument is two characters of AssYear from position 3. For "2023-24" that
            ' gives "23".
            ishdmPDF = CheckITRV_PDFfile_InValid(ZipPath, TempPwd, panstr, DOBstr, Namestr, Mid(AssYear, 3, 2))
        Else
            ishdmPDF = False  ''for calling fx to copy\move file in InValidFiles folder
        End If
        ' tempPath is passed ByRef and comes back as the full copied file path. It comes back
        ' empty on an error or for an invalid PDF, so the check below tests the file itself.
        MoveFileToOrgPath(ZipPath, tempPath, ".pdf", ERI_ITRV_Down, isChromeBrowser, ishdmPDF, savein_invalidfoldr)
        If ishdmPDF = False And fs.FileExists(tempPath) = False Then Exit Sub
        Call DeleteFileNew(ZipPath, "NewOpenPdfFile")
        ' The grid cell at row 1, column 4 decides the fourth argument passed when the file is
        ' opened.
        If Trim(frmmain.msfg1.TextMatrix(1, 4)) = "" Then
            If ishdmPDF = False Then
                Call shellExecute_fillPassword_ITRv(frm, tempPath, TempPwd, False, openfile_avoid)
            End If
        Else
            If ishdmPDF = False Then
                Call shellExecute_fillPassword_ITRv(frm, tempPath, TempPwd, True, openfile_avoid)
            End If
        End If

        Exit Sub

1000:
        Avoidformloadforvarref = 0
        Call msglog(Err.Description & Space(10) & "FrmEret_NewOpenPdfFile")

    End Sub
    Private Sub MoveFileToOrgPath(ByRef filename As String, ByRef NewFilePath As String, Optional ByVal ext As String = ".pdf", Optional ERI_ITRV_Down As Boolean = False, Optional isChromeBrowser As Boolean = False, Optional isInvalidPDFfile As Boolean = False, Optional ByRef savein_invalidfoldr As Boolean = False)

        On Error GoTo 1000

        Dim sPath2 As String
        Dim sName As String
        Dim acknoValidity As String = ""
        Dim objFso As Scripting.FileSystemObject
        Dim ackno_fileName As String = ""

        objFso = New Scripting.FileSystemObject
        sPath2 = ""
        sName = ""

        ' CreateFolderRecursive builds any missing parent folders, so deep target paths work on
        ' first use.
        If objFso.FolderExists(NewFilePath) = False Then
            Call CreateFolderRecursive(NewFilePath)
        End If
        '\InValidFiles\Protected ITRV\
        Dim hdmPDFtempPath As String
        ' Built from the folder path before NewFilePath is turned into a file path below, so this
        ' subfolder sits beside the saved file.
        hdmPDFtempPath = NewFilePath & "\" & "Protected ITRV\"
        Call CreateFolderRecursive(hdmPDFtempPath)

        If Trim(EfilingAckNo) <> "" Then

            ' The last six characters of the ack number are split into 2-2-2 parts. For "150723"
            ' that gives "15-07-23", which datevalidity turns into the validity part of the name.
            ' The rest of the number becomes ackno_fileName.
            acknoValidity = Mid(EfilingAckNo, Len(EfilingAckNo) - 5)
            Dim dategiven As String = Mid(acknoValidity, 1, 2) & "-" & Mid(acknoValidity, 3, 2) & "-" & Mid(acknoValidity, 5, 2)
            acknoValidity = datevalidity(dategiven)

            ackno_fileName = Mid(EfilingAckNo, 1, Len(EfilingAckNo) - 6)

        End If

        ' In the Chrome flow the names come from the main form. A blank user name returns before
        ' anything is copied.
        If isChromeBrowser = True Then
            assesse_name = frmmain.txtname(0).Text
            usr_name = Replace(frmmain.txtname(6).Text, " ", "")
            If Trim(usr_name) = "" Then
                Exit Sub
            End If
        End If
        If Trim(EfilingAckNo) <> "" Then
            ' Characters that are not allowed in Windows file names are removed from the assessee
            ' name. The result is name_validity_ackprefix plus ext.
            NewFilePath = NewFilePath & "\" & findall_and_replace(assesse_name, "/\:?*""<>|", "") & "_" & acknoValidity & "_" & ackno_fileName & ext ''Acknowledgmentreceipt ''Ack_valid_to
        Else
            NewFilePath = NewFilePath & "\" & findall_and_replace(assesse_name, "/\:?*""<>|", "") & "_" & objFso.GetBaseName(filename) & ext
        End If

        ' Invalid PDFs are not copied here. Valid ones are copied with overwrite, and a second
        ' copy goes into the Protected ITRV subfolder.
        If isInvalidPDFfile = False Then
            objFso.CopyFile(filename, NewFilePath, True)
            CopyFileNew(NewFilePath, hdmPDFtempPath, True, "MoveFileToOrgPath")
        End If
        ' When saving into InValidFiles, the method stops after the copy, and NewFilePath keeps
        ' the full file path for the caller.
        If savein_invalidfoldr = True Then '''to copy file in invalidfiles folder
            Exit Sub
        End If
        Avoidformloadforvarref = 1

        ' For the download-ID case the method returns with NewFilePath still holding the copied
        ' file's path.
        If frmVbBrowserPopUp.ERI_ITRV_Download_ID_Blank = 1 Then ''for electronics return
            Avoidformloadforvarref = 0
            Exit Sub
        Else
            Avoidformloadforvarref = 0
        End If

        ' HTML entities, line breaks, and tabs are removed so the file type can be compared with
        ' the grid text below.
        ITRVDwndFileType = replaceHTMLtoNormal(ITRVDwndFileType)
        ITRVDwndFileType = Trim(Replace(ITRVDwndFileType, vbCrLf, ""))
        ITRVDwndFileType = Trim(Replace(ITRVDwndFileType, vbCr, ""))
        ITRVDwndFileType = Trim(Replace(ITRVDwndFileType, Chr(10), ""))
        ITRVDwndFileType = Trim(Replace(ITRVDwndFileType, vbTab, ""))

        If isInvalidPDFfile = False Then
            If UCase(Replace(frmmain.txtname(6).Text, " ", "")) = UCase(Trim(usr_name)) Then

                ' This reads as (type matches and the grid row is not RECTIFIED) Or ERI_ITRV_Down.
                ' The path is stored in the grid with the data folder replaced by $DataPath$, so
                ' it does not depend on where the data folder is.
                If Trim(UCase(Replace(frmmain.msfg1.TextMatrix(2, 3), " ", ""))) = Trim(UCase(Replace(ITRVDwndFileType, " ", ""))) And UCase(Trim(frmmain.msfg1.TextMatrix(2, 4))) <> "RECTIFIED" Or ERI_ITRV_Down = True Then
                    Call setflags_forfile_edit()
                    frmmain.msfg1.TextMatrix(2, 19) = Replace(NewFilePath, data_folder_path, "$DataPath$", 1, , vbTextCompare) ''path
                End If
            End If
        End If
        sPath2 = ""
        Call returnAckNo_filingDate(sPath2, sName, NewFilePath)

        Dim findusernme As String
        findusernme = UCase(Replace(usr_name, " ", ""))

        ' Spaces are removed and the name is grouped 5, 4, then the rest. For example,
        ' "ABCDE1234F" becomes "ABCDE 1234 F".
        findusernme = Mid(findusernme, 1, 5) & " " & Mid(findusernme, 6, 4) & " " & Mid(findusernme, 10)

        ' Clearing the path tells NewOpenPdfFile that no valid copy was saved.
        If isInvalidPDFfile = True Then
            NewFilePath = ""
        End If
        ' A new grid control is loaded at one past the current upper bound and then renamed by
        ' getArrayGridname.
        Dim origUbound As Integer = frmmain.MsfgInter.UBound() + 1

        frmmain.MsfgInter.Load(origUbound)
        frmmain.MsfgInter(origUbound).Name = getArrayGridname(frmmain.MsfgInter(origUbound).Name, origUbound)

        objFso = Nothing

        Exit Sub
1000:
        ' The path is cleared on error, so the caller's FileExists check fails and it returns
        ' without deleting the source.
        Avoidformloadforvarref = 0
        NewFilePath = ""
        msglog(Err.Description & Space(10) + "FrmEret_MoveFileToOrgPath")

    End Sub
End Class
