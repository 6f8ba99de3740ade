Partial Class frmblankforms
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.imghelp = New System.Windows.Forms.PictureBox
        Me.imgfiledet = New System.Windows.Forms.PictureBox
        Me._ImgPanvalid_1 = New System.Windows.Forms.PictureBox
        Me._ImgPanvalid_0 = New System.Windows.Forms.PictureBox
        Me.cmdbrowse_XMLToTDS = New System.Windows.Forms.Label
        Me.cmdbrowse = New System.Windows.Forms.Label
        Me.ShapeContainer4 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.gstShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuOther = New System.Windows.Forms.ToolStripMenuItem
        Me.mnucpy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnupst = New System.Windows.Forms.ToolStripMenuItem
        Me.FraUpgradeExcelVer = New System.Windows.Forms.Panel
        Me._LblUpgrdExl_msg_3 = New System.Windows.Forms.Label
        Me._LblUpgrdExl_msg_0 = New System.Windows.Forms.Label
        Me._LblUpgrdExl_msg_1 = New System.Windows.Forms.Label
        Me._LblUpgrdExl_msg_2 = New System.Windows.Forms.Label
        Me.FraGSTUsername = New System.Windows.Forms.Panel
        Me.txtgstpassword = New System.Windows.Forms.TextBox
        Me.BtnusernameOK = New System.Windows.Forms.Button
        Me.TxtGSTUsername = New System.Windows.Forms.TextBox
        Me.lblgstpassword = New System.Windows.Forms.Label
        Me.lblGStnote = New System.Windows.Forms.Label
        Me.lblUsernme = New System.Windows.Forms.Label
        Me.fra_prgbar = New System.Windows.Forms.Panel
        Me.pb1 = New System.Windows.Forms.ProgressBar
        Me.fratallyXl = New System.Windows.Forms.Panel
        Me.txtmonth = New System.Windows.Forms.TextBox
        Me.cmdcncl = New System.Windows.Forms.Button
        Me.cmdmapping = New System.Windows.Forms.Button
        Me.cmdbrwse = New System.Windows.Forms.Button
        Me.txtrw = New System.Windows.Forms.TextBox
        Me.txtxlpath = New System.Windows.Forms.TextBox
        Me.lbltally2 = New System.Windows.Forms.Label
        Me.lbltally4 = New System.Windows.Forms.Label
        Me.lbltally3 = New System.Windows.Forms.Label
        Me._FraMainName_0 = New System.Windows.Forms.Panel
        Me.lstsearch = New TelvaNix.WinListBox
        Me._fraadditionaldetails_1 = New System.Windows.Forms.Panel
        Me._txtfiledetails_0 = New System.Windows.Forms.TextBox
        Me._txtfiledetails_1 = New System.Windows.Forms.TextBox
        Me._txtfiledetails_2 = New System.Windows.Forms.TextBox
        Me._lblfiledetails_0 = New System.Windows.Forms.Label
        Me._lblfiledetails_1 = New System.Windows.Forms.Label
        Me._lblfiledetails_2 = New System.Windows.Forms.Label
        Me._lblfiledetails_3 = New System.Windows.Forms.Label
        Me._fraadditionaldetails_0 = New System.Windows.Forms.Panel
        Me._CmdMainName_0 = New System.Windows.Forms.Button
        Me._TxtMainName_0 = New System.Windows.Forms.TextBox
        Me._TxtMainName_1 = New System.Windows.Forms.TextBox
        Me._TxtMainName_2 = New System.Windows.Forms.TextBox
        Me._CmdMainName_2 = New System.Windows.Forms.Button
        Me._CmdMainName_3 = New System.Windows.Forms.Button
        Me.ImgClickhere = New System.Windows.Forms.PictureBox
        Me.lblNamePanDb = New System.Windows.Forms.Label
        Me._lblpanname_1 = New System.Windows.Forms.Label
        Me._lblpanname_0 = New System.Windows.Forms.Label
        Me._lblpanname_2 = New System.Windows.Forms.Label
        Me._lblpanname_3 = New System.Windows.Forms.Label
        Me._LblMainName_1 = New System.Windows.Forms.Label
        Me._LblMainName_2 = New System.Windows.Forms.Label
        Me.LbLHelpPan = New System.Windows.Forms.Label
        Me._LblMainName_0 = New System.Windows.Forms.Label
        Me._CmdMainName_4 = New System.Windows.Forms.Button
        Me._FraMainName_1 = New System.Windows.Forms.Panel
        Me._TxtMainName_3 = New System.Windows.Forms.TextBox
        Me._TxtMainName_4 = New System.Windows.Forms.TextBox
        Me._TxtMainName_5 = New System.Windows.Forms.TextBox
        Me._CmdMainName_1 = New System.Windows.Forms.Button
        Me._TxtMainName_6 = New System.Windows.Forms.TextBox
        Me._LblMainName_3 = New System.Windows.Forms.Label
        Me._LblMainName_4 = New System.Windows.Forms.Label
        Me._LblMainName_5 = New System.Windows.Forms.Label
        Me._LblMainName_6 = New System.Windows.Forms.Label
        Me.fraotpval = New System.Windows.Forms.Panel
        Me.txtenterotp = New System.Windows.Forms.TextBox
        Me.txtentermno = New System.Windows.Forms.TextBox
        Me.cmdvalotp = New System.Windows.Forms.Button
        Me.cmdgenotp = New System.Windows.Forms.Button
        Me.lblCapOtp = New System.Windows.Forms.Label
        Me.lblenterotp = New System.Windows.Forms.Label
        Me.lblentermno = New System.Windows.Forms.Label
        Me.FraShwDsktp = New System.Windows.Forms.Panel
        Me.lstShwDsktp = New TelvaNix.WinListBox
        Me.cmdshwOK = New System.Windows.Forms.Button
        Me.lblshwdsk = New System.Windows.Forms.Label
        Me.lblShwdesktp = New System.Windows.Forms.Label
        Me.FraGSTupload = New System.Windows.Forms.Panel
        Me.txt_response = New System.Windows.Forms.TextBox
        Me.cmdGSTnext = New System.Windows.Forms.Button
        Me.cmdGSTCancel = New System.Windows.Forms.Button
        Me.prgbar_GST = New System.Windows.Forms.ProgressBar
        Me.lblGSTuploadStatus = New System.Windows.Forms.Label
        Me.fraGSTLogin = New System.Windows.Forms.GroupBox
        Me._PicUserBtns_10 = New System.Windows.Forms.Button
        Me.txtPANnum = New System.Windows.Forms.TextBox
        Me.optexistAssessee = New System.Windows.Forms.RadioButton
        Me.optdiffAssessee = New System.Windows.Forms.RadioButton
        Me.txtassesseename = New System.Windows.Forms.TextBox
        Me.lblGST = New System.Windows.Forms.Label
        Me.lbl_PANcompulsory = New System.Windows.Forms.Label
        Me.lbl_AssesseeName = New System.Windows.Forms.Label
        Me.lblpannumber = New System.Windows.Forms.Label
        Me.LblGSTlogintxt = New System.Windows.Forms.Label
        Me.lblGSTAssesseeName = New System.Windows.Forms.Label
        Me.LblGSTPANnum = New System.Windows.Forms.Label
        Me.FraMassXMLdownload = New System.Windows.Forms.Panel
        Me._PicUserBtns_2 = New System.Windows.Forms.Button
        Me._PicUserBtns_3 = New System.Windows.Forms.Button
        Me._PicUserBtns_5 = New System.Windows.Forms.Button
        Me._PicUserBtns_4 = New System.Windows.Forms.Button
        Me.txtLoginDetails = New System.Windows.Forms.TextBox
        Me.cmbXMLay = New System.Windows.Forms.ComboBox
        Me.cmbImportAY = New System.Windows.Forms.ComboBox
        Me.lblXMLay = New System.Windows.Forms.Label
        Me.lblExcelFile = New System.Windows.Forms.Label
        Me.lblExcelTemplate = New System.Windows.Forms.Label
        Me.lblEXLdownld = New System.Windows.Forms.Label
        Me.lblSteps = New System.Windows.Forms.Label
        Me.lblFillLoginDetails = New System.Windows.Forms.Label
        Me.lblImportAY = New System.Windows.Forms.Label
        Me.FraImportPassword = New System.Windows.Forms.Panel
        Me.txtPWdetails = New System.Windows.Forms.TextBox
        Me._PicUserBtns_6 = New System.Windows.Forms.Button
        Me._PicUserBtns_7 = New System.Windows.Forms.Button
        Me._PicUserBtns_8 = New System.Windows.Forms.Button
        Me._PicUserBtns_9 = New System.Windows.Forms.Button
        Me.lblPWtemplate = New System.Windows.Forms.Label
        Me.lblPWdetails = New System.Windows.Forms.Label
        Me.lblPWexcl = New System.Windows.Forms.Label
        Me.lblstepsPW = New System.Windows.Forms.Label
        Me.lblTofillExcelPW = New System.Windows.Forms.Label
        Me.FraDSC = New System.Windows.Forms.Panel
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.txtpw = New System.Windows.Forms.TextBox
        Me.cmbDSC = New System.Windows.Forms.ComboBox
        Me.cmdcanceldsc = New System.Windows.Forms.Button
        Me.cmdsign = New System.Windows.Forms.Button
        Me.cmdbrow = New System.Windows.Forms.Button
        Me.txtpfx = New System.Windows.Forms.TextBox
        Me.rdUSB = New System.Windows.Forms.RadioButton
        Me.rdPfx = New System.Windows.Forms.RadioButton
        Me.lblnamevalue = New System.Windows.Forms.Label
        Me.lblxmlvalue = New System.Windows.Forms.Label
        Me.lblPW = New System.Windows.Forms.Label
        Me.lblassesseename = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblxmlfile = New System.Windows.Forms.Label
        Me.fraSecInfo = New System.Windows.Forms.Panel
        Me.cmdCancl = New System.Windows.Forms.Button
        Me.cmdok = New System.Windows.Forms.Button
        Me.chkSecinfo = New System.Windows.Forms.CheckBox
        Me.cmbEmailid = New System.Windows.Forms.ComboBox
        Me.lblMobileValue = New System.Windows.Forms.Label
        Me.lblMobNo = New System.Windows.Forms.Label
        Me.lblNoteSec = New System.Windows.Forms.Label
        Me.lblSecEmail = New System.Windows.Forms.Label
        Me.pictooltip = New System.Windows.Forms.PictureBox
        Me.lbltooltip = New System.Windows.Forms.Label
        Me.FraCmp = New System.Windows.Forms.GroupBox
        Me._PicUserBtns_1 = New System.Windows.Forms.Button
        Me._PicUserBtns_0 = New System.Windows.Forms.Button
        Me.Lstcmp = New TelvaNix.WinCheckedListbox
        Me.Lblimport = New System.Windows.Forms.Label
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me.fraDataPath = New System.Windows.Forms.GroupBox
        Me.picDMdatapath = New System.Windows.Forms.PictureBox
        Me.lblDM_Datapath = New System.Windows.Forms.Label
        Me.txtdmDatapath = New System.Windows.Forms.TextBox
        Me.pic_DmApp = New System.Windows.Forms.PictureBox
        Me.txtDMpath = New System.Windows.Forms.TextBox
        Me.lblDMpath = New System.Windows.Forms.Label
        Me._PcOpen_3 = New System.Windows.Forms.PictureBox
        Me._txtpath_3 = New System.Windows.Forms.TextBox
        Me._cmdchangedatapath_1 = New System.Windows.Forms.Button
        Me._cmdchangedatapath_0 = New System.Windows.Forms.Button
        Me._PcOpen_2 = New System.Windows.Forms.PictureBox
        Me._PcOpen_1 = New System.Windows.Forms.PictureBox
        Me._PcOpen_0 = New System.Windows.Forms.PictureBox
        Me._txtpath_1 = New System.Windows.Forms.TextBox
        Me._txtpath_2 = New System.Windows.Forms.TextBox
        Me._txtpath_0 = New System.Windows.Forms.TextBox
        Me._lblDataPath_4 = New System.Windows.Forms.Label
        Me._lblDataPath_3 = New System.Windows.Forms.Label
        Me._lblDataPath_2 = New System.Windows.Forms.Label
        Me._lblDataPath_1 = New System.Windows.Forms.Label
        Me._lblDataPath_0 = New System.Windows.Forms.Label
        Me.CmbAy = New System.Windows.Forms.ComboBox
        Me.FraEscalation = New System.Windows.Forms.Panel
        Me.WbEscalation = New System.Windows.Forms.WebBrowser
        Me.FraImportFromXml = New System.Windows.Forms.Panel
        Me.PicImportHelp = New System.Windows.Forms.PictureBox
        Me.txtXmlImportPath = New System.Windows.Forms.TextBox
        Me.cmdxmlimportBrowse = New System.Windows.Forms.Button
        Me._CmdXmlImport_0 = New System.Windows.Forms.Button
        Me._CmdXmlImport_1 = New System.Windows.Forms.Button
        Me.lblXmlimport = New System.Windows.Forms.Label
        Me.lblxmlImportNote = New System.Windows.Forms.Label
        Me.fraXMLToTDS = New System.Windows.Forms.Panel
        Me._CmdXMLToTDS_0 = New System.Windows.Forms.Button
        Me._CmdXMLToTDS_1 = New System.Windows.Forms.Button
        Me.txtPathXMLToTDS = New System.Windows.Forms.TextBox
        Me.lblnote = New System.Windows.Forms.Label
        Me.lblXMLToTDS = New System.Windows.Forms.Label
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.fraOpenSavedITRV = New System.Windows.Forms.Panel
        Me.txtpan = New System.Windows.Forms.TextBox
        Me.txtDOB = New System.Windows.Forms.TextBox
        Me.cmdITRVOpen = New System.Windows.Forms.Button
        Me.cmdITRVCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.fraDeleteEfilingPassword = New System.Windows.Forms.Panel
        Me.cmdclose = New System.Windows.Forms.Button
        Me.cmdDeletePassword = New System.Windows.Forms.Button
        Me.msfgDeletePassword = New AxwingridCAERPV1.Axwingrid
        Me._lblDeleteEfilingPassword_0 = New System.Windows.Forms.Label
        Me._lblDeleteEfilingPassword_1 = New System.Windows.Forms.Label
        Me.FraPYMassImport = New System.Windows.Forms.Panel
        Me.TxtPYFolderPath = New System.Windows.Forms.TextBox
        Me._CmdPYImportAll_1 = New System.Windows.Forms.Button
        Me._CmdPYImportAll_0 = New System.Windows.Forms.Button
        Me.LblPYMIPath = New System.Windows.Forms.Label
        Me.cmdImportAll = New System.Windows.Forms.Button
        Me.cmdshowimport = New System.Windows.Forms.Button
        Me.cmdhide = New System.Windows.Forms.Button
        Me.lstnew = New TelvaNix.WinListBox
        Me.lstrecords = New TelvaNix.WinCheckedListbox
        Me.cmddelete = New System.Windows.Forms.Button
        Me.lstfiles = New TelvaNix.WinListBox
        Me.cmdblank = New System.Windows.Forms.Button
        Me.FraImportPdf = New System.Windows.Forms.Panel
        Me.picImpHelp = New System.Windows.Forms.PictureBox
        Me.TxtPdfFolderPath = New System.Windows.Forms.TextBox
        Me.CmdPdfBrowse = New System.Windows.Forms.Button
        Me.CmdPdfImportAll = New System.Windows.Forms.Button
        Me.CmdPdfImportCancel = New System.Windows.Forms.Button
        Me.lbl_note = New System.Windows.Forms.Label
        Me.lblImportPdfPath = New System.Windows.Forms.Label
        Me.LblImportPdfNote = New System.Windows.Forms.Label
        Me.fraCustCare = New System.Windows.Forms.Panel
        Me.cmdCustCareOk = New System.Windows.Forms.Button
        Me.LblSalesCaption = New System.Windows.Forms.Label
        Me.LblNoteCaption = New System.Windows.Forms.Label
        Me.LblCustCaption = New System.Windows.Forms.Label
        Me.LblAddress = New System.Windows.Forms.Label
        Me.LblCustNote = New System.Windows.Forms.Label
        Me.LblSalesEnqry = New System.Windows.Forms.Label
        Me.lblcustcare1 = New System.Windows.Forms.Label
        Me.LblustCare1 = New System.Windows.Forms.Label
        Me.LblCustCare = New System.Windows.Forms.Label
        Me.LblEmail = New System.Windows.Forms.Label
        Me.fratipofday = New System.Windows.Forms.GroupBox
        Me.chknever = New System.Windows.Forms.CheckBox
        Me.cmdtipclose = New System.Windows.Forms.Button
        Me.cmdnexttip = New System.Windows.Forms.Button
        Me.lblline = New System.Windows.Forms.Label
        Me.lblvertical2 = New System.Windows.Forms.Label
        Me.lbltips = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.lblvert = New System.Windows.Forms.Label
        Me.lblhori = New System.Windows.Forms.Label
        Me.lblverright = New System.Windows.Forms.Label
        Me.fraCalogin = New System.Windows.Forms.GroupBox
        Me.CmdCALogin = New System.Windows.Forms.Button
        Me.cmbCAName = New System.Windows.Forms.ComboBox
        Me.optexistCA = New System.Windows.Forms.RadioButton
        Me.optdiffCA = New System.Windows.Forms.RadioButton
        Me.MSF_CADestailsFromFile = New AxwingridCAERPV1.Axwingrid
        Me.lblCA = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblmemno = New System.Windows.Forms.Label
        Me.Lbllogintxt = New System.Windows.Forms.Label
        Me.lblCaName = New System.Windows.Forms.Label
        Me.LblCAmemnum = New System.Windows.Forms.Label
        Me.fraMISMerge = New System.Windows.Forms.Panel
        Me.CMBAUTHENTICATION = New System.Windows.Forms.ComboBox
        Me.TXTSQLLOGIN = New System.Windows.Forms.TextBox
        Me.TXT_sqlPWD = New System.Windows.Forms.TextBox
        Me.cmbdbname = New System.Windows.Forms.ComboBox
        Me.Opt_ACCESS = New System.Windows.Forms.RadioButton
        Me.opt_sql = New System.Windows.Forms.RadioButton
        Me.txtMISPath = New System.Windows.Forms.TextBox
        Me.cmdMerge = New System.Windows.Forms.Button
        Me.cmdMISBrws = New System.Windows.Forms.Button
        Me.lbllogin = New System.Windows.Forms.Label
        Me.lblPassWord = New System.Windows.Forms.Label
        Me.lblsqldb = New System.Windows.Forms.Label
        Me.lblauthentication = New System.Windows.Forms.Label
        Me.lbldbtype = New System.Windows.Forms.Label
        Me.lblACCESSPAth = New System.Windows.Forms.Label
        Me.lbAY = New System.Windows.Forms.Label
        Me.lblmsg = New System.Windows.Forms.Label
        Me.lbllist = New System.Windows.Forms.Label
        Me.lblnote1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CmdMainName = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.CmdPYImportAll = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.CmdXMLToTDS = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.CmdXmlImport = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.FraMainName = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.ImgPanvalid = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.LblMainName = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblUpgrdExl_msg = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.PcOpen = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.PicUserBtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.TxtMainName = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.cmdchangedatapath = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraadditionaldetails = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.lblDataPath = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblDeleteEfilingPassword = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblStar = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblfiledetails = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblpanname = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.txtfiledetails = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.txtpath = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.fdBrowse = New System.Windows.Forms.FolderBrowserDialog
        Me.msfgNotImport = New AxwingridCAERPV1.Axwingrid
        Me.msfgDet = New AxwingridCAERPV1.Axwingrid
        Me.msfgfiles = New AxwingridCAERPV1.Axwingrid
        Me.msfgImported = New AxwingridCAERPV1.Axwingrid
        CType(Me.imghelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgfiledet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._ImgPanvalid_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._ImgPanvalid_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.FraUpgradeExcelVer.SuspendLayout()
        Me.FraGSTUsername.SuspendLayout()
        Me.fra_prgbar.SuspendLayout()
        Me.fratallyXl.SuspendLayout()
        Me._FraMainName_0.SuspendLayout()
        Me._fraadditionaldetails_1.SuspendLayout()
        Me._fraadditionaldetails_0.SuspendLayout()
        CType(Me.ImgClickhere, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FraMainName_1.SuspendLayout()
        Me.fraotpval.SuspendLayout()
        Me.FraShwDsktp.SuspendLayout()
        Me.FraGSTupload.SuspendLayout()
        Me.fraGSTLogin.SuspendLayout()
        Me.FraMassXMLdownload.SuspendLayout()
        Me.FraImportPassword.SuspendLayout()
        Me.FraDSC.SuspendLayout()
        Me.fraSecInfo.SuspendLayout()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraCmp.SuspendLayout()
        Me.fraDataPath.SuspendLayout()
        CType(Me.picDMdatapath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_DmApp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PcOpen_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PcOpen_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PcOpen_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PcOpen_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraEscalation.SuspendLayout()
        Me.FraImportFromXml.SuspendLayout()
        CType(Me.PicImportHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraXMLToTDS.SuspendLayout()
        Me.fraOpenSavedITRV.SuspendLayout()
        Me.fraDeleteEfilingPassword.SuspendLayout()
        CType(Me.msfgDeletePassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraPYMassImport.SuspendLayout()
        Me.FraImportPdf.SuspendLayout()
        CType(Me.picImpHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCustCare.SuspendLayout()
        Me.fratipofday.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCalogin.SuspendLayout()
        CType(Me.MSF_CADestailsFromFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraMISMerge.SuspendLayout()
        CType(Me.CmdMainName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmdPYImportAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmdXMLToTDS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmdXmlImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FraMainName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgPanvalid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblMainName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblUpgrdExl_msg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PcOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtMainName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdchangedatapath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraadditionaldetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDataPath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDeleteEfilingPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblStar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblfiledetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblpanname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtfiledetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtpath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgNotImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgDet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgfiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgImported, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imghelp
        '
        Me.imghelp.Location = New System.Drawing.Point(199, 92)
        Me.imghelp.Name = "imghelp"
        Me.imghelp.Size = New System.Drawing.Size(18, 19)
        Me.imghelp.TabIndex = 278
        Me.imghelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imghelp, "Click to know about Tally Excel Import")
        '
        'imgfiledet
        '
        Me.imgfiledet.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgfiledet.Location = New System.Drawing.Point(88, 20)
        Me.imgfiledet.Name = "imgfiledet"
        Me.imgfiledet.Size = New System.Drawing.Size(17, 19)
        Me.imgfiledet.TabIndex = 263
        Me.imgfiledet.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imgfiledet, "Click here to know more about 'File Details'")
        '
        '_ImgPanvalid_1
        '
        Me.ImgPanvalid.SetIndex(Me._ImgPanvalid_1, CType(1, Short))
        Me._ImgPanvalid_1.Location = New System.Drawing.Point(440, 178)
        Me._ImgPanvalid_1.Name = "_ImgPanvalid_1"
        Me._ImgPanvalid_1.Size = New System.Drawing.Size(17, 19)
        Me._ImgPanvalid_1.TabIndex = 287
        Me._ImgPanvalid_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._ImgPanvalid_1, "Name Validation successful")
        '
        '_ImgPanvalid_0
        '
        Me.ImgPanvalid.SetIndex(Me._ImgPanvalid_0, CType(0, Short))
        Me._ImgPanvalid_0.Location = New System.Drawing.Point(440, 149)
        Me._ImgPanvalid_0.Name = "_ImgPanvalid_0"
        Me._ImgPanvalid_0.Size = New System.Drawing.Size(18, 19)
        Me._ImgPanvalid_0.TabIndex = 288
        Me._ImgPanvalid_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._ImgPanvalid_0, "Name Validation successful")
        Me._ImgPanvalid_0.Visible = False
        '
        'cmdbrowse_XMLToTDS
        '
        Me.cmdbrowse_XMLToTDS.BackColor = System.Drawing.Color.Transparent
        Me.cmdbrowse_XMLToTDS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmdbrowse_XMLToTDS.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbrowse_XMLToTDS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdbrowse_XMLToTDS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdbrowse_XMLToTDS.Location = New System.Drawing.Point(416, 52)
        Me.cmdbrowse_XMLToTDS.Name = "cmdbrowse_XMLToTDS"
        Me.cmdbrowse_XMLToTDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbrowse_XMLToTDS.Size = New System.Drawing.Size(81, 20)
        Me.cmdbrowse_XMLToTDS.TabIndex = 55
        Me.cmdbrowse_XMLToTDS.Text = "Browse"
        Me.cmdbrowse_XMLToTDS.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdbrowse_XMLToTDS, "Browse data folder path")
        '
        'cmdbrowse
        '
        Me.cmdbrowse.BackColor = System.Drawing.Color.Transparent
        Me.cmdbrowse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmdbrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdbrowse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdbrowse.Location = New System.Drawing.Point(408, 52)
        Me.cmdbrowse.Name = "cmdbrowse"
        Me.cmdbrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbrowse.Size = New System.Drawing.Size(65, 20)
        Me.cmdbrowse.TabIndex = 28
        Me.cmdbrowse.Text = "Browse"
        Me.cmdbrowse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.cmdbrowse, "Browse data folder path")
        '
        'ShapeContainer4
        '
        Me.ShapeContainer4.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer4.Name = "ShapeContainer4"
        Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer4.Size = New System.Drawing.Size(574, 483)
        Me.ShapeContainer4.TabIndex = 99
        Me.ShapeContainer4.TabStop = False
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.SystemColors.Window
        Me.Shape1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Shape1.FillColor = System.Drawing.Color.Black
        Me.Shape1.Location = New System.Drawing.Point(96, 123)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(361, 105)
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 13)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.gstShape1})
        Me.ShapeContainer3.Size = New System.Drawing.Size(574, 520)
        Me.ShapeContainer3.TabIndex = 196
        Me.ShapeContainer3.TabStop = False
        '
        'gstShape1
        '
        Me.gstShape1.BackColor = System.Drawing.SystemColors.Window
        Me.gstShape1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.gstShape1.FillColor = System.Drawing.Color.Black
        Me.gstShape1.Location = New System.Drawing.Point(96, 123)
        Me.gstShape1.Name = "gstShape1"
        Me.gstShape1.Size = New System.Drawing.Size(361, 105)
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(465, 261)
        Me.ShapeContainer2.TabIndex = 289
        Me.ShapeContainer2.TabStop = False
        '
        'Shape2
        '
        Me.Shape2.BackColor = System.Drawing.SystemColors.Window
        Me.Shape2.BorderColor = System.Drawing.Color.White
        Me.Shape2.FillColor = System.Drawing.Color.Black
        Me.Shape2.Location = New System.Drawing.Point(0, 0)
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Size = New System.Drawing.Size(462, 260)
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape3})
        Me.ShapeContainer1.Size = New System.Drawing.Size(465, 167)
        Me.ShapeContainer1.TabIndex = 264
        Me.ShapeContainer1.TabStop = False
        '
        'Shape3
        '
        Me.Shape3.BackColor = System.Drawing.SystemColors.Window
        Me.Shape3.BorderColor = System.Drawing.Color.White
        Me.Shape3.FillColor = System.Drawing.Color.Black
        Me.Shape3.Location = New System.Drawing.Point(0, 0)
        Me.Shape3.Name = "Shape3"
        Me.Shape3.Size = New System.Drawing.Size(463, 162)
        '
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOther})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 289
        Me.MainMenu1.Visible = False
        '
        'mnuOther
        '
        Me.mnuOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucpy, Me.mnupst})
        Me.mnuOther.Enabled = False
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(69, 18)
        Me.mnuOther.Text = "clipboard"
        Me.mnuOther.Visible = False
        '
        'mnucpy
        '
        Me.mnucpy.Enabled = False
        Me.mnucpy.Name = "mnucpy"
        Me.mnucpy.Size = New System.Drawing.Size(102, 22)
        Me.mnucpy.Text = "Copy"
        '
        'mnupst
        '
        Me.mnupst.Enabled = False
        Me.mnupst.Name = "mnupst"
        Me.mnupst.Size = New System.Drawing.Size(102, 22)
        Me.mnupst.Text = "Paste"
        '
        'FraUpgradeExcelVer
        '
        Me.FraUpgradeExcelVer.BackColor = System.Drawing.SystemColors.Window
        Me.FraUpgradeExcelVer.Controls.Add(Me._LblUpgrdExl_msg_3)
        Me.FraUpgradeExcelVer.Controls.Add(Me._LblUpgrdExl_msg_0)
        Me.FraUpgradeExcelVer.Controls.Add(Me._LblUpgrdExl_msg_1)
        Me.FraUpgradeExcelVer.Controls.Add(Me._LblUpgrdExl_msg_2)
        Me.FraUpgradeExcelVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraUpgradeExcelVer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraUpgradeExcelVer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraUpgradeExcelVer.Location = New System.Drawing.Point(0, 0)
        Me.FraUpgradeExcelVer.Name = "FraUpgradeExcelVer"
        Me.FraUpgradeExcelVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraUpgradeExcelVer.Size = New System.Drawing.Size(800, 371)
        Me.FraUpgradeExcelVer.TabIndex = 288
        Me.FraUpgradeExcelVer.Visible = False
        '
        '_LblUpgrdExl_msg_3
        '
        Me._LblUpgrdExl_msg_3.BackColor = System.Drawing.Color.Transparent
        Me._LblUpgrdExl_msg_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblUpgrdExl_msg_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblUpgrdExl_msg_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblUpgrdExl_msg.SetIndex(Me._LblUpgrdExl_msg_3, CType(3, Short))
        Me._LblUpgrdExl_msg_3.Location = New System.Drawing.Point(24, 19)
        Me._LblUpgrdExl_msg_3.Name = "_LblUpgrdExl_msg_3"
        Me._LblUpgrdExl_msg_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblUpgrdExl_msg_3.Size = New System.Drawing.Size(154, 16)
        Me._LblUpgrdExl_msg_3.TabIndex = 292
        Me._LblUpgrdExl_msg_3.Text = "Upgrade Microsoft Excel"
        '
        '_LblUpgrdExl_msg_0
        '
        Me._LblUpgrdExl_msg_0.BackColor = System.Drawing.Color.Transparent
        Me._LblUpgrdExl_msg_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblUpgrdExl_msg_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblUpgrdExl_msg_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblUpgrdExl_msg.SetIndex(Me._LblUpgrdExl_msg_0, CType(0, Short))
        Me._LblUpgrdExl_msg_0.Location = New System.Drawing.Point(24, 32)
        Me._LblUpgrdExl_msg_0.Name = "_LblUpgrdExl_msg_0"
        Me._LblUpgrdExl_msg_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblUpgrdExl_msg_0.Size = New System.Drawing.Size(667, 143)
        Me._LblUpgrdExl_msg_0.TabIndex = 291
        '
        '_LblUpgrdExl_msg_1
        '
        Me._LblUpgrdExl_msg_1.BackColor = System.Drawing.Color.Transparent
        Me._LblUpgrdExl_msg_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblUpgrdExl_msg_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblUpgrdExl_msg_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.LblUpgrdExl_msg.SetIndex(Me._LblUpgrdExl_msg_1, CType(1, Short))
        Me._LblUpgrdExl_msg_1.Location = New System.Drawing.Point(24, 15)
        Me._LblUpgrdExl_msg_1.Name = "_LblUpgrdExl_msg_1"
        Me._LblUpgrdExl_msg_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblUpgrdExl_msg_1.Size = New System.Drawing.Size(134, 23)
        Me._LblUpgrdExl_msg_1.TabIndex = 290
        Me._LblUpgrdExl_msg_1.Text = "GlobalSign"
        '
        '_LblUpgrdExl_msg_2
        '
        Me._LblUpgrdExl_msg_2.BackColor = System.Drawing.Color.Transparent
        Me._LblUpgrdExl_msg_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._LblUpgrdExl_msg_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._LblUpgrdExl_msg_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.LblUpgrdExl_msg.SetIndex(Me._LblUpgrdExl_msg_2, CType(2, Short))
        Me._LblUpgrdExl_msg_2.Location = New System.Drawing.Point(24, 0)
        Me._LblUpgrdExl_msg_2.Name = "_LblUpgrdExl_msg_2"
        Me._LblUpgrdExl_msg_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._LblUpgrdExl_msg_2.Size = New System.Drawing.Size(134, 23)
        Me._LblUpgrdExl_msg_2.TabIndex = 289
        Me._LblUpgrdExl_msg_2.Text = "Microsoft"
        '
        'FraGSTUsername
        '
        Me.FraGSTUsername.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.FraGSTUsername.Controls.Add(Me.txtgstpassword)
        Me.FraGSTUsername.Controls.Add(Me.BtnusernameOK)
        Me.FraGSTUsername.Controls.Add(Me.TxtGSTUsername)
        Me.FraGSTUsername.Controls.Add(Me.lblgstpassword)
        Me.FraGSTUsername.Controls.Add(Me.lblGStnote)
        Me.FraGSTUsername.Controls.Add(Me.lblUsernme)
        Me.FraGSTUsername.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraGSTUsername.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraGSTUsername.ForeColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.FraGSTUsername.Location = New System.Drawing.Point(0, 22)
        Me.FraGSTUsername.Name = "FraGSTUsername"
        Me.FraGSTUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraGSTUsername.Size = New System.Drawing.Size(373, 231)
        Me.FraGSTUsername.TabIndex = 210
        Me.FraGSTUsername.Visible = False
        '
        'txtgstpassword
        '
        Me.txtgstpassword.AcceptsReturn = True
        Me.txtgstpassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtgstpassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtgstpassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtgstpassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtgstpassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtgstpassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtgstpassword.Location = New System.Drawing.Point(120, 126)
        Me.txtgstpassword.MaxLength = 0
        Me.txtgstpassword.Name = "txtgstpassword"
        Me.txtgstpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtgstpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtgstpassword.Size = New System.Drawing.Size(167, 20)
        Me.txtgstpassword.TabIndex = 284
        Me.txtgstpassword.Visible = False
        '
        'BtnusernameOK
        '
        Me.BtnusernameOK.BackColor = System.Drawing.SystemColors.Control
        Me.BtnusernameOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnusernameOK.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.BtnusernameOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnusernameOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnusernameOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnusernameOK.Location = New System.Drawing.Point(168, 171)
        Me.BtnusernameOK.Name = "BtnusernameOK"
        Me.BtnusernameOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnusernameOK.Size = New System.Drawing.Size(67, 25)
        Me.BtnusernameOK.TabIndex = 213
        Me.BtnusernameOK.Text = "OK"
        Me.BtnusernameOK.UseVisualStyleBackColor = False
        '
        'TxtGSTUsername
        '
        Me.TxtGSTUsername.AcceptsReturn = True
        Me.TxtGSTUsername.BackColor = System.Drawing.SystemColors.Window
        Me.TxtGSTUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtGSTUsername.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtGSTUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtGSTUsername.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtGSTUsername.Location = New System.Drawing.Point(120, 82)
        Me.TxtGSTUsername.MaxLength = 0
        Me.TxtGSTUsername.Name = "TxtGSTUsername"
        Me.TxtGSTUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtGSTUsername.Size = New System.Drawing.Size(167, 20)
        Me.TxtGSTUsername.TabIndex = 212
        '
        'lblgstpassword
        '
        Me.lblgstpassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.lblgstpassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgstpassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgstpassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblgstpassword.Location = New System.Drawing.Point(47, 126)
        Me.lblgstpassword.Name = "lblgstpassword"
        Me.lblgstpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgstpassword.Size = New System.Drawing.Size(81, 31)
        Me.lblgstpassword.TabIndex = 285
        Me.lblgstpassword.Text = "Password"
        Me.lblgstpassword.Visible = False
        '
        'lblGStnote
        '
        Me.lblGStnote.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblGStnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGStnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGStnote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblGStnote.Location = New System.Drawing.Point(47, 31)
        Me.lblGStnote.Name = "lblGStnote"
        Me.lblGStnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGStnote.Size = New System.Drawing.Size(316, 31)
        Me.lblGStnote.TabIndex = 214
        Me.lblGStnote.Text = "Enter login User name of GST website"
        '
        'lblUsernme
        '
        Me.lblUsernme.BackColor = System.Drawing.Color.Transparent
        Me.lblUsernme.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUsernme.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsernme.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUsernme.Location = New System.Drawing.Point(47, 82)
        Me.lblUsernme.Name = "lblUsernme"
        Me.lblUsernme.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUsernme.Size = New System.Drawing.Size(71, 23)
        Me.lblUsernme.TabIndex = 211
        Me.lblUsernme.Text = "User name"
        '
        'fra_prgbar
        '
        Me.fra_prgbar.BackColor = System.Drawing.SystemColors.Control
        Me.fra_prgbar.Controls.Add(Me.pb1)
        Me.fra_prgbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra_prgbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fra_prgbar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra_prgbar.Location = New System.Drawing.Point(88, 312)
        Me.fra_prgbar.Name = "fra_prgbar"
        Me.fra_prgbar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra_prgbar.Size = New System.Drawing.Size(597, 109)
        Me.fra_prgbar.TabIndex = 275
        Me.fra_prgbar.Text = "Frame1"
        Me.fra_prgbar.Visible = False
        '
        'pb1
        '
        Me.pb1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pb1.Location = New System.Drawing.Point(20, 25)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(556, 37)
        Me.pb1.TabIndex = 278
        '
        'fratallyXl
        '
        Me.fratallyXl.BackColor = System.Drawing.SystemColors.Control
        Me.fratallyXl.Controls.Add(Me.txtmonth)
        Me.fratallyXl.Controls.Add(Me.cmdcncl)
        Me.fratallyXl.Controls.Add(Me.cmdmapping)
        Me.fratallyXl.Controls.Add(Me.cmdbrwse)
        Me.fratallyXl.Controls.Add(Me.txtrw)
        Me.fratallyXl.Controls.Add(Me.txtxlpath)
        Me.fratallyXl.Controls.Add(Me.imghelp)
        Me.fratallyXl.Controls.Add(Me.lbltally2)
        Me.fratallyXl.Controls.Add(Me.lbltally4)
        Me.fratallyXl.Controls.Add(Me.lbltally3)
        Me.fratallyXl.Cursor = System.Windows.Forms.Cursors.Default
        Me.fratallyXl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fratallyXl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fratallyXl.Location = New System.Drawing.Point(40, 52)
        Me.fratallyXl.Name = "fratallyXl"
        Me.fratallyXl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fratallyXl.Size = New System.Drawing.Size(600, 231)
        Me.fratallyXl.TabIndex = 267
        Me.fratallyXl.Visible = False
        '
        'txtmonth
        '
        Me.txtmonth.AcceptsReturn = True
        Me.txtmonth.BackColor = System.Drawing.SystemColors.Window
        Me.txtmonth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtmonth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmonth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmonth.Location = New System.Drawing.Point(240, 45)
        Me.txtmonth.MaxLength = 0
        Me.txtmonth.Name = "txtmonth"
        Me.txtmonth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmonth.Size = New System.Drawing.Size(257, 15)
        Me.txtmonth.TabIndex = 277
        '
        'cmdcncl
        '
        Me.cmdcncl.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcncl.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcncl.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcncl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcncl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcncl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcncl.Location = New System.Drawing.Point(456, 186)
        Me.cmdcncl.Name = "cmdcncl"
        Me.cmdcncl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcncl.Size = New System.Drawing.Size(97, 31)
        Me.cmdcncl.TabIndex = 274
        Me.cmdcncl.Text = "Cancel"
        Me.cmdcncl.UseVisualStyleBackColor = False
        '
        'cmdmapping
        '
        Me.cmdmapping.BackColor = System.Drawing.SystemColors.Control
        Me.cmdmapping.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdmapping.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdmapping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdmapping.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdmapping.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdmapping.Location = New System.Drawing.Point(24, 186)
        Me.cmdmapping.Name = "cmdmapping"
        Me.cmdmapping.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdmapping.Size = New System.Drawing.Size(189, 31)
        Me.cmdmapping.TabIndex = 273
        Me.cmdmapping.Text = "Proceed"
        Me.cmdmapping.UseVisualStyleBackColor = False
        '
        'cmdbrwse
        '
        Me.cmdbrwse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdbrwse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbrwse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdbrwse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdbrwse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdbrwse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdbrwse.Location = New System.Drawing.Point(504, 87)
        Me.cmdbrwse.Name = "cmdbrwse"
        Me.cmdbrwse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbrwse.Size = New System.Drawing.Size(69, 25)
        Me.cmdbrwse.TabIndex = 272
        Me.cmdbrwse.Text = "Browse"
        Me.cmdbrwse.UseVisualStyleBackColor = False
        '
        'txtrw
        '
        Me.txtrw.AcceptsReturn = True
        Me.txtrw.BackColor = System.Drawing.SystemColors.Window
        Me.txtrw.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtrw.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtrw.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtrw.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtrw.Location = New System.Drawing.Point(240, 134)
        Me.txtrw.MaxLength = 0
        Me.txtrw.Name = "txtrw"
        Me.txtrw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtrw.Size = New System.Drawing.Size(257, 15)
        Me.txtrw.TabIndex = 271
        '
        'txtxlpath
        '
        Me.txtxlpath.AcceptsReturn = True
        Me.txtxlpath.BackColor = System.Drawing.SystemColors.Window
        Me.txtxlpath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtxlpath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtxlpath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtxlpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtxlpath.Location = New System.Drawing.Point(240, 89)
        Me.txtxlpath.MaxLength = 0
        Me.txtxlpath.Name = "txtxlpath"
        Me.txtxlpath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtxlpath.Size = New System.Drawing.Size(257, 15)
        Me.txtxlpath.TabIndex = 270
        '
        'lbltally2
        '
        Me.lbltally2.AutoSize = True
        Me.lbltally2.BackColor = System.Drawing.Color.Transparent
        Me.lbltally2.Cursor = System.Windows.Forms.Cursors.Default
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()

    End Sub

#End Region

End Class
