' Prepares the shared frmblankforms window for one of many tasks chosen by the global impcon
' value. After a one-time guard it fixes text box heights, then shows, positions and captions the
' panel for that mode and fits the form around it. Mode 2 opens converted.mdb through impc and
' fills lstnew from the details table, keeping each row's ID alongside its item; mode 26 builds a
' checked company list from grids on frmmain and frmTB. Several modes hand their layout to helpers
' such as SetCustCareControls or setFraGSTUsername. Unless it leaves early, every mode ends by
' applying the form2dcolorin colour, and any runtime error is logged and the recordset released.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports ADODB
Imports System.Collections.Generic
Imports System.IO
Imports expLib
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads impcon, ay_First_part, AssYear, curdir1 and other globals but never assigns them, so
    ''' callers must set them before calling.
    ''' </summary>
    Public Sub form_load_manual()
        ' Any runtime error below jumps to err_handler, which logs it together with this method's
        ' name instead of raising it to the caller.
        On Error GoTo err_handler
        set_loadedformslist(Me.Name)
        Dim rst As ADODB.Recordset

        Dim strconn As String

        Dim astrcaption(25) As String
        ' While filemodule.IsFrmBlankFormsLoad is 1 the method returns at once; the first pass
        ' sets it to 1 so a repeated call does not redo the layout or reload the lists. The early
        ' exit on a failed connection further down leaves the flag at 1.
        If (filemodule.IsFrmBlankFormsLoad = 1) Then
            Exit Sub
        Else
            filemodule.IsFrmBlankFormsLoad = 1
        End If

        ' Cleared on every full load, so a value written on an earlier use of the form does not
        ' carry into this one.
        modFunction2.frmblankforms_closedfor = ""
        ' AutoSize is switched off first because a single-line TextBox with AutoSize on keeps a
        ' height fixed by its font and ignores the Height values set below.
        txtgstpassword.AutoSize = False
        TxtGSTUsername.AutoSize = False
        txtmonth.AutoSize = False
        txtrw.AutoSize = False
        txtxlpath.AutoSize = False
        txtfiledetails.Item(0).AutoSize = False
        txtfiledetails.Item(1).AutoSize = False
        txtfiledetails.Item(2).AutoSize = False

        TxtMainName.Item(0).AutoSize = False
        TxtMainName.Item(1).AutoSize = False
        TxtMainName.Item(2).AutoSize = False
        TxtMainName.Item(3).AutoSize = False
        TxtMainName.Item(4).AutoSize = False
        TxtMainName.Item(5).AutoSize = False
        TxtMainName.Item(6).AutoSize = False
        txtenterotp.AutoSize = False
        txtentermno.AutoSize = False
        txtPANnum.AutoSize = False
        txtassesseename.AutoSize = False
        txtLoginDetails.AutoSize = False
        txtPWdetails.AutoSize = False
        txtpw.AutoSize = False
        txtpfx.AutoSize = False
        txtXmlImportPath.AutoSize = False
        TxtPathXMLToTDS.AutoSize = False
        txtpan.AutoSize = False
        txtDOB.AutoSize = False
        TxtPYFolderPath.AutoSize = False
        TxtPdfFolderPath.AutoSize = False
        TXTSQLLOGIN.AutoSize = False
        TXT_sqlPWD.AutoSize = False
        txtMISPath.AutoSize = False
        ' Heights are given in twips and converted for the screen; at 96 DPI there are 15 twips
        ' per pixel, so 400 twips becomes about 27 pixels.
        txtgstpassword.Height = VB6.TwipsToPixelsY(400)
        TxtGSTUsername.Height = VB6.TwipsToPixelsY(400)
        txtmonth.Height = VB6.TwipsToPixelsY(400)
        txtrw.Height = VB6.TwipsToPixelsY(400)
        txtxlpath.Height = VB6.TwipsToPixelsY(400)
        txtfiledetails.Item(0).Height = VB6.TwipsToPixelsY(300)
        txtfiledetails.Item(1).Height = VB6.TwipsToPixelsY(300)
        txtfiledetails.Item(2).Height = VB6.TwipsToPixelsY(300)

        TxtMainName.Item(0).Height = VB6.TwipsToPixelsY(300)
        TxtMainName.Item(1).Height = VB6.TwipsToPixelsY(300)
        TxtMainName.Item(2).Height = VB6.TwipsToPixelsY(300)
        ' Name boxes 3 to 6 get 360 twips while boxes 0 to 2 get 300, so the two groups are
        ' deliberately sized differently.
        TxtMainName.Item(3).Height = VB6.TwipsToPixelsY(360)
        TxtMainName.Item(4).Height = VB6.TwipsToPixelsY(360)
        TxtMainName.Item(5).Height = VB6.TwipsToPixelsY(360)
        TxtMainName.Item(6).Height = VB6.TwipsToPixelsY(360)

        txtenterotp.Height = VB6.TwipsToPixelsY(360)
        txtentermno.Height = VB6.TwipsToPixelsY(360)
        txt_response.Height = VB6.TwipsToPixelsY(615)
        txtPANnum.Height = VB6.TwipsToPixelsY(360)
        txtassesseename.Height = VB6.TwipsToPixelsY(360)
        txtLoginDetails.Height = VB6.TwipsToPixelsY(360)
        txtPWdetails.Height = VB6.TwipsToPixelsY(360)
        txtpw.Height = VB6.TwipsToPixelsY(375)
        txtpfx.Height = VB6.TwipsToPixelsY(375)
        txtpath.Item(3).Height = VB6.TwipsToPixelsY(375)
        txtpath.Item(1).Height = VB6.TwipsToPixelsY(375)
        txtpath.Item(2).Height = VB6.TwipsToPixelsY(375)
        txtpath.Item(0).Height = VB6.TwipsToPixelsY(375)
        txtXmlImportPath.Height = VB6.TwipsToPixelsY(375)
        TxtPathXMLToTDS.Height = VB6.TwipsToPixelsY(360)
        txtpan.Height = VB6.TwipsToPixelsY(360)
        txtDOB.Height = VB6.TwipsToPixelsY(360)
        TxtPYFolderPath.Height = VB6.TwipsToPixelsY(360)
        TxtPdfFolderPath.Height = VB6.TwipsToPixelsY(375)

        TXTSQLLOGIN.Height = VB6.TwipsToPixelsY(360)
        TXT_sqlPWD.Height = VB6.TwipsToPixelsY(360)
        txtMISPath.Height = VB6.TwipsToPixelsY(375)

        LblImportPdfNote.Text = "Note : You can download and import data directly from e-mails of'gmail', 'yahoo', 'ymail', 'live' and 'hotmail' accounts using menu 'Online' ->' IT Dept. Intimations'->'Download emails and import data' instead of the present option. If you have email accounts with other service providers, then you have to use this 'Import data from 143(1) PDF' option. To use this option, download the attachments ('.pdf' files) manually and paste in a folder and select the folder in this window"


        ' The icon path is built from curdir1; if the file is missing, the Icon constructor throws
        ' and control goes straight to err_handler, skipping all the layout below.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico4.ico")

        ' Mode 2 is the import view: the form is resized, lstrecords and lstnew are stacked on the
        ' same spot, and lstnew is filled from the converted database.
        If impcon = 2 Then
            Me.Width = VB6.TwipsToPixelsX(7500)
            Me.Height = VB6.TwipsToPixelsY(6000)
            ' lstnew is made 1230 twips taller than lstfiles; for example, a 2000-twip lstfiles
            ' gives a 3230-twip lstnew.
            lstnew.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstfiles.Height) + 1230)
            lstrecords.Height = VB6.TwipsToPixelsY(3600)
            lstrecords.Width = VB6.TwipsToPixelsX(6000)
            lstfiles.Top = VB6.TwipsToPixelsY(1000)
            lstrecords.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstfiles.Top) + 100)
            lstrecords.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lstfiles.Left) + 600)
            lstnew.Left = lstrecords.Left
            lstnew.Width = lstrecords.Width
            lstnew.Top = lstrecords.Top
            lstfiles.Visible = False ' this list box is used to get the code of prepare blank forms operation
            impc = New ADODB.Connection

            CenterToScreen()
            ' If the read-only open fails, message 1162 is shown, both lists are emptied and impc
            ' is dropped before leaving. The form then stays without an open connection.
            If (OpenCon_ReadonlyMdb(impc, CurUserAPPpath & "\converted.mdb", True, False, -1, True, False, 0) = False) Then
                MsgWelrezo("1162", "", "", "")
                lstnew.Items.Clear()
                lstnew.ResetText()
                lstrecords.Items.Clear()
                lstrecords.ResetText()
                impc = Nothing
                Exit Sub
            End If
            rst = New ADODB.Recordset
            lstrecords.Items.Clear()
            lstrecords.ResetText()
            lstnew.Items.Clear()
            lstnew.ResetText()
            ' Every column of the details table is requested, but only the name and ID fields are
            ' read below.
            strconn = "select * from details"
            Label1.Text = "Import from xml file"
            Me.Text = "Import from xml file"
            ' Rows are loaded only when Is_3cdjsonImport is 0; otherwise lstnew stays empty,
            ' although the captions and buttons are still laid out.
            If Is_3cdjsonImport = 0 Then
                rst.Open(strconn, impc, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                Do Until rst.EOF
                    ' Names are shown in proper case, so a stored "RAM KUMAR" appears as "Ram
                    ' Kumar".
                    lstnew.Items.Add((VB.StrConv(rst.Fields("name").Value, VbStrConv.ProperCase)))
                    ' The record ID is stored against the item just added, at index Count - 1, so
                    ' a later selection can be mapped back to its details row without matching on
                    ' the displayed name.
                    VB6.SetItemData(lstnew, lstnew.Items.Count - 1, rst.Fields("ID").Value)
                    rst.MoveNext()

                    ' Runs on every pass through the loop and always selects index 0, so after
                    ' loading the first row is the one left selected.
                    lstnew.SetSelected(0, True)
                Loop

            End If

            ' State 1 is adStateOpen; the check avoids calling Close on a recordset that was never
            ' opened because the loading branch was skipped.
            If (rst.State = 1) Then rst.Close()
            rst = Nothing
            Label1.Font = VB6.FontChangeSize(Label1.Font, 11)
            lbllist.Visible = True
            ' Places the caption above lstnew, leaving room equal to the CmbAy height plus a
            ' 100-twip gap.
            lbllist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstnew.Top) - VB6.PixelsToTwipsY(CmbAy.Height) - 100)
            lbllist.Text = "Import to AY:"
            lbllist.Left = lstnew.Left
            lbllist.Font = VB6.FontChangeSize(lbllist.Font, 10)

            ' The Import button sits 50 twips below the bottom of lstnew and is offset 780 twips
            ' right of lstrecords.
            cmdblank.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstnew.Top) + VB6.PixelsToTwipsY(lstnew.Height) + 50)
            cmdblank.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lstrecords.Left) + 780)
            cmdblank.Text = "&Import"
            cmdblank.Font = VB6.FontChangeBold(cmdblank.Font, True)

            cmddelete.Height = cmdblank.Height
            cmddelete.Width = cmdblank.Width
            cmddelete.Left = VB6.TwipsToPixelsX(3000)
            cmddelete.Top = cmdblank.Top
            cmddelete.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
            cmddelete.Text = "&Delete"
            cmddelete.Visible = True

            ' cmdhide takes the exact size and position of cmdshowimport but stays hidden, so both
            ' buttons share one spot on the form.
            cmdhide.Height = cmdshowimport.Height
            cmdhide.Width = cmdshowimport.Width
            cmdhide.Top = cmdshowimport.Top
            cmdhide.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
            cmdhide.Left = cmdshowimport.Left
            cmdhide.Visible = False

            cmdImportAll.Visible = True
            cmdImportAll.Left = VB6.TwipsToPixelsX(4415)
            cmdImportAll.Top = cmdblank.Top
            lstnew.Font = VB6.FontChangeSize(lstnew.Font, 10)
            lstrecords.Font = VB6.FontChangeSize(lstrecords.Font, 10)
            lstnew.Visible = True
            lblmsg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmddelete.Top) - 300)
            lblmsg.Left = lstrecords.Left
            lblmsg.Width = lstrecords.Width
            ' The tab order runs list, Import, show, Delete, Import all, so the keyboard follows
            ' the layout from left to right.
            lstnew.TabIndex = 0
            cmdblank.TabIndex = 1
            cmdshowimport.TabIndex = 2
            cmddelete.TabIndex = 3
            cmdImportAll.TabIndex = 4

        ElseIf impcon = 3 Then
            lstfiles.Visible = False
            cmdblank.Visible = False
            display_tip_of_the_day_setting()
        ElseIf impcon = 9 Then
            ' The title shows the previous year range; for example, with ay_First_part 2024 and
            ' AssYear "2024-25", Mid takes "24" and the title ends "2023-24".
            Me.Text = "Import all files from " & ay_First_part - 1 & "-" & Val(Mid(LTrim(AssYear), 3, 2))

            FraPYMassImport.Left = 0
            FraPYMassImport.Top = 0
            Me.Width = FraPYMassImport.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraPYMassImport.Height) + 300)
            LblPYMIPath.Text = "Folder containing files of " & ay_First_part - 1 & "-" & Val(Mid(LTrim(AssYear), 3, 2))


            FraPYMassImport.Visible = True
            FraPYMassImport.BringToFront()
            ' The default folder for the previous year depends on GST_Software: 0 selects
            ' data_folder_path, any other value selects GSTdata_folder_path, each followed by a
            ' name such as "2023-2024".
            If (GST_Software = 0) Then

                TxtPYFolderPath.Text = data_folder_path & "\" & ay_First_part - 1 & "-" & ay_First_part
            Else
                TxtPYFolderPath.Text = GSTdata_folder_path & "\" & ay_First_part - 1 & "-" & ay_First_part

            End If
            ToolTip1.SetToolTip(cmdbrowse, "click to select folder containing files of the " & ay_First_part - 1 & "-" & Val(Mid(LTrim(AssYear), 3, 2)))

        ElseIf impcon = 10 Then
            fraOpenSavedITRV.Visible = True
            fraOpenSavedITRV.BringToFront()
            fraOpenSavedITRV.Left = 0
            fraOpenSavedITRV.Top = 0
            VB6.SetDefault(cmdITRVOpen, True)
            ' The frame height is added to the form's non-client height (window height minus
            ' client height), so the client area fits the frame exactly however tall the border
            ' and title bar are.
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraOpenSavedITRV.Height) + (VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(Me.ClientRectangle.Height)))
            Me.Width = fraOpenSavedITRV.Width

        ElseIf impcon = 12 Then
            SetCustCareControls()

        ElseIf impcon = 13 Then
            Me.Text = "Select folder containing CA-ERP files."
            lblnote.Text = "Note: This tool is used for exporting data to the Salary window of Welrezo TDS software." & vbNewLine & vbNewLine & "The computation details of each file in the given folder will be exported to an 'xml' file. Thereafter, you have to open Welrezo TDS software -> select Q4 of appropriate year -> go to the 'File' menu -> 'Import salary details' -> 'Import' -> Select the folder which contains 'xml' files and click 'OK'."

            fraXMLToTDS.Left = 0
            fraXMLToTDS.Top = 0
            Me.Width = fraXMLToTDS.Width
            Me.Height = fraXMLToTDS.Height
            lblXMLToTDS.Text = "Please select a folder containing Welrezo CA-ERP files of AY " & AssYear

            fraXMLToTDS.Visible = True
            TxtPathXMLToTDS.Text = data_folder_path & "\" & AssYear
            ToolTip1.SetToolTip(cmdbrowse_XMLToTDS, "Browse for folder containing Welrezo CA-ERP files from which data has to be exported to Welrezo TDS Software.")

        ElseIf impcon = 15 Or impcon = 35 Or impcon = 41 Or impcon = 43 Then
            FraImportPdf.Left = 0
            FraImportPdf.Top = 0
            Me.Width = FraImportPdf.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraImportPdf.Height) + 300)
            ' Modes 15, 35, 41 and 43 share FraImportPdf; only the captions, notes and help icon
            ' change between them.
            If impcon = 41 Then
                picImpHelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelpNew.ico")
                lblImportPdfPath.Width = 430
                lblImportPdfPath.Text = "Please select the JSON file having Purchases data generated from Tally:"
                picImpHelp.Left = lblImportPdfPath.Left + lblImportPdfPath.Width + 1
                picImpHelp.Top = lblImportPdfPath.Top
                picImpHelp.Visible = True
                picImpHelp.BringToFront()
                Me.Text = "Import data from JSON file"
                LblImportPdfNote.Text = "Note: To import GSTR-2B data from site, use 'Download && import to software' option."
                LblImportPdfNote.Visible = True


            ElseIf impcon = 43 Then
                Me.Text = "Import data from JSON file"
                LblImportPdfNote.Visible = False
                lblImportPdfPath.Text = "Please select the JSON file to import"
            ElseIf impcon = 35 Then
                Me.Text = "Import data from JSON file"
                LblImportPdfNote.Visible = False

                ' The note label is placed 1200 twips above the bottom of the frame and made 500
                ' twips narrower than it.
                lbl_note.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraImportPdf.Height) - 1200)


                lbl_note.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraImportPdf.Width) - 500)


                lbl_note.Visible = True
                ' The File value is read from column 27 of the selected frmfbt row, "Form_" is
                ' removed without regard to case, and the result is upper-cased, so a value like
                ' "form_gstr1" matches "GSTR1" and picks the GSTR-1 caption.
                If UCase(Trim(Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(frmfbt.msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text))) = "GSTR1" Then
                    lblImportPdfPath.Text = "Please select JSON file of GSTR-1"
                Else

                    lblImportPdfPath.Text = "Please select the JSON file to import"

                End If

            Else
                ' Mode 15 builds its title and note from the live captions of the MDIItax menus,
                ' found through menu_index, so the text names the same menu items the user
                ' actually sees.
                Me.Text = MDIItax.mnuintimations.Item(menu_index(MDIItax.mnuintimations, "IMPORT")).Text
                LblImportPdfNote.Visible = True
                lblImportPdfPath.Text = "Folder containing intimation files to import"

                LblImportPdfNote.Text = "Note : You can download and import data directly from e-mails of 'gmail', 'yahoo', 'ymail', 'live', 'outlook.com' and 'hotmail' accounts using menu '" & MDIItax.mnuonline.Text & "' -> '" & MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "INTIMATION")).Text & "' -> '" & MDIItax.mnuintimations.Item(menu_index(MDIItax.mnuintimations, "DOWNLOAD")).Text & "' instead of the present option. " & vbCrLf & vbCrLf & "If you have email accounts with other service providers, then you have to use this ('" & MDIItax.mnuintimations.Item(menu_index(MDIItax.mnuintimations, "IMPORT")).Text & "') option. To use this option, download the attachments manually and paste in a folder and select the folder in this window."

            End If

            FraImportPdf.Visible = True
            FraImportPdf.BringToFront()

            ' Only mode 15 gets this tooltip, because only mode 15 asks for a folder rather than a
            ' file.
            If impcon = 15 Then
                ToolTip1.SetToolTip(CmdPdfBrowse, "Click to select folder containing intimation files to import.")
            End If


        ElseIf impcon = 16 Then
            Me.Text = "Import data from Welrezo TDS"
            lblXmlimport.Text = "Select the folder containing 'xml' files created by Welrezo TDS."
            FraImportFromXml.Left = 0
            FraImportFromXml.Top = 0
            Me.Width = FraImportFromXml.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraImportFromXml.Height) + 300)
            FraImportFromXml.Visible = True
            FraImportFromXml.BringToFront()
            PicImportHelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelpNew.ico")
            ToolTip1.SetToolTip(cmdxmlimportBrowse, "Browse for folder containing 'xml' files from which data has to be imported to Welrezo CA-ERP.")
            lblxmlImportNote.Text = "Note: The computation details of each 'xml' file in the given folder will be imported to a new CA-ERP file. However, if CA-ERP file with same PAN exist, then existing salary data in the CA-ERP file will be overwritten."
        ElseIf impcon = 17 Or impcon = 18 Or impcon = 19 Or impcon = 24 Or impcon = 42 Or impcon = 46 Then

            ' Modes 17, 18, 19, 24, 42 and 46 all share the login frame and differ only in what
            ' the caller does afterwards.
            lstfiles.Visible = False
            cmdblank.Visible = False
            fraCalogin.Visible = True
            fraCalogin.BringToFront()
            fraCalogin.Left = 0
            fraCalogin.Top = 0
            Me.Width = fraCalogin.Width
            Me.Height = fraCalogin.Height

        ElseIf impcon = 21 Then
            FraEscalation.Visible = True
            FraEscalation.BringToFront()
            ' The frame sits 2 pixels in from the corner while the browser control fills the frame
            ' from 0,0, and the form takes the browser's size.
            FraEscalation.Left = 2
            FraEscalation.Top = 2
            WbEscalation.Left = 0
            WbEscalation.Top = 0
            FraEscalation.Width = WbEscalation.Width
            Me.Width = FraEscalation.Width
            FraEscalation.Height = WbEscalation.Height
            Me.Height = FraEscalation.Height
        ElseIf impcon = 22 Then
            FraMainName.Item(0).Visible = True
            FraMainName.Item(0).BringToFront()
            FraMainName.Item(0).Left = 0
            FraMainName.Item(0).Top = 0
            ' From 2018 on, non-individual status hides the first details frame, moves the second
            ' into its place and fits button 4 and the outer frame under it.
            If ay_First_part >= 2018 Then
                If UCase(Trim(select_status)) <> "INDIVIDUAL" Then

                    fraadditionaldetails.Item(0).Visible = False
                    fraadditionaldetails.Item(1).Left = fraadditionaldetails.Item(0).Left
                    fraadditionaldetails.Item(1).Top = fraadditionaldetails.Item(0).Top

                    CmdMainName.Item(4).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraadditionaldetails.Item(1).Top) + VB6.PixelsToTwipsY(fraadditionaldetails.Item(1).Height) + 100)
                    ' The outer frame height is the second frame's top plus its height, plus
                    ' button 4's height and 200 twips of margin.
                    FraMainName.Item(0).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraadditionaldetails.Item(1).Top) + VB6.PixelsToTwipsY(fraadditionaldetails.Item(1).Height) + VB6.PixelsToTwipsY(CmdMainName.Item(4).Height) + 200)
                End If
                CmdMainName.Item(4).Visible = True
                CmdMainName.Item(0).Visible = False
            Else
                ' Before 2018 the second details frame and button 4 are hidden, button 0 is used,
                ' and the frame ends 200 twips below the first details frame.
                fraadditionaldetails.Item(1).Visible = False
                CmdMainName.Item(4).Visible = False
                CmdMainName.Item(0).Visible = True
                FraMainName.Item(0).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraadditionaldetails.Item(0).Top) + VB6.PixelsToTwipsY(fraadditionaldetails.Item(0).Height) + 200)
            End If

            Me.Width = FraMainName.Item(0).Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraMainName.Item(0).Height) + 350)
            Me.Text = "Name"
            lblpanname.Item(0).Visible = False
            ' Overrides the "Name" caption set just above whenever ay_First_part is 2018 or later.
            If ay_First_part >= 2018 Then Me.Text = "Additional Details"
            frmmain.PicSeparateWindow.Item(0).Image = ImageFromFile(curdir1 & "\Icons\NewMinus.ico")

        ElseIf impcon = 23 Then
            FraMainName.Item(1).Visible = True
            FraMainName.Item(1).BringToFront()
            FraMainName.Item(1).Left = 0
            FraMainName.Item(1).Top = 0
            Me.Width = FraMainName.Item(1).Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraMainName.Item(1).Height) + 350)
            Me.Text = "Address"
            frmmain.PicSeparateWindow.Item(1).Image = ImageFromFile(curdir1 & "\Icons\NewMinus.ico")
            ' When ay_First_part falls from 2024 up to but not including 2050, the seventh address
            ' box and its label are hidden.
            If ay_First_part >= "2024" And ay_First_part < "2050" Then
                TxtMainName.Item(6).Visible = False
                LblMainName.Item(6).Visible = False

            End If
        ElseIf impcon = 26 Then
            timeruserbtns.Enabled = True
            FraCmp.Visible = True
            FraCmp.BringToFront()
            FraCmp.Left = 0
            FraCmp.Top = 0

            Me.Width = FraCmp.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraCmp.Height) + 350)
            Me.Text = "Select group members"
            Dim STRAR() As String, ubcomp As Integer, i As Integer
            ' Cell (1,15) of frmmain.msfg1 holds the group's member companies joined by "<SEPG>";
            ' splitting "A<SEPG>B" gives two entries.
            STRAR = Split(frmmain.msfg1.get_TextMatrix(1, 15), "<SEPG>", -1, CompareMethod.Text)
            ' An empty cell sets ubcomp to -1, so the loop below adds no members.
            If frmmain.msfg1.get_TextMatrix(1, 15) = "" Then
                ubcomp = -1
            Else
                ubcomp = UBound(STRAR)
            End If
            ' CHKListbox is recreated on each load, so no entries from an earlier load remain.
            CHKListbox = New Dictionary(Of String, String)
            CHKListbox.Clear()
            For i = LBound(STRAR) To ubcomp
                Lstcmp.Items.Add(STRAR(i))
                Lstcmp.SetItemChecked(Lstcmp.Items.Count - 1, True)
                ' Only the first two list positions, 0 and 1, are recorded in CHKListbox with
                ' value 1; later members are added and checked but not recorded.
                If i < 2 Then
                    CHKListbox.Add(Lstcmp.Items.Count - 1, 1)
                End If
            Next

            ' The caption names the first list entry as the group company.
            Lblimport.Text = "The list of companies kept open in 'Tally' program, is given below. To import Group Company '" & Lstcmp.Items(0) & "', select all group members."
            For i = 1 To frmTB.msfgCompany.Rows - 1
                ' Each name is wrapped in "<SEPG>" before a case-insensitive search, so only whole
                ' names match. "B" is not found in "<SEPG>A<SEPG>AB<SEPG>", so it is added
                ' unchecked, while "A" is found and skipped.
                If InStr(1, "<SEPG>" & frmmain.msfg1.get_TextMatrix(1, 15) & "<SEPG>", "<SEPG>" & frmTB.msfgCompany.get_TextMatrix(i, 0) & "<SEPG>", vbTextCompare) = 0 Then
                    Lstcmp.Items.Add((frmTB.msfgCompany.get_TextMatrix(i, 0)))
                End If
            Next

        ElseIf impcon = 32 Or impcon = 33 Then
            fraGSTLogin.Visible = True
            fraGSTLogin.BringToFront()
            fraGSTLogin.Left = 0
            fraGSTLogin.Top = 0

            Me.Width = fraGSTLogin.Width
            Me.Height = fraGSTLogin.Height
        ElseIf impcon = 34 Then
            setFraGSTUsername()
        ElseIf impcon = 37 Then
            ShwDsktpDesignChngs()

            ' When UnRegister is True the third entry (index 2) is preselected; otherwise the
            ' first is.
            If UnRegister = True Then
                lstShwDsktp.SetSelected(2, True)
            Else
                lstShwDsktp.SetSelected(0, True)
            End If
        ElseIf impcon = 38 Then
            ShwotpvaldesChngs()
        ElseIf impcon = 49 Then
            show_msg()
        End If
        '*** Setting background color of the form
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        ' The two buttons take the same OLE colour as the form background so they do not stand out
        ' against it.
        cmdblank.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdImportAll.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        '** Placing the label horizontally middle using this set of command
        Label1.Left = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(Me.Width)) - (VB6.PixelsToTwipsX(Label1.Width))) / 2)


        ' Sets all 26 caption slots (indexes 0 to 25) back to Nothing before the method returns.
        System.Array.Clear(astrcaption, 0, astrcaption.Length)


        ' Stops the normal path before it reaches the handler, so logging and the recordset
        ' cleanup run only after an error.
        Exit Sub
' Reached from any failing statement after the On Error line, including the database open, the
' list loading and the menu lookups.
err_handler:
        ' The last two arguments are passed through to msglog as they stand; the message joins the
        ' error text and this method's name with ten spaces between them.
        msglog(Err().Description & Space(10) & "frmblankforms_form_load_manual", False, True)
        ' Releases rst through the shared helper, so a recordset left open by an error during the
        ' mode 2 loading loop is closed before the method exits.
        close_recordsetcommon(rst, 0, 0, False)

    End Sub
End Class
