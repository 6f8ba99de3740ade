' Code for a popup form that serves several dialog modes, selected by the shared value impcon. It
' covers date-of-birth and PAN entry, picking folders or JSON files for import, building file-list
' grids on frmmain, and deciding in FormClosing whether a close may proceed. Buttons that close
' the form on purpose set form_closed_in_code first. FormClosing reads and clears that flag, so
' its user-close branches (saving, confirmation, process checks, lock cleanup) are skipped. Import
' buttons pass results to the caller through frmblankforms_closedfor or grdXMLFileList, together
' with a grid loaded into frmmain.MsfgInter.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB.ConnectionStateEnum
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports msxml_NET

Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    Private Sub frmblankforms_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim frmBlankForms_ProcessId As Integer
        ' Cancel is a local copy that the branches change. It is written back to e.Cancel on every
        ' exit path, including the error handler. If SaveVal_ToGrid takes it by reference, any
        ' cancel it sets is kept.
        Dim Cancel As Boolean = e.Cancel
        Dim FSO As Scripting.FileSystemObject
        Dim isformclosive_int As Boolean
        Dim CloseReason As CloseReason = e.CloseReason
        On Error GoTo L0
        FSO = New Scripting.FileSystemObject
        isformclosive_int = False

        ' The flag is consumed and reset here, so it affects only this one closing event. It tells
        ' a Close() made by code apart from a close made by the user.
        If form_closed_in_code Then
            isformclosive_int = True
            form_closed_in_code = False
        End If

        If impcon = 10 Then
            argumentStr_ITRv = ""
        ElseIf impcon = 22 Then
            frmmain.PicSeparateWindow(0).Image = ImageFromFile(curdir1 & "\Icons\NewPlus.ico")
            ' Saving to the grid runs only for a genuine user close or after Escape (IsEsc = 1).
            ' IsEsc is reset so the next close is not treated as an Escape again.
            If (CloseReason = CloseReason.UserClosing And Not isformclosive_int) Or IsEsc = 1 Then
                IsEsc = 0
                SaveVal_ToGrid(1, 0, Cancel)
            End If

        ElseIf impcon = 23 Then
            frmmain.PicSeparateWindow(1).Image = ImageFromFile(curdir1 & "\Icons\NewPlus.ico")
            If (CloseReason = CloseReason.UserClosing And Not isformclosive_int) Or IsEsc = 1 Then
                IsEsc = 0
                SaveVal_ToGrid(0, 0, Cancel)
            End If

        ElseIf impcon = 2 And IsMassXMLdownload = 1 Then
            If (CloseReason = CloseReason.UserClosing And Not isformclosive_int) Then
                Dim int_div As String
                int_div = "1540"
                ' A No answer cancels the close and leaves the mass download running. Otherwise a
                ' second message reports the download path.
                If MsgWelrezo(int_div) = vbNo Then
                    Cancel = True
                    e.Cancel = Cancel
                    Exit Sub
                End If

                int_div = "1538"
                MsgWelrezo(int_div, "DownloadPath", MassXMLDwnldPath)
            End If
        ElseIf impcon = 34 And FraGSTupload.Tag = "DONT-UNLOAD" Then
            FraGSTupload.Tag = ""
            impcon = 36
            Me.Width = FraGSTupload.Width
            Me.Height = FraGSTupload.Height
            ' Centres the form on the primary screen. The twips round trip cancels out, so with a
            ' 1920-pixel-wide screen and an 800-pixel form, Left = (1920 - 800) / 2 = 560.
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
            Me.Text = "GST Return upload status"
            FraGSTupload.Visible = True
            FraGSTupload.BringToFront()
            Cancel = True
            e.Cancel = Cancel
            Exit Sub
        ElseIf impcon = 36 Then
            If (CloseReason = CloseReason.UserClosing And Not isformclosive_int) Then
                ' The close is blocked only when a running instance of the helper executable has
                ' the same process ID as the one stored in GSPsendreq_exe_processid. Other
                ' instances do not block it.
                If IsExeRunning("WinGST_SendReq.exe", curdir1 & "\SupportPrg\WinGST_SendReq\WinGST_SendReq.exe", 0, frmBlankForms_ProcessId, True, False) Then
                    If frmBlankForms_ProcessId = GSPsendreq_exe_processid Then
                        Cancel = True
                        checkWindowExists_ProcessId(GSPsendreq_exe_processid, False)
                        e.Cancel = Cancel
                        Exit Sub
                    End If
                End If
            End If
        ElseIf impcon = 31 Then
            If (CloseReason = CloseReason.UserClosing And Not isformclosive_int) Then
                ' A nonzero file number means the lock file is open, so it is closed before the
                ' lock file is deleted.
                If ifreeLockfile(6) Then
                    FileClose(ifreeLockfile(6))
                End If
                DeleteFileNew(data_folder_path & "\OtherData\ConEfilngStausAllLock.txt", "txtname_Change")
            End If
        End If

        FSO = Nothing
        e.Cancel = Cancel
        Exit Sub
L0:
        Dim Msg As String
        Msg = Err.Description & Space(10) & "Form_QueryUnload" & Space(10) & Me.Name
        msglog(Msg)
        e.Cancel = Cancel
        If isformclosive_int = True Then
            form_closed_in_code = False
        End If
    End Sub

    Private Sub txtDOB_TextChanged(sender As Object, e As EventArgs) Handles txtDOB.TextChanged
        On Error GoTo L0
        If IsInitializing = True Then Exit Sub

        ' The Tag holds the placeholder text. Text that differs from it, ignoring case and outer
        ' spaces, is drawn in the system text colour. Text equal to it is drawn in gray.
        If UCase(Trim(txtDOB.Text)) <> UCase(Trim(txtDOB.Tag)) Then
            txtDOB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Else
            txtDOB.ForeColor = System.Drawing.ColorTranslator.FromOle(&H808080)
        End If

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "txtDOB_TextChanged")

    End Sub

    Private Sub txtDOB_Enter(sender As Object, e As EventArgs) Handles txtDOB.Enter
        On Error GoTo L0
        ' Entering the box clears the placeholder so the user types into an empty field. Real
        ' entered text is left alone.
        If UCase(Trim(txtDOB.Text)) = UCase(Trim(txtDOB.Tag)) Then txtDOB.Text = ""
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "txtDOB_GotFocus")

    End Sub

    ''' <summary>
    ''' Returns True only when a non-placeholder date passes datevalidity. The text is then replaced
    ''' with the normalised date that function returns. An invalid date shows a message and pulls
    ''' focus back. Blank or placeholder input restores the placeholder and returns False.
    ''' </summary>
    Private Function txtDOB_LostFocus_event(ByRef txtDB As System.Windows.Forms.TextBox) As Boolean
        On Error GoTo L0
        ' When focus is moving to the cancel button, validation is skipped and the function
        ' returns its default False. This keeps cancel from being trapped by an invalid date.
        If CheckISActiveControl(Me, "", cmdITRVCancel.Name) = True Then Exit Function
        txtDOB_LostFocus_event = True
        If Trim(txtDB.Text) <> "" And UCase(Trim(txtDB.Text)) <> UCase(Trim(txtDB.Tag)) Then
            Dim returnvalue As String
            Dim monvar, yearvar As Byte
            returnvalue = datevalidity(txtDB.Text, monvar, yearvar)
            If returnvalue = "" Then
                MsgWelrezo(231)
                txtDB.Focus()
                txtDOB_LostFocus_event = False
                Exit Function
            Else
                txtDB.Text = returnvalue
            End If
        Else
            txtDB.Text = txtDB.Tag
            txtDOB_LostFocus_event = False
            Exit Function
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "txtDOB_LostFocus_event")
    End Function

    Private Sub txtDOB_Leave(sender As Object, e As EventArgs) Handles txtDOB.Leave
        On Error GoTo L0
        txtDOB_LostFocus_event(txtDOB)
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "txtDOB_LostFocus")

    End Sub

    ''' <summary>
    ''' Returns True only when the PAN, with spaces removed, passes panvalid. An invalid PAN keeps
    ''' focus in the box. Blank input and moves to the cancel button return False without a message.
    ''' </summary>
    Private Function txtPAN_LostFocus_event(ByRef txt_PAN As System.Windows.Forms.TextBox) As Boolean
        On Error GoTo L0
        If CheckISActiveControl(Me, "", cmdITRVCancel.Name) = True Then Exit Function
        Dim strPAN_TextEntered, MIs_DATA_CA_ERP_INI As String
        If Trim(txt_PAN.Text) <> "" Then
            strPAN_TextEntered = Replace(txt_PAN.Text, " ", "")
            If panvalid(strPAN_TextEntered) = True Then
                ' The date of birth is filled in automatically only while it still shows its
                ' placeholder and the caller's argument string has a non-empty AY value, so a date
                ' the user typed is never overwritten.
                If UCase(Trim(txtDOB.Text)) = UCase(Trim(txtDOB.Tag)) Then
                    MIs_DATA_CA_ERP_INI = "AY"
                    If Trim(getArgColVal(MIs_DATA_CA_ERP_INI, argumentStr_ITRv)) <> "" Then txtDOB.Text = get_set_MIS_Data(txt_PAN.Text, getArgColVal("AY", argumentStr_ITRv), False)
                End If
                txtPAN_LostFocus_event = True
            Else
                txt_PAN.Focus()
                txt_PAN.SelectionLength = 0
            End If
        End If

        Exit Function
L0:
        msglog(Err.Description & Space(10) & "txtPAN_LostFocus_event")
    End Function

    Private Sub txtPAN_Leave(sender As Object, e As EventArgs) Handles txtpan.Leave
        On Error GoTo L0
        txtPAN_LostFocus_event(txtpan)
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "txtPAN_LostFocus")

    End Sub


    Private Sub cmdCustCareOk_Click(sender As Object, e As EventArgs) Handles cmdCustCareOk.Click
        On Error GoTo L0
        Dim handle_Close_Err As Boolean = True
        ' Marking the close as code-initiated makes FormClosing skip its user-close branches.
        ' handle_Close_Err lets the error handler clear the flag again if Close raises before the
        ' flag is consumed.
        form_closed_in_code = True
        If Me.IsHandleCreated = False Then
            Me.Select()

        End If
        Me.Close()
        handle_Close_Err = False
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "cmdCustCareOk_Click")
        If handle_Close_Err = True Then form_closed_in_code = False

    End Sub

    Private Sub cmdbrowse_XMLToTDS_Click(sender As Object, e As EventArgs) Handles cmdbrowse_XMLToTDS.Click
        Dim strfolderselected As String
        On Error GoTo L0
        strfolderselected = BrowseFolder(fdBrowse, "Browse for folder containing Welrezo CA-ERP files from which data has to be exported to TDS Software.", "", Trim(txtPathXMLToTDS.Text))
        If Trim(strfolderselected) <> "" Then
            txtPathXMLToTDS.Text = strfolderselected
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "cmdbrowse_XMLToTDS_Click")
    End Sub

    Private Sub CmdXMLToTDS_Click(sender As Object, e As EventArgs) Handles CmdXMLToTDS.Click
        Dim Index As Integer = CmdXMLToTDS.GetIndex(sender)
        Dim FSO As Scripting.FileSystemObject
        Dim TaxFileCount As Integer
        Dim grdImportTDS_index As Integer
        Dim handle_Close_Err As Boolean
        On Error GoTo L0
        FSO = New Scripting.FileSystemObject
        ' Index 0 imports from the chosen folder, and index 1 cancels.
        Select Case Index
            Case 0
                If Trim(txtPathXMLToTDS.Text) = "" Then
                    MsgWelrezo(22)
                    Exit Sub
                End If
                If FSO.FolderExists(txtPathXMLToTDS.Text) = False Then
                    MsgWelrezo(23)
                    Exit Sub
                End If
                ' The button stays disabled while the folder is scanned, and every exit path
                ' re-enables it.
                CmdXMLToTDS.Item(0).Enabled = False
                ' A new grid is appended to frmmain's MsfgInter control array, one past the
                ' current upper bound. It starts with 0 rows and 2 columns for GetTaxFileCount to
                ' fill with the folder's TAX files.
                grdImportTDS_index = frmmain.MsfgInter.UBound + 1
                frmmain.MsfgInter.Load(grdImportTDS_index)
                frmmain.MsfgInter.Item(grdImportTDS_index).Name = getArrayGridname(frmmain.MsfgInter.Item(grdImportTDS_index).Name, grdImportTDS_index)
                frmmain.MsfgInter.Item(grdImportTDS_index).Rows = 0
                frmmain.MsfgInter.Item(grdImportTDS_index).Cols = 2
                GetTaxFileCount(txtPathXMLToTDS.Text, TaxFileCount, frmmain.MsfgInter.Item(grdImportTDS_index), "TAX")
                ' With no matching files, the temporary grid is unloaded so the control array does
                ' not keep an empty element.
                If TaxFileCount = 0 Then
                    MsgWelrezo(24)
                    frmmain.MsfgInter.Unload(grdImportTDS_index)
                    CmdXMLToTDS.Item(0).Enabled = True

                    Exit Sub
                End If
                CmdXMLToTDS.Item(0).Enabled = True
                ' The caller learns the grid index from this string. For example, with index 3 it
                ' reads "#Closedfor$5|#grdFileList$3|". form_closed_in_code is not set on this
                ' path.
                frmblankforms_closedfor = "#Closedfor$5|#grdFileList$" & grdImportTDS_index & "|"
                If Me.IsHandleCreated = False Then
                    Me.Select()
                End If
                Me.Close()
            Case 1
                fraXMLToTDS.Visible = False

                handle_Close_Err = True
                form_closed_in_code = True
                If Me.IsHandleCreated = False Then
                    Me.Select()
                End If
                Me.Close()
                handle_Close_Err = False

        End Select
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "CmdXMLToTDS_Click")
        If handle_Close_Err = True Then form_closed_in_code = False

    End Sub

    Private Sub CmdPdfBrowse_Click(sender As Object, e As EventArgs) Handles CmdPdfBrowse.Click
        Dim strfolderselected As String
        Dim openstr As Windows.Forms.DialogResult
        On Error GoTo L0
        ' Mode 15 picks a folder of intimation PDFs, while modes 35, 41 and 43 pick a single
        ' existing JSON file. Both kinds of path go into the same text box.
        If impcon = 15 Then
            strfolderselected = BrowseFolder(fdBrowse, "Browse For intimations Folder", "", Trim(TxtPdfFolderPath.Text))
            If Trim(strfolderselected) <> "" Then
                TxtPdfFolderPath.Text = strfolderselected
            End If
        ElseIf impcon = 35 Or impcon = 41 Or impcon = 43 Then
            CommonDialog1Open.Filter = "Json (*.json)|*.json"
            CommonDialog1Open.ShowReadOnly = False
            CommonDialog1Open.CheckFileExists = True
            CommonDialog1Open.CheckPathExists = True
            CommonDialog1Open.RestoreDirectory = False
            openstr = CommonDialog1Open.ShowDialog
            If openstr <> Windows.Forms.DialogResult.Cancel Then
                TxtPdfFolderPath.Text = CommonDialog1Open.FileName
            End If


        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & " CmdPdfBrowse_Click")

    End Sub

    Private Sub CmdPdfImportAll_Click(sender As Object, e As EventArgs) Handles CmdPdfImportAll.Click
        Dim handle_close_err As Boolean
        On Error GoTo L0
        Dim FSO As New Scripting.FileSystemObject
        If impcon = 15 Then
            If Trim(TxtPdfFolderPath.Text) = "" Then
                MsgWelrezo(1014)
                Exit Sub
            ElseIf FSO.FolderExists(TxtPdfFolderPath.Text) = False Then
                MsgWelrezo(1014)
                Exit Sub
            End If

            ' InStr starts at the last character, so it matches only a trailing backslash. For
            ' example, "C:\Pdfs\" becomes "C:\Pdfs" before the path is handed to
            ' ExecuteReadPdfExe.
            If InStr(Len(TxtPdfFolderPath.Text), TxtPdfFolderPath.Text, "\") > 0 Then
                TxtPdfFolderPath.Text = Mid(TxtPdfFolderPath.Text, 1, Len(TxtPdfFolderPath.Text) - 1) ' * its need when we import single pdf
            End If

            ExecuteReadPdfExe(Me, "IMPORT", TxtPdfFolderPath.Text)

            handle_close_err = True
            form_closed_in_code = True
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            Me.Close()
            handle_close_err = False

        ElseIf impcon = 35 Or impcon = 41 Or impcon = 43 Then
            ' In the JSON modes the form stays open. The file is imported against the current row
            ' of frmfbt.msfg1.
            Browsed_JSON_Import(TxtPdfFolderPath.Text, frmfbt.msfg1.Row)
        End If

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "CmdPdfImportAll_Click")
        If handle_close_err = True Then form_closed_in_code = False

    End Sub

    Private Sub CmdPdfImportCancel_Click(sender As Object, e As EventArgs) Handles CmdPdfImportCancel.Click
        On Error GoTo L0
        Dim handle_Close_Err As Boolean = True
        form_closed_in_code = True
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        Me.Close()
        handle_Close_Err = False
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "CmdPdfImportCancel_Click")
        If handle_Close_Err = True Then form_closed_in_code = False
    End Sub

    Private Sub TxtPdfFolderPath_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles TxtPdfFolderPath.KeyPress
        Dim KeyAscii As Integer = VB.Asc(eventArgs.KeyChar)
        On Error GoTo L0
        ' Pressing Enter in the path box runs the same import as the Import All button.
        If (KeyAscii = Keys.Return) Then
            CmdPdfImportAll_Click(CmdPdfImportAll, New System.EventArgs())
        End If
        GoTo EventExitSub
L0:
        msglog(Err.Description & Space(10) & "TxtPdfFolderPath_KeyPress")
EventExitSub:
        ' The key code is written back unchanged; a zero code would also mark the key as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub CmdXmlImport_Click(sender As Object, e As EventArgs) Handles CmdXmlImport.Click
        Dim Index As Integer = CmdXmlImport.GetIndex(sender)
        Dim FSO As Scripting.FileSystemObject
        Dim handle_Close_Err As Boolean
        On Error GoTo L0
        FSO = New Scripting.FileSystemObject
        Select Case Index
            Case 0
                If Trim(txtXmlImportPath.Text) = "" Then
                    MsgWelrezo(1046)
                    Exit Sub
                End If
                If FSO.FolderExists(txtXmlImportPath.Text) = False Then
                    MsgWelrezo(1047)
                    Exit Sub
                End If
                CmdXmlImport.Item(0).Enabled = False
                ' The new grid's index is kept in the shared grdXMLFileList. That is why the close
                ' string below carries no index, unlike the TDS export path. The grid gets 4
                ' columns for XML files.
                grdXMLFileList = frmmain.MsfgInter.UBound + 1
                frmmain.MsfgInter.Load(grdXMLFileList)
                frmmain.MsfgInter.Item(grdXMLFileList).Name = getArrayGridname(frmmain.MsfgInter.Item(grdXMLFileList).Name, grdXMLFileList)
                frmmain.MsfgInter.Item(grdXMLFileList).Rows = 0
                frmmain.MsfgInter.Item(grdXMLFileList).Cols = 4
                Dim TaxFileCount As Integer
                GetTaxFileCount(txtXmlImportPath.Text, TaxFileCount, frmmain.MsfgInter.Item(grdXMLFileList), "XML")
                ' An empty folder unloads the new grid and re-enables the button. grdXMLFileList
                ' is left pointing at the unloaded index.
                If TaxFileCount = 0 Then
                    MsgWelrezo(1047)
                    frmmain.MsfgInter.Unload(grdXMLFileList)
                    CmdXmlImport.Item(0).Enabled = True
                    Exit Sub
                End If
                CmdXmlImport.Item(0).Enabled = True
                frmblankforms_closedfor = "#Closedfor$6|"


                If Me.IsHandleCreated = False Then
                    Me.Select()
                End If
                Me.Close()
            Case 1
                FraImportFromXml.Visible = False

                handle_Close_Err = True
                form_closed_in_code = True
                If Me.IsHandleCreated = False Then
                    Me.Select()
                End If
                Me.Close()
                handle_Close_Err = False
        End Select
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "CmdXmlImport_Click")
        If handle_Close_Err = True Then form_closed_in_code = False

    End Sub

    Private Sub cmdxmlimportBrowse_Click(sender As Object, e As EventArgs) Handles cmdxmlimportBrowse.Click
        Dim strfolderselected As String
        On Error GoTo L0
        strfolderselected = BrowseFolder(fdBrowse, "Browse for the folder containing 'xml' files created by Welrezo TDS, from which data has to be imported to CA-ERP files.", "", Trim(txtXmlImportPath.Text))
        If Trim(strfolderselected) <> "" Then
            txtXmlImportPath.Text = strfolderselected
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "cmdxmlimportBrowse_Click")
    End Sub

    Private Sub PicImportHelp_Click(sender As Object, e As EventArgs) Handles PicImportHelp.Click
        On Error GoTo L0
        ' Opens the help viewer at the import-from-TDS topic. The topic name is read from the
        ' global constants.
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("Help_ImportFromTDS"))
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "PicImportHelp_Click")
    End Sub

    ''' <summary>
    ''' Picks the constitution list by the first four characters of the financial year and by the
    ''' return period. Years up to 2011, and 2012 with April-June, get the base list. Other years
    ''' before 2016 get the second list, and 2016 onward gets the last one. For example, "2012-13"
    ''' with "July-Sept" gives ST_ConstLst_FY_1213_JulSep_A. A year prefix Val cannot read counts as
    ''' 0, so it takes the base list. On error the function returns Nothing.
    ''' </summary>
    Public Function GetAssesseeConstiList(ST_FY As String, ST_ReturnPeriod As String) As String
        On Error GoTo L0
        If Val(Mid(Trim(ST_FY), 1, 4)) <= 2011 Then
            GetAssesseeConstiList = GetGlobalConstantValue("ST_AssesseeConstitutionList")
        ElseIf Val(Mid(Trim(ST_FY), 1, 4)) = 2012 And UCase(Trim(ST_ReturnPeriod)) = "APRIL-JUNE" Then
            GetAssesseeConstiList = GetGlobalConstantValue("ST_AssesseeConstitutionList")
        ElseIf Val(Mid(Trim(ST_FY), 1, 4)) < 2016 Then
            GetAssesseeConstiList = GetGlobalConstantValue("ST_ConstLst_FY_1213_JulSep_A")
        Else
            GetAssesseeConstiList = GetGlobalConstantValue("ST_ConstLst_FY_1617A")
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "GetAssesseeConstiList")
    End Function


End Class
