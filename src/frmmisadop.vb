' A dialog form that shows one of several panels, chosen by the shared value misdopload when
' form_load_manual runs: 1 is a save-new-file prompt, 2 is a verification-method picker, 3 is a
' salary PDF import, 5 is a JSON file import, and any other value gives the ward and tax option
' panel, which is filled from a mis database table. Button handlers pass their results back
' through shared module variables (Newfile_forfiletypechange, everification_now, cells of
' frmmain.msfg1) and then close the form. Each close is wrapped in AvoidfrmActivated = 1/0 so that
' frmmisadop_Activated does nothing while the form is closing. Load, Activated and FormClosed use
' the flags declared below so that their once-per-life work runs only once. Each method reports
' its own errors to msglog, tagged with its name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports AxwingridCAERPV1
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmisadop
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set to 1 by the first Activated event that follows a completed load.
	''' </summary>
	Dim FormActivateDone As Byte
    ''' <summary>
    ''' Set to 1 at the end of frmmisadop_Load. The first Activated event that passes the
    ''' AvoidfrmActivated check clears it, so Activated's work runs once per load.
    ''' </summary>
    dim frmmisadop_loadcompleted as byte =0
	''' <summary>
	''' Makes FormClosed run its cleanup only once. It is 0 while cleanup is still pending and 1
	''' once it has run. cmd_ais_import_Click sets it to 0 before calling FormClosed itself, so the
	''' later real close event skips the cleanup.
	''' </summary>
	Dim ismisadopfrmclosed_forcefully As Byte
    Public MsfgPdfImport As winhidegrid
    
    ''' <summary>
    ''' Lets the user choose a .json file and puts its path in txt_ais_json. cmd_ais_import_Click
    ''' validates the path later.
    ''' </summary>
    Private Sub cmd_ais_browse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_ais_browse.Click
        On Error GoTo Err_
        With CommonDialog1Open
            .Filter = "json Files(*.json)|*.json"
            .ShowReadOnly = False
            .CheckFileExists = True
            .CheckPathExists = True
            .RestoreDirectory = False
            .ShowDialog()
            If Trim(CommonDialog1Open.FileName) <> "" Then
                txt_ais_json.Text = CommonDialog1Open.FileName
                ' Sets the path box text back to the normal window-text system colour after a file
                ' is chosen.
                txt_ais_json.ForeColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.WindowText))
            End If
        End With
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmd_ais_browse_Click", False, True)
    End Sub

    Private Sub cmd_ais_cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_ais_cancel.Click
        On Error GoTo Err_

        ' AvoidfrmActivated is held at 1 around Select so that any Activated event raised there
        ' exits at once. Select is called only when the form has no window handle yet. The same
        ' pattern comes before every Close in this form.
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmd_ais_cancel_Click", False, True)
    End Sub

    ''' <summary>
    ''' Validates the chosen JSON path and hides the form. It runs the form's close cleanup early,
    ''' hands the file to decrypt_ais_json_NEW together with a working path, deletes that working
    ''' path, and then closes the form.
    ''' </summary>
    Private Sub cmd_ais_import_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_ais_import.Click
        On Error GoTo Err_
        Dim hkeyno, autofilename As String
        Dim old_import_ais_json_data As Byte
        Dim autocreate_xml_filename As String
        Dim client_been, dob As String
        Dim fso As Scripting.FileSystemObject

        ' Each validation failure shows its own message code and returns before any shared state
        ' changes, so the form stays open for another try.
        If Trim(txt_ais_json.Text) = "" Then
            MsgWelrezo((2579), "", "", "")
            Exit Sub
        End If

        fso = New Scripting.FileSystemObject
        If Not fso.FileExists(Trim(txt_ais_json.Text)) Then
            MsgWelrezo((2580), "", "", "")
            fso = Nothing
            Exit Sub
        End If

        ' The extension is compared without regard to case.
        If UCase(fso.GetExtensionName(Trim(txt_ais_json.Text))) <> "JSON" Then
            MsgWelrezo((2581), "", "", "")
            fso = Nothing
            Exit Sub
        End If

        autocreate_xml_filename = txt_ais_json.Text

        ' Builds the working file name. For example, a name of "Ab Cd" gives "ABCD-", then the
        ' first four characters of AssYear, then "_AIS_", the current time with dots in place of
        ' colons, and ".json".
        autofilename = Trim(UCase(Replace(frmmain.txtname(6).Text, " ", ""))) & "-" & Mid(AssYear, 1, 4) & "_AIS_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".json"
        hkeyno = Miscdb_Folder_Path & "\" & autofilename
        client_been = Trim(LCase(Replace(frmmain.txtname(6).Text, " ", "")))
        ' dob is the lowercase, space-free name followed by the DOBFormula result, converted by
        ' get_required_format with a ddmmyyyy format suffix. It is passed as the second argument
        ' to decrypt_ais_json_NEW.
        dob = client_been & get_required_format(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DOBFormula", "")) & ",ddmmyyyy)")

        ' The form is hidden and the flag reset before FormClosed is called directly. Its cleanup
        ' (IsfrmmisadopLoad = 0 and removal from the loaded-forms list) therefore runs now, and it
        ' is skipped later when Close raises FormClosed.
        ismisadopfrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
        ' From here on the form is hidden, so the error handler must close it. Earlier failures
        ' leave the form open and visible.
        old_import_ais_json_data = 1
        frmmisadop_FormClosed(Nothing, Nothing)

        ' proc_stack gains a short marker each time a nested import step starts.
        proc_stack = proc_stack & ">ge"
        decrypt_ais_json_NEW(autocreate_xml_filename, dob, hkeyno, True, "AISEXCEL", 0, False, "")

        ' The working path is removed right after the import call, so nothing named after the
        ' client stays in Miscdb_Folder_Path.
        DeleteFileNew(hkeyno, "cmd_ais_import_Click", "")

        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        old_import_ais_json_data = 0
        fso = Nothing

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmd_ais_import_Click", False, True)
        ' Closes the form only if the failure happened after it was hidden. Otherwise a hidden,
        ' half-closed form would be left behind.
        If old_import_ais_json_data = 1 Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        On Error GoTo Err_
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "Cmdcancel_Click_formadop", False, True)
    End Sub

    ''' <summary>
    ''' This close button acts only in the PDF-import mode (misdopload = 3). In every other mode it
    ''' does nothing.
    ''' </summary>
    Private Sub cmdcnl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcnl.Click
        On Error GoTo Err_
        If misdopload = 3 Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        End If

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdcnl_Click", False, True)
    End Sub

    Private Sub cmdcontinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdContinue.Click
        On Error GoTo Err_
        ' Disabling the button blocks a second click while the import runs.
        cmdContinue.Enabled = False
        If misdopload = 3 Then
            ' Moves the form 1000 twips below the bottom of the screen so that it is out of sight
            ' while importing. importform16pdf_interface centres it again on each validation
            ' failure.
            Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) + 1000)
            Dim rowselsave, colselsave As Integer
            ' rowsel and colsel are saved and then restored after the import, so the caller's
            ' selection is the same afterwards.
            rowselsave = rowsel
            colselsave = colsel
            proc_stack = proc_stack & ">gf"
            import_from16pdf(txtForm16PdfPath.Text)
            rowsel = rowselsave
            colsel = colselsave
        End If
        ' The import may already have closed the form, so the button is re-enabled only if the
        ' form is still in the loaded list.
        If IsFormLoaded("frmmisadop", "") Then cmdContinue.Enabled = True

        Exit Sub
Err_:
        cmdContinue.Enabled = True
        msglog(Err.Description & Space(10) & "cmdContinue_Click", False, True)
    End Sub
    Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdno.Click
        On Error GoTo Err_

        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdno_Click", False, True)
    End Sub

    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo Err_
        ' Hides the form instead of closing it, so FormClosed cleanup does not run and the form
        ' keeps its control values.
        Me.Hide()


        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdok_Click_formadop", False, True)
    End Sub

    Private Sub CmdPdfBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdpdfBrowse.Click
        On Error GoTo Err_
        With CommonDialog1Open
            .Filter = "pdf Files(*.pdf)|*.pdf"
            .ShowReadOnly = False
            .CheckFileExists = True
            .CheckPathExists = True
            .RestoreDirectory = False
            .ShowDialog()
            If Trim(CommonDialog1Open.FileName) <> "" Then
                txtForm16PdfPath.Text = CommonDialog1Open.FileName
                txtForm16PdfPath.ForeColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.WindowText))
            End If
        End With
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "CmdPdfBrowse_Click", False, True)
    End Sub

    ''' <summary>
    ''' Accepts a new file name for the save-new-file prompt. It adds a ".tax" extension when one is
    ''' missing, refuses names that already exist beside curfile, and returns the name through
    ''' Newfile_forfiletypechange.
    ''' </summary>
    Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdyes.Click
        On Error GoTo Err_
        Dim fso As New Scripting.FileSystemObject

        If Trim(Txtfilename.Text) = "" Then
            MsgWelrezo("2537", "", "", "")
            Exit Sub
        End If

        Dim ext As String
        ext = Trim(Txtfilename.Text)
        ' The extension check ignores case. "report" becomes "report.tax", "Report.TAX" is kept as
        ' it is, and a name shorter than four characters, such as "ab", becomes "ab.tax".
        If Len(ext) < 4 OrElse Trim(UCase(Trim(Mid(ext, Len(ext) - 3)))) <> ".TAX" Then ext = ext & ".tax"
        ' The folder is the part of curfile before its last backslash. If curfile has no
        ' backslash, Mid gets a negative length and the error handler logs it.
        If fso.FileExists(Mid(curfile, 1, InStrRev(curfile, "\") - 1) & "\" & ext) Then
            MsgWelrezo("2536", "", "", "")
            Exit Sub
        End If

        Newfile_forfiletypechange = Trim(ext)
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()


        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdyes_Click", False, True)
    End Sub
	
	''' <summary>
	''' Does its work only on the first activation after a load, and never while a handler is
	''' closing the form.
	''' </summary>
	Private Sub frmmisadop_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error GoTo Err_
        If AvoidfrmActivated = 1 Then Exit Sub

        If frmmisadop_loadcompleted = 0 Then Exit Sub

        frmmisadop_loadcompleted = 0
		FormActivateDone = 1
		
		
		Exit Sub
Err_: 
        msglog(Err.Description & Space(10) & "frmmisadop_Activate", False, True)
	End Sub
	
    ''' <summary>
    ''' Builds the layout through form_load_manual. The load flag is set only when that call returns
    ''' normally.
    ''' </summary>
    Public Sub frmmisadop_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        On Error GoTo Err_
        form_load_manual()
        frmmisadop_loadcompleted = 1

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "frmmisadop_Load", False, True)
    End Sub

    ''' <summary>
    ''' Can be raised by Close or called directly. Resetting IsfrmmisadopLoad to 0 lets the next
    ''' form_load_manual build the layout again.
    ''' </summary>
    Public Sub frmmisadop_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo Err
        If ismisadopfrmclosed_forcefully = 1 Then Exit Sub

        ismisadopfrmclosed_forcefully = 1
        IsfrmmisadopLoad = 0
        Call Unset_loadedformslist(Me.Name)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "frmmisadop_Unload", False, True)
    End Sub

    Private Sub cmdeverify_cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdeverify_cancel.Click
        On Error GoTo Err_
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdeverify_cancel_Click", False, True)
    End Sub

    ''' <summary>
    ''' Maps the chosen option to everification_now: verify now is 1, DSC is 3, the snditrv option
    ''' is 4, and anything else (verify later) is 2. The value is stored before the form closes.
    ''' </summary>
    Private Sub cmdeverify_continue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdeverify_continue.Click
        On Error GoTo Err_
        cmdeverify_continue.Enabled = False
        If optaleverifynow.Checked = True Then
            everification_now = 1
        ElseIf optdsc.Checked = True Then
            everification_now = 3    ''DSC
        ElseIf optsnditrv.Checked = True Then
            everification_now = 4
        Else
            everification_now = 2
        End If
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "cmdeverify_continue_Click", False, True)
    End Sub
    ''' <summary>
    ''' Shows the PDF import panel and centres the form on the primary screen. import_from16pdf
    ''' calls it again after each validation failure, which brings back a form that the Continue
    ''' button moved off-screen.
    ''' </summary>
    Private Sub importform16pdf_interface()
        On Error GoTo Err_
        Me.Text = "Import Salary data from Form-16 "
        Me.Width = fraForm16Pdf.Width
        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraForm16Pdf.Height) + 300)
        Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
        Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
        Dim i, no_of_employers As Integer
        ' The list is cleared first so that repeated calls do not add duplicate employer entries.
        cmbNoOfEmployee.Items.Clear()
        cmbNoOfEmployee.ResetText()
        ' If frmmain.cmbArray(0) holds "3", the list gets "Employer 1" to "Employer 3". A value of
        ' 1 or less, or non-numeric text, hides the list and its label.
        If Val(frmmain.cmbArray(0).Text) > 1 Then
            no_of_employers = CShort(frmmain.cmbArray(0).Text)
            For i = 1 To no_of_employers
                cmbNoOfEmployee.Items.Add("Employer " & i)
            Next
        Else
            cmbNoOfEmployee.Visible = False
            lblNoofemployes.Visible = False
        End If
        frano.Visible = False
        fratax.Visible = False
        fraForm16Pdf.Visible = True
        fraForm16Pdf.BringToFront()
        fraForm16Pdf.Left = 0
        fraForm16Pdf.Top = 0
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "importform16pdf_interface", False, True)
    End Sub
    ''' <summary>
    ''' Checks the inputs and records which employer is being imported in frmmain.msfg1 cell (8,29).
    ''' It writes a command file, runs the ReadPDF helper and waits for it to finish, loads the
    ''' helper's text output into a temporary grid, and passes that grid to import_from_pdf.
    ''' </summary>
    Private Sub import_from16pdf(ByVal pdfPath As String)
        On Error GoTo Err_
        Dim res1, selected_empcategoryy, xcatg, cols, imptbtn_valfrm16 As String
        Dim prochandle As Integer
        Dim ret As String
        Dim fso As New Scripting.FileSystemObject
        Dim tmprow As String
        Dim msfgtemp As winhidegrid
        Dim pdfreadparamsFrm16(10), Rsltarray(25) As String
        Dim outpath As String
        Dim returncode As Integer
        Dim xval As String = ""
        ' Every early exit shows a message code and then rebuilds the panel, so the user can
        ' correct the input in place.
        If Not fso.FileExists(pdfPath) Then
            MsgWelrezo((2454), "", "", "")
            importform16pdf_interface()
            fso = Nothing
            Exit Sub
        End If

        If UCase(fso.GetExtensionName(pdfPath)) <> "PDF" Then
            MsgWelrezo((2452), "", "", "")
            importform16pdf_interface()
            Exit Sub
        End If

        ' When the employer list is visible, one employer must be selected.
        If cmbNoOfEmployee.Visible = True Then
            If cmbNoOfEmployee.SelectedIndex = -1 Then
                MsgWelrezo((2482), "", "", "")
                importform16pdf_interface()
                Exit Sub
            End If
        End If
        ' tmprow is the 1-based employer number. The first list item gives "1", and with no list
        ' it is always "1".
        If cmbNoOfEmployee.Items.Count > 0 Then
            tmprow = cmbNoOfEmployee.SelectedIndex + 1
        Else
            tmprow = "1"
        End If

        selected_empcategoryy = get_selected_emp_category(tmprow, xval)
        ' xcatg is the two characters at position 6 of the category string returned for this
        ' employer.
        xcatg = Mid(selected_empcategoryy, 6, 2)

        ' Cell (8,29) keeps the marker written below by the last import. Its "row,category" value,
        ' for example "2,AB", is split at the comma into the earlier row and category. If the
        ' category has changed and the earlier row's data contains "$%ImpForm16$%", the import is
        ' refused.
        If Trim(frmmain.msfg1.TextMatrix(8, 29)) <> "" Then
            imptbtn_valfrm16 = getArgColVal("Impt_of_emp_frm16", frmmain.msfg1.TextMatrix(8, 29))

            cols = Mid(imptbtn_valfrm16, 1, InStr(1, imptbtn_valfrm16, ",") - 1)
            If xcatg <> Mid(imptbtn_valfrm16, InStr(1, imptbtn_valfrm16, ",") + 1) Then
                get_selected_emp_category(cols, xval)
                If InStr(1, xval, "$%ImpForm16$%", CompareMethod.Text) > 0 Then
                    MsgWelrezo("2552", "", "", "")
                    importform16pdf_interface()
                    Exit Sub
                End If
            End If
        End If


        ' Records the employer row and category being imported, e.g. "#Impt_of_emp_frm16$1,AB|".
        ' The failure branches below clear it again.
        imptbtn_valfrm16 = "#Impt_of_emp_frm16$" & tmprow & "," & xcatg & "|"
        frmmain.msfg1.TextMatrix(8, 29) = imptbtn_valfrm16

        ' When salary details already exist, the user is asked to confirm. A return of "7", the
        ' vbNo value, closes the form without importing.
        If UCase(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("is_salarydetls_exist", ""))) = "YES" Then
            If cmbNoOfEmployee.Items.Count > 0 Then
                ret = MsgWelrezo("2480", "selected_emp", Replace(cmbNoOfEmployee.Text, "Employer", "Employer-", , , CompareMethod.Text), "")
            Else
                ret = MsgWelrezo("2479", "", "", "")
            End If

            If ret = "7" Then
                AvoidfrmActivated = 1
                If Not Me.IsHandleCreated Then
                    Me.Select()
                End If
                AvoidfrmActivated = 0
                Me.Close()

                fso = Nothing
                Exit Sub
            End If
        End If


        ' The helper's output file is deleted first so that a leftover file from an earlier run
        ' cannot be read as new output. If it cannot be deleted, the marker is cleared and the
        ' form closes.
        outpath = CurUserAPPpath & "\itrvpdf_content.txt"
        If DeleteFileNew(outpath, "frmblankforms2_import_from16pdf", "") = False Then
            frmmain.msfg1.TextMatrix(8, 29) = ""
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
            Exit Sub
        End If

        ' importall stays 13 while the import runs and is set back to 0 on every exit after this
        ' point. The lines that follow show a centred marquee progress panel and a cancel button
        ' on frmmain.
        importall = 13
        frmmain.CmdCancelMI.Text = "Cancel Import"
        frmmain.CmdCancelMI.Visible = True
        frmmain.Label2(5).Text = "Note: You can minimize this window and work on other programs. After completion of the process, you will be informed."
        frmmain.Label2(5).Visible = True
        frmmain.LblMassImport.Text = "Process of importing data from 'pdf' file to 'Welrezo CA-ERP' is going on. It may take a few minutes. Please wait..."
        ' Widens the progress bar to the label's width when the label is wider, so that both can
        ' share the same left edge.
        If VB6.PixelsToTwipsX((frmmain.LblMassImport.Width)) > VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) Then
            frmmain.PbarMassImport(0).Width = frmmain.LblMassImport.Width
        End If
        frmmain.PbarMassImport(0).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2) - (VB6.PixelsToTwipsX(frmmain.PbarMassImport(0).Width) / 2))
        frmmain.LblMassImport.Left = frmmain.PbarMassImport(0).Left
        frmmain.Label2(5).Left = frmmain.PbarMassImport(0).Left
        frmmain.CmdCancelMI.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2) - (VB6.PixelsToTwipsX(frmmain.CmdCancelMI.Width) / 2))
        frmmain.PbarMassImport(0).Style = ProgressBarStyle.Marquee
        frmmain.FraMassImport.Top = 0
        frmmain.FraMassImport.Visible = True
        frmmain.PbarMassImport(1).Visible = False
        frmmain.FraMassImport.BringToFront()
        frmmain.Refresh()
        frmmain.PbarMassImport(0).Maximum = 100
        frmmain.PbarMassImport(0).Value = 0

        ' Builds the helper's parameters as "#name$value|" tokens. userdata is CurUserAPPpath with
        ' curdir1 removed; for example "C:\App" and "C:\App\U1" give "\U1".
        res1 = "#WorkOF$PDF_READ_NEW|"
        res1 = res1 & "#PDFPATH$" & pdfPath & "|"
        res1 = res1 & "#userdata$" & Replace(CurUserAPPpath, curdir1, "", , , CompareMethod.Text) & "|"
        pdfreadparamsFrm16(1) = res1
        modTB.FileReadWrite(curdir1 & "\DownldMailCmdLn.txt", False, 10, "", "W", pdfreadparamsFrm16, "", Nothing, "0", "", False, False, "cmdContinue_Click", False, Nothing)

        ' CheckAndShell returns a process id, or 0. For a non-zero id, the handle is opened with
        ' SYNCHRONIZE access (&H100000) and waited on with no time limit (-1), so this thread
        ' blocks until ReadPDF exits.
        returncode = CheckAndShell(curdir1 & "\SupportPrg\ReadPDF\ReadPDF.exe", curdir1 & "\DownldMailCmdLn.txt", False, AppWinStyle.Hide, -1, "")
        If returncode <> 0 Then
            prochandle = OpenProcess(&H100000, True, returncode)
            WaitForSingleObject(prochandle, -1)
            CloseHandle(prochandle)
        End If

        If fso.FileExists(outpath) Then
            msfgtemp = New winhidegrid
            ' The first read takes the header, with the column count arriving in Rsltarray(1). The
            ' second read loads the whole file into msfgtemp using that count.
            FileReadWrite(outpath, True, 2, "num of cols", "R", Rsltarray, "", Nothing, "0", "", False, False, "", False, Nothing)
            FileReadWrite(outpath, True, CShort(Rsltarray(1)), "", "RA", Rsltarray, "", msfgtemp, "", "", False, False, "", False, Nothing)
            DeleteFileNew(outpath, "frmblankforms2_import_from16pdf", "")
            proc_stack = proc_stack & ">gg"
            import_from_pdf(msfgtemp, selected_empcategoryy)
        Else
            frmmain.msfg1.TextMatrix(8, 29) = ""
            frmmain.FraMassImport.Visible = False
            MsgWelrezo((2452), "", "", "")
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        End If

        importall = 0
        msfgtemp = Nothing
        fso = Nothing
        Exit Sub
Err_:
        ' The error path resets the import state and closes the form before it logs.
        importall = 0
        frmmain.FraMassImport.Visible = False
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()

        msglog(Err.Description & Space(10) & "frmmisadop_import_from16pdf", False, True)
    End Sub

    ''' <summary>
    ''' Lays out the verification-method panel. It runs on load with frmloadevnt = True, and again
    ''' every time the verify-later or snditrv option changes, so the notes always match the current
    ''' choice.
    ''' </summary>
    Private Sub Itr_upld_everify(Optional ByVal frmloadevnt As Boolean = False)
        Try
            Dim label_minheight, label_maxheight As Boolean
            Dim tmpstr1, tmpstr2, tmpstr3 As String
            Dim Tmplen As Integer
            fra_everification.Visible = True
            Me.Text = "ITR Upload & e-Verify"
            Me.Width = fra_everification.Width + 1
            lblereturnnote1.Width = fra_everification.Width - 50
            lblselectverification.Visible = True
            optaleverifynow.Visible = True
            optaleverifylater.Visible = True
            optsnditrv.Visible = True
            optdsc.Visible = True
            cmdeverify_cancel.Visible = True
            cmdeverify_continue.Visible = True
            ' The frame height is reset to 300 on every call and then adjusted below from the
            ' notes that end up visible.
            fra_everification.Height = 300
            lblereturnnote2.Visible = False
            lblselectverification.Text = "Select a Verification method:"
            ' For an "Updated Return" (cell (2,3)), the verify-later and snditrv options are
            ' disabled, and only the evrfiy_notecase result decides whether the first note is
            ' shown.
            If Trim(frmmain.msfg1.TextMatrix(2, 3)) <> "Updated Return" Then
                optaleverifylater.Enabled = True
                optsnditrv.Enabled = True
                ' label_minheight records that the first note is shown, and label_maxheight
                ' records that the second note is shown; the height logic below uses both.
                If optaleverifylater.Checked = True OrElse optsnditrv.Checked = True Then
                    lblereturnnote1.Visible = True
                    label_minheight = True
                    lblereturnnote1.Text = "Note: If ITR is not verified within 30 days after uploading, ‘Date of Verification’ will be considered as ‘Date of Filing Return’ and it may affect the tax liability."
                    SetlblHeight_Wordwrap(lblereturnnote1)
                Else
                    lblereturnnote1.Visible = False
                    label_minheight = False
                End If
                

                ' A formula result of "YES" shows the second note, but only while verify-later or
                ' snditrv is selected.
                tmpstr1 = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@1.04.01.00.00.00IN2)]}E#[IF([GETVALF(@0.03.00.00.00.00IN3)]=Revised)?:[IF([GETVALF(@0.07.00.00.00.00IN9)]=Defective)?:[IF([GETVALF(@0.03.00.00.00.00IN4)]=Rectified)?:[IF(139=$X)?Yes:[IF($X=139(1) seventh proviso)?Yes:]]]]]"))
                If UCase(Trim(tmpstr1)) = "YES" AndAlso (optaleverifylater.Checked = True OrElse optsnditrv.Checked = True) Then
                    lblereturnnote2.Text = "Revision of this return is not possible unless verified."
                    lblereturnnote2.Visible = True
                    label_maxheight = True

                End If

                ' A "YES" here shows the second note whatever option is selected. The "Note:"
                ' prefix is left out when the first note already carries one.
                tmpstr2 = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@1.04.01.00.00.00IN2)]}E#[IF([GETVALF(@0.03.00.00.00.00IN3)]=Revised)?[IF([GETVALF(@0.07.00.00.00.00IN9)]=Defective)?:[IF([GETVALF(@0.03.00.00.00.00IN4)]=Rectified)?:[IF([GETVALF(@0.09.00.00.00.00IN28)]=)?[IF(139=$X)?Yes:[IF($X=139(1) seventh proviso)?Yes:]]:]]]:]"))
                If UCase(Trim(tmpstr2)) = "YES" Then
                    lblereturnnote2.Visible = True
                    label_maxheight = True
                    If label_minheight Then
                        lblereturnnote2.Text = "Revised return is not possible unless Original return is verified."
                    Else
                        lblereturnnote2.Text = "Note: Revised return is not possible unless Original return is verified."
                    End If
                End If
            Else
                optaleverifylater.Enabled = False
                optsnditrv.Enabled = False
                tmpstr3 = evrfiy_notecase()
                If UCase(Trim(tmpstr3)) = "YES" Then
                    lblereturnnote1.Text = "Note: Updated return upload is not possible before the verification of already uploaded Original return, if any."
                    lblereturnnote1.Visible = True
                    label_minheight = True
                    SetlblHeight_Wordwrap(lblereturnnote1)
                End If
            End If
            lblselectverification.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra_everification.Top) + 500)
            lblselectverification.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fra_everification.Left) + 500)
            optaleverifynow.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblselectverification.Top) + VB6.PixelsToTwipsY(lblselectverification.Height) + 200)
            optdsc.Left = lblselectverification.Left + 70
            optdsc.Top = optaleverifynow.Top + 25

            optaleverifylater.Top = optaleverifynow.Top
            optaleverifynow.Left = optdsc.Left
            optaleverifylater.Left = optaleverifynow.Left + optaleverifynow.Width + 100
            cmdeverify_cancel.Top = optdsc.Top + optdsc.Height + 20
            lblereturnnote1.Top = cmdeverify_cancel.Top + 60
            optsnditrv.Top = optdsc.Top
            optsnditrv.Left = optaleverifylater.Left


            ' Worked cases: with both notes, the height stays at 300; with only the first note,
            ' the frame ends 50 below the second note's position; with only the second note, the
            ' height becomes 250; with neither, the frame ends 50 below the buttons.
            If label_minheight Then
                lblereturnnote2.Top = lblereturnnote1.Top + 40
                If Not label_maxheight Then fra_everification.Height = lblereturnnote2.Top + lblereturnnote2.Height + 50
            Else
                lblereturnnote2.Top = cmdeverify_cancel.Top + 50
                If label_maxheight Then
                    fra_everification.Height = fra_everification.Height - 50
                Else
                    fra_everification.Height = cmdeverify_cancel.Top + cmdeverify_cancel.Height + 50
                End If
            End If
            Me.Height = fra_everification.Height + 1

            cmdeverify_continue.Top = cmdeverify_cancel.Top
            ' The first option is checked only at load, so later calls from CheckedChanged keep
            ' the user's choice.
            If frmloadevnt Then optaleverifynow.Checked = True
            ' Centres the button pair with a 500-twip gap between them, Continue on the left and
            ' Cancel on the right.
            Tmplen = VB6.PixelsToTwipsX(cmdeverify_cancel.Width) + VB6.PixelsToTwipsX(cmdeverify_continue.Width) + 500
            cmdeverify_continue.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - Tmplen / 2)
            cmdeverify_cancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdeverify_continue.Left) + VB6.PixelsToTwipsX(cmdeverify_continue.Width) + 500)
            cmdeverify_continue.TabIndex = 0

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Itr_upld_everify", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Gives callers the designer's component collection for this form.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function

    ''' <summary>
    ''' Builds the panel chosen by misdopload. It adds the form to the loaded-forms list on every
    ''' call, but while IsfrmmisadopLoad is 1 it returns without building the layout again.
    ''' </summary>
    Public Sub form_load_manual()
        On Error GoTo Err_
        set_loadedformslist(Me.Name)
        If IsfrmmisadopLoad = 1 Then Exit Sub

        IsfrmmisadopLoad = 1
        txt_ais_json.AutoSize = False
        txtForm16PdfPath.AutoSize = False
        Txtfilename.AutoSize = False

        txt_ais_json.Height = VB6.TwipsToPixelsY(350)
        txtForm16PdfPath.Height = VB6.TwipsToPixelsY(315)
        Txtfilename.Height = VB6.TwipsToPixelsY(360)
        Dim res As String
        If misdopload = 1 Then

            Txtfilename.Text = Replace(Mid(msgvariables, InStr(1, msgvariables, "$%SEP$%") + Len("$%SEP$%")), ".tax", "", , , CompareMethod.Text)
            msgvariables = Mid(msgvariables, 1, InStr(1, msgvariables, "$%SEP$%") - 1)
            franewfile.Visible = True
            res = "YES"
            ' A non-empty cell (1,26) selects message 2509 and renames the buttons OK/Cancel.
            ' Otherwise message 2534 is used, with "Defective" reworded first.
            If Trim(frmmain.msfg1.TextMatrix(1, 26)) <> "" Then
                modTB.MsgWelrezo((2509), "filetype", msgvariables, res)
            Else
                lblnewfilemsg.Height = lblnewfilemsg.Height + 5
                If msgvariables = "Defective" Then msgvariables = "Return u/s 139(9)"
                modTB.MsgWelrezo((2534), "filetype", msgvariables, res)
            End If
            If Trim(frmmain.msfg1.TextMatrix(1, 26)) <> "" Then
                cmdyes.Text = "OK"
                cmdno.Text = "Cancel"
            End If
            ' res starts as "YES". Whatever MsgWelrezo leaves in it becomes the message text.
            lblnewfilemsg.Text = res
            lblfolderpath.Text = "File path :      " & Mid(curfile, 1, InStrRev(curfile, "\") - 1)
            ' The form is widened by 2500 twips, and each row below is placed 200 twips under the
            ' one above it, so the final form height follows the message label's height.
            Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) + 2500)
            franewfile.Width = Me.Width
            lblnewfilemsg.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 1700)
            lblfilename.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblnewfilemsg.Top) + VB6.PixelsToTwipsY(lblnewfilemsg.Height) + 200)
            Txtfilename.Top = lblfilename.Top
            lblfolderpath.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblfilename.Top) + VB6.PixelsToTwipsY(lblfilename.Height) + 200)
            Me.Text = "Save File"
            Dim tmplen As Integer
            tmplen = VB6.PixelsToTwipsX(cmdyes.Width) + VB6.PixelsToTwipsX(cmdno.Width) + 500
            cmdyes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tmplen / 2)
            cmdno.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdyes.Left) + VB6.PixelsToTwipsX(cmdyes.Width) + 500)
            cmdyes.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblfolderpath.Top) + VB6.PixelsToTwipsY(lblfolderpath.Height) + 200)
            cmdno.Top = cmdyes.Top
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdyes.Top) + VB6.PixelsToTwipsY(cmdyes.Height) + 600)
            Me.Height = Me.Height + 10  ''small difference came in full screen
            franewfile.Height = Me.Height
            Me.CenterToScreen()
            Exit Sub
        ElseIf misdopload = 2 Then
            Itr_upld_everify(True)
            Exit Sub
        ElseIf misdopload = 3 Then
            importform16pdf_interface()
            Exit Sub
        ElseIf misdopload = 5 Then
            ' The JSON import mode sizes the form to its frame and needs no other setup.
            fra_ais_offline.BackColor = System.Drawing.ColorTranslator.FromOle(&HE4E4E4)
            fra_ais_offline.Visible = True
            Me.Text = "Annual Information Statement (AIS) - JSON file import"

            Me.Width = fra_ais_offline.Width
            Me.Height = fra_ais_offline.Height
            Exit Sub
        End If

		' Any misdopload value other than 1, 2, 3 or 5 reaches here: the ward and tax option
		' panel, shown in the form colour form2dcolorin.
		Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdok.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		optadtax.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		optackno.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		optalcaseno.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		optalcasetax.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdcancel.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		
		frano.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		fratax.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		
		cmbward.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(cmbward.Width)) / 2)
		lblward.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmbward.Left) - VB6.PixelsToTwipsX(lblward.Width) - 500)
		
		optalcasetax.Top = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(fratax.Height)) - VB6.PixelsToTwipsY(optalcasetax.Height)) / 2 + 50)
		optadtax.Top = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(fratax.Height)) - VB6.PixelsToTwipsY(optadtax.Height)) / 2 + 50)

        Dim rsmis As ADODB.Recordset
        Dim i As Integer
        Dim tname As String

        Dim SamVal As String = CStr(frmMIS.cmbAssessmentyr.Text)
        ' The tax frame is shown only when both Net_Tax and TDS are valid fields for the
        ' assessment year chosen on frmMIS.
        If Not CheckFieldvalid(SamVal, "Net_Tax") Or Not CheckFieldvalid(SamVal, "TDS") Then
            fratax.Visible = False
        Else
            fratax.Visible = True
        End If
        If CheckFieldvalid(SamVal, "Ack_Number") = False Then
            frano.Visible = False
        Else
            frano.Visible = True
        End If
        ' Without a Ward field the ward list is hidden and no database query is run.
        If CheckFieldvalid(SamVal, "Ward") = False Then
            lblward.Visible = False
            cmbward.Visible = False
            Exit Sub
        Else
            lblward.Visible = True
            cmbward.Visible = True
        End If

        ' The list is filled only when conmis is open (State 1).
        If conmis.State = 1 Then
            ' The table name is "mis" plus characters 4 and 9 of the year text; for example, text
            ' "abcdefghi" gives table "misdi".
            tname = Mid(SamVal, 4, 1) & Mid(SamVal, 9, 1)

            rsmis = New ADODB.Recordset
            ' A client-side cursor makes RecordCount accurate, and the loop below uses it as its
            ' bound.
            rsmis.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rsmis.Open("select distinct Ward from mis" & tname, conmis, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            If Not rsmis.EOF And Not rsmis.BOF Then
                rsmis.MoveFirst()
            Else
                rsmis.Close()
                Exit Sub
            End If
            For i = 0 To rsmis.RecordCount - 1
                If rsmis.EOF Then Exit For
                VB6.SetItemString(cmbward, 0, "")
                If Not IsDBNull(rsmis.Fields("ward").Value) Then
                    ' Null wards and wards that are a single space are skipped, so the list holds
                    ' only real values.
                    If rsmis.Fields("ward").Value <> " " Then
                        cmbward.Items.Add(rsmis.Fields("ward").Value)
                    End If
                End If
                rsmis.MoveNext()
            Next
            close_recordsetcommon(rsmis, 0, 0, True)
        End If
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "frmmisadop_Load_Manual", False, True)
        close_recordsetcommon(rsmis, 0, 0, True)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the option is checked and when it is unchecked; either way
    ''' the notes and height are recomputed.
    ''' </summary>
    Private Sub optaleverifylater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optaleverifylater.CheckedChanged
        Try
            Itr_upld_everify()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "optaleverifylater_CheckedChanged", False, True)
        End Try
    End Sub

    Private Sub optsnditrv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optsnditrv.CheckedChanged
        Try
            Itr_upld_everify()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "optsnditrv_CheckedChanged", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both combo boxes pass their mouse-wheel events to cmb_mousewheel_event.
    ''' </summary>
    Private Sub cmbward_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbward.MouseWheel
        Try
            cmb_mousewheel_event(cmbward, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbward_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbNoOfEmployee_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbNoOfEmployee.MouseWheel
        Try
            cmb_mousewheel_event(cmbNoOfEmployee, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbNoOfEmployee_MouseWheel", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns "YES" when the updated-return note should be shown, and an empty string otherwise,
    ''' including after an error. When ay_First_part is below 2024 the result is always "YES".
    ''' Otherwise the global formula must report a previous filing for this year, and the original
    ''' acknowledgement must be found unverified in cell (7,10).
    ''' </summary>
    Private Function evrfiy_notecase() As String
        Dim AckNumberintabl As String = ""
        Try
            Dim acntorgack As String
            Dim acntorgacknor As String
            Dim splarr() As String


            Dim rowchkor_ackreturn As Integer = -1

            acntorgack = ""
            acntorgacknor = ""
            splarr = Nothing

            If ay_First_part < 2024 Then
                Return "YES"
            End If

            If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_updateReturn_prev_filed_this_AY", "")))) = "YES" Then

                acntorgack = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_updateReturn_ack_org", "")))
                acntorgacknor = frmmain.msfg1.TextMatrix(7, 10)
                If Trim(acntorgack) = "" OrElse Trim(acntorgacknor) = "" Then
                    Return AckNumberintabl
                End If
                ' Cell (7,10) holds entries separated by "$%$". An entry containing "$@$<ack>$@$"
                ' but not "$@$YES$@$" counts as unverified; for example, with ack "123", the entry
                ' "a$@$123$@$NO$@$" gives "YES".
                splarr = Split(acntorgacknor, "$%$")
                For rowchkor_ackreturn = LBound(splarr) To UBound(splarr)
                    If InStr(splarr(rowchkor_ackreturn), "$@$" & Trim(acntorgack) & "$@$", CompareMethod.Text) > 0 Then
                        If InStr(splarr(rowchkor_ackreturn), "$@$YES$@$", CompareMethod.Text) = 0 Then
                            Return "YES"
                        End If
                    End If
                Next rowchkor_ackreturn
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "evrfiy_notecase", False, True)
        End Try
        Return AckNumberintabl
    End Function
End Class
