' Runs a small dialog that imports a Form 26AS text or archive file into the return, or exports it
' to Excel. Loading calls form_load_manual, which lays out the controls once per open according to
' the shared mode value Form26asTxtImprt. The four PicUserBtns buttons route to browse, cancel,
' export and import. Import and export each set Dwnld26ASTxt_ImpOrExp and call Form26AS_Import,
' which checks the path, extracts archives through ZIPExtractionFor26AS and passes the extracted
' file to frmEreturnSubmit. Form26AS_Import closes the form when the work succeeds, so callers
' re-enable their buttons only if the form is still loaded, and FormClosed resets the shared state
' for the next open.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports mshtml
Imports System.Web.Script.Serialization
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmVbBrowserPopUp
    Inherits System.Windows.Forms.Form
    Public prefill_json_path As String
    Public wbUIDPopUp As Integer
    Public shellExecFileName As String
    ''' <summary>
    ''' When another caller sets this to 1, the next TmrPopUp tick clears it and closes the form.
    ''' </summary>
    Public bVBPopUpEvents As Byte
    ''' <summary>
    ''' Picks the action Form26AS_Import performs on the extracted file: 1 imports it, 2 exports it
    ''' to Excel, and 0 is restored once a caller finds the form still open afterwards.
    ''' </summary>
    Dim Dwnld26ASTxt_ImpOrExp As Byte

    Private sDownloadNavigateUrl As String

    Private Const Form26asNSDLLoginUrl As String = "http://services.tdscpc.gov.in/serv/tapn/welcome26AS.xhtml"     'Submitted Successfully, Form No.26AS is viewed
    Private Const Form26asNSDLImportUrl As String = "http://services.tdscpc.gov.in/serv/tapn/view26AS.xhtml"
    Private Const Form26asNSDLLogoutUrl As String = "http://services.tdscpc.gov.in/en/servlogoutsuccess.html"
    Private Const Form26asNSDTthirdPartyUrl As String = "http://services.tdscpc.gov.in/serv/tapn/view26ASThrdPrty.xhtml"

    Public PopUpWindow_cur_task As String
    Public cur_url As String
    ''' <summary>
    ''' Read and cleared by TmrURLchange_Tick, which reports cur_url only while this is True.
    ''' </summary>
    Dim bUrlInB4navigate As Boolean
    'code added for Txt Import
    Dim pdfFilePath As String
    Dim fileDownloaded As Byte
    Dim web_error As Byte


    Public ITR_No_Web As String
    Public DigitalSign_Web As String
    Public FileType_Web As String
    Public FormMaximized As Boolean

    Public ERI_ITRV_Download_ID_Blank As Byte
    Public Digest3URL As String

#Region "VARIABLE DECALRATIONS FOR 3CAA MERGING"
    Public WithEvents Webpopup As WebBrowser
#End Region

    Public last_doc_url As String
    Private Const form61reportportal_registrationchoiceurl As String = "http://report.insight.gov.in/reporting-webapp/portal/showSFTRegChoice"
    Private Const form61reportportal_registrationurl As String = "http://report.insight.gov.in/reporting-webapp/portal/register"
    Dim vbpopup_urlstr As String
    Dim vbpopup_urlcnt As Integer
    ''' <summary>
    ''' Set to 1 around the button-driven import and export calls and back to 0 when they return.
    ''' </summary>
    Public clickflag As Byte
    Dim itrv_ready_for_download As Byte
    Public Sub frmVbBrowserPopUp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        ' form_load_manual does the layout first, so the widening below adjusts positions that
        ' have already been set for import mode.
        form_load_manual()
        frmVbBrowserPopUp_Resize(eventSender, eventArgs)
        If ay_First_part >= 2023 Then
            chkTDS.Text = "TDS/TCS"
            ' Widens the check box by 300 twips, which is 20 pixels at the usual 15 twips per
            ' pixel. The next line then places chkAdvSelfASSMNT 100 twips past the new right edge
            ' of chkTDS so the two boxes don't overlap.
            chkTDS.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkTDS.Width) + 300)
            chkAdvSelfASSMNT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkTDS.Width) + VB6.PixelsToTwipsX(chkTDS.Left) + 100)
        End If
        ' The flag disables the import button for this opening only, because it is cleared
        ' straight after.
        If frm26_import_clk_avoid = True Then PicUserBtns(3).Enabled = False
        frm26_import_clk_avoid = False
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_frmVbBrowserPopUp_Load", False, True)
    End Sub

    Private Sub frmVbBrowserPopUp_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize
        On Error GoTo L0
        If IsfrmVbBrowserPopUpLoad = 0 Then
            Exit Sub
        End If
        If IsInitializing Then
            Exit Sub
        End If

        If Form26asTxtImprt >= 1 Then

        Else

            Exit Sub


        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_frmVbBrowserPopUp_Resize", False, True)
    End Sub

    Private Sub frmVbBrowserPopUp_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo L0

        ' Clearing the load flag lets form_load_manual run its one-time layout again the next time
        ' the form opens. Resetting Form26asTxtImprt takes the shared mode out of Form 26AS
        ' import.
        IsfrmVbBrowserPopUpLoad = 0
        Unset_loadedformslist(Me.Name)
        prefill_json_path = ""

        Form26asTxtImprt = 0

        Dispose()


        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_Form_Unload" & Space(10) & Me.Name, False, True)
    End Sub

    Private Sub imgToolbar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgToolbar.Click
        Dim Index As Integer = imgToolbar.GetIndex(eventSender)

        On Error GoTo L0

        If Index = 2 Then
            '        SERVICES
            frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Nothing, False, "", False, "")

        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "imgToolbar_Click", False, True)
    End Sub

    Private Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserBtns.Click
        Dim Index As Integer = PicUserBtns.GetIndex(eventSender)
        On Error GoTo L0

        ' Button indices map to actions: 0 browses for a file, 1 cancels, 2 exports to Excel and 3
        ' imports.
        If Index = 0 Then
            cmdbrowse_Click()
        ElseIf Index = 1 Then
            cmdCancel_Click()
        ElseIf Index = 2 Then
            cmdexporttoexcel_Click()
        ElseIf Index = 3 Then

            ' Import is refused while the quarterly option is selected. The message id shown
            ' depends on whether ay_First_part is below 2023.
            If Optquarter.Checked Then
                If ay_First_part < 2023 Then
                    MsgWelrezo("1855", "", "", "")
                Else
                    MsgWelrezo("2603", "", "", "")
                End If

                Exit Sub
            End If
            clickflag = 1
            ' Appends a marker to the shared proc_stack trail before the call, so later logs can
            ' show which path reached the import.
            proc_stack = proc_stack & ">do"

            cmdForm26ASimport_Click(0)
            clickflag = 0
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "frmVbBrowserPopUp-PicUserBtns_Click_" & CStr(Index), False, True)
    End Sub

    Private Sub TimerUserBtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        Dim i As Integer
        On Error GoTo L0
        ' Works as a one-shot timer: it disables itself, then applies PicBtnTransform with
        ' argument 1 to every user button. form_load_manual starts this timer.
        timeruserbtns.Enabled = False

        For i = 0 To PicUserBtns.Count() - 1
            PicBtnTransform((PicUserBtns.Item(i)), 1)
        Next
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "frmVbBrowserPopUp-TimerUserbtns_Timer", False, True)
    End Sub

    Private Sub TmrPopUp_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrPopUp.Tick
        On Error GoTo L0

        If bVBPopUpEvents = 1 Then
            ' The flag is cleared before Close so that a later tick cannot try to close the form a
            ' second time.
            TmrPopUp.Enabled = False
            bVBPopUpEvents = 0
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
        End If
        Exit Sub
L0:
        ' Stops the timer on error so that the same failure is not logged again on every tick.
        TmrPopUp.Enabled = False
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_TmrPopUp_Timer", False, True)
    End Sub

    Public Sub imgXlExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgXlExport.Click
        On Error GoTo L0
        clickflag = 1
        proc_stack = proc_stack & ">dp"
        imgXlExport_Click_proc(0)
        clickflag = 0
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_imgXlExport_Click", False, True)
    End Sub

    Public Sub imgXlExport_Click_proc(Optional ByVal from_Code As Byte = 0)
        On Error GoTo L0
        ' Shows the import button and disables the Excel image for the whole run. Outside import
        ' mode (Form26asTxtImprt below 1) the method returns at once.
        PicUserBtns(3).Visible = True
        imgXlExport.Enabled = False


        If Form26asTxtImprt >= 1 Then
            PicUserBtns(3).Enabled = False
            PicUserBtns(1).Enabled = False
            PicUserBtns(2).Enabled = False
            shellExecFileName = txtfilepath.Text
            Dwnld26ASTxt_ImpOrExp = 2
            proc_stack = proc_stack & ">dq"
            Form26AS_Import()
            ' Form26AS_Import closes the form when it succeeds. If the form is still loaded, the
            ' run failed or was abandoned, so the buttons are enabled again and the action code is
            ' reset to 0.
            If IsFormLoaded("frmVbBrowserPopUp", "") Then
                'Enable buttons again when the Form 26AS pop-up did not close properly
                PicUserBtns(3).Enabled = True
                PicUserBtns(1).Enabled = True
                PicUserBtns(2).Enabled = True
                imgXlExport.Enabled = True
                Dwnld26ASTxt_ImpOrExp = 0
            Else

            End If


            Exit Sub
        Else

            Exit Sub

        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_imgXlExport_Click_proc", False, True)
    End Sub


    Public Sub cmdForm26ASimport_Click(Optional ByRef fromCode As Byte = 0)
        Dim msg_id As String
        On Error GoTo L0
        ' The check applies only when the box is ticked, ay_First_part is at least 2015 and the
        ' formula evaluated on frmmain.msfg1 gives a positive number. That number is then shown in
        ' the prompt as Input_Interest.
        If chkAdvSelfASSMNT.CheckState = CheckState.Checked And ay_First_part >= 2015 And Val(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[MSGETVALF(SAChallan,@1.02.10.00.00.00IN38)]:[MSGETVALF(SAChallan,@1.02.00.00.00.00IN41)]]")) > 0 Then

            If ay_First_part < 2023 Then
                msg_id = "1354"
            Else
                msg_id = "2602"
            End If
            ' A Yes answer unticks the box. Any other answer leaves it ticked.
            If MsgWelrezo(msg_id, "Input_Interest", CStr(Val(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[MSGETVALF(SAChallan,@1.02.10.00.00.00IN38)]:[MSGETVALF(SAChallan,@1.02.00.00.00.00IN41)]]"))), "") = MsgBoxResult.Yes Then
                chkAdvSelfASSMNT.CheckState = CheckState.Unchecked
            Else
                chkAdvSelfASSMNT.CheckState = CheckState.Checked
            End If

        End If

        ' All action buttons are disabled before the import starts, so a second click cannot start
        ' another run while this one is in progress.
        PicUserBtns(3).Enabled = False
        PicUserBtns(1).Enabled = False
        PicUserBtns(2).Enabled = False
        imgXlExport.Enabled = False
        If Form26asTxtImprt >= 1 Then
            shellExecFileName = txtfilepath.Text
            Dwnld26ASTxt_ImpOrExp = 1
            proc_stack = proc_stack & ">dr"
            Form26AS_Import()
            If IsFormLoaded("frmVbBrowserPopUp", "") Then
                PicUserBtns(3).Enabled = True
                imgXlExport.Enabled = True
                'Enable buttons again when the Form 26AS pop-up did not close properly
                PicUserBtns(1).Enabled = True
                PicUserBtns(2).Enabled = True
                imgXlExport.Enabled = True
                Dwnld26ASTxt_ImpOrExp = 0
            Else

            End If
            Exit Sub
        End If


        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_cmdForm26ASimport_Click", False, True)
    End Sub

    Private Sub Timer_PgDn_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_PgDn.Tick
        On Error GoTo L0
        ' One-shot timer: after disabling itself it sends a single Page Down keystroke to the
        ' window that has focus.
        Timer_PgDn.Enabled = False
        SendKeys.Send("{PGDN}")
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_Timer_PgDn_Timer", False, True)
    End Sub

    Private Sub Form26AS_Import()
        Dim successflag As Boolean
        Dim extension As String
        Dim exparch_path As String

        Dim newtmppath As String
        exparch_path = ""
        Dim fs As New Scripting.FileSystemObject
        Dim sreasonfail As String = ""
        On Error GoTo L0
        ' The extension decides the route: TXT jumps straight to extraction, ZIP and 7Z are
        ' extracted first, and any other extension leaves exparch_path empty so the failure branch
        ' runs.
        extension = fs.GetExtensionName(shellExecFileName)


        successflag = True
        If Form26asTxtImprt >= 1 Then
            ' These two checks come before ShowProgressBar, so an empty or missing path ends the
            ' method without touching the progress display or FraMassImport.
            If Trim(shellExecFileName) = "" Then
                MsgWelrezo("1132", "", "", "")

                Exit Sub
            End If

            If fs.FileExists(shellExecFileName) = False Then
                MsgWelrezo("1131", "", "", "")
                Exit Sub
            End If
        End If

        Call ShowProgressBar(Dwnld26ASTxt_ImpOrExp)
        If UCase(Trim(extension)) = "TXT" And Form26asTxtImprt >= 1 Then
            exparch_path = shellExecFileName
            GoTo extraction
        End If

        If UCase(Trim(extension)) = "ZIP" Or UCase(Trim(extension)) = "7Z" Then

            If Form26asTxtImprt >= 1 Then
                'Directly copy the file without making any change to it, i.e. no change to its extension
                DOB_username = frmmain.txtname(3).Text
                newtmppath = CreateTempPath_ForZipExtraction()
                ' The archive is copied into a new temp folder, and every later rename or
                ' extraction works on that copy rather than the file the user picked.
                CopyFileNew(shellExecFileName, newtmppath & "\", True, "Form26AS_Import", 0)
                shellExecFileName = newtmppath & "\" & fs.GetFileName(shellExecFileName)
            End If

            exparch_path = ZIPExtractionFor26AS(shellExecFileName, sreasonfail)
            If exparch_path = "" Then
                'Rename to 7z if extraction fails due to issues with the zip
                If MoveFileNew(shellExecFileName, fs.GetParentFolderName(shellExecFileName) & "\" & fs.GetBaseName(shellExecFileName) & ".7z", "Form26AS_Import") Then

                    shellExecFileName = fs.GetParentFolderName(shellExecFileName) & "\" & fs.GetBaseName(shellExecFileName) & ".7z"
                    sreasonfail = ""
                    exparch_path = ZIPExtractionFor26AS(shellExecFileName, sreasonfail)
                Else

                End If


            End If
        End If

extraction:
        DOB_username = ""
        If exparch_path <> "" Then
            ' An extracted file of zero bytes is treated like a failed extraction.
            If fs.GetFile(exparch_path).Size > 0 Then
                If Dwnld26ASTxt_ImpOrExp = 1 Then

                    ' When CheckReadOnlyFile returns True the import call is skipped, but
                    ' successflag stays True, so the form still closes below.
                    If CheckReadOnlyFile() = False Then
                        proc_stack = proc_stack & ">ds"
                        frmEreturnSubmit.cmdForm26ASimport_Click(exparch_path, successflag, Nothing, False, False)

                    Else

                    End If

                Else
                    If Dwnld26ASTxt_ImpOrExp = 2 Then
                        frmEreturnSubmit.imgXlExport_Click(exparch_path, successflag, False)
                    End If
                End If

            Else


                If Form26asTxtImprt >= 1 Then
                    ' The WRONG PASSWORD reason comes from ExtractZipUsing7Zip through
                    ' ZIPExtractionFor26AS, and the message wording follows the action code (2
                    ' means export).
                    If sreasonfail = "WRONG PASSWORD" Then
                        If Dwnld26ASTxt_ImpOrExp = 2 Then
                            MsgWelrezo("1858", "var", "exported to Excel", "")

                        Else
                            MsgWelrezo("1858", "var", "imported to the software", "")

                        End If
                    Else
                        MsgWelrezo("1134", "", "", "")

                    End If
                    successflag = False
                Else
                    If sreasonfail = "WRONG PASSWORD" Then
                        If Dwnld26ASTxt_ImpOrExp = 2 Then
                            MsgWelrezo("1858", "var", "exported to Excel", "")

                        Else
                            MsgWelrezo("1858", "var", "imported to the software", "")

                        End If
                    End If
                    msglog("Extarcted zip file size is 0 kb" & Space(10) & "FrmVbBrowsPop_Form26AS_Import", False, True)
                    ' Outside import mode the failure is reported through URLchangeCheck with
                    ' TmrURLchange instead of a user message.
                    URLchangeCheck(Me, "FORM26AS ERROR1", False, TmrURLchange, "Extarcted zip file size is 0 kb", "Form26AS_Import")
                End If
            End If
            If Form26asTxtImprt >= 1 Then
                ' On failure the form stays open, which is what lets the calling click handler
                ' re-enable its buttons. On success the form is closed.
                If successflag = False Then

                    frmmain.FraMassImport.Visible = False
                    Exit Sub

                Else
                    If Not Me.IsHandleCreated Then Me.Select()
                    Me.Close()
                End If

            End If
        Else


            ' This branch runs when there is no extracted path at all, meaning an unsupported
            ' extension or extraction that failed on both attempts.
            If Form26asTxtImprt >= 1 Then

                If sreasonfail = "WRONG PASSWORD" Then
                    If Dwnld26ASTxt_ImpOrExp = 2 Then
                        MsgWelrezo("1858", "var", "exported to Excel", "")

                    Else
                        MsgWelrezo("1858", "var", "imported to the software", "")
                    End If

                Else
                    MsgWelrezo("1134", "", "", "")

                End If
            Else
                If sreasonfail = "WRONG PASSWORD" Then
                    If Dwnld26ASTxt_ImpOrExp = 2 Then
                        MsgWelrezo("1858", "var", "exported to Excel", "")

                    Else
                        MsgWelrezo("1858", "var", "imported to the software", "")

                    End If
                End If
                URLchangeCheck(Me, "FORM26AS ERROR2", False, TmrURLchange, "Extarction failed", "Form26AS_Import")
            End If
        End If
        fs = Nothing

        frmmain.FraMassImport.Visible = False
        Exit Sub
L0:
        ' The error path also hides FraMassImport, so it is hidden whether the method ends
        ' normally or with an error.
        frmmain.FraMassImport.Visible = False
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_Form26AS_Import", False, True)
    End Sub

    Private Function ZIPExtractionFor26AS(ByVal ZipPath As String, Optional ByRef sreasonfail As String = "") As String
        On Error GoTo L0
        Dim exppath As String
        Dim newtmppath As String
        Dim zip_filename_without_ext As String
        Dim fs As New Scripting.FileSystemObject
        exppath = ""
        Dim exp_status As String
        Dim tmzpcopy_fullpath As String
        ' Extraction writes next to the archive, so output lands in the same temp folder that
        ' Form26AS_Import created for the copy.
        newtmppath = fs.GetParentFolderName(ZipPath)

        If UCase(fs.GetExtensionName(ZipPath)) = "7Z" Then
            ' Replace with CompareMethod.Text is not case-sensitive and removes every match, so
            ' ABC.ZIP becomes ABC.
            zip_filename_without_ext = Replace(fs.GetFileName(ZipPath), ".7z", "", , , CompareMethod.Text)
        Else
            zip_filename_without_ext = Replace(fs.GetFileName(ZipPath), ".zip", "", , , CompareMethod.Text)
        End If

        Dim dummy_password As String = DOB_username


        ' The password starts as DOB_username. If this formula gives Y, it is replaced by the
        ' result of the formula stored under the DOBFormula constant.
        If Trim(UCase(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?Y:N]:[GETSTR(CHECKBOX,4,[FORM1GETVALF(@1.00.17.12.00.00IN20)])]]"))) = "Y" Then
            dummy_password = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DOBFormula", ""))
        End If

        ' The value, with ",ddmmyyyy)" appended, is passed to get_required_format, and the result
        ' is used as the archive password for both extraction attempts.
        dummy_password = get_required_format(dummy_password & ",ddmmyyyy)")
        PbNav.Visible = True

        exp_status = ExtractZipUsing7Zip(ZipPath, dummy_password, PbNav, exppath, newtmppath)
        If exp_status = "SUCCESS" Then
            ' A successful extraction that reports no entry name is treated as a nested archive.
            ' The item named after the archive without its extension is copied to the parent
            ' folder and extracted again there, for example T\abc.zip leads to T\abc being
            ' extracted inside the parent of T.
            If exppath <> "" Then
                Return newtmppath & "\" & exppath
            Else
                tmzpcopy_fullpath = newtmppath & "\" & zip_filename_without_ext
                newtmppath = fs.GetParentFolderName(newtmppath)
                fs.CopyFile(tmzpcopy_fullpath, newtmppath & "\", True)
                exp_status = ExtractZipUsing7Zip(newtmppath & "\" & zip_filename_without_ext, dummy_password, PbNav, exppath, newtmppath)
                If exp_status = "SUCCESS" Then
                    If exppath <> "" Then
                        Return newtmppath & "\" & exppath
                    Else
                        msglog("Error in Extracting Zip file - 2", False, True)
                        Return ""
                    End If
                Else
                    ' sreasonfail is set only on a failed status, so callers can test it for WRONG
                    ' PASSWORD.
                    sreasonfail = exp_status
                    msglog("Error in Extracting Zip file- 1 reason:" & sreasonfail, False, True)
                    Return ""
                End If

            End If
        Else
            sreasonfail = exp_status
            msglog("Error in Extracting Zip file - 0 Reason:" & sreasonfail, False, True)
            Return ""
        End If
        Exit Function
L0:
        ' After an error the function returns Nothing, which VB string comparison treats as equal
        ' to "", so callers take their failure path.
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_ZIPExtractionFor26AS", False, True)

    End Function
    Private Sub TmrURLchange_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrURLchange.Tick
        On Error GoTo L0
        TmrURLchange.Enabled = False

        ' One-shot timer: it reports cur_url only when bUrlInB4navigate is set, and then clears
        ' that flag.
        If bUrlInB4navigate Then
            URLchangeCheck(Me, cur_url, True, TmrURLchange, "Before Navigate error", "TmrURLchange")
            bUrlInB4navigate = False
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_TmrURLchange", False, True)
    End Sub

    Private Sub cmdbrowse_Click()
        Dim check_file_name As System.Windows.Forms.DialogResult
        On Error GoTo L1
        Dim odesktop As Object
        Dim odesktop_cur As String
        ' WScript.Shell supplies the user's Desktop folder as the dialog's starting directory.
        odesktop = CreateObject("WScript.Shell")
        odesktop_cur = odesktop.SpecialFolders("Desktop")
        CommonDialog1Open.Filter = "Text files or Zip files|*.txt;*.zip"
        CommonDialog1Open.InitialDirectory = odesktop_cur
        CommonDialog1Open.Title = "Select file"
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False
        ' From this point any error jumps to L0 rather than the log, so only a Cancel result
        ' aborts. In every other case the selected file name is copied into txtfilepath.
        On Error GoTo L0
        check_file_name = CommonDialog1Open.ShowDialog()
        Call checkAndChange_Curdir()
L0:
        If check_file_name = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        txtfilepath.Text = CommonDialog1Open.FileName


        Exit Sub
L1:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_cmdbrowse_Click", False, True)
    End Sub

    Private Sub cmdCancel_Click()
        On Error GoTo L0
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_CmdCancel_Click", False, True)
    End Sub

    Private Sub cmdexporttoexcel_Click()
        On Error GoTo L0
        ' Going through imgXlExport_Click means the button path gets the same clickflag and
        ' proc_stack handling as clicking the image.
        imgXlExport_Click(imgXlExport, New System.EventArgs())
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_CmdExportToExcel_Click", False, True)
    End Sub

    Private Sub ResSetttingsForTXTImport()
        On Error GoTo L0
        Me.Text = "Form 26AS Import/Export"
        ' 7400 by 3600 twips is about 493 by 240 pixels at 96 DPI.
        Me.Width = VB6.TwipsToPixelsX(7400)
        Me.Height = VB6.TwipsToPixelsY(3600)

        FraToolbar.Visible = True
        FraToolbar.BackColor = System.Drawing.ColorTranslator.FromOle(&HE4E4E4)
        FraToolbar.Height = Me.Height
        PicUserBtns(3).BackColor = FraToolbar.BackColor
        PicUserBtns(0).BackColor = FraToolbar.BackColor
        PicUserBtns(1).BackColor = FraToolbar.BackColor
        PicUserBtns(2).BackColor = FraToolbar.BackColor
        chkTDS.BackColor = FraToolbar.BackColor
        Me.chkAdvSelfASSMNT.BackColor = FraToolbar.BackColor
        Me.OptAnnual.BackColor = FraToolbar.BackColor
        Me.Optquarter.BackColor = FraToolbar.BackColor
        Label21.Visible = False
        picToolBar.Item(0).Visible = False
        picToolBar.Item(1).Visible = False

        PicUserBtns(3).Visible = True
        chkTDS.Visible = True
        chkAdvSelfASSMNT.Visible = True

        ' In mode 1 with ay_First_part at 2023 or later the box is cleared and locked. Otherwise
        ' it starts ticked. For mode 2, Enable_Adv_SAtax enables the box again later.
        If ay_First_part >= 2023 And Form26asTxtImprt = 1 Then
            chkAdvSelfASSMNT.CheckState = CheckState.Unchecked
            chkAdvSelfASSMNT.Enabled = False
        Else
            chkAdvSelfASSMNT.CheckState = CheckState.Checked
        End If

        OptAnnual.Visible = True
        Optquarter.Visible = True

        txtfilepath.Visible = True
        PicUserBtns(0).Visible = True
        PicUserBtns(1).Visible = True

        PicUserBtns(2).Visible = True
        ' Each option control moves 3500 twips left from where it currently sits, so a control at
        ' 4000 twips ends at 500. Because the move is relative, form_load_manual guards this
        ' routine so it runs only once per open.
        chkTDS.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkTDS.Left) - 3500)
        chkAdvSelfASSMNT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkAdvSelfASSMNT.Left) - 3500)
        OptAnnual.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(OptAnnual.Left) - 3500)
        Optquarter.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Optquarter.Left) - 3500)

        ' Vertical layout: the options sit 150 twips above the check boxes, the path box 800 twips
        ' below them, and the buttons 800 twips below the path box.
        chkTDS.Top = VB6.TwipsToPixelsY(600)
        chkAdvSelfASSMNT.Top = chkTDS.Top
        OptAnnual.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(chkTDS.Top) - 150)
        Optquarter.Top = OptAnnual.Top

        txtfilepath.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(chkTDS.Top) + 800)

        PicUserBtns(0).Top = txtfilepath.Top
        txtfilepath.Left = (chkTDS.Left)
        PicUserBtns(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtfilepath.Left) + VB6.PixelsToTwipsX(txtfilepath.Width))
        PicUserBtns(3).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtfilepath.Top) + 800)
        PicUserBtns(2).Top = PicUserBtns(3).Top
        PicUserBtns(1).Top = PicUserBtns(3).Top
        ' Buttons run left to right as export (2) at 1200 twips, then import (3), then cancel (1),
        ' each 500 twips after the right edge of the one before.
        PicUserBtns(2).Left = VB6.TwipsToPixelsX(1200)

        PicUserBtns(3).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PicUserBtns(2).Left) + VB6.PixelsToTwipsX(PicUserBtns(2).Width) + 500)


        PicUserBtns(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PicUserBtns(3).Left) + VB6.PixelsToTwipsX(PicUserBtns(3).Width) + 500)

        Lblbrowse26as.BringToFront()
        Lblbrowse26as.Visible = True
        Lblbrowse26as.BackColor = FraToolbar.BackColor
        Lblbrowse26as.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtfilepath.Top) - 300)
        Lblbrowse26as.Left = txtfilepath.Left

        Exit Sub

L0:
        msglog(Err.Description & Space(10) & "FrmVbBrowsPop_ResSetttingsForTXTImport", False, True)
    End Sub

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        ' Exposes the components collection that the form's designer code uses.
        Return components.Components
    End Function

    Public Sub form_load_manual()
        On Error GoTo L0
        ' The form is registered in the loaded-forms list on every call, but the layout below is
        ' guarded by IsfrmVbBrowserPopUpLoad, so repeated calls don't run it twice.
        set_loadedformslist(Me.Name)
        If IsfrmVbBrowserPopUpLoad = 1 Then
            Exit Sub
        End If
        IsfrmVbBrowserPopUpLoad = 1



        txtfilepath.AutoSize = False
        txtfilepath.Height = VB6.TwipsToPixelsY(360)
        Me.timeruserbtns.Enabled = True
        Me.Icon = New System.Drawing.Icon((curdir1 & "\icons\frmVbBrowserPopUp.ico"))


        If Form26asTxtImprt >= 1 Then
            ResSetttingsForTXTImport()
            ' Mode 2 with ay_First_part at 2023 or later gets the extra note layout and has its
            ' file browsing disabled.
            If Form26asTxtImprt = 2 And ay_First_part >= 2023 Then
                Enable_Adv_SAtax()
            End If

            Me.CenterToScreen()
            Exit Sub
        End If

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "frmVbBrowserPopUp_form_load_manual", False, True)
    End Sub

    Private Sub Enable_Adv_SAtax()
        Try
            lbl_note_26as.Visible = True
            ' Unlike the twip-based layout elsewhere, these sizes are in pixels: the form grows by
            ' 45 pixels in height and 50 in width, and the toolbar is stretched to match.
            Me.Height = Me.Height + 45
            Me.Width = Me.Width + 50
            FraToolbar.Height = Me.Height
            FraToolbar.Width = Me.Width
            ' The caret in this caption points to the note text set below.
            chkAdvSelfASSMNT.Text = "Advance Tax/SA tax ^"
            chkAdvSelfASSMNT.Enabled = True
            ' File selection is switched off here: the browse button and the path box are
            ' disabled, and the browse label is greyed out.
            PicUserBtns(0).Enabled = False
            Lblbrowse26as.ForeColor = Drawing.Color.Gray
            txtfilepath.Enabled = False
            lbl_note_26as.Left = txtfilepath.Left
            lbl_note_26as.Top = PicUserBtns(1).Top + 50
            lbl_note_26as.BackColor = FraToolbar.BackColor
            lbl_note_26as.Text = "^ Advance Tax/SA tax details are imported from Pre-filled data as the same is not available in Form 26AS."
            SetlblHeight_Wordwrap(lbl_note_26as)
            OptAnnual.Left = OptAnnual.Left + 50
            ' Optquarter is placed 5 pixels to the right of OptAnnual's new right edge, so the
            ' pair stays together after the shift.
            Optquarter.Left = OptAnnual.Left + OptAnnual.Width + 5
            OptAnnual.Top = OptAnnual.Top + 5
            Optquarter.Top = OptAnnual.Top
            PicUserBtns(0).BackColor = Drawing.Color.Empty
            PicUserBtns(0).FlatAppearance.BorderSize = 1
            PicUserBtns(0).FlatAppearance.BorderColor = Drawing.Color.LightGray
            txtfilepath.BorderStyle = BorderStyle.None
            txtfilepath.Font = New Font("Arial", 10)
            txtfilepath.Height = PicUserBtns(0).Height
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Enable_Adv_SAtax", False, True)
        End Try
    End Sub

End Class
