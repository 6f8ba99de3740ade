Partial Class MDIItax
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2() 

        '
        '_mnuintimations_1
        '
        Me._mnuintimations_1.Size = New System.Drawing.Size(239, 22)
        Me._mnuintimations_1.Tag = "MAILSETTINGS"
        Me._mnuintimations_1.Text = "Auto-download e-mail settings"
        '
        '_mnuintimations_2
        '
        Me.mnuintimations.SetIndex(Me._mnuintimations_2, CType(2, Short))
        Me._mnuintimations_2.Name = "_mnuintimations_2"
        Me._mnuintimations_2.Size = New System.Drawing.Size(239, 22)
        Me._mnuintimations_2.Tag = "IMPORT"
        Me._mnuintimations_2.Text = "Import data from intimations"
        '
        '_mnuintimations_3
        '
        Me.mnuintimations.SetIndex(Me._mnuintimations_3, CType(3, Short))
        Me._mnuintimations_3.Name = "_mnuintimations_3"
        Me._mnuintimations_3.Size = New System.Drawing.Size(239, 22)
        Me._mnuintimations_3.Tag = "ALLASSESSE"
        Me._mnuintimations_3.Text = "View Report - &All Assessees"
        '
        '_mnuintimations_4
        '
        Me.mnuintimations.SetIndex(Me._mnuintimations_4, CType(4, Short))
        Me._mnuintimations_4.Name = "_mnuintimations_4"
        Me._mnuintimations_4.Size = New System.Drawing.Size(239, 22)
        Me._mnuintimations_4.Tag = "CURASSESSE"
        Me._mnuintimations_4.Text = "                    - Current Assessee"
        '
        '_mnuintimations_5
        '
        Me.mnuintimations.SetIndex(Me._mnuintimations_5, CType(5, Short))
        Me._mnuintimations_5.Name = "_mnuintimations_5"
        Me._mnuintimations_5.Size = New System.Drawing.Size(239, 22)
        Me._mnuintimations_5.Tag = "HELP"
        Me._mnuintimations_5.Text = "&Help"
        Me._mnuintimations_5.Visible = False
        '
        '_mnuOnlineArray_47
        '
        Me._mnuOnlineArray_47.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnueproceeding_0, Me._mnueproceeding_1, Me._mnueproceeding_2, Me._mnueproceeding_3})
        Me._mnuOnlineArray_47.Enabled = False
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_47, CType(47, Short))
        Me._mnuOnlineArray_47.Name = "_mnuOnlineArray_47"
        Me._mnuOnlineArray_47.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_47.Tag = "EPROCEEDINGS"
        Me._mnuOnlineArray_47.Text = "e-Proceedings"
        Me._mnuOnlineArray_47.Visible = False
        '
        '_mnueproceeding_0
        '
        Me._mnueproceeding_0.Name = "_mnueproceeding_0"
        Me._mnueproceeding_0.Size = New System.Drawing.Size(226, 22)
        Me._mnueproceeding_0.Tag = "DWNLDALLEPROCEED"
        Me._mnueproceeding_0.Text = "Download - All assessees "
        '
        '_mnueproceeding_1
        '
        Me._mnueproceeding_1.Name = "_mnueproceeding_1"
        Me._mnueproceeding_1.Size = New System.Drawing.Size(226, 22)
        Me._mnueproceeding_1.Tag = "DWNLDCURREPROCEED"
        Me._mnueproceeding_1.Text = "                   - Current assessee"
        '
        '_mnueproceeding_2
        '
        Me._mnueproceeding_2.Name = "_mnueproceeding_2"
        Me._mnueproceeding_2.Size = New System.Drawing.Size(226, 22)
        Me._mnueproceeding_2.Tag = "VIEWEPROCEED"
        Me._mnueproceeding_2.Text = "View Report "
        '
        '_mnueproceeding_3
        '
        Me._mnueproceeding_3.Name = "_mnueproceeding_3"
        Me._mnueproceeding_3.Size = New System.Drawing.Size(226, 22)
        Me._mnueproceeding_3.Tag = "E_PROCEEDINGS"
        Me._mnueproceeding_3.Text = "Submit Response "
        '
        '_mnuOnlineArray_4
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_4, CType(4, Short))
        Me._mnuOnlineArray_4.Name = "_mnuOnlineArray_4"
        Me._mnuOnlineArray_4.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_4.Tag = "REFUNDSTATUS"
        Me._mnuOnlineArray_4.Text = "&Check refund status"
        '
        '_mnuOnlineArray_5
        '
        Me._mnuOnlineArray_5.Name = "_mnuOnlineArray_5"
        Me._mnuOnlineArray_5.Size = New System.Drawing.Size(280, 6)
        Me._mnuOnlineArray_5.Tag = "LINEBREAK1"
        '
        '_mnuOnlineArray_6
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_6, CType(6, Short))
        Me._mnuOnlineArray_6.Name = "_mnuOnlineArray_6"
        Me._mnuOnlineArray_6.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_6.Tag = "PANREGISTRATION"
        Me._mnuOnlineArray_6.Text = "New &user registration (e-Filing)"
        '
        '_mnuOnlineArray_7
        '
        Me._mnuOnlineArray_7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_Password_0, Me._mnuOnlineArray_Password_1, Me._mnuOnlineArray_Password_2, Me._mnuOnlineArray_Password_3, Me._mnuOnlineArray_Password_4})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_7, CType(7, Short))
        Me._mnuOnlineArray_7.Name = "_mnuOnlineArray_7"
        Me._mnuOnlineArray_7.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_7.Tag = "E_FILLPSWD"
        Me._mnuOnlineArray_7.Text = "e-Filing Password"
        '
        '_mnuOnlineArray_Password_0
        '
        Me.mnuOnlineArray_Password.SetIndex(Me._mnuOnlineArray_Password_0, CType(0, Short))
        Me._mnuOnlineArray_Password_0.Name = "_mnuOnlineArray_Password_0"
        Me._mnuOnlineArray_Password_0.Size = New System.Drawing.Size(169, 22)
        Me._mnuOnlineArray_Password_0.Tag = "ChangeITPw"
        Me._mnuOnlineArray_Password_0.Text = "Change"
        '
        '_mnuOnlineArray_Password_1
        '
        Me.mnuOnlineArray_Password.SetIndex(Me._mnuOnlineArray_Password_1, CType(1, Short))
        Me._mnuOnlineArray_Password_1.Name = "_mnuOnlineArray_Password_1"
        Me._mnuOnlineArray_Password_1.Size = New System.Drawing.Size(169, 22)
        Me._mnuOnlineArray_Password_1.Tag = "FORGOTPW"
        Me._mnuOnlineArray_Password_1.Text = "Forgot"
        '
        '_mnuOnlineArray_Password_2
        '
        Me.mnuOnlineArray_Password.SetIndex(Me._mnuOnlineArray_Password_2, CType(2, Short))
        Me._mnuOnlineArray_Password_2.Name = "_mnuOnlineArray_Password_2"
        Me._mnuOnlineArray_Password_2.Size = New System.Drawing.Size(169, 22)
        Me._mnuOnlineArray_Password_2.Tag = "PSSWORDEXPORT"
        Me._mnuOnlineArray_Password_2.Text = "Export to Excel"
        '
        '_mnuOnlineArray_Password_3
        '
        Me.mnuOnlineArray_Password.SetIndex(Me._mnuOnlineArray_Password_3, CType(3, Short))
        Me._mnuOnlineArray_Password_3.Name = "_mnuOnlineArray_Password_3"
        Me._mnuOnlineArray_Password_3.Size = New System.Drawing.Size(169, 22)
        Me._mnuOnlineArray_Password_3.Tag = "PASSWORDIMPORT"
        Me._mnuOnlineArray_Password_3.Text = "Import from Excel"
        '
        '_mnuOnlineArray_Password_4
        '
        Me.mnuOnlineArray_Password.SetIndex(Me._mnuOnlineArray_Password_4, CType(4, Short))
        Me._mnuOnlineArray_Password_4.Name = "_mnuOnlineArray_Password_4"
        Me._mnuOnlineArray_Password_4.Size = New System.Drawing.Size(169, 22)
        Me._mnuOnlineArray_Password_4.Tag = "DELPASS"
        Me._mnuOnlineArray_Password_4.Text = "Delete "
        '
        '_mnuOnlineArray_8
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_8, CType(8, Short))
        Me._mnuOnlineArray_8.Name = "_mnuOnlineArray_8"
        Me._mnuOnlineArray_8.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_8.Tag = "UPDATECERTIFICATE"
        Me._mnuOnlineArray_8.Text = "Register digital &signature"
        '
        '_mnuOnlineArray_9
        '
        Me._mnuOnlineArray_9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuITRArray_0, Me._mnuITRArray_1, Me._mnuITRArray_2, Me._mnuITRArray_3})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_9, CType(9, Short))
        Me._mnuOnlineArray_9.Name = "_mnuOnlineArray_9"
        Me._mnuOnlineArray_9.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_9.Tag = "ITRV"
        Me._mnuOnlineArray_9.Text = "I&TR-V"
        '
        '_mnuITRArray_0
        '
        Me.mnuITRArray.SetIndex(Me._mnuITRArray_0, CType(0, Short))
        Me._mnuITRArray_0.Name = "_mnuITRArray_0"
        Me._mnuITRArray_0.Size = New System.Drawing.Size(209, 22)
        Me._mnuITRArray_0.Tag = "FORMV"
        Me._mnuITRArray_0.Text = "&Download"
        '
        '_mnuITRArray_1
        '
        Me.mnuITRArray.SetIndex(Me._mnuITRArray_1, CType(1, Short))
        Me._mnuITRArray_1.Name = "_mnuITRArray_1"
        Me._mnuITRArray_1.Size = New System.Drawing.Size(209, 22)
        Me._mnuITRArray_1.Tag = "OPENITRVFOLDER"
        Me._mnuITRArray_1.Text = "&Open ITR-V(Saved) Folder"
        '
        '_mnuITRArray_2
        '
        Me.mnuITRArray.SetIndex(Me._mnuITRArray_2, CType(2, Short))
        Me._mnuITRArray_2.Name = "_mnuITRArray_2"
        Me._mnuITRArray_2.Size = New System.Drawing.Size(209, 22)
        Me._mnuITRArray_2.Tag = "MASS_ITRV_DOWN"
        Me._mnuITRArray_2.Text = "&ERI-Mass Download"
        '
        '_mnuITRArray_3
        '
        Me.mnuITRArray.SetIndex(Me._mnuITRArray_3, CType(3, Short))
        Me._mnuITRArray_3.Name = "_mnuITRArray_3"
        Me._mnuITRArray_3.Size = New System.Drawing.Size(209, 22)
        Me._mnuITRArray_3.Tag = "ERI_ITRV_DOWNLOAD"
        Me._mnuITRArray_3.Text = "Download through ERI"
        '
        '_mnuOnlineArray_10
        '
        Me._mnuOnlineArray_10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_download_XML_PDF_0, Me._mnuOnlineArray_download_XML_PDF_1})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_10, CType(10, Short))
        Me._mnuOnlineArray_10.Name = "_mnuOnlineArray_10"
        Me._mnuOnlineArray_10.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_10.Tag = "DWNLD_ERETURN"
        Me._mnuOnlineArray_10.Text = "Download e-return from e-filing site"
        '
        '_mnuOnlineArray_download_XML_PDF_0
        '
        Me.mnuOnlineArray_download_XML_PDF.SetIndex(Me._mnuOnlineArray_download_XML_PDF_0, CType(0, Short))
        Me._mnuOnlineArray_download_XML_PDF_0.Name = "_mnuOnlineArray_download_XML_PDF_0"
        Me._mnuOnlineArray_download_XML_PDF_0.Size = New System.Drawing.Size(137, 22)
        Me._mnuOnlineArray_download_XML_PDF_0.Tag = "PDF"
        Me._mnuOnlineArray_download_XML_PDF_0.Text = "PDF"
        '
        '_mnuOnlineArray_download_XML_PDF_1
        '
        Me.mnuOnlineArray_download_XML_PDF.SetIndex(Me._mnuOnlineArray_download_XML_PDF_1, CType(1, Short))
        Me._mnuOnlineArray_download_XML_PDF_1.Name = "_mnuOnlineArray_download_XML_PDF_1"
        Me._mnuOnlineArray_download_XML_PDF_1.Size = New System.Drawing.Size(137, 22)
        Me._mnuOnlineArray_download_XML_PDF_1.Tag = "XML"
        Me._mnuOnlineArray_download_XML_PDF_1.Text = "JSON / XML"
        '
        '_mnuOnlineArray_11
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_11, CType(11, Short))
        Me._mnuOnlineArray_11.Name = "_mnuOnlineArray_11"
        Me._mnuOnlineArray_11.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_11.Tag = "RECTIFICATIONSTATUSCHECK"
        Me._mnuOnlineArray_11.Text = "&View Rectification Return Status"
        '
        '_mnuOnlineArray_12
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_12, CType(12, Short))
        Me._mnuOnlineArray_12.Name = "_mnuOnlineArray_12"
        Me._mnuOnlineArray_12.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_12.Tag = "COPY_TTRV_PASSWORD"
        Me._mnuOnlineArray_12.Text = "Copy Password of ITR-V/ITR/Intimation"
        '
        '_mnuOnlineArray_13
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_13, CType(13, Short))
        Me._mnuOnlineArray_13.Name = "_mnuOnlineArray_13"
        Me._mnuOnlineArray_13.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_13.Tag = "COMPLIANE_SUBMIT"
        Me._mnuOnlineArray_13.Text = "e-Sahyog/Compliance"
        '
        '_mnuOnlineArray_14
        '
        Me._mnuOnlineArray_14.Name = "_mnuOnlineArray_14"
        Me._mnuOnlineArray_14.Size = New System.Drawing.Size(280, 6)
        Me._mnuOnlineArray_14.Tag = "LINEBREAK2"
        '
        '_mnuOnlineArray_15
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_15, CType(15, Short))
        Me._mnuOnlineArray_15.Name = "_mnuOnlineArray_15"
        Me._mnuOnlineArray_15.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_15.Tag = "ITWEBSITELOGIN"
        Me._mnuOnlineArray_15.Text = "&Login to income tax website"
        '
        '_mnuOnlineArray_16
        '
        Me._mnuOnlineArray_16.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_Chrome_0, Me._mnuOnlineArray_Chrome_1})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_16, CType(16, Short))
        Me._mnuOnlineArray_16.Name = "_mnuOnlineArray_16"
        Me._mnuOnlineArray_16.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_16.Tag = "CHROME"
        Me._mnuOnlineArray_16.Text = "Login through Chrome"
        '
        '_mnuOnlineArray_Chrome_0
        '
        Me.mnuOnlineArray_Chrome.SetIndex(Me._mnuOnlineArray_Chrome_0, CType(0, Short))
        Me._mnuOnlineArray_Chrome_0.Name = "_mnuOnlineArray_Chrome_0"
        Me._mnuOnlineArray_Chrome_0.Size = New System.Drawing.Size(160, 22)
        Me._mnuOnlineArray_Chrome_0.Tag = "LOGIN"
        Me._mnuOnlineArray_Chrome_0.Text = "Login to IT site"
        '
        '_mnuOnlineArray_Chrome_1
        '
        Me.mnuOnlineArray_Chrome.SetIndex(Me._mnuOnlineArray_Chrome_1, CType(1, Short))
        Me._mnuOnlineArray_Chrome_1.Name = "_mnuOnlineArray_Chrome_1"
        Me._mnuOnlineArray_Chrome_1.Size = New System.Drawing.Size(160, 22)
        Me._mnuOnlineArray_Chrome_1.Tag = "ERETURN"
        Me._mnuOnlineArray_Chrome_1.Text = "e-Return submit"
        '
        '_mnuOnlineArray_17
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_17, CType(17, Short))
        Me._mnuOnlineArray_17.Name = "_mnuOnlineArray_17"
        Me._mnuOnlineArray_17.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_17.Tag = "ERETURNSUBMIT"
        Me._mnuOnlineArray_17.Text = "&e-Return Submit"
        Me._mnuOnlineArray_17.Visible = False
        '
        '_mnuOnlineArray_18
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_18, CType(18, Short))
        Me._mnuOnlineArray_18.Name = "_mnuOnlineArray_18"
        Me._mnuOnlineArray_18.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_18.Tag = "ERI_SUBMIT"
        Me._mnuOnlineArray_18.Text = "                               through ERI "
        Me._mnuOnlineArray_18.Visible = False
        '
        '_mnuOnlineArray_19
        '
        Me._mnuOnlineArray_19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuERI_Reports_0, Me._mnuERI_Reports_1})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_19, CType(19, Short))
        Me._mnuOnlineArray_19.Name = "_mnuOnlineArray_19"
        Me._mnuOnlineArray_19.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_19.Tag = "ERI_Status"
        Me._mnuOnlineArray_19.Text = "ERI reports"
        Me._mnuOnlineArray_19.Visible = False
        '
        '_mnuERI_Reports_0
        '
        Me.mnuERI_Reports.SetIndex(Me._mnuERI_Reports_0, CType(0, Short))
        Me._mnuERI_Reports_0.Name = "_mnuERI_Reports_0"
        Me._mnuERI_Reports_0.Size = New System.Drawing.Size(149, 22)
        Me._mnuERI_Reports_0.Tag = "CURRENT_STATUS"
        Me._mnuERI_Reports_0.Text = "Current Status"
        '
        '_mnuERI_Reports_1
        '
        Me.mnuERI_Reports.SetIndex(Me._mnuERI_Reports_1, CType(1, Short))
        Me._mnuERI_Reports_1.Name = "_mnuERI_Reports_1"
        Me._mnuERI_Reports_1.Size = New System.Drawing.Size(149, 22)
        Me._mnuERI_Reports_1.Tag = "HISTORY"
        Me._mnuERI_Reports_1.Text = "History"
        '
        '_mnuOnlineArray_20
        '
        Me._mnuOnlineArray_20.Name = "_mnuOnlineArray_20"
        Me._mnuOnlineArray_20.Size = New System.Drawing.Size(280, 6)
        Me._mnuOnlineArray_20.Tag = "BREAKLINE3"
        '
        '_mnuOnlineArray_21
        '
        Me._mnuOnlineArray_21.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_CA_1, Me._mnuOnlineArray_CA_2, Me._mnuOnlineArray_CA_3, Me._mnuOnlineArray_CA_4, Me._mnuOnlineArray_CA_5, Me._mnuOnlineArray_CA_6, Me._mnuOnlineArray_CA_7, Me._mnuOnlineArray_CA_8, Me._mnuOnlineArray_CA_9, Me._mnuOnlineArray_CA_10})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_21, CType(21, Short))
        Me._mnuOnlineArray_21.Name = "_mnuOnlineArray_21"
        Me._mnuOnlineArray_21.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_21.Tag = "CA_REGISTRATION"
        Me._mnuOnlineArray_21.Text = "CA Report e-Filing"
        '
        '_mnuOnlineArray_CA_1
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_1, CType(1, Short))
        Me._mnuOnlineArray_CA_1.Name = "_mnuOnlineArray_CA_1"
        Me._mnuOnlineArray_CA_1.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_1.Tag = "CA_REGISTRATION"
        Me._mnuOnlineArray_CA_1.Text = "Register CA"
        '
        '_mnuOnlineArray_CA_2
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_2, CType(2, Short))
        Me._mnuOnlineArray_CA_2.Name = "_mnuOnlineArray_CA_2"
        Me._mnuOnlineArray_CA_2.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_2.Tag = "CA_Login"
        Me._mnuOnlineArray_CA_2.Text = "CA login"
        '
        '_mnuOnlineArray_CA_3
        '
        Me._mnuOnlineArray_CA_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_CA_addca_0, Me._mnuOnlineArray_CA_addca_1})
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_3, CType(3, Short))
        Me._mnuOnlineArray_CA_3.Name = "_mnuOnlineArray_CA_3"
        Me._mnuOnlineArray_CA_3.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_3.Tag = "ADDCA_3CA_3CB_29B"
        Me._mnuOnlineArray_CA_3.Text = "Add CA"
        '
        '_mnuOnlineArray_CA_addca_0
        '
        Me.mnuOnlineArray_CA_addca.SetIndex(Me._mnuOnlineArray_CA_addca_0, CType(0, Short))
        Me._mnuOnlineArray_CA_addca_0.Name = "_mnuOnlineArray_CA_addca_0"
        Me._mnuOnlineArray_CA_addca_0.Size = New System.Drawing.Size(156, 22)
        Me._mnuOnlineArray_CA_addca_0.Tag = "ADDCA_3CA/3CB"
        Me._mnuOnlineArray_CA_addca_0.Text = "For 3CA/3CB"
        '
        '_mnuOnlineArray_CA_addca_1
        '
        Me.mnuOnlineArray_CA_addca.SetIndex(Me._mnuOnlineArray_CA_addca_1, CType(1, Short))
        Me._mnuOnlineArray_CA_addca_1.Name = "_mnuOnlineArray_CA_addca_1"
        Me._mnuOnlineArray_CA_addca_1.Size = New System.Drawing.Size(156, 22)
        Me._mnuOnlineArray_CA_addca_1.Tag = "ADDCA_OTHERS"
        Me._mnuOnlineArray_CA_addca_1.Text = "For other forms"
        '
        '_mnuOnlineArray_CA_4
        '
        Me._mnuOnlineArray_CA_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineCA_UDIN_Array_1, Me._mnuOnlineCA_UDIN_Array_2, Me._mnuOnlineCA_UDIN_Array_3, Me._mnuOnlineCA_UDIN_Array_4, Me._mnuOnlineCA_UDIN_Array_5, Me._mnuOnlineCA_UDIN_Array_6})
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_4, CType(4, Short))
        Me._mnuOnlineArray_CA_4.Name = "_mnuOnlineArray_CA_4"
        Me._mnuOnlineArray_CA_4.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_4.Tag = "CA_UDIN"
        Me._mnuOnlineArray_CA_4.Text = "UDIN"
        '
        '_mnuOnlineCA_UDIN_Array_1
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_1, CType(1, Short))
        Me._mnuOnlineCA_UDIN_Array_1.Name = "_mnuOnlineCA_UDIN_Array_1"
        Me._mnuOnlineCA_UDIN_Array_1.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_1.Tag = "UDIN_GEN_3CD"
        Me._mnuOnlineCA_UDIN_Array_1.Text = "Generate - for Form 3CD"
        '
        '_mnuOnlineCA_UDIN_Array_2
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_2, CType(2, Short))
        Me._mnuOnlineCA_UDIN_Array_2.Name = "_mnuOnlineCA_UDIN_Array_2"
        Me._mnuOnlineCA_UDIN_Array_2.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_2.Tag = "UDIN_GEN_OTH"
        Me._mnuOnlineCA_UDIN_Array_2.Text = "                - for other forms"
        '
        '_mnuOnlineCA_UDIN_Array_3
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_3, CType(3, Short))
        Me._mnuOnlineCA_UDIN_Array_3.Name = "_mnuOnlineCA_UDIN_Array_3"
        Me._mnuOnlineCA_UDIN_Array_3.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_3.Tag = "UPDATE_UDIN"
        Me._mnuOnlineCA_UDIN_Array_3.Text = "Update UDIN in filed forms"
        '
        '_mnuOnlineCA_UDIN_Array_4
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_4, CType(4, Short))
        Me._mnuOnlineCA_UDIN_Array_4.Name = "_mnuOnlineCA_UDIN_Array_4"
        Me._mnuOnlineCA_UDIN_Array_4.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_4.Tag = "UDIN_VIEW"
        Me._mnuOnlineCA_UDIN_Array_4.Text = "View UDIN list (ICAI site)"
        '
        '_mnuOnlineCA_UDIN_Array_5
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_5, CType(5, Short))
        Me._mnuOnlineCA_UDIN_Array_5.Name = "_mnuOnlineCA_UDIN_Array_5"
        Me._mnuOnlineCA_UDIN_Array_5.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_5.Tag = "UDIN_LOGIN"
        Me._mnuOnlineCA_UDIN_Array_5.Text = "Login"
        '
        '_mnuOnlineCA_UDIN_Array_6
        '
        Me.mnuOnlineCA_UDIN_Array.SetIndex(Me._mnuOnlineCA_UDIN_Array_6, CType(6, Short))
        Me._mnuOnlineCA_UDIN_Array_6.Name = "_mnuOnlineCA_UDIN_Array_6"
        Me._mnuOnlineCA_UDIN_Array_6.Size = New System.Drawing.Size(216, 22)
        Me._mnuOnlineCA_UDIN_Array_6.Tag = "UDIN_REGISTER"
        Me._mnuOnlineCA_UDIN_Array_6.Text = "Register"
        '
        '_mnuOnlineArray_CA_5
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_5, CType(5, Short))
        Me._mnuOnlineArray_CA_5.Name = "_mnuOnlineArray_CA_5"
        Me._mnuOnlineArray_CA_5.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_5.Tag = "MNU_WORKLIST"
        Me._mnuOnlineArray_CA_5.Text = "Approve Report (Worklist)"
        '
        '_mnuOnlineArray_CA_6
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_6, CType(6, Short))
        Me._mnuOnlineArray_CA_6.Name = "_mnuOnlineArray_CA_6"
        Me._mnuOnlineArray_CA_6.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_6.Tag = "CHANGE_CA_LOGIN_PW"
        Me._mnuOnlineArray_CA_6.Text = "Change CA login password"
        '
        '_mnuOnlineArray_CA_7
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_7, CType(7, Short))
        Me._mnuOnlineArray_CA_7.Name = "_mnuOnlineArray_CA_7"
        Me._mnuOnlineArray_CA_7.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_7.Tag = "EXPORTCAPWD"
        Me._mnuOnlineArray_CA_7.Text = "Export CA login password"
        '
        '_mnuOnlineArray_CA_8
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_8, CType(8, Short))
        Me._mnuOnlineArray_CA_8.Name = "_mnuOnlineArray_CA_8"
        Me._mnuOnlineArray_CA_8.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_8.Tag = "DELETE_CA_LOGIN_PW"
        Me._mnuOnlineArray_CA_8.Text = "Delete CA login password"
        '
        '_mnuOnlineArray_CA_9
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_9, CType(9, Short))
        Me._mnuOnlineArray_CA_9.Name = "_mnuOnlineArray_CA_9"
        Me._mnuOnlineArray_CA_9.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_9.Tag = "CA_ERETURN_SUB"
        Me._mnuOnlineArray_CA_9.Text = "e-Report Submit"
        '
        '_mnuOnlineArray_CA_10
        '
        Me.mnuOnlineArray_CA.SetIndex(Me._mnuOnlineArray_CA_10, CType(10, Short))
        Me._mnuOnlineArray_CA_10.Name = "_mnuOnlineArray_CA_10"
        Me._mnuOnlineArray_CA_10.Size = New System.Drawing.Size(217, 22)
        Me._mnuOnlineArray_CA_10.Tag = "CA_DSC"
        Me._mnuOnlineArray_CA_10.Text = "Register DSC"
        '
        '_mnuOnlineArray_22
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_22, CType(22, Short))
        Me._mnuOnlineArray_22.Name = "_mnuOnlineArray_22"
        Me._mnuOnlineArray_22.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_22.Tag = "IT_ACT"
        Me._mnuOnlineArray_22.Text = "Income Tax Act"
        '
        '_mnuOnlineArray_23
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_23, CType(23, Short))
        Me._mnuOnlineArray_23.Name = "_mnuOnlineArray_23"
        Me._mnuOnlineArray_23.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_23.Tag = "IT_RULES"
        Me._mnuOnlineArray_23.Text = "                    Rules"
        '
        '_mnuOnlineArray_24
        '
        Me._mnuOnlineArray_24.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Mnu_everifyReturn_0, Me._Mnu_everifyReturn_1, Me._Mnu_everifyReturn_2, Me._Mnu_everifyReturn_3, Me._Mnu_everifyReturn_4, Me._Mnu_everifyReturn_5})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_24, CType(24, Short))
        Me._mnuOnlineArray_24.Name = "_mnuOnlineArray_24"
        Me._mnuOnlineArray_24.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_24.Tag = "VERFCATNITR"
        Me._mnuOnlineArray_24.Text = "e-Verification of ITR"
        '
        '_Mnu_everifyReturn_0
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_0, CType(0, Short))
        Me._Mnu_everifyReturn_0.Name = "_Mnu_everifyReturn_0"
        Me._Mnu_everifyReturn_0.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_0.Tag = "ENTER_EVC"
        Me._Mnu_everifyReturn_0.Text = "Enter EVC"
        '
        '_Mnu_everifyReturn_1
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_1, CType(1, Short))
        Me._Mnu_everifyReturn_1.Name = "_Mnu_everifyReturn_1"
        Me._Mnu_everifyReturn_1.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_1.Tag = "GENERATE_EVC"
        Me._Mnu_everifyReturn_1.Text = "Generate EVC"
        '
        '_Mnu_everifyReturn_2
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_2, CType(2, Short))
        Me._Mnu_everifyReturn_2.Name = "_Mnu_everifyReturn_2"
        Me._Mnu_everifyReturn_2.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_2.Tag = "GENERATE_ADHAAR_OTP"
        Me._Mnu_everifyReturn_2.Text = "Aadhaar OTP"
        '
        '_Mnu_everifyReturn_3
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_3, CType(3, Short))
        Me._Mnu_everifyReturn_3.Name = "_Mnu_everifyReturn_3"
        Me._Mnu_everifyReturn_3.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_3.Tag = "EVC_WITHOUT_LOGIN"
        Me._Mnu_everifyReturn_3.Text = "Without Login"
        '
        '_Mnu_everifyReturn_4
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_4, CType(4, Short))
        Me._Mnu_everifyReturn_4.Name = "_Mnu_everifyReturn_4"
        Me._Mnu_everifyReturn_4.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_4.Tag = "EVERIFY_PREVYEAR"
        Me._Mnu_everifyReturn_4.Text = "Pending verification (AY 15-16 to 19-20)"
        Me._Mnu_everifyReturn_4.Visible = False
        '
        '_Mnu_everifyReturn_5
        '
        Me.Mnu_everifyReturn.SetIndex(Me._Mnu_everifyReturn_5, CType(5, Short))
        Me._Mnu_everifyReturn_5.Name = "_Mnu_everifyReturn_5"
        Me._Mnu_everifyReturn_5.Size = New System.Drawing.Size(283, 22)
        Me._Mnu_everifyReturn_5.Tag = "EVC_HELP"
        Me._Mnu_everifyReturn_5.Text = "Help"
        '
        '_mnuOnlineArray_25
        '
        Me._mnuOnlineArray_25.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_GST_array_0, Me._mnu_GST_array_1})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_25, CType(25, Short))
        Me._mnuOnlineArray_25.Name = "_mnuOnlineArray_25"
        Me._mnuOnlineArray_25.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_25.Tag = "GSTTOOL"
        Me._mnuOnlineArray_25.Text = "GST tool"
        '
        '_mnu_GST_array_0
        '
        Me.mnu_GST_array.SetIndex(Me._mnu_GST_array_0, CType(0, Short))
        Me._mnu_GST_array_0.Name = "_mnu_GST_array_0"
        Me._mnu_GST_array_0.Size = New System.Drawing.Size(168, 22)
        Me._mnu_GST_array_0.Tag = "GST_LOGIN"
        Me._mnu_GST_array_0.Text = "Login "
        '
        '_mnu_GST_array_1
        '
        Me.mnu_GST_array.SetIndex(Me._mnu_GST_array_1, CType(1, Short))
        Me._mnu_GST_array_1.Name = "_mnu_GST_array_1"
        Me._mnu_GST_array_1.Size = New System.Drawing.Size(168, 22)
        Me._mnu_GST_array_1.Tag = "GST_REGISTER"
        Me._mnu_GST_array_1.Text = "New user Register"
        '
        '_mnuOnlineArray_26
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_26, CType(26, Short))
        Me._mnuOnlineArray_26.Name = "_mnuOnlineArray_26"
        Me._mnuOnlineArray_26.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_26.Tag = "LINK_AADHAAR"
        Me._mnuOnlineArray_26.Text = "Link Aadhaar to PAN"
        '
        '_mnuOnlineArray_27
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_27, CType(27, Short))
        Me._mnuOnlineArray_27.Name = "_mnuOnlineArray_27"
        Me._mnuOnlineArray_27.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_27.Tag = "AADHAAR_REPORT"
        Me._mnuOnlineArray_27.Text = "Link Aadhaar report "
        '
        '_mnuOnlineArray_28
        '
        Me._mnuOnlineArray_28.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_Representative_Array_0, Me._mnu_Representative_Array_1, Me._mnu_Representative_Array_2, Me._mnu_Representative_Array_3})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_28, CType(28, Short))
        Me._mnuOnlineArray_28.Name = "_mnuOnlineArray_28"
        Me._mnuOnlineArray_28.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_28.Tag = "ADDREG_REP"
        Me._mnuOnlineArray_28.Text = "Add / Register as Representative "
        '
        '_mnu_Representative_Array_0
        '
        Me.mnu_Representative_Array.SetIndex(Me._mnu_Representative_Array_0, CType(0, Short))
        Me._mnu_Representative_Array_0.Name = "_mnu_Representative_Array_0"
        Me._mnu_Representative_Array_0.Size = New System.Drawing.Size(241, 22)
        Me._mnu_Representative_Array_0.Tag = "ANOTHERPERSON_REPRESENTATIVE"
        Me._mnu_Representative_Array_0.Text = "Add Representative"
        '
        '_mnu_Representative_Array_1
        '
        Me.mnu_Representative_Array.SetIndex(Me._mnu_Representative_Array_1, CType(1, Short))
        Me._mnu_Representative_Array_1.Name = "_mnu_Representative_Array_1"
        Me._mnu_Representative_Array_1.Size = New System.Drawing.Size(241, 22)
        Me._mnu_Representative_Array_1.Tag = "YOURSELF_REPRESENTATIVE"
        Me._mnu_Representative_Array_1.Text = "Register as Representative "
        '
        '_mnu_Representative_Array_2
        '
        Me.mnu_Representative_Array.SetIndex(Me._mnu_Representative_Array_2, CType(2, Short))
        Me._mnu_Representative_Array_2.Name = "_mnu_Representative_Array_2"
        Me._mnu_Representative_Array_2.Size = New System.Drawing.Size(241, 22)
        Me._mnu_Representative_Array_2.Tag = "ACT_ON_BEHALF"
        Me._mnu_Representative_Array_2.Text = "Register to act on others' behalf"
        '
        '_mnu_Representative_Array_3
        '
        Me.mnu_Representative_Array.SetIndex(Me._mnu_Representative_Array_3, CType(3, Short))
        Me._mnu_Representative_Array_3.Name = "_mnu_Representative_Array_3"
        Me._mnu_Representative_Array_3.Size = New System.Drawing.Size(241, 22)
        Me._mnu_Representative_Array_3.Tag = "HELP"
        Me._mnu_Representative_Array_3.Text = "Help"
        '
        '_mnuOnlineArray_29
        '
        Me._mnuOnlineArray_29.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_Others_1, Me._mnuOnlineArray_Others_2, Me._mnuOnlineArray_Others_3, Me._mnuOnlineArray_Others_4, Me._mnuOnlineArray_Others_5, Me._mnuOnlineArray_Others_6, Me._mnuOnlineArray_Others_7, Me._mnuOnlineArray_Others_8, Me._mnuOnlineArray_Others_9, Me._mnuOnlineArray_Others_10})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_29, CType(29, Short))
        Me._mnuOnlineArray_29.Name = "_mnuOnlineArray_29"
        Me._mnuOnlineArray_29.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_29.Tag = "OTHERS"
        Me._mnuOnlineArray_29.Text = "Others"
        '
        '_mnuOnlineArray_Others_1
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_1, CType(1, Short))
        Me._mnuOnlineArray_Others_1.Name = "_mnuOnlineArray_Others_1"
        Me._mnuOnlineArray_Others_1.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_1.Tag = "REQ_INTIMATION"
        Me._mnuOnlineArray_Others_1.Text = "Intimation re-issue request"
        '
        '_mnuOnlineArray_Others_2
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_2, CType(2, Short))
        Me._mnuOnlineArray_Others_2.Name = "_mnuOnlineArray_Others_2"
        Me._mnuOnlineArray_Others_2.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_2.Tag = "JURISDICTIONAO"
        Me._mnuOnlineArray_Others_2.Text = "Know your Jurisdiction A.O."
        '
        '_mnuOnlineArray_Others_3
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_3, CType(3, Short))
        Me._mnuOnlineArray_Others_3.Name = "_mnuOnlineArray_Others_3"
        Me._mnuOnlineArray_Others_3.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_3.Tag = "KNOW_YOUR_PAN"
        Me._mnuOnlineArray_Others_3.Text = "&Know Your PAN"
        '
        '_mnuOnlineArray_Others_4
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_4, CType(4, Short))
        Me._mnuOnlineArray_Others_4.Name = "_mnuOnlineArray_Others_4"
        Me._mnuOnlineArray_Others_4.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_4.Tag = "REFUNDREISSUE"
        Me._mnuOnlineArray_Others_4.Text = "Refund re-issue request"
        '
        '_mnuOnlineArray_Others_5
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_5, CType(5, Short))
        Me._mnuOnlineArray_Others_5.Name = "_mnuOnlineArray_Others_5"
        Me._mnuOnlineArray_Others_5.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_5.Tag = "OUTSTANDING_TAX_DEMAND"
        Me._mnuOnlineArray_Others_5.Text = "Response to Outstanding Tax Demand"
        '
        '_mnuOnlineArray_Others_6
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_6, CType(6, Short))
        Me._mnuOnlineArray_Others_6.Name = "_mnuOnlineArray_Others_6"
        Me._mnuOnlineArray_Others_6.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_6.Tag = "ERI_26AS"
        Me._mnuOnlineArray_Others_6.Text = "26AS ERI"
        Me._mnuOnlineArray_Others_6.Visible = False
        '
        '_mnuOnlineArray_Others_7
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_7, CType(7, Short))
        Me._mnuOnlineArray_Others_7.Name = "_mnuOnlineArray_Others_7"
        Me._mnuOnlineArray_Others_7.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_7.Tag = "VIEW_PROFILE_IT"
        Me._mnuOnlineArray_Others_7.Text = "e-Filing Profile update"
        '
        '_mnuOnlineArray_Others_8
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_8, CType(8, Short))
        Me._mnuOnlineArray_Others_8.Name = "_mnuOnlineArray_Others_8"
        Me._mnuOnlineArray_Others_8.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_8.Tag = "PAN_Application_Status"
        Me._mnuOnlineArray_Others_8.Text = "PAN/TAN Application &Status"
        '
        '_mnuOnlineArray_Others_9
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_9, CType(9, Short))
        Me._mnuOnlineArray_Others_9.Name = "_mnuOnlineArray_Others_9"
        Me._mnuOnlineArray_Others_9.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_9.Tag = "SEC_CONTACT"
        Me._mnuOnlineArray_Others_9.Text = "Secondary Contact e-mail ID"
        '
        '_mnuOnlineArray_Others_10
        '
        Me.mnuOnlineArray_Others.SetIndex(Me._mnuOnlineArray_Others_10, CType(10, Short))
        Me._mnuOnlineArray_Others_10.Name = "_mnuOnlineArray_Others_10"
        Me._mnuOnlineArray_Others_10.Size = New System.Drawing.Size(275, 22)
        Me._mnuOnlineArray_Others_10.Tag = "E_PROCEEDINGS"
        Me._mnuOnlineArray_Others_10.Text = "e-Proceedings"
        '
        '_mnuOnlineArray_30
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_30, CType(30, Short))
        Me._mnuOnlineArray_30.Name = "_mnuOnlineArray_30"
        Me._mnuOnlineArray_30.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_30.Tag = "GSTNEWUSER"
        Me._mnuOnlineArray_30.Text = "New &user Registration"
        Me._mnuOnlineArray_30.Visible = False
        '
        '_mnuOnlineArray_31
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_31, CType(31, Short))
        Me._mnuOnlineArray_31.Name = "_mnuOnlineArray_31"
        Me._mnuOnlineArray_31.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_31.Tag = "MYPROFILE"
        Me._mnuOnlineArray_31.Text = "View GST Profile"
        Me._mnuOnlineArray_31.Visible = False
        '
        '_mnuOnlineArray_32
        '
        Me._mnuOnlineArray_32.Name = "_mnuOnlineArray_32"
        Me._mnuOnlineArray_32.Size = New System.Drawing.Size(280, 6)
        Me._mnuOnlineArray_32.Tag = "BREAKLINE4"
        Me._mnuOnlineArray_32.Visible = False
        '
        '_mnuOnlineArray_33
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_33, CType(33, Short))
        Me._mnuOnlineArray_33.Name = "_mnuOnlineArray_33"
        Me._mnuOnlineArray_33.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_33.Tag = "GSTR_CREDIT_STATEMENT"
        Me._mnuOnlineArray_33.Text = "Download 'Credit && Liability Statement'"
        Me._mnuOnlineArray_33.Visible = False
        '
        '_mnuOnlineArray_34
        '
        Me._mnuOnlineArray_34.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTpayment_0, Me._mnuGSTpayment_1, Me._mnuGSTpayment_2})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_34, CType(34, Short))
        Me._mnuOnlineArray_34.Name = "_mnuOnlineArray_34"
        Me._mnuOnlineArray_34.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_34.Tag = "EPAYMENTS"
        Me._mnuOnlineArray_34.Text = "e-Payments"
        Me._mnuOnlineArray_34.Visible = False
        '
        '_mnuGSTpayment_0
        '
        Me.mnuGSTpayment.SetIndex(Me._mnuGSTpayment_0, CType(0, Short))
        Me._mnuGSTpayment_0.Name = "_mnuGSTpayment_0"
        Me._mnuGSTpayment_0.Size = New System.Drawing.Size(155, 22)
        Me._mnuGSTpayment_0.Tag = "CREATECHALLAN"
        Me._mnuGSTpayment_0.Text = "Create Challan"
        '
        '_mnuGSTpayment_1
        '
        Me.mnuGSTpayment.SetIndex(Me._mnuGSTpayment_1, CType(1, Short))
        Me._mnuGSTpayment_1.Name = "_mnuGSTpayment_1"
        Me._mnuGSTpayment_1.Size = New System.Drawing.Size(155, 22)
        Me._mnuGSTpayment_1.Tag = "CHALLAN_HISTORY"
        Me._mnuGSTpayment_1.Text = "Challan History"
        '
        '_mnuGSTpayment_2
        '
        Me.mnuGSTpayment.SetIndex(Me._mnuGSTpayment_2, CType(2, Short))
        Me._mnuGSTpayment_2.Name = "_mnuGSTpayment_2"
        Me._mnuGSTpayment_2.Size = New System.Drawing.Size(155, 22)
        Me._mnuGSTpayment_2.Tag = "SAVED_CHALLAN"
        Me._mnuGSTpayment_2.Text = "Saved Challan"
        '
        '_mnuOnlineArray_35
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_35, CType(35, Short))
        Me._mnuOnlineArray_35.Name = "_mnuOnlineArray_35"
        Me._mnuOnlineArray_35.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_35.Tag = "APPLICATION_REFUND"
        Me._mnuOnlineArray_35.Text = "Application for Refund"
        Me._mnuOnlineArray_35.Visible = False
        '
        '_mnuOnlineArray_36
        '
        Me._mnuOnlineArray_36.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_einvce_0, Me._mnu_einvce_1, Me._mnu_einvce_2, Me._mnu_einvce_3, Me._mnu_einvce_4, Me._mnu_einvce_5, Me._mnu_einvce_6})
        Me._mnuOnlineArray_36.Enabled = False
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_36, CType(36, Short))
        Me._mnuOnlineArray_36.Name = "_mnuOnlineArray_36"
        Me._mnuOnlineArray_36.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_36.Tag = "EINVOICE"
        Me._mnuOnlineArray_36.Text = "e-Invoice"
        Me._mnuOnlineArray_36.Visible = False
        '
        '_mnu_einvce_0
        '
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_0, CType(0, Short))
        Me._mnu_einvce_0.Name = "_mnu_einvce_0"
        Me._mnu_einvce_0.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_0.Tag = "MNUEINVOICELOGIN"
        Me._mnu_einvce_0.Text = "Login"
        '
        '_mnu_einvce_1
        '
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_1, CType(1, Short))
        Me._mnu_einvce_1.Name = "_mnu_einvce_1"
        Me._mnu_einvce_1.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_1.Tag = "MNUEINVOICEUPLOAD"
        Me._mnu_einvce_1.Text = "Upload Invoice"
        '
        '_mnu_einvce_2
        '
        Me._mnu_einvce_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnucancelirn_0, Me._mnucancelirn_1})
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_2, CType(2, Short))
        Me._mnu_einvce_2.Name = "_mnu_einvce_2"
        Me._mnu_einvce_2.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_2.Tag = "MNUEINVOICECANCELIRN"
        Me._mnu_einvce_2.Text = "Cancel IRN"
        '
        '_mnucancelirn_0
        '
        Me.mnucancelirn.SetIndex(Me._mnucancelirn_0, CType(0, Short))
        Me._mnucancelirn_0.Name = "_mnucancelirn_0"
        Me._mnucancelirn_0.Size = New System.Drawing.Size(215, 22)
        Me._mnucancelirn_0.Tag = "CANCELIRNONLINE"
        Me._mnucancelirn_0.Text = "Cancel Online"
        '
        '_mnucancelirn_1
        '
        Me.mnucancelirn.SetIndex(Me._mnucancelirn_1, CType(1, Short))
        Me._mnucancelirn_1.Name = "_mnucancelirn_1"
        Me._mnucancelirn_1.Size = New System.Drawing.Size(215, 22)
        Me._mnucancelirn_1.Tag = "CANCELIRNBULK"
        Me._mnucancelirn_1.Text = "Bulk Cancel (JSON upload)"
        '
        '_mnu_einvce_3
        '
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_3, CType(3, Short))
        Me._mnu_einvce_3.Name = "_mnu_einvce_3"
        Me._mnu_einvce_3.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_3.Tag = "MNUEINVOICEVIEW"
        Me._mnu_einvce_3.Text = "View e-Invoices"
        '
        '_mnu_einvce_4
        '
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_4, CType(4, Short))
        Me._mnu_einvce_4.Name = "_mnu_einvce_4"
        Me._mnu_einvce_4.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_4.Tag = "DOWNLOADEINVOICEPDF"
        Me._mnu_einvce_4.Text = "Download e-Invoice (PDF)"
        '
        '_mnu_einvce_5
        '
        Me._mnu_einvce_5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnupswd_0, Me._mnupswd_1})
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_5, CType(5, Short))
        Me._mnu_einvce_5.Name = "_mnu_einvce_5"
        Me._mnu_einvce_5.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_5.Tag = "MNUEINVOICEPASSWORD"
        Me._mnu_einvce_5.Text = "Password"
        '
        '_mnupswd_0
        '
        Me.mnupswd.SetIndex(Me._mnupswd_0, CType(0, Short))
        Me._mnupswd_0.Name = "_mnupswd_0"
        Me._mnupswd_0.Size = New System.Drawing.Size(152, 22)
        Me._mnupswd_0.Tag = "PASSWORDEXPORTTOEXCEL"
        Me._mnupswd_0.Text = "Export to Excel"
        '
        '_mnupswd_1
        '
        Me.mnupswd.SetIndex(Me._mnupswd_1, CType(1, Short))
        Me._mnupswd_1.Name = "_mnupswd_1"
        Me._mnupswd_1.Size = New System.Drawing.Size(152, 22)
        Me._mnupswd_1.Tag = "PASSWORDDELETE"
        Me._mnupswd_1.Text = "Delete"
        '
        '_mnu_einvce_6
        '
        Me.mnu_einvce.SetIndex(Me._mnu_einvce_6, CType(6, Short))
        Me._mnu_einvce_6.Name = "_mnu_einvce_6"
        Me._mnu_einvce_6.Size = New System.Drawing.Size(212, 22)
        Me._mnu_einvce_6.Tag = "MNUEINVOICEHELP"
        Me._mnu_einvce_6.Text = "Help"
        '
        '_mnuOnlineArray_37
        '
        Me._mnuOnlineArray_37.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_gst_e_way_0, Me._mnu_gst_e_way_1, Me._mnu_gst_e_way_2, Me._mnu_gst_e_way_3})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_37, CType(37, Short))
        Me._mnuOnlineArray_37.Name = "_mnuOnlineArray_37"
        Me._mnuOnlineArray_37.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_37.Tag = "GST_E_WAY"
        Me._mnuOnlineArray_37.Text = "e-Way Bill"
        Me._mnuOnlineArray_37.Visible = False
        '
        '_mnu_gst_e_way_0
        '
        Me.mnu_gst_e_way.SetIndex(Me._mnu_gst_e_way_0, CType(0, Short))
        Me._mnu_gst_e_way_0.Name = "_mnu_gst_e_way_0"
        Me._mnu_gst_e_way_0.Size = New System.Drawing.Size(124, 22)
        Me._mnu_gst_e_way_0.Tag = "E_WAY_LOGIN"
        Me._mnu_gst_e_way_0.Text = "Login"
        '
        '_mnu_gst_e_way_1
        '
        Me.mnu_gst_e_way.SetIndex(Me._mnu_gst_e_way_1, CType(1, Short))
        Me._mnu_gst_e_way_1.Name = "_mnu_gst_e_way_1"
        Me._mnu_gst_e_way_1.Size = New System.Drawing.Size(124, 22)
        Me._mnu_gst_e_way_1.Tag = "E_WAY_REGISTER"
        Me._mnu_gst_e_way_1.Text = "Register"
        '
        '_mnu_gst_e_way_2
        '
        Me._mnu_gst_e_way_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_e_way_pswd_0, Me._mnu_e_way_pswd_1, Me._mnu_e_way_pswd_2})
        Me.mnu_gst_e_way.SetIndex(Me._mnu_gst_e_way_2, CType(2, Short))
        Me._mnu_gst_e_way_2.Name = "_mnu_gst_e_way_2"
        Me._mnu_gst_e_way_2.Size = New System.Drawing.Size(124, 22)
        Me._mnu_gst_e_way_2.Text = "Password"
        '
        '_mnu_e_way_pswd_0
        '
        Me.mnu_e_way_pswd.SetIndex(Me._mnu_e_way_pswd_0, CType(0, Short))
        Me._mnu_e_way_pswd_0.Name = "_mnu_e_way_pswd_0"
        Me._mnu_e_way_pswd_0.Size = New System.Drawing.Size(152, 22)
        Me._mnu_e_way_pswd_0.Tag = "E_WAY_EXPORT"
        Me._mnu_e_way_pswd_0.Text = "Export to Excel"
        '
        '_mnu_e_way_pswd_1
        '
        Me.mnu_e_way_pswd.SetIndex(Me._mnu_e_way_pswd_1, CType(1, Short))
        Me._mnu_e_way_pswd_1.Name = "_mnu_e_way_pswd_1"
        Me._mnu_e_way_pswd_1.Size = New System.Drawing.Size(152, 22)
        Me._mnu_e_way_pswd_1.Tag = "E_WAY_FORGOT"
        Me._mnu_e_way_pswd_1.Text = "Forgot"
        '
        '_mnu_e_way_pswd_2
        '
        Me.mnu_e_way_pswd.SetIndex(Me._mnu_e_way_pswd_2, CType(2, Short))
        Me._mnu_e_way_pswd_2.Name = "_mnu_e_way_pswd_2"
        Me._mnu_e_way_pswd_2.Size = New System.Drawing.Size(152, 22)
        Me._mnu_e_way_pswd_2.Tag = "E_WAY_DELETE"
        Me._mnu_e_way_pswd_2.Text = "Delete"
        '
        '_mnu_gst_e_way_3
        '
        Me._mnu_gst_e_way_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_sub_gst_udin_arr_0, Me._mnu_sub_gst_udin_arr_1, Me._mnu_sub_gst_udin_arr_2, Me._mnu_sub_gst_udin_arr_3})
        Me.mnu_gst_e_way.SetIndex(Me._mnu_gst_e_way_3, CType(3, Short))
        Me._mnu_gst_e_way_3.Name = "_mnu_gst_e_way_3"
        Me._mnu_gst_e_way_3.Size = New System.Drawing.Size(124, 22)
        Me._mnu_gst_e_way_3.Tag = "CA_UDIN"
        Me._mnu_gst_e_way_3.Text = "UDIN"
        '
        '_mnu_sub_gst_udin_arr_0
        '
        Me.mnu_sub_gst_udin_arr.SetIndex(Me._mnu_sub_gst_udin_arr_0, CType(0, Short))
        Me._mnu_sub_gst_udin_arr_0.Name = "_mnu_sub_gst_udin_arr_0"
        Me._mnu_sub_gst_udin_arr_0.Size = New System.Drawing.Size(148, 22)
        Me._mnu_sub_gst_udin_arr_0.Tag = "UDIN_GEN_OTH"
        Me._mnu_sub_gst_udin_arr_0.Text = "Generate"
        '
        '_mnu_sub_gst_udin_arr_1
        '
        Me.mnu_sub_gst_udin_arr.SetIndex(Me._mnu_sub_gst_udin_arr_1, CType(1, Short))
        Me._mnu_sub_gst_udin_arr_1.Name = "_mnu_sub_gst_udin_arr_1"
        Me._mnu_sub_gst_udin_arr_1.Size = New System.Drawing.Size(148, 22)
        Me._mnu_sub_gst_udin_arr_1.Tag = "UDIN_VIEW"
        Me._mnu_sub_gst_udin_arr_1.Text = "View UDIN list"
        '
        '_mnu_sub_gst_udin_arr_2
        '
        Me.mnu_sub_gst_udin_arr.SetIndex(Me._mnu_sub_gst_udin_arr_2, CType(2, Short))
        Me._mnu_sub_gst_udin_arr_2.Name = "_mnu_sub_gst_udin_arr_2"
        Me._mnu_sub_gst_udin_arr_2.Size = New System.Drawing.Size(148, 22)
        Me._mnu_sub_gst_udin_arr_2.Tag = "UDIN_LOGIN"
        Me._mnu_sub_gst_udin_arr_2.Text = "Login"
        '
        '_mnu_sub_gst_udin_arr_3
        '
        Me.mnu_sub_gst_udin_arr.SetIndex(Me._mnu_sub_gst_udin_arr_3, CType(3, Short))
        Me._mnu_sub_gst_udin_arr_3.Name = "_mnu_sub_gst_udin_arr_3"

	End Sub
#End Region 
End Class
