Partial Class frmTB
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._CmdSchView_3 = New System.Windows.Forms.Button()
        Me._CmdSchView_0 = New System.Windows.Forms.Button()
        Me._CmdSchView_1 = New System.Windows.Forms.Button()
        Me._CmdSchView_2 = New System.Windows.Forms.Button()
        Me.PicBack = New System.Windows.Forms.PictureBox()
        Me._imgclose_0 = New System.Windows.Forms.PictureBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnufile = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTallyImportArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTallyImportArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTallyImportArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_7 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuFileArray_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuTemplateOpen_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuTemplateOpen_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_10 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuFileArray_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuImprtFrmXl_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuImprtFrmXl_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuImprtFrmXl_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileArray_12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuedit = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuInsertLedger_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuInsertLedger_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_7 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuInsertGroup_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuInsertGroup_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuInsertGroup_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_12 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_13 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_14 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_15 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_16 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_17 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_18 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuITRLinksArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuITRLinksArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuITRLinksArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuITRLinksArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_19 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFinalAccLinksArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFinalAccLinksArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_20 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_21 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_22 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_23 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_24 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbEditArray_25 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_26 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_27 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_28 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditImprtFrmXl_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditImprtFrmXl_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditImprtFrmXl_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbEditArray_29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuview = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_4 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbViewArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_8 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbViewArray_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_12 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_13 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbViewArray_14 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_15 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_16 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_17 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_18 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuTbViewArray_19 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_20 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_21 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_22 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_23 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuTbViewArray_24 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLevels_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLevels_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLevels_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuadjEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditVouch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelVouch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInVouchAbove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBsPl = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_2 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuEditBsPlArray_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_4 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuEditBsPlArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuEditBsPlArray_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBsPl = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_3 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuBsPlViewArray_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuViewBsPlScheduleArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuViewBsPlScheduleArray_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuViewBsPlScheduleArray_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuBsPlViewArray_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumiscmain = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PicBSvideo = New System.Windows.Forms.PictureBox()
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me.FraTlyImport = New System.Windows.Forms.GroupBox()
        Me.cmbtlycompnyStatus = New System.Windows.Forms.ComboBox()
        Me.lblcompanystatus = New System.Windows.Forms.Label()
        Me.fracompany = New System.Windows.Forms.Panel()
        Me.txtcompany = New System.Windows.Forms.TextBox()
        Me.lblcompany = New System.Windows.Forms.Label()
        Me._PicUserBtns_4 = New System.Windows.Forms.Button()
        Me._PicUserBtns_3 = New System.Windows.Forms.Button()
        Me._PicUserBtns_2 = New System.Windows.Forms.Button()
        Me._PicUserBtns_1 = New System.Windows.Forms.Button()
        Me._PicUserBtns_0 = New System.Windows.Forms.Button()
        Me._picTallyHelp_1 = New System.Windows.Forms.PictureBox()
        Me._picTallyHelp_0 = New System.Windows.Forms.PictureBox()
        Me.txtTlyPath = New System.Windows.Forms.TextBox()
        Me.chkBrowse = New System.Windows.Forms.CheckBox()
        Me.msfgCompany = New AxwingridCAERPV1.Axwingrid()
        Me._imgclose_3 = New System.Windows.Forms.PictureBox()
        Me.lblCmpHead = New System.Windows.Forms.Label()
        Me.Lblimport = New System.Windows.Forms.Label()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.lblNw = New System.Windows.Forms.Label()
        Me.FraNarration = New System.Windows.Forms.GroupBox()
        Me._Optnarration_2 = New System.Windows.Forms.RadioButton()
        Me._Optnarration_0 = New System.Windows.Forms.RadioButton()
        Me._Optnarration_1 = New System.Windows.Forms.RadioButton()
        Me._CmdNarration_2 = New System.Windows.Forms.Button()
        Me._CmdNarration_1 = New System.Windows.Forms.Button()
        Me._CmdNarration_0 = New System.Windows.Forms.Button()
        Me.Txtnarration = New System.Windows.Forms.TextBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me._imgclose_4 = New System.Windows.Forms.PictureBox()
        Me.lblNarrTitle = New System.Windows.Forms.Label()
        Me.msfgDefaultTbt = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgParentLink = New AxwingridCAERPV1.Axwingrid()
        Me.frasch = New System.Windows.Forms.Panel()
        Me.MsfgSch = New AxwingridCAERPV1.Axwingrid()
        Me._imgclose_1 = New System.Windows.Forms.PictureBox()
        Me.picB = New System.Windows.Forms.PictureBox()
        Me.picL = New System.Windows.Forms.PictureBox()
        Me.picT = New System.Windows.Forms.PictureBox()
        Me.picR = New System.Windows.Forms.PictureBox()
        Me.msfgTally = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgMappingRes = New AxwingridCAERPV1.Axwingrid()
        Me.picdrag = New System.Windows.Forms.PictureBox()
        Me.picSR = New System.Windows.Forms.PictureBox()
        Me.picST = New System.Windows.Forms.PictureBox()
        Me.picSL = New System.Windows.Forms.PictureBox()
        Me.picSB = New System.Windows.Forms.PictureBox()
        Me.MSFGUserMapping = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgLedgers = New AxwingridCAERPV1.Axwingrid()
        Me.fraBS_PL = New System.Windows.Forms.Panel()
        Me.cmdBS_PL = New System.Windows.Forms.Button()
        Me.cmdBSPLclose = New System.Windows.Forms.Button()
        Me.txtBSPL = New System.Windows.Forms.TextBox()
        Me.MsfgBsProfit = New AxwingridCAERPV1.Axwingrid()
        Me.MSFgTrialBalAdj = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgPL = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgBS = New AxwingridCAERPV1.Axwingrid()
        Me.frapanel = New System.Windows.Forms.Panel()
        Me._Label2_8 = New System.Windows.Forms.Label()
        Me._lblalt_2 = New System.Windows.Forms.Label()
        Me._lblalt_4 = New System.Windows.Forms.Label()
        Me._lblalt_3 = New System.Windows.Forms.Label()
        Me._lblalt_7 = New System.Windows.Forms.Label()
        Me._lblalt_1 = New System.Windows.Forms.Label()
        Me._lblalt_0 = New System.Windows.Forms.Label()
        Me._Label2_4 = New System.Windows.Forms.Label()
        Me._Label2_3 = New System.Windows.Forms.Label()
        Me._Label2_2 = New System.Windows.Forms.Label()
        Me._Label2_7 = New System.Windows.Forms.Label()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me._Label2_5 = New System.Windows.Forms.Label()
        Me._Label2_6 = New System.Windows.Forms.Label()
        Me._lblalt_5 = New System.Windows.Forms.Label()
        Me._lblalt_6 = New System.Windows.Forms.Label()
        Me.frapb = New System.Windows.Forms.Panel()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lblpb = New System.Windows.Forms.Label()
        Me.PicTB = New System.Windows.Forms.PictureBox()
        Me.txtinput = New System.Windows.Forms.TextBox()
        Me.cmd_master_outgrid = New System.Windows.Forms.Button()
        Me.cbPic = New System.Windows.Forms.PictureBox()
        Me.pictooltip = New System.Windows.Forms.PictureBox()
        Me.lbltooltip = New System.Windows.Forms.Label()
        Me.msfgmainsdf = New AxwingridCAERPV1.Axwingrid()
        Me.msfgtemp = New AxwingridCAERPV1.Axwingrid()
        Me.msfgMyTemp = New AxwingridCAERPV1.Axwingrid()
        Me.Toolbar1 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar1_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button4 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button5 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button6 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button7 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button8 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button9 = New System.Windows.Forms.ToolStripButton()
        Me.Toolbar2 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar2_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button4 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button5 = New System.Windows.Forms.ToolStripButton()
        Me.msfgroundoff = New AxwingridCAERPV1.Axwingrid()
        Me.msfgtrialbalsdf = New AxwingridCAERPV1.Axwingrid()
        Me.msfgcondn = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgXmlRead = New AxwingridCAERPV1.Axwingrid()
        Me.Toolbar3 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar3_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button4 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button5 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button6 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button7 = New System.Windows.Forms.ToolStripButton()
        Me.MsfgCrDr = New AxwingridCAERPV1.Axwingrid()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.MSFgTrialBal = New AxwingridCAERPV1.Axwingrid()
        Me.fraAdjEntry = New System.Windows.Forms.GroupBox()
        Me.lstAdjentry = New WinListBox()
        Me.txtAdjentry = New System.Windows.Forms.TextBox()
        Me.MsfgLedgerAmount = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgLedgerNotFound = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgClosingEntry = New AxwingridCAERPV1.Axwingrid()
        Me.lblAmountDr = New System.Windows.Forms.Label()
        Me.lblAmountCr = New System.Windows.Forms.Label()
        Me.FraRepair = New System.Windows.Forms.GroupBox()
        Me._PicUserBtns_5 = New System.Windows.Forms.Button()
        Me._imgclose_5 = New System.Windows.Forms.PictureBox()
        Me.lblRepair = New System.Windows.Forms.Label()
        Me.fraDelTB = New System.Windows.Forms.GroupBox()
        Me._PicUserBtns_6 = New System.Windows.Forms.Button()
        Me._PicUserBtns_7 = New System.Windows.Forms.Button()
        Me.chkTB = New System.Windows.Forms.CheckBox()
        Me.chkEntrDet = New System.Windows.Forms.CheckBox()
        Me._imgclose_2 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdNarration = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.CmdSchView = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Label2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.MnuTemplateOpen = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.Optnarration = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.PicUserBtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.imgclose = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.lblalt = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.mnuBsPlViewArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuEditBsPlArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuEditImprtFrmXl = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuFileArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuFinalAccLinksArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuITRLinksArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuImprtFrmXl = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuInsertGroup = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuInsertLedger = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuLevels = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuTallyImportArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuTbEditArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuTbViewArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuViewBsPlScheduleArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnumiscsub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.picTallyHelp = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.fdBrowse = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblgtooltip = New System.Windows.Forms.Label()
        CType(Me.PicBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgclose_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.PicBSvideo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraTlyImport.SuspendLayout()
        Me.fracompany.SuspendLayout()
        CType(Me._picTallyHelp_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picTallyHelp_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgclose_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraNarration.SuspendLayout()
        CType(Me._imgclose_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgDefaultTbt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgParentLink, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frasch.SuspendLayout()
        CType(Me.MsfgSch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgclose_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgTally, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgMappingRes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picdrag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGUserMapping, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraBS_PL.SuspendLayout()
        CType(Me.MsfgBsProfit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFgTrialBalAdj, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgPL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgBS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frapanel.SuspendLayout()
        Me.frapb.SuspendLayout()
        CType(Me.PicTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbPic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgmainsdf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgMyTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Toolbar1.SuspendLayout()
        Me.Toolbar2.SuspendLayout()
        CType(Me.msfgroundoff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgtrialbalsdf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgcondn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgXmlRead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Toolbar3.SuspendLayout()
        CType(Me.MsfgCrDr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFgTrialBal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAdjEntry.SuspendLayout()
        CType(Me.MsfgLedgerAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgLedgerNotFound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgClosingEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraRepair.SuspendLayout()
        CType(Me._imgclose_5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraDelTB.SuspendLayout()
        CType(Me._imgclose_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmdNarration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmdSchView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuTemplateOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Optnarration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgclose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblalt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuBsPlViewArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuEditBsPlArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuEditImprtFrmXl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuFileArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuFinalAccLinksArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuITRLinksArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuImprtFrmXl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuInsertGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuInsertLedger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuTallyImportArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuTbEditArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuTbViewArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuViewBsPlScheduleArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTallyHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_CmdSchView_3
        '
        Me._CmdSchView_3.BackColor = System.Drawing.SystemColors.Control
        Me._CmdSchView_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdSchView_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdSchView_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSchView.SetIndex(Me._CmdSchView_3, CType(3, Short))
        Me._CmdSchView_3.Location = New System.Drawing.Point(520, 424)
        Me._CmdSchView_3.Name = "_CmdSchView_3"
        Me._CmdSchView_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdSchView_3.Size = New System.Drawing.Size(105, 45)
        Me._CmdSchView_3.TabIndex = 49
        Me._CmdSchView_3.Text = "View All Schedules"
        Me.ToolTip1.SetToolTip(Me._CmdSchView_3, "To view all schedules")
        Me._CmdSchView_3.UseVisualStyleBackColor = False
        '
        '_CmdSchView_0
        '
        Me._CmdSchView_0.BackColor = System.Drawing.SystemColors.Control
        Me._CmdSchView_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdSchView_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdSchView_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSchView.SetIndex(Me._CmdSchView_0, CType(0, Short))
        Me._CmdSchView_0.Location = New System.Drawing.Point(128, 424)
        Me._CmdSchView_0.Name = "_CmdSchView_0"
        Me._CmdSchView_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdSchView_0.Size = New System.Drawing.Size(105, 45)
        Me._CmdSchView_0.TabIndex = 48
        Me._CmdSchView_0.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me._CmdSchView_0, "Click this to exit")
        Me._CmdSchView_0.UseVisualStyleBackColor = False
        '
        '_CmdSchView_1
        '
        Me._CmdSchView_1.BackColor = System.Drawing.SystemColors.Control
        Me._CmdSchView_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdSchView_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdSchView_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSchView.SetIndex(Me._CmdSchView_1, CType(1, Short))
        Me._CmdSchView_1.Location = New System.Drawing.Point(264, 424)
        Me._CmdSchView_1.Name = "_CmdSchView_1"
        Me._CmdSchView_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdSchView_1.Size = New System.Drawing.Size(105, 45)
        Me._CmdSchView_1.TabIndex = 47
        Me._CmdSchView_1.Text = "View B/S Schedules"
        Me.ToolTip1.SetToolTip(Me._CmdSchView_1, "To View all B/S Schedules")
        Me._CmdSchView_1.UseVisualStyleBackColor = False
        '
        '_CmdSchView_2
        '
        Me._CmdSchView_2.BackColor = System.Drawing.SystemColors.Control
        Me._CmdSchView_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdSchView_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdSchView_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSchView.SetIndex(Me._CmdSchView_2, CType(2, Short))
        Me._CmdSchView_2.Location = New System.Drawing.Point(392, 424)
        Me._CmdSchView_2.Name = "_CmdSchView_2"
        Me._CmdSchView_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdSchView_2.Size = New System.Drawing.Size(105, 45)
        Me._CmdSchView_2.TabIndex = 46
        Me._CmdSchView_2.Text = "View P&&L Schedules"
        Me.ToolTip1.SetToolTip(Me._CmdSchView_2, "To View all P&L schedules")
        Me._CmdSchView_2.UseVisualStyleBackColor = False
        '
        'PicBack
        '
        Me.PicBack.BackColor = System.Drawing.SystemColors.Control
        Me.PicBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicBack.Location = New System.Drawing.Point(1024, 30)
        Me.PicBack.Name = "PicBack"
        Me.PicBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicBack.Size = New System.Drawing.Size(32, 16)
        Me.PicBack.TabIndex = 79
        Me.PicBack.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicBack, "Back to Tax Computation [F5]")
        '
        '_imgclose_0
        '
        Me._imgclose_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgclose.SetIndex(Me._imgclose_0, CType(0, Short))
        Me._imgclose_0.Location = New System.Drawing.Point(1056, 30)
        Me._imgclose_0.Name = "_imgclose_0"
        Me._imgclose_0.Size = New System.Drawing.Size(16, 13)
        Me._imgclose_0.TabIndex = 113
        Me._imgclose_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgclose_0, "Close File")
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(1024, 22)
        Me.ShapeContainer1.TabIndex = 45
        Me.ShapeContainer1.TabStop = False
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = -4
        Me.Line1.X2 = 3334
        Me.Line1.Y1 = 0
        Me.Line1.Y2 = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnufile, Me.mnuedit, Me.mnuview, Me.mnuadjEntry, Me.mnuEditBsPl, Me.mnuViewBsPl, Me.mnumiscmain})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 114
        Me.MainMenu1.Visible = False
        '
        'mnufile
        '
        Me.mnufile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuFileArray_0, Me._mnuFileArray_1, Me._mnuFileArray_2, Me._mnuFileArray_3, Me._mnuFileArray_4, Me._mnuFileArray_5, Me._mnuFileArray_6, Me._mnuFileArray_7, Me._mnuFileArray_8, Me._mnuFileArray_9, Me._mnuFileArray_10, Me._mnuFileArray_11, Me._mnuFileArray_12})
        Me.mnufile.Name = "mnufile"
        Me.mnufile.Size = New System.Drawing.Size(37, 18)
        Me.mnufile.Text = "File"
        Me.mnufile.Visible = False
        '
        '_mnuFileArray_0
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_0, CType(0, Short))
        Me._mnuFileArray_0.Name = "_mnuFileArray_0"
        Me._mnuFileArray_0.ShortcutKeyDisplayString = "Ctrl+S"
        Me._mnuFileArray_0.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_0.Tag = "SAVE"
        Me._mnuFileArray_0.Text = "&Save"
        '
        '_mnuFileArray_1
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_1, CType(1, Short))
        Me._mnuFileArray_1.Name = "_mnuFileArray_1"
        Me._mnuFileArray_1.ShortcutKeyDisplayString = "Ctrl+E"
        Me._mnuFileArray_1.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_1.Tag = "EXPRTTOEXCEL"
        Me._mnuFileArray_1.Text = "&Export to Excel"
        '
        '_mnuFileArray_2
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_2, CType(2, Short))
        Me._mnuFileArray_2.Name = "_mnuFileArray_2"
        Me._mnuFileArray_2.ShortcutKeyDisplayString = "Ctrl+P"
        Me._mnuFileArray_2.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_2.Tag = "PRINT"
        Me._mnuFileArray_2.Text = "&Print "
        '
        '_mnuFileArray_3
        '
        Me._mnuFileArray_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuTallyImportArray_0, Me._mnuTallyImportArray_1, Me._mnuTallyImportArray_2})
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_3, CType(3, Short))
        Me._mnuFileArray_3.Name = "_mnuFileArray_3"
        Me._mnuFileArray_3.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_3.Tag = "TALLYIMPORT"
        Me._mnuFileArray_3.Text = "Tally I&mport"
        '
        '_mnuTallyImportArray_0
        '
        Me.mnuTallyImportArray.SetIndex(Me._mnuTallyImportArray_0, CType(0, Short))
        Me._mnuTallyImportArray_0.Name = "_mnuTallyImportArray_0"
        Me._mnuTallyImportArray_0.ShortcutKeyDisplayString = "Ctrl+R"
        Me._mnuTallyImportArray_0.Size = New System.Drawing.Size(202, 22)
        Me._mnuTallyImportArray_0.Tag = "REIMPORTFROMTALLY"
        Me._mnuTallyImportArray_0.Text = "&Same Company "
        '
        '_mnuTallyImportArray_1
        '
        Me.mnuTallyImportArray.SetIndex(Me._mnuTallyImportArray_1, CType(1, Short))
        Me._mnuTallyImportArray_1.Name = "_mnuTallyImportArray_1"
        Me._mnuTallyImportArray_1.Size = New System.Drawing.Size(202, 22)
        Me._mnuTallyImportArray_1.Tag = "DIFFERENTCOMPANY"
        Me._mnuTallyImportArray_1.Text = "&Different Company"
        '
        '_mnuTallyImportArray_2
        '
        Me.mnuTallyImportArray.SetIndex(Me._mnuTallyImportArray_2, CType(2, Short))
        Me._mnuTallyImportArray_2.Name = "_mnuTallyImportArray_2"
        Me._mnuTallyImportArray_2.Size = New System.Drawing.Size(202, 22)
        Me._mnuTallyImportArray_2.Tag = "INVENTORY"
        Me._mnuTallyImportArray_2.Text = "&With Inventory"
        '
        '_mnuFileArray_4
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_4, CType(4, Short))
        Me._mnuFileArray_4.Name = "_mnuFileArray_4"
        Me._mnuFileArray_4.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_4.Tag = "TALLYIMPORTMANUALTB"
        Me._mnuFileArray_4.Text = "Tally I&mport"
        '
        '_mnuFileArray_5
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_5, CType(5, Short))
        Me._mnuFileArray_5.Name = "_mnuFileArray_5"
        Me._mnuFileArray_5.ShortcutKeyDisplayString = "Ctrl+X"
        Me._mnuFileArray_5.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_5.Tag = "EXPORTTOITR"
        Me._mnuFileArray_5.Text = "E&xport to ITR"
        '
        '_mnuFileArray_6
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_6, CType(6, Short))
        Me._mnuFileArray_6.Name = "_mnuFileArray_6"
        Me._mnuFileArray_6.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_6.Tag = "DELETETB"
        Me._mnuFileArray_6.Text = "&Delete Trial Balance"
        '
        '_mnuFileArray_7
        '
        Me._mnuFileArray_7.Name = "_mnuFileArray_7"
        Me._mnuFileArray_7.Size = New System.Drawing.Size(189, 6)
        Me._mnuFileArray_7.Tag = "LINE1"
        Me._mnuFileArray_7.Visible = False
        '
        '_mnuFileArray_8
        '
        Me._mnuFileArray_8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuTemplateOpen_0, Me._MnuTemplateOpen_1})
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_8, CType(8, Short))
        Me._mnuFileArray_8.Name = "_mnuFileArray_8"
        Me._mnuFileArray_8.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_8.Tag = "TEMPLATEOPEN"
        Me._mnuFileArray_8.Text = "Template - &open"
        Me._mnuFileArray_8.Visible = False
        '
        '_MnuTemplateOpen_0
        '
        Me.MnuTemplateOpen.SetIndex(Me._MnuTemplateOpen_0, CType(0, Short))
        Me._MnuTemplateOpen_0.Name = "_MnuTemplateOpen_0"
        Me._MnuTemplateOpen_0.Size = New System.Drawing.Size(112, 22)
        Me._MnuTemplateOpen_0.Tag = "DEFAULT"
        Me._MnuTemplateOpen_0.Text = "&Default"
        '
        '_MnuTemplateOpen_1
        '
        Me.MnuTemplateOpen.SetIndex(Me._MnuTemplateOpen_1, CType(1, Short))
        Me._MnuTemplateOpen_1.Name = "_MnuTemplateOpen_1"
        Me._MnuTemplateOpen_1.Size = New System.Drawing.Size(112, 22)
        Me._MnuTemplateOpen_1.Tag = "BROWSE"
        Me._MnuTemplateOpen_1.Text = "&Browse"
        '
        '_mnuFileArray_9
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_9, CType(9, Short))
        Me._mnuFileArray_9.Name = "_mnuFileArray_9"
        Me._mnuFileArray_9.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_9.Tag = "TEMPLATESAVE"
        Me._mnuFileArray_9.Text = "               - S&ave"
        Me._mnuFileArray_9.Visible = False
        '
        '_mnuFileArray_10
        '
        Me._mnuFileArray_10.Name = "_mnuFileArray_10"
        Me._mnuFileArray_10.Size = New System.Drawing.Size(189, 6)
        Me._mnuFileArray_10.Tag = "LINE2"
        '
        '_mnuFileArray_11
        '
        Me._mnuFileArray_11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuImprtFrmXl_0, Me._mnuImprtFrmXl_1, Me._mnuImprtFrmXl_2})
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_11, CType(11, Short))
        Me._mnuFileArray_11.Name = "_mnuFileArray_11"
        Me._mnuFileArray_11.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_11.Tag = "IMPRTFRMXL"
        Me._mnuFileArray_11.Text = "Import from Exce&l"
        '
        '_mnuImprtFrmXl_0
        '
        Me.mnuImprtFrmXl.SetIndex(Me._mnuImprtFrmXl_0, CType(0, Short))
        Me._mnuImprtFrmXl_0.Name = "_mnuImprtFrmXl_0"
        Me._mnuImprtFrmXl_0.Size = New System.Drawing.Size(209, 22)
        Me._mnuImprtFrmXl_0.Tag = "IMPRTVALUE"
        Me._mnuImprtFrmXl_0.Text = "Import values"
        '
        '_mnuImprtFrmXl_1
        '
        Me.mnuImprtFrmXl.SetIndex(Me._mnuImprtFrmXl_1, CType(1, Short))
        Me._mnuImprtFrmXl_1.Name = "_mnuImprtFrmXl_1"
        Me._mnuImprtFrmXl_1.Size = New System.Drawing.Size(209, 22)
        Me._mnuImprtFrmXl_1.Tag = "EXPRTFORMAT"
        Me._mnuImprtFrmXl_1.Text = "Export format for import"
        '
        '_mnuImprtFrmXl_2
        '
        Me.mnuImprtFrmXl.SetIndex(Me._mnuImprtFrmXl_2, CType(2, Short))
        Me._mnuImprtFrmXl_2.Name = "_mnuImprtFrmXl_2"
        Me._mnuImprtFrmXl_2.Size = New System.Drawing.Size(209, 22)
        Me._mnuImprtFrmXl_2.Tag = "EXPRTWITHVALUES"
        Me._mnuImprtFrmXl_2.Text = "Export format with values"
        '
        '_mnuFileArray_12
        '
        Me.mnuFileArray.SetIndex(Me._mnuFileArray_12, CType(12, Short))
        Me._mnuFileArray_12.Name = "_mnuFileArray_12"
        Me._mnuFileArray_12.ShortcutKeyDisplayString = "F5"
        Me._mnuFileArray_12.Size = New System.Drawing.Size(192, 22)
        Me._mnuFileArray_12.Tag = "EXIT"
        Me._mnuFileArray_12.Text = "E&xit"
        '
        'mnuedit
        '
        Me.mnuedit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuTbEditArray_0, Me._mnuTbEditArray_1, Me._mnuTbEditArray_2, Me._mnuTbEditArray_3, Me._mnuTbEditArray_4, Me._mnuTbEditArray_5, Me._mnuTbEditArray_6, Me._mnuTbEditArray_7, Me._mnuTbEditArray_8, Me._mnuTbEditArray_9, Me._mnuTbEditArray_10, Me._mnuTbEditArray_11, Me._mnuTbEditArray_12, Me._mnuTbEditArray_13, Me._mnuTbEditArray_14, Me._mnuTbEditArray_15, Me._mnuTbEditArray_16, Me._mnuTbEditArray_17, Me._mnuTbEditArray_18, Me._mnuTbEditArray_19, Me._mnuTbEditArray_20, Me._mnuTbEditArray_21, Me._mnuTbEditArray_22, Me._mnuTbEditArray_23, Me._mnuTbEditArray_24, Me._mnuTbEditArray_25, Me._mnuTbEditArray_26, Me._mnuTbEditArray_27, Me._mnuTbEditArray_28, Me._mnuTbEditArray_29})
        Me.mnuedit.Name = "mnuedit"
        Me.mnuedit.Size = New System.Drawing.Size(39, 18)
        Me.mnuedit.Text = "Edit"
        Me.mnuedit.Visible = False
        '
        '_mnuTbEditArray_0
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_0, CType(0, Short))
        Me._mnuTbEditArray_0.Name = "_mnuTbEditArray_0"
        Me._mnuTbEditArray_0.ShortcutKeyDisplayString = "Ctrl+F"
        Me._mnuTbEditArray_0.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_0.Tag = "FIND"
        Me._mnuTbEditArray_0.Text = "&Find"
        '
        '_mnuTbEditArray_1
        '
        Me._mnuTbEditArray_1.Name = "_mnuTbEditArray_1"
        Me._mnuTbEditArray_1.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_1.Tag = "LINE1"
        '
        '_mnuTbEditArray_2
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_2, CType(2, Short))
        Me._mnuTbEditArray_2.Name = "_mnuTbEditArray_2"
        Me._mnuTbEditArray_2.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_2.Tag = "CUTLDGR"
        Me._mnuTbEditArray_2.Text = "C&ut Ledger"
        '
        '_mnuTbEditArray_3
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_3, CType(3, Short))
        Me._mnuTbEditArray_3.Name = "_mnuTbEditArray_3"
        Me._mnuTbEditArray_3.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_3.Tag = "INSERT&PASTELEDGER"
        Me._mnuTbEditArray_3.Text = "Insert && Pas&te Ledger"
        '
        '_mnuTbEditArray_4
        '
        Me._mnuTbEditArray_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuInsertLedger_0, Me._mnuInsertLedger_1})
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_4, CType(4, Short))
        Me._mnuTbEditArray_4.Name = "_mnuTbEditArray_4"
        Me._mnuTbEditArray_4.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_4.Tag = "INSERTBLANKLEDGER"
        Me._mnuTbEditArray_4.Text = "&Insert Blank Ledger"
        '
        '_mnuInsertLedger_0
        '
        Me.mnuInsertLedger.SetIndex(Me._mnuInsertLedger_0, CType(0, Short))
        Me._mnuInsertLedger_0.Name = "_mnuInsertLedger_0"
        Me._mnuInsertLedger_0.Size = New System.Drawing.Size(108, 22)
        Me._mnuInsertLedger_0.Tag = "INSRTLEDGERABOVE"
        Me._mnuInsertLedger_0.Text = "&Above"
        '
        '_mnuInsertLedger_1
        '
        Me.mnuInsertLedger.SetIndex(Me._mnuInsertLedger_1, CType(1, Short))
        Me._mnuInsertLedger_1.Name = "_mnuInsertLedger_1"
        Me._mnuInsertLedger_1.Size = New System.Drawing.Size(108, 22)
        Me._mnuInsertLedger_1.Tag = "INSRTLEDGERBELOW"
        Me._mnuInsertLedger_1.Text = "&Below"
        '
        '_mnuTbEditArray_5
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_5, CType(5, Short))
        Me._mnuTbEditArray_5.Name = "_mnuTbEditArray_5"
        Me._mnuTbEditArray_5.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_5.Tag = "RENAMELEDGER"
        Me._mnuTbEditArray_5.Text = "Re&name Ledger"
        '
        '_mnuTbEditArray_6
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_6, CType(6, Short))
        Me._mnuTbEditArray_6.Name = "_mnuTbEditArray_6"
        Me._mnuTbEditArray_6.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_6.Tag = "DELETELEDGER"
        Me._mnuTbEditArray_6.Text = "D&elete Ledger"
        '
        '_mnuTbEditArray_7
        '
        Me._mnuTbEditArray_7.Name = "_mnuTbEditArray_7"
        Me._mnuTbEditArray_7.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_7.Tag = "LINE2"
        '
        '_mnuTbEditArray_8
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_8, CType(8, Short))
        Me._mnuTbEditArray_8.Name = "_mnuTbEditArray_8"
        Me._mnuTbEditArray_8.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_8.Tag = "CUTGROUP"
        Me._mnuTbEditArray_8.Text = "&Cut Group"
        '
        '_mnuTbEditArray_9
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_9, CType(9, Short))
        Me._mnuTbEditArray_9.Name = "_mnuTbEditArray_9"
        Me._mnuTbEditArray_9.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_9.Tag = "INSERT&PASTEGROUP"
        Me._mnuTbEditArray_9.Text = "Ins&ert && Paste Group"
        '
        '_mnuTbEditArray_10
        '
        Me._mnuTbEditArray_10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuInsertGroup_0, Me._mnuInsertGroup_1, Me._mnuInsertGroup_2})
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_10, CType(10, Short))
        Me._mnuTbEditArray_10.Name = "_mnuTbEditArray_10"
        Me._mnuTbEditArray_10.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_10.Tag = "INSERTGROUP"
        Me._mnuTbEditArray_10.Text = "Insert Blank Grou&p"
        '
        '_mnuInsertGroup_0
        '
        Me.mnuInsertGroup.SetIndex(Me._mnuInsertGroup_0, CType(0, Short))
        Me._mnuInsertGroup_0.Name = "_mnuInsertGroup_0"
        Me._mnuInsertGroup_0.Size = New System.Drawing.Size(176, 22)
        Me._mnuInsertGroup_0.Tag = "INSRTGROUPABOVE"
        Me._mnuInsertGroup_0.Text = "&Above"
        '
        '_mnuInsertGroup_1
        '
        Me.mnuInsertGroup.SetIndex(Me._mnuInsertGroup_1, CType(1, Short))
        Me._mnuInsertGroup_1.Name = "_mnuInsertGroup_1"
        Me._mnuInsertGroup_1.Size = New System.Drawing.Size(176, 22)
        Me._mnuInsertGroup_1.Tag = "INSRTGROUPBELOW"
        Me._mnuInsertGroup_1.Text = "&Below"
        '
        '_mnuInsertGroup_2
        '
        Me.mnuInsertGroup.SetIndex(Me._mnuInsertGroup_2, CType(2, Short))
        Me._mnuInsertGroup_2.Name = "_mnuInsertGroup_2"
        Me._mnuInsertGroup_2.Size = New System.Drawing.Size(176, 22)
        Me._mnuInsertGroup_2.Tag = "INSRTSUBGRPUNDER"
        Me._mnuInsertGroup_2.Text = "&Sub-group - under "
        '
        '_mnuTbEditArray_11
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_11, CType(11, Short))
        Me._mnuTbEditArray_11.Name = "_mnuTbEditArray_11"
        Me._mnuTbEditArray_11.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_11.Tag = "RENAMEGROUP"
        Me._mnuTbEditArray_11.Text = "Rena&me Group"
        '
        '_mnuTbEditArray_12
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_12, CType(12, Short))
        Me._mnuTbEditArray_12.Name = "_mnuTbEditArray_12"
        Me._mnuTbEditArray_12.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_12.Tag = "DELETEGROUP"
        Me._mnuTbEditArray_12.Text = "Delete G&roup"
        '
        '_mnuTbEditArray_13
        '
        Me._mnuTbEditArray_13.Name = "_mnuTbEditArray_13"
        Me._mnuTbEditArray_13.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_13.Tag = "LINE3"
        '
        '_mnuTbEditArray_14
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_14, CType(14, Short))
        Me._mnuTbEditArray_14.Name = "_mnuTbEditArray_14"
        Me._mnuTbEditArray_14.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_14.Tag = "AUTOINSRTBLNKLDGR"
        Me._mnuTbEditArray_14.Text = InsertBlnkLedg_Cap
        '
        '_mnuTbEditArray_15
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_15, CType(15, Short))
        Me._mnuTbEditArray_15.Name = "_mnuTbEditArray_15"
        Me._mnuTbEditArray_15.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_15.Tag = "AUTOINSRTBLNKGRPS"
        Me._mnuTbEditArray_15.Text = InsertBlnkGrp_Cap
        '
        '_mnuTbEditArray_16
        '
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_16, CType(16, Short))
        Me._mnuTbEditArray_16.Name = "_mnuTbEditArray_16"
        Me._mnuTbEditArray_16.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_16.Tag = "SORT"
        Me._mnuTbEditArray_16.Text = "S&ort"
        '
        '_mnuTbEditArray_17
        '
        Me._mnuTbEditArray_17.Name = "_mnuTbEditArray_17"
        Me._mnuTbEditArray_17.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_17.Tag = "LINE4"
        '
        '_mnuTbEditArray_18
        '
        Me._mnuTbEditArray_18.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuITRLinksArray_0, Me._mnuITRLinksArray_1, Me._mnuITRLinksArray_2, Me._mnuITRLinksArray_3})
        Me.mnuTbEditArray.SetIndex(Me._mnuTbEditArray_18, CType(18, Short))
        Me._mnuTbEditArray_18.Name = "_mnuTbEditArray_18"
        Me._mnuTbEditArray_18.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_18.Tag = "ITRLINKS"
        Me._mnuTbEditArray_18.Text = "ITR Link&s Options"
        '
        '_mnuITRLinksArray_0
        '
        Me.mnuITRLinksArray.SetIndex(Me._mnuITRLinksArray_0, CType(0, Short))
        Me._mnuITRLinksArray_0.Name = "_mnuITRLinksArray_0"
        Me._mnuITRLinksArray_0.Size = New System.Drawing.Size(161, 22)
        Me._mnuITRLinksArray_0.Tag = "VIEWITRLINKS"
        Me._mnuITRLinksArray_0.Text = "View/Edit"
        '
        '_mnuITRLinksArray_1
        '
        Me.mnuITRLinksArray.SetIndex(Me._mnuITRLinksArray_1, CType(1, Short))
        Me._mnuITRLinksArray_1.Name = "_mnuITRLinksArray_1"
        Me._mnuITRLinksArray_1.Size = New System.Drawing.Size(161, 22)
        Me._mnuITRLinksArray_1.Tag = "SETDEFAULTITRLINKS"
        Me._mnuITRLinksArray_1.Text = "Set Default Links"
        '
        '_mnuITRLinksArray_2
        '
        Me.mnuITRLinksArray.SetIndex(Me._mnuITRLinksArray_2, CType(2, Short))
        Me._mnuITRLinksArray_2.Name = "_mnuITRLinksArray_2"
        Me._mnuITRLinksArray_2.Size = New System.Drawing.Size(161, 22)
        Me._mnuITRLinksArray_2.Tag = "DELETEALLITRLINKS"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

End Class
