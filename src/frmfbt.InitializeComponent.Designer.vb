Partial Class frmfbt
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmfbt))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblerrlist = New System.Windows.Forms.Label()
        Me.cmdcls = New System.Windows.Forms.Button()
        Me.cmdminimize = New System.Windows.Forms.Button()
        Me.Picexit = New System.Windows.Forms.PictureBox()
        Me.picfilter = New System.Windows.Forms.PictureBox()
        Me.picPrev = New System.Windows.Forms.PictureBox()
        Me.picNext = New System.Windows.Forms.PictureBox()
        Me.Pic_Name = New System.Windows.Forms.PictureBox()
        Me.piccomnHelp_Reconcile = New System.Windows.Forms.PictureBox()
        Me.picRecosileHelp = New System.Windows.Forms.PictureBox()
        Me.cmdcloseframe = New System.Windows.Forms.Button()
        Me.picExcelImport = New System.Windows.Forms.PictureBox()
        Me.picok = New System.Windows.Forms.Panel()
        Me.picdelete = New System.Windows.Forms.PictureBox()
        Me.PicJson = New System.Windows.Forms.PictureBox()
        Me.picEreturn = New System.Windows.Forms.PictureBox()
        Me.Pic_QM = New System.Windows.Forms.PictureBox()
        Me.ImgPrint = New System.Windows.Forms.PictureBox()
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.linetop = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Lineright = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Linebottom = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Lineleft = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line5 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line_bottom = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line_left = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line_right = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnufile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnusave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexportexcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu115wjcalculation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnutools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuchngdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuforms = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuITR8show = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuITR8xml = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuITR8details = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuform3Bshow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuform3Bxml = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuform3Bdetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuformBA = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormsBA_Eret = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuchallan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuselfchallan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOnlineChallan = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuOnlineChallanArray_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWtxChallan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOnlineWtxChallan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuForms3CEB_Eret = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTtables_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTtables_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTtables_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTtables_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurightclick = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurcinsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurcdelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnusepbar = New System.Windows.Forms.ToolStripSeparator()
        Me.mnurccut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurccopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurcpaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExcelImportRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOverwriteRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAddRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRCaddtoex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportandoverwriteRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.del = New System.Windows.Forms.ToolStripMenuItem()
        Me.dl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuconeversion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucon_input = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucon_output = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOther = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_gstr2A_data = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRetunstps_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenpath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucpy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnupst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExcelImportRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOverwriteRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAddRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOtherAddtoex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportoverwriteother = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_convert_input = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_convert_output = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterCurValRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemFilterRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterAllRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterCurRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnusort = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortAsc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnusortdesc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemSort = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnugetsinglename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMisc = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSwXlImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexprtonlydata = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexportformat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportWithData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportWithoutData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOverwrite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSWpasteaddex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportoverwriteSW = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGSTereturn = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTereturn_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGSTXlExpt = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubXlExpt_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTXlXptData_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTXlXptData_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTXlXptwithoutData_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTXlXptwithoutData_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTXlXptData_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubXlExpt_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTimport_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuGSTimport_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubXlExpt_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubXlExpt_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGstJsonReq = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnusubGSTJson_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnutallyimpmain = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimp_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimp_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimp_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimpPurchases_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimpPurchases_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimp_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnutallyimpmainannual = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimpannual_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyimpannual_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimpannual_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyPurchases_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallyPurchases_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimpannual_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutally2BPurchases_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutally2BPurchases_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnutallymainimpannual_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.fragstbetaedit = New System.Windows.Forms.Panel()
        Me.lblgstedit = New System.Windows.Forms.Label()
        Me.Fralstfbt = New System.Windows.Forms.Panel()
        Me.cmbokbutton = New System.Windows.Forms.Button()
        Me.fragetimport = New System.Windows.Forms.GroupBox()
        Me.cmd_getcancel = New System.Windows.Forms.Button()
        Me.lbl_gstgetImport = New System.Windows.Forms.Label()
        Me.MSFGWEBDT = New AxwingridCAERPV1.Axwingrid()
        Me.PictureBOT = New System.Windows.Forms.PictureBox()
        Me.Picturetop = New System.Windows.Forms.PictureBox()
        Me.Pictureright = New System.Windows.Forms.PictureBox()
        Me.Pictureleft = New System.Windows.Forms.PictureBox()
        Me.FraSearch = New System.Windows.Forms.GroupBox()
        Me.txtsearchDate = New System.Windows.Forms.TextBox()
        Me.txtsearchfor = New System.Windows.Forms.TextBox()
        Me.cmbCriter = New System.Windows.Forms.ComboBox()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmdSearchCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.picCmb = New System.Windows.Forms.PictureBox()
        Me.lbl_month = New System.Windows.Forms.Label()
        Me.TmrGSTJsnDwnload = New System.Windows.Forms.Timer(Me.components)
        Me.TmrGSTStatus = New System.Windows.Forms.Timer(Me.components)
        Me.frmerrmax = New System.Windows.Forms.Panel()
        Me.Fraerr = New System.Windows.Forms.Panel()
        Me.CmdMinimizeButton = New System.Windows.Forms.Button()
        Me.CmderrValid = New System.Windows.Forms.Button()
        Me.Cmdbck2XML = New System.Windows.Forms.Button()
        Me.msfgxmlerr = New AxwingridCAERPV1.Axwingrid()
        Me.Lblerr = New System.Windows.Forms.Label()
        Me.ShapeContainer5 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.fraprogress = New System.Windows.Forms.GroupBox()
        Me.Progressbar_import = New System.Windows.Forms.ProgressBar()
        Me.lblimporttext = New System.Windows.Forms.Label()
        Me.frapb = New System.Windows.Forms.Panel()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lblpb = New System.Windows.Forms.Label()
        Me.optindustry = New System.Windows.Forms.RadioButton()
        Me.optconsolidated = New System.Windows.Forms.RadioButton()
        Me.fradummy = New System.Windows.Forms.Panel()
        Me.txtIgn = New System.Windows.Forms.TextBox()
        Me.FraReconcile = New System.Windows.Forms.GroupBox()
        Me.cmdReconcile = New System.Windows.Forms.Button()
        Me.cmbreconcile = New System.Windows.Forms.ComboBox()
        Me._optReconcile_0 = New System.Windows.Forms.RadioButton()
        Me.lblreconcile = New System.Windows.Forms.Label()
        Me.cmdTooltip = New System.Windows.Forms.Button()
        Me.picRightedge = New System.Windows.Forms.PictureBox()
        Me.picLeftedge = New System.Windows.Forms.PictureBox()
        Me.Prg1 = New System.Windows.Forms.ProgressBar()
        Me.lblIgn = New System.Windows.Forms.Label()
        Me.Pic_Note = New System.Windows.Forms.PictureBox()
        Me.lbl_Note = New System.Windows.Forms.Label()
        Me.ImgRedo = New System.Windows.Forms.PictureBox()
        Me.ImgUndo = New System.Windows.Forms.PictureBox()
        Me.lblchild = New System.Windows.Forms.Label()
        Me.Lstfbt = New TelvaNix.WinCheckedListbox()
        Me.pictooltip = New System.Windows.Forms.PictureBox()
        Me.lbltooltip = New System.Windows.Forms.Label()
        Me.lstsalaryitems = New TelvaNix.WinListBox()
        Me.txtinput = New System.Windows.Forms.TextBox()
        Me.msfg1 = New AxwingridCAERPV1.Axwingrid()
        Me.txtdummy = New System.Windows.Forms.TextBox()
        Me.msfg_fbt = New AxwingridCAERPV1.Axwingrid()
        Me.Toolbar2 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar2_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button4 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button5 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button6 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button7 = New System.Windows.Forms.ToolStripButton()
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
        Me._Toolbar1_Button10 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button11 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button12 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar1_Button13 = New System.Windows.Forms.ToolStripButton()
        Me.Toolbar3 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar3_Button1 = New System.Windows.Forms.ToolStripButton()
        Me.Toolbar4 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar4_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button2 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button3 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button4 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button5 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button6 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button7 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar4_Button8 = New System.Windows.Forms.ToolStripButton()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.PBExportDesign = New System.Windows.Forms.ProgressBar()
        Me._MsfgInter_0 = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgCond = New AxwingridCAERPV1.Axwingrid()
        Me.MSFGFilter = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgLstCond = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgLstMsg = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgMsg = New AxwingridCAERPV1.Axwingrid()
        Me.MsfgInter = New TelvaNix.AxwingridArray(Me.components)
        Me.mnuGSTXlXptData = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTXlXptwithoutData = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTimport = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTtables = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuOnlineChallanArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuRetunstps = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnumiscsub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTJson = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTereturn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubXlExpt = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnutallyimp = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnutallyimpPurchases = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnutallymainimp = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.optReconcile = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.lblgtooltip = New System.Windows.Forms.Label()
        Me.mnuannualsummary = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnannualsummary01 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnannualsummary02 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnugstr_01 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnugstr_02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_gstr2B_data = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.Picexit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picfilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Name, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.piccomnHelp_Reconcile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRecosileHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicJson, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picEreturn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.fragstbetaedit.SuspendLayout()
        Me.Fralstfbt.SuspendLayout()
        Me.fragetimport.SuspendLayout()
        CType(Me.MSFGWEBDT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBOT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picturetop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pictureright, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pictureleft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraSearch.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.picCmb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmerrmax.SuspendLayout()
        Me.Fraerr.SuspendLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraprogress.SuspendLayout()
        Me.frapb.SuspendLayout()
        Me.fradummy.SuspendLayout()
        Me.FraReconcile.SuspendLayout()
        CType(Me.picRightedge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeftedge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfg_fbt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Toolbar2.SuspendLayout()
        Me.Toolbar1.SuspendLayout()
        Me.Toolbar3.SuspendLayout()
        Me.Toolbar4.SuspendLayout()
        CType(Me._MsfgInter_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgLstCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgLstMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgInter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTXlXptData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTXlXptwithoutData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTimport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTtables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuOnlineChallanArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuRetunstps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTJson, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTereturn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubXlExpt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnutallyimp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnutallyimpPurchases, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnutallymainimp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optReconcile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblerrlist
        '
        Me.lblerrlist.AutoSize = True
        Me.lblerrlist.BackColor = System.Drawing.Color.Transparent
        Me.lblerrlist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblerrlist.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblerrlist.ForeColor = System.Drawing.Color.White
        Me.lblerrlist.Location = New System.Drawing.Point(-1, 3)
        Me.lblerrlist.Name = "lblerrlist"
        Me.lblerrlist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblerrlist.Size = New System.Drawing.Size(65, 16)
        Me.lblerrlist.TabIndex = 43
        Me.lblerrlist.Text = "Error List"
        Me.lblerrlist.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblerrlist, "Maximise Error List")
        '
        'cmdcls
        '
        Me.cmdcls.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcls.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdcls.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcls.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcls.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcls.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcls.Location = New System.Drawing.Point(566, 3)
        Me.cmdcls.Name = "cmdcls"
        Me.cmdcls.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcls.Size = New System.Drawing.Size(17, 16)
        Me.cmdcls.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.cmdcls, "Close window")
        Me.cmdcls.UseVisualStyleBackColor = False
        '
        'cmdminimize
        '
        Me.cmdminimize.BackColor = System.Drawing.SystemColors.Control
        Me.cmdminimize.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdminimize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdminimize.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdminimize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdminimize.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdminimize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdminimize.Location = New System.Drawing.Point(542, 3)
        Me.cmdminimize.Name = "cmdminimize"
        Me.cmdminimize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdminimize.Size = New System.Drawing.Size(17, 16)
        Me.cmdminimize.TabIndex = 37
        Me.ToolTip1.SetToolTip(Me.cmdminimize, "Minimize window")
        Me.cmdminimize.UseVisualStyleBackColor = False
        '
        'Picexit
        '
        Me.Picexit.BackColor = System.Drawing.SystemColors.Control
        Me.Picexit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picexit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picexit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picexit.Location = New System.Drawing.Point(808, 22)
        Me.Picexit.Name = "Picexit"
        Me.Picexit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picexit.Size = New System.Drawing.Size(25, 25)
        Me.Picexit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picexit.TabIndex = 15
        Me.Picexit.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picexit, "Close [F5] ")
        '
        'picfilter
        '
        Me.picfilter.BackColor = System.Drawing.SystemColors.Window
        Me.picfilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.picfilter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picfilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picfilter.Location = New System.Drawing.Point(0, 0)
        Me.picfilter.Name = "picfilter"
        Me.picfilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picfilter.Size = New System.Drawing.Size(16, 15)
        Me.picfilter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picfilter.TabIndex = 82
        Me.picfilter.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picfilter, "Filter")
        Me.picfilter.Visible = False
        '
        'picPrev
        '
        Me.picPrev.BackColor = System.Drawing.SystemColors.Control
        Me.picPrev.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPrev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPrev.Location = New System.Drawing.Point(368, 52)
        Me.picPrev.Name = "picPrev"
        Me.picPrev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPrev.Size = New System.Drawing.Size(57, 27)
        Me.picPrev.TabIndex = 81
        Me.picPrev.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picPrev, "Previous table")
        Me.picPrev.Visible = False
        '
        'picNext
        '
        Me.picNext.BackColor = System.Drawing.SystemColors.Control
        Me.picNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picNext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picNext.Location = New System.Drawing.Point(368, 22)
        Me.picNext.Name = "picNext"
        Me.picNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picNext.Size = New System.Drawing.Size(57, 27)
        Me.picNext.TabIndex = 80
        Me.picNext.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picNext, "Next table")
        Me.picNext.Visible = False
        '
        'Pic_Name
        '
        Me.Pic_Name.BackColor = System.Drawing.SystemColors.Window
        Me.Pic_Name.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_Name.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pic_Name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pic_Name.Location = New System.Drawing.Point(0, 0)
        Me.Pic_Name.Name = "Pic_Name"
        Me.Pic_Name.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic_Name.Size = New System.Drawing.Size(16, 16)
        Me.Pic_Name.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pic_Name.TabIndex = 68
        Me.Pic_Name.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pic_Name, "Update 'Supplier Name'")
        Me.Pic_Name.Visible = False
        '
        'piccomnHelp_Reconcile
        '
        Me.piccomnHelp_Reconcile.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.piccomnHelp_Reconcile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.piccomnHelp_Reconcile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.piccomnHelp_Reconcile.ForeColor = System.Drawing.Color.White
        Me.piccomnHelp_Reconcile.Location = New System.Drawing.Point(0, 0)
        Me.piccomnHelp_Reconcile.Name = "piccomnHelp_Reconcile"
        Me.piccomnHelp_Reconcile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.piccomnHelp_Reconcile.Size = New System.Drawing.Size(18, 20)
        Me.piccomnHelp_Reconcile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.piccomnHelp_Reconcile.TabIndex = 62
        Me.piccomnHelp_Reconcile.TabStop = False
        Me.piccomnHelp_Reconcile.Tag = "SPL_BUSINESS"
        Me.ToolTip1.SetToolTip(Me.piccomnHelp_Reconcile, "Show Help")
        '
        'picRecosileHelp
        '
        Me.picRecosileHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picRecosileHelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picRecosileHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picRecosileHelp.ForeColor = System.Drawing.Color.White
        Me.picRecosileHelp.Location = New System.Drawing.Point(0, 0)
        Me.picRecosileHelp.Name = "picRecosileHelp"
        Me.picRecosileHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picRecosileHelp.Size = New System.Drawing.Size(18, 20)
        Me.picRecosileHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRecosileHelp.TabIndex = 58
        Me.picRecosileHelp.TabStop = False
        Me.picRecosileHelp.Tag = "SPL_BUSINESS"
        Me.ToolTip1.SetToolTip(Me.picRecosileHelp, "Show Help")
        '
        'cmdcloseframe
        '
        Me.cmdcloseframe.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcloseframe.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdcloseframe.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcloseframe.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcloseframe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcloseframe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcloseframe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcloseframe.Location = New System.Drawing.Point(560, 0)
        Me.cmdcloseframe.Name = "cmdcloseframe"
        Me.cmdcloseframe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcloseframe.Size = New System.Drawing.Size(15, 14)
        Me.cmdcloseframe.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.cmdcloseframe, "Close window")
        Me.cmdcloseframe.UseVisualStyleBackColor = False
        '
        'picExcelImport
        '
        Me.picExcelImport.BackColor = System.Drawing.SystemColors.Control
        Me.picExcelImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExcelImport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExcelImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picExcelImport.Location = New System.Drawing.Point(88, 37)
        Me.picExcelImport.Name = "picExcelImport"
        Me.picExcelImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExcelImport.Size = New System.Drawing.Size(16, 16)
        Me.picExcelImport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExcelImport.TabIndex = 26
        Me.picExcelImport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picExcelImport, "Excel Import")
        Me.picExcelImport.Visible = False
        '
        'picok
        '
        Me.picok.BackColor = System.Drawing.SystemColors.Control
        Me.picok.Cursor = System.Windows.Forms.Cursors.Default
        Me.picok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picok.Location = New System.Drawing.Point(224, 32)
        Me.picok.Name = "picok"
        Me.picok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picok.Size = New System.Drawing.Size(41, 33)
        Me.picok.TabIndex = 13
        Me.picok.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picok, "Back to Main [F12] ")
        '
        'picdelete
        '
        Me.picdelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.picdelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.picdelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picdelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picdelete.Location = New System.Drawing.Point(280, 30)
        Me.picdelete.Name = "picdelete"
        Me.picdelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picdelete.Size = New System.Drawing.Size(33, 49)
        Me.picdelete.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picdelete.TabIndex = 14
        Me.picdelete.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picdelete, "Delete Table [Alt+D]")
        '
        'PicJson
        '
        Me.PicJson.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicJson.Location = New System.Drawing.Point(435, 55)
        Me.PicJson.Name = "PicJson"
        Me.PicJson.Size = New System.Drawing.Size(16, 15)
        Me.PicJson.TabIndex = 87
        Me.PicJson.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicJson, "Download JSON file - Request to GSTN/ Import")
        Me.PicJson.Visible = False
        '
        'picEreturn
        '
        Me.picEreturn.Cursor = System.Windows.Forms.Cursors.Default
        Me.picEreturn.Location = New System.Drawing.Point(0, 0)
        Me.picEreturn.Name = "picEreturn"
        Me.picEreturn.Size = New System.Drawing.Size(16, 15)
        Me.picEreturn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picEreturn.TabIndex = 88
        Me.picEreturn.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picEreturn, "e-Return")
        Me.picEreturn.Visible = False
        '
        'Pic_QM
        '
        Me.Pic_QM.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_QM.Location = New System.Drawing.Point(474, 52)
        Me.Pic_QM.Name = "Pic_QM"
        Me.Pic_QM.Size = New System.Drawing.Size(16, 14)
        Me.Pic_QM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_QM.TabIndex = 89
        Me.Pic_QM.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pic_QM, "Query Manager")
        '
        'ImgPrint
        '
        Me.ImgPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgPrint.Location = New System.Drawing.Point(456, 52)
        Me.ImgPrint.Name = "ImgPrint"
        Me.ImgPrint.Size = New System.Drawing.Size(16, 14)
        Me.ImgPrint.TabIndex = 91
        Me.ImgPrint.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgPrint, "Print [Alt+P]")
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.linetop, Me.Lineright, Me.Linebottom, Me.Lineleft})
        Me.ShapeContainer3.Size = New System.Drawing.Size(577, 89)
        Me.ShapeContainer3.TabIndex = 94
        Me.ShapeContainer3.TabStop = False
        '
        'linetop
        '
        Me.linetop.BorderColor = System.Drawing.SystemColors.Window
        Me.linetop.Name = "linetop"
        Me.linetop.X1 = 0
        Me.linetop.X2 = 576
        Me.linetop.Y1 = 0
        Me.linetop.Y2 = 0
        '
        'Lineright
        '
        Me.Lineright.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.Lineright.Name = "Lineright"
        Me.Lineright.X1 = 576
        Me.Lineright.X2 = 576
        Me.Lineright.Y1 = 0
        Me.Lineright.Y2 = 88
        '
        'Linebottom
        '
        Me.Linebottom.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.Linebottom.Name = "Linebottom"
        Me.Linebottom.X1 = 0
        Me.Linebottom.X2 = 576
        Me.Linebottom.Y1 = 88
        Me.Linebottom.Y2 = 88
        '
        'Lineleft
        '
        Me.Lineleft.BorderColor = System.Drawing.SystemColors.Window
        Me.Lineleft.BorderWidth = 3
        Me.Lineleft.Name = "Lineleft"
        Me.Lineleft.X1 = 0
        Me.Lineleft.X2 = 0
        Me.Lineleft.Y1 = 0
        Me.Lineleft.Y2 = 88
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line5, Me.Line4, Me.Line3, Me.Line2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(105, 20)
        Me.ShapeContainer2.TabIndex = 44
        Me.ShapeContainer2.TabStop = False
        '
        'Line5
        '
        Me.Line5.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Line5.Name = "Line5"
        Me.Line5.X1 = 0
        Me.Line5.X2 = 84
        Me.Line5.Y1 = 0
        Me.Line5.Y2 = 0
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.Color.White
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 0
        Me.Line4.X2 = 84
        Me.Line4.Y1 = 32
        Me.Line4.Y2 = 32
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Name = "Line3"
        Me.Line3.X1 = 0
        Me.Line3.X2 = 0
        Me.Line3.Y1 = 40
        Me.Line3.Y2 = -8
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.Color.White
        Me.Line2.Name = "Line2"
        Me.Line2.X1 = 104
        Me.Line2.X2 = 104
        Me.Line2.Y1 = 40
        Me.Line2.Y2 = -8
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line_bottom, Me.Line_left, Me.Line_right})
        Me.ShapeContainer1.Size = New System.Drawing.Size(185, 68)
        Me.ShapeContainer1.TabIndex = 76
        Me.ShapeContainer1.TabStop = False
        '
        'Line_bottom
        '
        Me.Line_bottom.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line_bottom.Name = "Line_bottom"
        Me.Line_bottom.X1 = 184
        Me.Line_bottom.X2 = 0
        Me.Line_bottom.Y1 = 72
        Me.Line_bottom.Y2 = 72
        '
        'Line_left
        '
        Me.Line_left.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line_left.Name = "Line_left"
        Me.Line_left.X1 = 0
        Me.Line_left.X2 = 0
        Me.Line_left.Y1 = 0
        Me.Line_left.Y2 = 72
        '
        'Line_right
        '
        Me.Line_right.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line_right.Name = "Line_right"
        Me.Line_right.X1 = 184
        Me.Line_right.X2 = 184
        Me.Line_right.Y1 = 0
        Me.Line_right.Y2 = 72
        '
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnufile, Me.mnuview, Me.mnutools, Me.mnuforms, Me.mnurightclick, Me.del, Me.mnuconeversion, Me.mnuOther, Me.mnuMisc, Me.mnuSwXlImport, Me.mnuGSTereturn, Me.mnuGSTXlExpt, Me.mnuGstJsonReq, Me.mnutallyimpmain, Me.mnutallyimpmainannual})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 85
        Me.MainMenu1.Visible = False
        '
        'mnufile
        '
        Me.mnufile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnusave, Me.mnuprint, Me.mnuexportexcel, Me.mnudelete, Me.mnuexit})
        Me.mnufile.Name = "mnufile"
        Me.mnufile.Size = New System.Drawing.Size(37, 18)
        Me.mnufile.Text = "File"
        Me.mnufile.Visible = False
        '
        'mnusave
        '
        Me.mnusave.Name = "mnusave"
        Me.mnusave.ShortcutKeyDisplayString = "Ctrl+S"
        Me.mnusave.Size = New System.Drawing.Size(192, 22)
        Me.mnusave.Text = "&Save"
        '
        'mnuprint
        '
        Me.mnuprint.Name = "mnuprint"
        Me.mnuprint.ShortcutKeyDisplayString = "Ctrl+P"
        Me.mnuprint.Size = New System.Drawing.Size(192, 22)
        Me.mnuprint.Text = "&Print"
        '
        'mnuexportexcel
        '
        Me.mnuexportexcel.Name = "mnuexportexcel"
        Me.mnuexportexcel.ShortcutKeyDisplayString = "Ctrl+E"
        Me.mnuexportexcel.Size = New System.Drawing.Size(192, 22)
        Me.mnuexportexcel.Text = "&Export to Excel"
        '
        'mnudelete
        '
        Me.mnudelete.Name = "mnudelete"
        Me.mnudelete.Size = New System.Drawing.Size(192, 22)
        Me.mnudelete.Text = "De&lete"
        '
        'mnuexit
        '
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(192, 22)
        Me.mnuexit.Text = "E&xit"
        '
        'mnuview
        '
        Me.mnuview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu115wjcalculation})
        Me.mnuview.Name = "mnuview"
        Me.mnuview.Size = New System.Drawing.Size(44, 18)
        Me.mnuview.Text = "View"
        Me.mnuview.Visible = False
        '
        'mnu115wjcalculation
        '
        Me.mnu115wjcalculation.Name = "mnu115wjcalculation"
        Me.mnu115wjcalculation.Size = New System.Drawing.Size(212, 22)
        Me.mnu115wjcalculation.Text = "115&WJ Interest Calculation"
        '
        'mnutools
        '
        Me.mnutools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuchngdate})
        Me.mnutools.Name = "mnutools"
        Me.mnutools.Size = New System.Drawing.Size(46, 18)
        Me.mnutools.Text = "Tools"
        Me.mnutools.Visible = False
        '
        'mnuchngdate
        '
        Me.mnuchngdate.Name = "mnuchngdate"
        Me.mnuchngdate.Size = New System.Drawing.Size(167, 22)
        Me.mnuchngdate.Text = "Change &Duedates"
        '
        'mnuforms
        '
        Me.mnuforms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuITR8show, Me.mnuITR8xml, Me.mnuITR8details, Me.mnuform3Bshow, Me.mnuform3Bxml, Me.mnuform3Bdetails, Me.mnuformBA, Me.mnuFormsBA_Eret, Me.mnuchallan, Me.mnuOnlineChallan, Me.mnuWtxChallan, Me.mnuOnlineWtxChallan, Me.mnuForms3CEB_Eret, Me._mnuGSTtables_0, Me._mnuGSTtables_1, Me._mnuGSTtables_2, Me._mnuGSTtables_3})
        Me.mnuforms.Name = "mnuforms"
        Me.mnuforms.Size = New System.Drawing.Size(90, 18)
        Me.mnuforms.Text = "Return Forms"
        Me.mnuforms.Visible = False
        '
        'mnuITR8show
        '
        Me.mnuITR8show.Name = "mnuITR8show"
        Me.mnuITR8show.Size = New System.Drawing.Size(194, 22)
        Me.mnuITR8show.Text = "ITR 8 - &Paper Return"
        '
        'mnuITR8xml
        '
        Me.mnuITR8xml.Name = "mnuITR8xml"
        Me.mnuITR8xml.Size = New System.Drawing.Size(194, 22)
        Me.mnuITR8xml.Text = "ITR 8 - &E Return"
        '
        'mnuITR8details
        '
        Me.mnuITR8details.Name = "mnuITR8details"
        Me.mnuITR8details.Size = New System.Drawing.Size(194, 22)
        Me.mnuITR8details.Text = "ITR 8 - Enter &Details"
        '
        'mnuform3Bshow
        '
        Me.mnuform3Bshow.Name = "mnuform3Bshow"
        Me.mnuform3Bshow.Size = New System.Drawing.Size(194, 22)
        Me.mnuform3Bshow.Text = "Form3B - &Paper Return"
        '
        'mnuform3Bxml
        '
        Me.mnuform3Bxml.Enabled = False
        Me.mnuform3Bxml.Name = "mnuform3Bxml"
        Me.mnuform3Bxml.Size = New System.Drawing.Size(194, 22)
        Me.mnuform3Bxml.Text = "Form3B - &E Return"
        '
        'mnuform3Bdetails
        '
        Me.mnuform3Bdetails.Name = "mnuform3Bdetails"
        Me.mnuform3Bdetails.Size = New System.Drawing.Size(194, 22)
        Me.mnuform3Bdetails.Text = "Form3B - Enter &Details"
        '
        'mnuformBA
        '
        Me.mnuformBA.Name = "mnuformBA"
        Me.mnuformBA.Size = New System.Drawing.Size(194, 22)
        Me.mnuformBA.Text = "Form &BA"
        '
        'mnuFormsBA_Eret
        '
        Me.mnuFormsBA_Eret.Name = "mnuFormsBA_Eret"
        Me.mnuFormsBA_Eret.Size = New System.Drawing.Size(194, 22)
        Me.mnuFormsBA_Eret.Text = "e-Return"
        Me.mnuFormsBA_Eret.Visible = False
        '
        'mnuchallan
        '
        Me.mnuchallan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuselfchallan})
        Me.mnuchallan.Name = "mnuchallan"
        Me.mnuchallan.Size = New System.Drawing.Size(194, 22)
        Me.mnuchallan.Text = "Paper &Challans"
        '
        'mnuselfchallan
        '
        Me.mnuselfchallan.Name = "mnuselfchallan"
        Me.mnuselfchallan.Size = New System.Drawing.Size(175, 22)
        Me.mnuselfchallan.Text = "&Self assessment tax"
        '
        'mnuOnlineChallan
        '
        Me.mnuOnlineChallan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineChallanArray_0})
        Me.mnuOnlineChallan.Name = "mnuOnlineChallan"
        Me.mnuOnlineChallan.Size = New System.Drawing.Size(194, 22)
        Me.mnuOnlineChallan.Text = "E-Challans"
        '
        '_mnuOnlineChallanArray_0
        '
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_0, CType(0, Short))
        Me._mnuOnlineChallanArray_0.Name = "_mnuOnlineChallanArray_0"
        Me._mnuOnlineChallanArray_0.Size = New System.Drawing.Size(175, 22)
        Me._mnuOnlineChallanArray_0.Tag = "E-FBT-SELF-ASSTAX"
        Me._mnuOnlineChallanArray_0.Text = "&Self assessment tax"
        '
        'mnuWtxChallan
        '
        Me.mnuWtxChallan.Name = "mnuWtxChallan"
        Me.mnuWtxChallan.Size = New System.Drawing.Size(194, 22)
        Me.mnuWtxChallan.Text = "Paper &Challan"
        '
        'mnuOnlineWtxChallan
        '
        Me.mnuOnlineWtxChallan.Name = "mnuOnlineWtxChallan"
        Me.mnuOnlineWtxChallan.Size = New System.Drawing.Size(194, 22)
        Me.mnuOnlineWtxChallan.Tag = "E-WELTAX"
        Me.mnuOnlineWtxChallan.Text = "E-Challan"
        '
        'mnuForms3CEB_Eret
        '
        Me.mnuForms3CEB_Eret.Name = "mnuForms3CEB_Eret"
        Me.mnuForms3CEB_Eret.Size = New System.Drawing.Size(194, 22)
        Me.mnuForms3CEB_Eret.Text = "             e-Return"
        '
        '_mnuGSTtables_0
        '
        Me.mnuGSTtables.SetIndex(Me._mnuGSTtables_0, CType(0, Short))
        Me._mnuGSTtables_0.Name = "_mnuGSTtables_0"
        Me._mnuGSTtables_0.Size = New System.Drawing.Size(194, 22)
        Me._mnuGSTtables_0.Tag = "GST_MASTER"
        Me._mnuGSTtables_0.Text = "GST Master"
        Me._mnuGSTtables_0.Visible = False
        '
        '_mnuGSTtables_1
        '
        Me.mnuGSTtables.SetIndex(Me._mnuGSTtables_1, CType(1, Short))
        Me._mnuGSTtables_1.Name = "_mnuGSTtables_1"
        Me._mnuGSTtables_1.Size = New System.Drawing.Size(194, 22)
        Me._mnuGSTtables_1.Tag = "GST_CLIENTINFO"
        Me._mnuGSTtables_1.Text = "GST Client Info"
        Me._mnuGSTtables_1.Visible = False
        '
        '_mnuGSTtables_2
        '
        Me.mnuGSTtables.SetIndex(Me._mnuGSTtables_2, CType(2, Short))
        Me._mnuGSTtables_2.Name = "_mnuGSTtables_2"
        Me._mnuGSTtables_2.Size = New System.Drawing.Size(194, 22)
        Me._mnuGSTtables_2.Tag = "GST_HSN"
        Me._mnuGSTtables_2.Text = "GST HSN"
        Me._mnuGSTtables_2.Visible = False
        '
        '_mnuGSTtables_3
        '
        Me.mnuGSTtables.SetIndex(Me._mnuGSTtables_3, CType(3, Short))
        Me._mnuGSTtables_3.Name = "_mnuGSTtables_3"
        Me._mnuGSTtables_3.Size = New System.Drawing.Size(194, 22)
        Me._mnuGSTtables_3.Tag = "GST_FEB"
        Me._mnuGSTtables_3.Text = "GST Feb Month"
        Me._mnuGSTtables_3.Visible = False
        '
        'mnurightclick
        '
        Me.mnurightclick.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurcinsert, Me.mnurcdelete, Me.mnusepbar, Me.mnurccut, Me.mnurccopy, Me.mnurcpaste, Me.mnuExcelImportRC, Me.mnuRCaddtoex, Me.mnuImportandoverwriteRC})
        Me.mnurightclick.Enabled = False
        Me.mnurightclick.Name = "mnurightclick"
        Me.mnurightclick.Size = New System.Drawing.Size(102, 18)
        Me.mnurightclick.Text = "Rightclickmenu"
        Me.mnurightclick.Visible = False
        '
        'mnurcinsert
        '
        Me.mnurcinsert.Name = "mnurcinsert"
        Me.mnurcinsert.Size = New System.Drawing.Size(278, 22)
        Me.mnurcinsert.Text = "&Insert"
        '
        'mnurcdelete
        '
        Me.mnurcdelete.Name = "mnurcdelete"
        Me.mnurcdelete.Size = New System.Drawing.Size(278, 22)
        Me.mnurcdelete.Text = "&Delete"
        '
        'mnusepbar
        '
        Me.mnusepbar.Name = "mnusepbar"
        Me.mnusepbar.Size = New System.Drawing.Size(275, 6)
        '
        'mnurccut
        '
        Me.mnurccut.Name = "mnurccut"
        Me.mnurccut.Size = New System.Drawing.Size(278, 22)
        Me.mnurccut.Text = "C&ut"
        '
        'mnurccopy
        '
        Me.mnurccopy.Name = "mnurccopy"
        Me.mnurccopy.Size = New System.Drawing.Size(278, 22)
        Me.mnurccopy.Text = "&Copy"
        '
        'mnurcpaste
        '
        Me.mnurcpaste.Name = "mnurcpaste"
        Me.mnurcpaste.Size = New System.Drawing.Size(278, 22)
        Me.mnurcpaste.Text = "&Paste"
        '
        'mnuExcelImportRC
        '
        Me.mnuExcelImportRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwriteRC, Me.mnuImportAddRC})
        Me.mnuExcelImportRC.Name = "mnuExcelImportRC"
        Me.mnuExcelImportRC.Size = New System.Drawing.Size(278, 22)
        Me.mnuExcelImportRC.Text = "Paste from &Excel"
        Me.mnuExcelImportRC.Visible = False
        '
        'mnuImportOverwriteRC
        '
        Me.mnuImportOverwriteRC.Name = "mnuImportOverwriteRC"
        Me.mnuImportOverwriteRC.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportOverwriteRC.Text = "Overwrite"
        '
        'mnuImportAddRC
        '
        Me.mnuImportAddRC.Name = "mnuImportAddRC"
        Me.mnuImportAddRC.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportAddRC.Text = "Add to existing data"
        '
        'mnuRCaddtoex
        '
        Me.mnuRCaddtoex.Name = "mnuRCaddtoex"
        Me.mnuRCaddtoex.Size = New System.Drawing.Size(278, 22)
        Me.mnuRCaddtoex.Tag = "ADDTOEXISTING"
        Me.mnuRCaddtoex.Text = "Paste from Excel - Add to existing data"
        Me.mnuRCaddtoex.Visible = False
        '
        'mnuImportandoverwriteRC
        '
        Me.mnuImportandoverwriteRC.Name = "mnuImportandoverwriteRC"
        Me.mnuImportandoverwriteRC.Size = New System.Drawing.Size(278, 22)
        Me.mnuImportandoverwriteRC.Tag = "OVERWRITE"
        Me.mnuImportandoverwriteRC.Text = "Paste from Excel - Overwrite"
        Me.mnuImportandoverwriteRC.Visible = False
        '
        'del
        '
        Me.del.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.dl})
        Me.del.Name = "del"
        Me.del.Size = New System.Drawing.Size(36, 18)
        Me.del.Text = "Del"
        Me.del.Visible = False
        '
        'dl
        '
        Me.dl.Name = "dl"
        Me.dl.Size = New System.Drawing.Size(155, 22)
        Me.dl.Text = "&Delete Business"
        '
        'mnuconeversion
        '
        Me.mnuconeversion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucon_input, Me.mnucon_output})
        Me.mnuconeversion.Name = "mnuconeversion"
        Me.mnuconeversion.Size = New System.Drawing.Size(88, 18)
        Me.mnuconeversion.Text = "input_output"
        Me.mnuconeversion.Visible = False
        '
        'mnucon_input
        '
        Me.mnucon_input.Name = "mnucon_input"
        Me.mnucon_input.Size = New System.Drawing.Size(153, 22)
        Me.mnucon_input.Text = "convert input"
        '
        'mnucon_output
        '
        Me.mnucon_output.Name = "mnucon_output"
        Me.mnucon_output.Size = New System.Drawing.Size(153, 22)
        Me.mnucon_output.Text = "convert output"
        Me.mnucon_output.Visible = False
        '
        'mnuOther
        '
        Me.mnuOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuRetunstps_0, Me.mnu_gstr2A_data, Me.mnu_gstr2B_data, Me._mnuRetunstps_1, Me._mnuRetunstps_2, Me._mnuRetunstps_3, Me._mnuRetunstps_4, Me._mnuRetunstps_5, Me._mnuRetunstps_6, Me._mnuRetunstps_7, Me._mnuRetunstps_8, Me._mnuRetunstps_9, Me._mnuRetunstps_10, Me._mnuRetunstps_11, Me.mnuOpenpath, Me.mnucpy, Me.mnupst, Me.mnuExcelImportRC1, Me.mnuOtherAddtoex, Me.mnuImportoverwriteother, Me.mnu_convert_input, Me.mnu_convert_output, Me.mnuFilterRC, Me.mnuFilterCurValRC, Me.mnuRemFilterRC, Me.mnusort, Me.mnuRemSort, Me.mnugetsinglename})
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(49, 18)
        Me.mnuOther.Text = "Other"
        Me.mnuOther.Visible = False
        '
        '_mnuRetunstps_0
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_0, CType(0, Short))
        Me._mnuRetunstps_0.Name = "_mnuRetunstps_0"
        Me._mnuRetunstps_0.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_0.Tag = "GETDATAGSTN"
        Me._mnuRetunstps_0.Text = "Download GSTR-2A data"
        Me._mnuRetunstps_0.Visible = False
        '
        'mnu_gstr2A_data
        '
        Me.mnu_gstr2A_data.Name = "mnu_gstr2A_data"
        Me.mnu_gstr2A_data.Size = New System.Drawing.Size(359, 22)
        Me.mnu_gstr2A_data.Tag = "GETDATA2A_ANNUAL"
        Me.mnu_gstr2A_data.Text = "mnu_gstr2A_data"
        Me.mnu_gstr2A_data.Visible = False
        '
        '_mnuRetunstps_1
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_1, CType(1, Short))
        Me._mnuRetunstps_1.Name = "_mnuRetunstps_1"
        Me._mnuRetunstps_1.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_1.Tag = "RECONCILE"
        Me._mnuRetunstps_1.Text = "Reconcile"
        Me._mnuRetunstps_1.Visible = False
        '
        '_mnuRetunstps_2
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_2, CType(2, Short))
        Me._mnuRetunstps_2.Name = "_mnuRetunstps_2"
        Me._mnuRetunstps_2.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_2.Tag = "Prepareonline"
        Me._mnuRetunstps_2.Text = "Prepare Online"
        Me._mnuRetunstps_2.Visible = False
        '
        '_mnuRetunstps_3
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_3, CType(3, Short))
        Me._mnuRetunstps_3.Name = "_mnuRetunstps_3"
        Me._mnuRetunstps_3.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_3.Tag = "SAVE"
        Me._mnuRetunstps_3.Text = "e-Return Upload"
        Me._mnuRetunstps_3.Visible = False
        '
        '_mnuRetunstps_4
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_4, CType(4, Short))
        Me._mnuRetunstps_4.Name = "_mnuRetunstps_4"
        Me._mnuRetunstps_4.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_4.Tag = "SUBMIT"
        Me._mnuRetunstps_4.Text = "Submit"
        Me._mnuRetunstps_4.Visible = False
        '
        '_mnuRetunstps_5
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_5, CType(5, Short))
        Me._mnuRetunstps_5.Name = "_mnuRetunstps_5"
        Me._mnuRetunstps_5.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_5.Tag = "OFFSET_WEB"
        Me._mnuRetunstps_5.Text = "e-Payment"
        Me._mnuRetunstps_5.Visible = False
        '
        '_mnuRetunstps_6
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_6, CType(6, Short))
        Me._mnuRetunstps_6.Name = "_mnuRetunstps_6"
        Me._mnuRetunstps_6.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_6.Tag = "PAYMENT"
        Me._mnuRetunstps_6.Text = "e-Payment"
        Me._mnuRetunstps_6.Visible = False
        '
        '_mnuRetunstps_7
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_7, CType(7, Short))
        Me._mnuRetunstps_7.Name = "_mnuRetunstps_7"
        Me._mnuRetunstps_7.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_7.Tag = "OFFSET_GSP"
        Me._mnuRetunstps_7.Text = "Set-off Liability"
        Me._mnuRetunstps_7.Visible = False
        '
        '_mnuRetunstps_8
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_8, CType(8, Short))
        Me._mnuRetunstps_8.Name = "_mnuRetunstps_8"
        Me._mnuRetunstps_8.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_8.Tag = "OFFSET"
        Me._mnuRetunstps_8.Text = "Set-off Liability"
        Me._mnuRetunstps_8.Visible = False
        '
        '_mnuRetunstps_9
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_9, CType(9, Short))
        Me._mnuRetunstps_9.Name = "_mnuRetunstps_9"
        Me._mnuRetunstps_9.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_9.Tag = "FILE"
        Me._mnuRetunstps_9.Text = "File"
        Me._mnuRetunstps_9.Visible = False
        '
        '_mnuRetunstps_10
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_10, CType(10, Short))
        Me._mnuRetunstps_10.Name = "_mnuRetunstps_10"
        Me._mnuRetunstps_10.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_10.Tag = "2BGETDATAGSTN"
        Me._mnuRetunstps_10.Text = "                                                         -  GSTR-2B"
        Me._mnuRetunstps_10.Visible = False
        '
        '_mnuRetunstps_11
        '
        Me.mnuRetunstps.SetIndex(Me._mnuRetunstps_11, CType(11, Short))
        Me._mnuRetunstps_11.Name = "_mnuRetunstps_11"
        Me._mnuRetunstps_11.Size = New System.Drawing.Size(359, 22)
        Me._mnuRetunstps_11.Tag = "2BQRTR_GETDATAGSTN"
        Me._mnuRetunstps_11.Text = "                                                         -  GSTR-2B (quarterly)"
        Me._mnuRetunstps_11.Visible = False
        '
        'mnuOpenpath
        '
        Me.mnuOpenpath.Name = "mnuOpenpath"
        Me.mnuOpenpath.Size = New System.Drawing.Size(359, 22)
        Me.mnuOpenpath.Text = "Open File/Folder"
        '
        'mnucpy
        '
        Me.mnucpy.Enabled = False
        Me.mnucpy.Name = "mnucpy"
        Me.mnucpy.Size = New System.Drawing.Size(359, 22)
        Me.mnucpy.Text = "Copy"
        '
        'mnupst
        '
        Me.mnupst.Enabled = False
        Me.mnupst.Name = "mnupst"
        Me.mnupst.Size = New System.Drawing.Size(359, 22)
        Me.mnupst.Text = "Paste"
        '
        'mnuExcelImportRC1
        '
        Me.mnuExcelImportRC1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwriteRC1, Me.mnuImportAddRC1})
        Me.mnuExcelImportRC1.Name = "mnuExcelImportRC1"
        Me.mnuExcelImportRC1.Size = New System.Drawing.Size(359, 22)
        Me.mnuExcelImportRC1.Text = "Paste from &Excel"
        Me.mnuExcelImportRC1.Visible = False
        '
        'mnuImportOverwriteRC1
        '
        Me.mnuImportOverwriteRC1.Name = "mnuImportOverwriteRC1"
        Me.mnuImportOverwriteRC1.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportOverwriteRC1.Text = "Overwrite"
        '
        'mnuImportAddRC1
        '
        Me.mnuImportAddRC1.Name = "mnuImportAddRC1"
        Me.mnuImportAddRC1.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportAddRC1.Text = "Add to existing data"
        '
        'mnuOtherAddtoex
        '
        Me.mnuOtherAddtoex.Name = "mnuOtherAddtoex"
        Me.mnuOtherAddtoex.Size = New System.Drawing.Size(359, 22)
        Me.mnuOtherAddtoex.Tag = "ADDTOEXISTING"
        Me.mnuOtherAddtoex.Text = "Paste from Excel - Add to existing data"
        Me.mnuOtherAddtoex.Visible = False
        '
        'mnuImportoverwriteother
        '
        Me.mnuImportoverwriteother.Name = "mnuImportoverwriteother"
        Me.mnuImportoverwriteother.Size = New System.Drawing.Size(359, 22)
        Me.mnuImportoverwriteother.Tag = "OVERWRITE"
        Me.mnuImportoverwriteother.Text = "Paste from Excel - Overwrite"
        Me.mnuImportoverwriteother.Visible = False
        '
        'mnu_convert_input
        '
        Me.mnu_convert_input.Name = "mnu_convert_input"
        Me.mnu_convert_input.Size = New System.Drawing.Size(359, 22)
        Me.mnu_convert_input.Text = "Convert to input"
        '
        'mnu_convert_output
        '
        Me.mnu_convert_output.Name = "mnu_convert_output"
        Me.mnu_convert_output.Size = New System.Drawing.Size(359, 22)
        Me.mnu_convert_output.Text = "Convert to output"
        '
        'mnuFilterRC
        '
        Me.mnuFilterRC.Name = "mnuFilterRC"
        Me.mnuFilterRC.Size = New System.Drawing.Size(359, 22)
        Me.mnuFilterRC.Text = "&Filter"
        Me.mnuFilterRC.Visible = False
        '
        'mnuFilterCurValRC
        '
        Me.mnuFilterCurValRC.Name = "mnuFilterCurValRC"
        Me.mnuFilterCurValRC.Size = New System.Drawing.Size(359, 22)
        Me.mnuFilterCurValRC.Text = "Filter for"
        Me.mnuFilterCurValRC.Visible = False
        '
        'mnuRemFilterRC
        '
        Me.mnuRemFilterRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFilterAllRC, Me.mnuFilterCurRC})
        Me.mnuRemFilterRC.Name = "mnuRemFilterRC"
        Me.mnuRemFilterRC.Size = New System.Drawing.Size(359, 22)
        Me.mnuRemFilterRC.Text = "Remove Filter"
        Me.mnuRemFilterRC.Visible = False
        '
        'mnuFilterAllRC
        '
        Me.mnuFilterAllRC.Name = "mnuFilterAllRC"
        Me.mnuFilterAllRC.Size = New System.Drawing.Size(160, 22)
        Me.mnuFilterAllRC.Text = "All"
        '
        'mnuFilterCurRC
        '
        Me.mnuFilterCurRC.Name = "mnuFilterCurRC"
        Me.mnuFilterCurRC.Size = New System.Drawing.Size(160, 22)
        Me.mnuFilterCurRC.Text = "Current Column"
        '
        'mnusort
        '
        Me.mnusort.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSortAsc, Me.mnusortdesc})
        Me.mnusort.Name = "mnusort"
        Me.mnusort.Size = New System.Drawing.Size(359, 22)
        Me.mnusort.Text = "Sort"
        Me.mnusort.Visible = False
        '
        'mnuSortAsc
        '
        Me.mnuSortAsc.Name = "mnuSortAsc"
        Me.mnuSortAsc.Size = New System.Drawing.Size(136, 22)
        Me.mnuSortAsc.Text = "Ascending"
        '
        'mnusortdesc
        '
        Me.mnusortdesc.Name = "mnusortdesc"
        Me.mnusortdesc.Size = New System.Drawing.Size(136, 22)
        Me.mnusortdesc.Text = "Descending"
        '
        'mnuRemSort
        '
        Me.mnuRemSort.Name = "mnuRemSort"
        Me.mnuRemSort.Size = New System.Drawing.Size(359, 22)
        Me.mnuRemSort.Text = "Remove Sort"
        Me.mnuRemSort.Visible = False
        '
        'mnugetsinglename
        '
        Me.mnugetsinglename.Name = "mnugetsinglename"
        Me.mnugetsinglename.Size = New System.Drawing.Size(359, 22)
        Me.mnugetsinglename.Text = "Get Assessee Name"
        Me.mnugetsinglename.Visible = False
        '
        'mnuMisc
        '
        Me.mnuMisc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnumiscsub_0, Me._mnumiscsub_1})
        Me.mnuMisc.Name = "mnuMisc"
        Me.mnuMisc.Size = New System.Drawing.Size(44, 18)
        Me.mnuMisc.Text = "Misc"
        Me.mnuMisc.Visible = False
        '
        '_mnumiscsub_0
        '
        Me.mnumiscsub.SetIndex(Me._mnumiscsub_0, CType(0, Short))
        Me._mnumiscsub_0.Name = "_mnumiscsub_0"
        Me._mnumiscsub_0.Size = New System.Drawing.Size(131, 22)
        Me._mnumiscsub_0.Tag = "WEALTHTAX"
        Me._mnumiscsub_0.Text = "Wealth Tax"
        '
        '_mnumiscsub_1
        '
        Me.mnumiscsub.SetIndex(Me._mnumiscsub_1, CType(1, Short))
        Me._mnumiscsub_1.Name = "_mnumiscsub_1"
        Me._mnumiscsub_1.Size = New System.Drawing.Size(131, 22)
        Me._mnumiscsub_1.Tag = "CREATEBILLS"
        Me._mnumiscsub_1.Text = "Create Bill"
        '
        'mnuSwXlImport
        '
        Me.mnuSwXlImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexprtonlydata, Me.mnuexportformat, Me.mnuImportData, Me.mnuSWpasteaddex, Me.mnuImportoverwriteSW})
        Me.mnuSwXlImport.Name = "mnuSwXlImport"
        Me.mnuSwXlImport.Size = New System.Drawing.Size(85, 18)
        Me.mnuSwXlImport.Text = "Excel Import"
        Me.mnuSwXlImport.Visible = False
        '
        'mnuexprtonlydata
        '
        Me.mnuexprtonlydata.Name = "mnuexprtonlydata"
        Me.mnuexprtonlydata.Size = New System.Drawing.Size(278, 22)
        Me.mnuexprtonlydata.Tag = "EXPRT_ONLY_DATA"
        Me.mnuexprtonlydata.Text = "Export data only"
        Me.mnuexprtonlydata.Visible = False
        '
        'mnuexportformat
        '
        Me.mnuexportformat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportWithData, Me.mnuExportWithoutData})
        Me.mnuexportformat.Name = "mnuexportformat"
        Me.mnuexportformat.Size = New System.Drawing.Size(278, 22)
        Me.mnuexportformat.Text = "Export format"
        '
        'mnuExportWithData
        '
        Me.mnuExportWithData.Name = "mnuExportWithData"
        Me.mnuExportWithData.Size = New System.Drawing.Size(143, 22)
        Me.mnuExportWithData.Text = "With data"
        '
        'mnuExportWithoutData
        '
        Me.mnuExportWithoutData.Name = "mnuExportWithoutData"
        Me.mnuExportWithoutData.Size = New System.Drawing.Size(143, 22)
        Me.mnuExportWithoutData.Text = "Without data"
        '
        'mnuImportData
        '
        Me.mnuImportData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwrite, Me.mnuImportAdd})
        Me.mnuImportData.Name = "mnuImportData"
        Me.mnuImportData.Size = New System.Drawing.Size(278, 22)
        Me.mnuImportData.Text = "Paste from Excel"
        '
        'mnuImportOverwrite
        '
        Me.mnuImportOverwrite.Name = "mnuImportOverwrite"
        Me.mnuImportOverwrite.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportOverwrite.Text = "Overwrite"
        '
        'mnuImportAdd
        '
        Me.mnuImportAdd.Name = "mnuImportAdd"
        Me.mnuImportAdd.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportAdd.Text = "Add to existing data"
        '
        'mnuSWpasteaddex
        '
        Me.mnuSWpasteaddex.Name = "mnuSWpasteaddex"
        Me.mnuSWpasteaddex.Size = New System.Drawing.Size(278, 22)
        Me.mnuSWpasteaddex.Tag = "ADDTOEXISTING"
        Me.mnuSWpasteaddex.Text = "Paste from Excel - Add to existing data"
        Me.mnuSWpasteaddex.Visible = False
        '
        'mnuImportoverwriteSW
        '
        Me.mnuImportoverwriteSW.Name = "mnuImportoverwriteSW"
        Me.mnuImportoverwriteSW.Size = New System.Drawing.Size(278, 22)
        Me.mnuImportoverwriteSW.Tag = "OVERWRITE"
        Me.mnuImportoverwriteSW.Text = "Paste from Excel - Overwrite"
        Me.mnuImportoverwriteSW.Visible = False
        '
        'mnuGSTereturn
        '
        Me.mnuGSTereturn.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTereturn_0, Me._mnusubGSTereturn_1, Me._mnusubGSTereturn_2, Me._mnusubGSTereturn_3, Me._mnusubGSTereturn_4, Me._mnusubGSTereturn_5, Me._mnusubGSTereturn_6, Me._mnusubGSTereturn_7, Me._mnusubGSTereturn_8})
        Me.mnuGSTereturn.Name = "mnuGSTereturn"
        Me.mnuGSTereturn.Size = New System.Drawing.Size(70, 18)
        Me.mnuGSTereturn.Text = "GSTreturn"
        Me.mnuGSTereturn.Visible = False
        '
        '_mnusubGSTereturn_0
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_0, CType(0, Short))
        Me._mnusubGSTereturn_0.Name = "_mnusubGSTereturn_0"
        Me._mnusubGSTereturn_0.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_0.Text = "GSTR-1"
        '
        '_mnusubGSTereturn_1
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_1, CType(1, Short))
        Me._mnusubGSTereturn_1.Name = "_mnusubGSTereturn_1"
        Me._mnusubGSTereturn_1.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_1.Text = "GSTR-2/2A"
        Me._mnusubGSTereturn_1.Visible = False
        '
        '_mnusubGSTereturn_2
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_2, CType(2, Short))
        Me._mnusubGSTereturn_2.Name = "_mnusubGSTereturn_2"
        Me._mnusubGSTereturn_2.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_2.Text = "GSTR-3"
        Me._mnusubGSTereturn_2.Visible = False
        '
        '_mnusubGSTereturn_3
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_3, CType(3, Short))
        Me._mnusubGSTereturn_3.Name = "_mnusubGSTereturn_3"
        Me._mnusubGSTereturn_3.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_3.Text = "GSTR-4"
        Me._mnusubGSTereturn_3.Visible = False
        '
        '_mnusubGSTereturn_4
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_4, CType(4, Short))
        Me._mnusubGSTereturn_4.Name = "_mnusubGSTereturn_4"
        Me._mnusubGSTereturn_4.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_4.Text = "GSTR-5"
        Me._mnusubGSTereturn_4.Visible = False
        '
        '_mnusubGSTereturn_5
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_5, CType(5, Short))
        Me._mnusubGSTereturn_5.Name = "_mnusubGSTereturn_5"
        Me._mnusubGSTereturn_5.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_5.Text = "GSTR-6"
        Me._mnusubGSTereturn_5.Visible = False
        '
        '_mnusubGSTereturn_6
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_6, CType(6, Short))
        Me._mnusubGSTereturn_6.Name = "_mnusubGSTereturn_6"
        Me._mnusubGSTereturn_6.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_6.Text = "GSTR-7"
        Me._mnusubGSTereturn_6.Visible = False
        '
        '_mnusubGSTereturn_7
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_7, CType(7, Short))
        Me._mnusubGSTereturn_7.Name = "_mnusubGSTereturn_7"
        Me._mnusubGSTereturn_7.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_7.Text = "GSTR-8"
        Me._mnusubGSTereturn_7.Visible = False
        '
        '_mnusubGSTereturn_8
        '
        Me.mnusubGSTereturn.SetIndex(Me._mnusubGSTereturn_8, CType(8, Short))
        Me._mnusubGSTereturn_8.Name = "_mnusubGSTereturn_8"
        Me._mnusubGSTereturn_8.Size = New System.Drawing.Size(131, 22)
        Me._mnusubGSTereturn_8.Text = "GSTR-3B"
        Me._mnusubGSTereturn_8.Visible = False
        '
        'mnuGSTXlExpt
        '
        Me.mnuGSTXlExpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubXlExpt_0, Me._mnusubXlExpt_1, Me._mnusubXlExpt_2, Me._mnusubXlExpt_3})
        Me.mnuGSTXlExpt.Enabled = False
        Me.mnuGSTXlExpt.Name = "mnuGSTXlExpt"
        Me.mnuGSTXlExpt.Size = New System.Drawing.Size(85, 18)
        Me.mnuGSTXlExpt.Text = "Excel Import"
        Me.mnuGSTXlExpt.Visible = False
        '
        '_mnusubXlExpt_0
        '
        Me._mnusubXlExpt_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTXlXptData_0, Me._mnuGSTXlXptData_1, Me._mnuGSTXlXptData_2})
        Me.mnusubXlExpt.SetIndex(Me._mnusubXlExpt_0, CType(0, Short))
        Me._mnusubXlExpt_0.Name = "_mnusubXlExpt_0"
        Me._mnusubXlExpt_0.Size = New System.Drawing.Size(278, 22)
        Me._mnusubXlExpt_0.Tag = "EXPORT"
        Me._mnusubXlExpt_0.Text = "Export format"
        '
        '_mnuGSTXlXptData_0
        '
        Me.mnuGSTXlXptData.SetIndex(Me._mnuGSTXlXptData_0, CType(0, Short))
        Me._mnuGSTXlXptData_0.Name = "_mnuGSTXlXptData_0"
        Me._mnuGSTXlXptData_0.Size = New System.Drawing.Size(143, 22)
        Me._mnuGSTXlXptData_0.Tag = "GSTWITHDATA"
        Me._mnuGSTXlXptData_0.Text = "with data"
        '
        '_mnuGSTXlXptData_1
        '
        Me._mnuGSTXlXptData_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTXlXptwithoutData_0, Me._mnuGSTXlXptwithoutData_1})
        Me.mnuGSTXlXptData.SetIndex(Me._mnuGSTXlXptData_1, CType(1, Short))
        Me._mnuGSTXlXptData_1.Name = "_mnuGSTXlXptData_1"
        Me._mnuGSTXlXptData_1.Size = New System.Drawing.Size(143, 22)
        Me._mnuGSTXlXptData_1.Tag = "GSTWITHOUTDATA"
        Me._mnuGSTXlXptData_1.Text = "without data"
        '
        '_mnuGSTXlXptwithoutData_0
        '
        Me.mnuGSTXlXptwithoutData.SetIndex(Me._mnuGSTXlXptwithoutData_0, CType(0, Short))
        Me._mnuGSTXlXptwithoutData_0.Name = "_mnuGSTXlXptwithoutData_0"
        Me._mnuGSTXlXptwithoutData_0.Size = New System.Drawing.Size(219, 22)
        Me._mnuGSTXlXptwithoutData_0.Tag = "GSTWITHOUTDATAALL"
        Me._mnuGSTXlXptwithoutData_0.Text = "separate sheets (table-wise)"
        '
        '_mnuGSTXlXptwithoutData_1
        '
        Me.mnuGSTXlXptwithoutData.SetIndex(Me._mnuGSTXlXptwithoutData_1, CType(1, Short))
        Me._mnuGSTXlXptwithoutData_1.Name = "_mnuGSTXlXptwithoutData_1"
        Me._mnuGSTXlXptwithoutData_1.Size = New System.Drawing.Size(219, 22)
        Me._mnuGSTXlXptwithoutData_1.Tag = "GSTWITHOUTDATATALLY"
        Me._mnuGSTXlXptwithoutData_1.Text = "combined"
        '
        '_mnuGSTXlXptData_2
        '
        Me.mnuGSTXlXptData.SetIndex(Me._mnuGSTXlXptData_2, CType(2, Short))
        Me._mnuGSTXlXptData_2.Name = "_mnuGSTXlXptData_2"
        Me._mnuGSTXlXptData_2.Size = New System.Drawing.Size(143, 22)
        Me._mnuGSTXlXptData_2.Tag = "GSTWITHOUTDATA2"
        Me._mnuGSTXlXptData_2.Text = "Without data"
        '
        '_mnusubXlExpt_1
        '
        Me._mnusubXlExpt_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTimport_0, Me._mnuGSTimport_1})
        Me.mnusubXlExpt.SetIndex(Me._mnusubXlExpt_1, CType(1, Short))
        Me._mnusubXlExpt_1.Name = "_mnusubXlExpt_1"
        Me._mnusubXlExpt_1.Size = New System.Drawing.Size(278, 22)
        Me._mnusubXlExpt_1.Tag = "IMPORT"
        Me._mnusubXlExpt_1.Text = "Paste from Excel"
        '
        '_mnuGSTimport_0
        '
        Me.mnuGSTimport.SetIndex(Me._mnuGSTimport_0, CType(0, Short))
        Me._mnuGSTimport_0.Name = "_mnuGSTimport_0"
        Me._mnuGSTimport_0.Size = New System.Drawing.Size(180, 22)
        Me._mnuGSTimport_0.Tag = "OVERWRITE"
        Me._mnuGSTimport_0.Text = "Overwrite"
        '
        '_mnuGSTimport_1
        '
        Me.mnuGSTimport.SetIndex(Me._mnuGSTimport_1, CType(1, Short))
        Me._mnuGSTimport_1.Name = "_mnuGSTimport_1"
        Me._mnuGSTimport_1.Size = New System.Drawing.Size(180, 22)
        Me._mnuGSTimport_1.Tag = "APPEND"
        Me._mnuGSTimport_1.Text = "Add to existing data"
        '
        '_mnusubXlExpt_2
        '
        Me.mnusubXlExpt.SetIndex(Me._mnusubXlExpt_2, CType(2, Short))
        Me._mnusubXlExpt_2.Name = "_mnusubXlExpt_2"
        Me._mnusubXlExpt_2.Size = New System.Drawing.Size(278, 22)
        Me._mnusubXlExpt_2.Tag = "ADDTOEXISTING"
        Me._mnusubXlExpt_2.Text = "Paste from Excel - Add to existing data"
        Me._mnusubXlExpt_2.Visible = False
        '
        '_mnusubXlExpt_3
        '
        Me.mnusubXlExpt.SetIndex(Me._mnusubXlExpt_3, CType(3, Short))
        Me._mnusubXlExpt_3.Name = "_mnusubXlExpt_3"
        Me._mnusubXlExpt_3.Size = New System.Drawing.Size(278, 22)
        Me._mnusubXlExpt_3.Tag = "OVERWRITE"
        Me._mnusubXlExpt_3.Text = "Paste from Excel - Overwrite"
        Me._mnusubXlExpt_3.Visible = False
        '
        'mnuGstJsonReq
        '
        Me.mnuGstJsonReq.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTJson_0, Me._mnusubGSTJson_1, Me._mnusubGSTJson_2, Me._mnusubGSTJson_3, Me._mnusubGSTJson_4, Me._mnusubGSTJson_5, Me._mnusubGSTJson_6, Me._mnusubGSTJson_7, Me._mnusubGSTJson_8, Me._mnusubGSTJson_9})
        Me.mnuGstJsonReq.Name = "mnuGstJsonReq"
        Me.mnuGstJsonReq.Size = New System.Drawing.Size(154, 18)
        Me.mnuGstJsonReq.Text = "JSON Request and import"
        Me.mnuGstJsonReq.Visible = False
        '
        '_mnusubGSTJson_0
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_0, CType(0, Short))
        Me._mnusubGSTJson_0.Name = "_mnusubGSTJson_0"
        Me._mnusubGSTJson_0.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_0.Tag = "JSONBRWSE_RPT"
        Me._mnusubGSTJson_0.Text = "Download data - MS Word"
        '
        '_mnusubGSTJson_1
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_1, CType(1, Short))
        Me._mnusubGSTJson_1.Name = "_mnusubGSTJson_1"
        Me._mnusubGSTJson_1.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_1.Tag = "DOWNLDANDIMPORT"
        Me._mnusubGSTJson_1.Text = "                            - Import to software"
        '
        '_mnusubGSTJson_2
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_2, CType(2, Short))
        Me._mnusubGSTJson_2.Name = "_mnusubGSTJson_2"
        Me._mnusubGSTJson_2.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_2.Tag = "2BGETDATAGSTN"
        Me._mnusubGSTJson_2.Text = "                                                         -  GSTR-2B"
        Me._mnusubGSTJson_2.Visible = False
        '
        '_mnusubGSTJson_3
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_3, CType(3, Short))
        Me._mnusubGSTJson_3.Name = "_mnusubGSTJson_3"
        Me._mnusubGSTJson_3.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_3.Tag = "2BQRTR_GETDATAGSTN"
        Me._mnusubGSTJson_3.Text = "                                                         -  GSTR-2B (quarterly)"
        Me._mnusubGSTJson_3.Visible = False
        '
        '_mnusubGSTJson_4
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_4, CType(4, Short))
        Me._mnusubGSTJson_4.Name = "_mnusubGSTJson_4"
        Me._mnusubGSTJson_4.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_4.Tag = "BROWSEANDIMPORT"
        Me._mnusubGSTJson_4.Text = "Import JSON file"
        Me._mnusubGSTJson_4.Visible = False
        '
        '_mnusubGSTJson_5
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_5, CType(5, Short))
        Me._mnusubGSTJson_5.Name = "_mnusubGSTJson_5"
        Me._mnusubGSTJson_5.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_5.Tag = "4AGET_PAPRRTN"
        Me._mnusubGSTJson_5.Text = "Download GSTR-4A data - MS word"
        Me._mnusubGSTJson_5.Visible = False
        '
        '_mnusubGSTJson_6
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_6, CType(6, Short))
        Me._mnusubGSTJson_6.Name = "_mnusubGSTJson_6"
        Me._mnusubGSTJson_6.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_6.Tag = "4AGETDATAGSTN"
        Me._mnusubGSTJson_6.Text = "                                              - Import to software"
        Me._mnusubGSTJson_6.Visible = False
        '
        '_mnusubGSTJson_7
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_7, CType(7, Short))
        Me._mnusubGSTJson_7.Name = "_mnusubGSTJson_7"
        Me._mnusubGSTJson_7.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_7.Tag = "4ABROWSEANDIMPORT"
        Me._mnusubGSTJson_7.Text = " Browse and Import"
        Me._mnusubGSTJson_7.Visible = False
        '
        '_mnusubGSTJson_8
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_8, CType(8, Short))
        Me._mnusubGSTJson_8.Name = "_mnusubGSTJson_8"
        Me._mnusubGSTJson_8.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_8.Text = "Browse and Import - MS Word"
        Me._mnusubGSTJson_8.Visible = False
        '
        '_mnusubGSTJson_9
        '
        Me.mnusubGSTJson.SetIndex(Me._mnusubGSTJson_9, CType(9, Short))
        Me._mnusubGSTJson_9.Name = "_mnusubGSTJson_9"
        Me._mnusubGSTJson_9.Size = New System.Drawing.Size(359, 22)
        Me._mnusubGSTJson_9.Tag = "2BBROWSEANDIMPORT"
        Me._mnusubGSTJson_9.Text = "Browse and Import - GSTR-2B"
        Me._mnusubGSTJson_9.Visible = False
        '
        'mnutallyimpmain
        '
        Me.mnutallyimpmain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutallymainimp_0, Me._mnutallymainimp_1, Me._mnutallymainimp_2})
        Me.mnutallyimpmain.Name = "mnutallyimpmain"
        Me.mnutallyimpmain.Size = New System.Drawing.Size(81, 18)
        Me.mnutallyimpmain.Text = "Tally Import"
        Me.mnutallyimpmain.Visible = False
        '
        '_mnutallymainimp_0
        '
        Me._mnutallymainimp_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutallyimp_0, Me._mnutallyimp_1})
        Me.mnutallymainimp.SetIndex(Me._mnutallymainimp_0, CType(0, Short))
        Me._mnutallymainimp_0.Name = "_mnutallymainimp_0"
        Me._mnutallymainimp_0.Size = New System.Drawing.Size(184, 22)
        Me._mnutallymainimp_0.Tag = "TALLY_GSTR_SALES"
        Me._mnutallymainimp_0.Text = "GSTR-1 (Sales)"
        '
        '_mnutallyimp_0
        '
        Me.mnutallyimp.SetIndex(Me._mnutallyimp_0, CType(0, Short))
        Me._mnutallyimp_0.Name = "_mnutallyimp_0"
        Me._mnutallyimp_0.Size = New System.Drawing.Size(277, 22)
        Me._mnutallyimp_0.Tag = "EXTRACT_TALLY"
        Me._mnutallyimp_0.Text = "Step 1 - Get data from Tally"
        '
        '_mnutallyimp_1
        '
        Me.mnutallyimp.SetIndex(Me._mnutallyimp_1, CType(1, Short))
        Me._mnutallyimp_1.Name = "_mnutallyimp_1"
        Me._mnutallyimp_1.Size = New System.Drawing.Size(277, 22)
        Me._mnutallyimp_1.Tag = "IMPORT_TO_SOFTWARE"
        Me._mnutallyimp_1.Text = "Step 2 - Import to software - Overwrite"
        '
        '_mnutallymainimp_1
        '
        Me._mnutallymainimp_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutallyimpPurchases_0, Me._mnutallyimpPurchases_1})
        Me.mnutallymainimp.SetIndex(Me._mnutallymainimp_1, CType(1, Short))
        Me._mnutallymainimp_1.Name = "_mnutallymainimp_1"
        Me._mnutallymainimp_1.Size = New System.Drawing.Size(184, 22)
        Me._mnutallymainimp_1.Tag = "TALLY_GSTR2_PURCHASE"
        Me._mnutallymainimp_1.Text = "GSTR-2A (Purchases)"
        '
        '_mnutallyimpPurchases_0
        '
        Me.mnutallyimpPurchases.SetIndex(Me._mnutallyimpPurchases_0, CType(0, Short))
        Me._mnutallyimpPurchases_0.Name = "_mnutallyimpPurchases_0"
        Me._mnutallyimpPurchases_0.Size = New System.Drawing.Size(277, 22)
        Me._mnutallyimpPurchases_0.Tag = "PURCHASESIMP_STEP1"
        Me._mnutallyimpPurchases_0.Text = "Step 1 - Get data from Tally"
        '
        '_mnutallyimpPurchases_1
        '
        Me.mnutallyimpPurchases.SetIndex(Me._mnutallyimpPurchases_1, CType(1, Short))
        Me._mnutallyimpPurchases_1.Name = "_mnutallyimpPurchases_1"
        Me._mnutallyimpPurchases_1.Size = New System.Drawing.Size(277, 22)
        Me._mnutallyimpPurchases_1.Tag = "PURCHASESIMPEXCEL"
        Me._mnutallyimpPurchases_1.Text = "Step 2 - Import to software - Overwrite"
        '
        '_mnutallymainimp_2
        '
        Me.mnutallymainimp.SetIndex(Me._mnutallymainimp_2, CType(2, Short))
        Me._mnutallymainimp_2.Name = "_mnutallymainimp_2"
        Me._mnutallymainimp_2.Size = New System.Drawing.Size(184, 22)
        Me._mnutallymainimp_2.Tag = "TALLYIMP_HELP"
        Me._mnutallymainimp_2.Text = "Help"
        '
        'mnutallyimpmainannual
        '
        Me.mnutallyimpmainannual.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutallymainimpannual_1, Me._mnutallymainimpannual_2, Me._mnutallymainimpannual_3})
        Me.mnutallyimpmainannual.Name = "mnutallyimpmainannual"
        Me.mnutallyimpmainannual.Size = New System.Drawing.Size(101, 18)
        Me.mnutallyimpmainannual.Text = "Tally Import"
        '
        '_mnutallyimpannual_0
        '
        Me._mnutallyimpannual_0.Name = "_mnutallyimpannual_0"
        Me._mnutallyimpannual_0.Size = New System.Drawing.Size(336, 24)
        Me._mnutallyimpannual_0.Tag = "EXTRACT_TALLY"
        Me._mnutallyimpannual_0.Text = "Step 1 - Get data from Tally"
        '
        '_mnutallyimpannual_1
        '
        Me._mnutallyimpannual_1.Name = "_mnutallyimpannual_1"
        Me._mnutallyimpannual_1.Size = New System.Drawing.Size(336, 24)
        Me._mnutallyimpannual_1.Tag = "IMPORT_TO_SOFTWARE"
        Me._mnutallyimpannual_1.Text = "Step 2 - Import to software - Overwrite"
        '
        '_mnutallymainimpannual_1
        '
        Me._mnutallymainimpannual_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutallyPurchases_0, Me._mnutallyPurchases_1})
        Me._mnutallymainimpannual_1.Name = "_mnutallymainimpannual_1"
        Me._mnutallymainimpannual_1.Size = New System.Drawing.Size(226, 24)
        Me._mnutallymainimpannual_1.Tag = "TALLY_GSTR2_PURCHASE"
        Me._mnutallymainimpannual_1.Text = "Purchases - GSTR-2A"
        '
        '_mnutallyPurchases_0
        '
        Me._mnutallyPurchases_0.Name = "_mnutallyPurchases_0"
        Me._mnutallyPurchases_0.Size = New System.Drawing.Size(336, 24)
        Me._mnutallyPurchases_0.Tag = "PURCHASESIMP_STEP1"
        Me._mnutallyPurchases_0.Text = "Step 1 - Get data from Tally"
        '
        '_mnutallyPurchases_1
        '
        Me._mnutallyPurchases_1.Name = "_mnutallyPurchases_1"
        Me._mnutallyPurchases_1.Size = New System.Drawing.Size(336, 24)
        Me._mnutallyPurchases_1.Tag = "PURCHASESIMPEXCEL"
        Me._mnutallyPurchases_1.Text = "Step 2 - Import to software - Overwrite"
        '
        '_mnutallymainimpannual_2
        '
        Me._mnutallymainimpannual_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutally2BPurchases_0, Me._mnutally2BPurchases_1})
        Me._mnutallymainimpannual_2.Name = "_mnutallymainimpannual_2"
        Me._mnutallymainimpannual_2.Size = New System.Drawing.Size(226, 24)
        Me._mnutallymainimpannual_2.Tag = "TALLY_GSTR2B"
        Me._mnutallymainimpannual_2.Text = "                    -GSTR -2B"
        '
        '_mnutally2BPurchases_0
        '
        Me._mnutally2BPurchases_0.Name = "_mnutally2BPurchases_0"
        Me._mnutally2BPurchases_0.Size = New System.Drawing.Size(336, 24)
        Me._mnutally2BPurchases_0.Tag = "PURCHASESIMP_STEP1"
        Me._mnutally2BPurchases_0.Text = "Step 1 - Get data from Tally"
        '
        '_mnutally2BPurchases_1
        '
        Me._mnutally2BPurchases_1.Name = "_mnutally2BPurchases_1"
        Me._mnutally2BPurchases_1.Size = New System.Drawing.Size(336, 24)
        Me._mnutally2BPurchases_1.Tag = "PURCHASESIMPEXCEL"
        Me._mnutally2BPurchases_1.Text = "Step 2 - Import to software - Overwrite"
        '
        '_mnutallymainimpannual_3
        '
        Me._mnutallymainimpannual_3.Name = "_mnutallymainimpannual_3"
        Me._mnutallymainimpannual_3.Size = New System.Drawing.Size(226, 24)
        Me._mnutallymainimpannual_3.Tag = "TALLYIMP_HELP"
        Me._mnutallymainimpannual_3.Text = "Help"
        '
        'fragstbetaedit
        '
        Me.fragstbetaedit.BackColor = System.Drawing.SystemColors.Control
        Me.fragstbetaedit.Controls.Add(Me.lblgstedit)
        Me.fragstbetaedit.Cursor = System.Windows.Forms.Cursors.Default
        Me.fragstbetaedit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fragstbetaedit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fragstbetaedit.Location = New System.Drawing.Point(344, 171)
        Me.fragstbetaedit.Name = "fragstbetaedit"
        Me.fragstbetaedit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fragstbetaedit.Size = New System.Drawing.Size(81, 31)
        Me.fragstbetaedit.TabIndex = 72
        Me.fragstbetaedit.Visible = False
        '
        'lblgstedit
        '
        Me.lblgstedit.AutoSize = True
        Me.lblgstedit.BackColor = System.Drawing.Color.Transparent
        Me.lblgstedit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgstedit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgstedit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblgstedit.Location = New System.Drawing.Point(0, 0)
        Me.lblgstedit.Name = "lblgstedit"
        Me.lblgstedit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgstedit.Size = New System.Drawing.Size(146, 16)
        Me.lblgstedit.TabIndex = 73
        Me.lblgstedit.Text = "Edited in beta version"
        '
        'Fralstfbt
        '
        Me.Fralstfbt.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Fralstfbt.Controls.Add(Me.cmbokbutton)
        Me.Fralstfbt.Controls.Add(Me.ShapeContainer1)
        Me.Fralstfbt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fralstfbt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fralstfbt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fralstfbt.Location = New System.Drawing.Point(0, 22)
        Me.Fralstfbt.Name = "Fralstfbt"
        Me.Fralstfbt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fralstfbt.Size = New System.Drawing.Size(185, 68)
        Me.Fralstfbt.TabIndex = 74
        Me.Fralstfbt.Visible = False
        '
        'cmbokbutton
        '
        Me.cmbokbutton.BackColor = System.Drawing.Color.White
        Me.cmbokbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbokbutton.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmbokbutton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbokbutton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbokbutton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbokbutton.Location = New System.Drawing.Point(24, 7)
        Me.cmbokbutton.Name = "cmbokbutton"
        Me.cmbokbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbokbutton.Size = New System.Drawing.Size(59, 23)
        Me.cmbokbutton.TabIndex = 75
        Me.cmbokbutton.Text = "OK"
        Me.cmbokbutton.UseVisualStyleBackColor = False
        '
        'fragetimport
        '
        Me.fragetimport.BackColor = System.Drawing.SystemColors.Control
        Me.fragetimport.Controls.Add(Me.cmd_getcancel)
        Me.fragetimport.Controls.Add(Me.lbl_gstgetImport)
        Me.fragetimport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fragetimport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fragetimport.Location = New System.Drawing.Point(0, 22)
        Me.fragetimport.Name = "fragetimport"
        Me.fragetimport.Padding = New System.Windows.Forms.Padding(0)
        Me.fragetimport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fragetimport.Size = New System.Drawing.Size(561, 261)
        Me.fragetimport.TabIndex = 69
        Me.fragetimport.TabStop = False
        Me.fragetimport.Visible = False
        '
        'cmd_getcancel
        '
        Me.cmd_getcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_getcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_getcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_getcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_getcancel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_getcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_getcancel.Location = New System.Drawing.Point(232, 141)
        Me.cmd_getcancel.Name = "cmd_getcancel"
        Me.cmd_getcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_getcancel.Size = New System.Drawing.Size(105, 45)
        Me.cmd_getcancel.TabIndex = 71
        Me.cmd_getcancel.Text = "Cancel"
        Me.cmd_getcancel.UseVisualStyleBackColor = False
        '
        'lbl_gstgetImport
        '
        Me.lbl_gstgetImport.AutoSize = True
        Me.lbl_gstgetImport.BackColor = System.Drawing.Color.Transparent
        Me.lbl_gstgetImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_gstgetImport.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_gstgetImport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_gstgetImport.Location = New System.Drawing.Point(95, 111)
        Me.lbl_gstgetImport.Name = "lbl_gstgetImport"
        Me.lbl_gstgetImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_gstgetImport.Size = New System.Drawing.Size(373, 18)
        Me.lbl_gstgetImport.TabIndex = 70
        Me.lbl_gstgetImport.Text = "Mass GET Import process is going on. Please wait..."
        Me.lbl_gstgetImport.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MSFGWEBDT
        '
        Me.MSFGWEBDT.Location = New System.Drawing.Point(328, 176)
        Me.MSFGWEBDT.Name = "MSFGWEBDT"
        Me.MSFGWEBDT.OcxState = CType(resources.GetObject("MSFGWEBDT.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGWEBDT.Size = New System.Drawing.Size(105, 57)
        Me.MSFGWEBDT.TabIndex = 64
        Me.MSFGWEBDT.Visible = False
        '
        'PictureBOT
        '
        Me.PictureBOT.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PictureBOT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBOT.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBOT.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBOT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PictureBOT.Location = New System.Drawing.Point(512, 342)
        Me.PictureBOT.Name = "PictureBOT"
        Me.PictureBOT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PictureBOT.Size = New System.Drawing.Size(121, 1)
        Me.PictureBOT.TabIndex = 54
        Me.PictureBOT.TabStop = False
        Me.PictureBOT.Visible = False
        '
        'Picturetop
        '
        Me.Picturetop.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Picturetop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picturetop.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picturetop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picturetop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picturetop.Location = New System.Drawing.Point(504, 327)
        Me.Picturetop.Name = "Picturetop"
        Me.Picturetop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picturetop.Size = New System.Drawing.Size(113, 1)
        Me.Picturetop.TabIndex = 53
        Me.Picturetop.TabStop = False
        Me.Picturetop.Visible = False
        '
        'Pictureright
        '
        Me.Pictureright.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Pictureright.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pictureright.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pictureright.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pictureright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Pictureright.Location = New System.Drawing.Point(472, 327)
        Me.Pictureright.Name = "Pictureright"
        Me.Pictureright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pictureright.Size = New System.Drawing.Size(1, 31)
        Me.Pictureright.TabIndex = 52
        Me.Pictureright.TabStop = False
        Me.Pictureright.Visible = False
        '
        'Pictureleft
        '
        Me.Pictureleft.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Pictureleft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pictureleft.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pictureleft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pictureleft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Pictureleft.Location = New System.Drawing.Point(448, 327)
        Me.Pictureleft.Name = "Pictureleft"
        Me.Pictureleft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pictureleft.Size = New System.Drawing.Size(1, 31)
        Me.Pictureleft.TabIndex = 51
        Me.Pictureleft.TabStop = False
        Me.Pictureleft.Visible = False
        '
        'FraSearch
        '
        Me.FraSearch.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.FraSearch.Controls.Add(Me.txtsearchDate)
        Me.FraSearch.Controls.Add(Me.txtsearchfor)
        Me.FraSearch.Controls.Add(Me.cmbCriter)
        Me.FraSearch.Controls.Add(Me.cmdSearch)
        Me.FraSearch.Controls.Add(Me.cmdSearchCancel)
        Me.FraSearch.Controls.Add(Me.Label4)
        Me.FraSearch.Controls.Add(Me.Label1)
        Me.FraSearch.Controls.Add(Me.Label3)
        Me.FraSearch.Controls.Add(Me.Label2)
        Me.FraSearch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraSearch.Location = New System.Drawing.Point(0, 22)
        Me.FraSearch.Name = "FraSearch"
        Me.FraSearch.Padding = New System.Windows.Forms.Padding(0)
        Me.FraSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSearch.Size = New System.Drawing.Size(467, 127)
        Me.FraSearch.TabIndex = 49
        Me.FraSearch.TabStop = False
        Me.FraSearch.Text = "Filter"
        Me.FraSearch.Visible = False
        '
        'txtsearchDate
        '
        Me.txtsearchDate.AcceptsReturn = True
        Me.txtsearchDate.BackColor = System.Drawing.SystemColors.Window
        Me.txtsearchDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtsearchDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsearchDate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsearchDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsearchDate.Location = New System.Drawing.Point(264, 59)
        Me.txtsearchDate.MaxLength = 0
        Me.txtsearchDate.Name = "txtsearchDate"
        Me.txtsearchDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsearchDate.Size = New System.Drawing.Size(195, 22)
        Me.txtsearchDate.TabIndex = 67
        Me.txtsearchDate.Visible = False
        '
        'txtsearchfor
        '
        Me.txtsearchfor.AcceptsReturn = True
        Me.txtsearchfor.BackColor = System.Drawing.SystemColors.Window
        Me.txtsearchfor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtsearchfor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsearchfor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsearchfor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsearchfor.Location = New System.Drawing.Point(264, 30)
        Me.txtsearchfor.MaxLength = 0
        Me.txtsearchfor.Name = "txtsearchfor"
        Me.txtsearchfor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsearchfor.Size = New System.Drawing.Size(195, 22)
        Me.txtsearchfor.TabIndex = 76
        '
        'cmbCriter
        '
        Me.cmbCriter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCriter.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCriter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCriter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCriter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCriter.Location = New System.Drawing.Point(20, 30)
        Me.cmbCriter.Name = "cmbCriter"
        Me.cmbCriter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCriter.Size = New System.Drawing.Size(166, 24)
        Me.cmbCriter.TabIndex = 77
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSearch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(104, 89)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(105, 31)
        Me.cmdSearch.TabIndex = 78
        Me.cmdSearch.Text = "Filte&r"
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'cmdSearchCancel
        '
        Me.cmdSearchCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearchCancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdSearchCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSearchCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearchCancel.Location = New System.Drawing.Point(232, 89)
        Me.cmdSearchCancel.Name = "cmdSearchCancel"
        Me.cmdSearchCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearchCancel.Size = New System.Drawing.Size(105, 31)
        Me.cmdSearchCancel.TabIndex = 50
        Me.cmdSearchCancel.Text = "&Cancel"
        Me.cmdSearchCancel.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(225, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(21, 16)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "To"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label4.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(217, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(38, 16)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "From"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(270, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(55, 16)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "Filter for"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(25, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(62, 16)
        Me.Label2.TabIndex = 79
        Me.Label2.Text = "Condition"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.picCmb)
        Me.Frame1.Controls.Add(Me.lbl_month)
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 22)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(81, 31)
        Me.Frame1.TabIndex = 44
        Me.Frame1.Visible = False
        '
        'picCmb
        '
        Me.picCmb.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.picCmb.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCmb.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCmb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picCmb.Location = New System.Drawing.Point(0, 0)
        Me.picCmb.Name = "picCmb"
        Me.picCmb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCmb.Size = New System.Drawing.Size(17, 17)
        Me.picCmb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCmb.TabIndex = 45
        Me.picCmb.TabStop = False
        '
        'lbl_month
        '
        Me.lbl_month.BackColor = System.Drawing.Color.Transparent
        Me.lbl_month.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_month.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_month.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_month.Location = New System.Drawing.Point(0, 0)
        Me.lbl_month.Name = "lbl_month"
        Me.lbl_month.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_month.Size = New System.Drawing.Size(81, 19)
        Me.lbl_month.TabIndex = 46
        '
        'TmrGSTJsnDwnload
        '
        Me.TmrGSTJsnDwnload.Interval = 60000
        '
        'TmrGSTStatus
        '
        Me.TmrGSTStatus.Interval = 60000
        '
        'frmerrmax
        '
        Me.frmerrmax.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.frmerrmax.Controls.Add(Me.lblerrlist)
        Me.frmerrmax.Controls.Add(Me.ShapeContainer2)
        Me.frmerrmax.Cursor = System.Windows.Forms.Cursors.Default
        Me.frmerrmax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmerrmax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.frmerrmax.Location = New System.Drawing.Point(0, 22)
        Me.frmerrmax.Name = "frmerrmax"
        Me.frmerrmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmerrmax.Size = New System.Drawing.Size(105, 20)
        Me.frmerrmax.TabIndex = 42
        Me.frmerrmax.Text = "Frame2"
        Me.frmerrmax.Visible = False
        '
        'Fraerr
        '
        Me.Fraerr.BackColor = System.Drawing.SystemColors.Control
        Me.Fraerr.Controls.Add(Me.CmdMinimizeButton)
        Me.Fraerr.Controls.Add(Me.cmdcls)
        Me.Fraerr.Controls.Add(Me.cmdminimize)
        Me.Fraerr.Controls.Add(Me.CmderrValid)
        Me.Fraerr.Controls.Add(Me.Cmdbck2XML)
        Me.Fraerr.Controls.Add(Me.msfgxmlerr)
        Me.Fraerr.Controls.Add(Me.Lblerr)
        Me.Fraerr.Controls.Add(Me.ShapeContainer5)
        Me.Fraerr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fraerr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fraerr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Fraerr.Location = New System.Drawing.Point(0, 22)
        Me.Fraerr.Name = "Fraerr"
        Me.Fraerr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fraerr.Size = New System.Drawing.Size(593, 193)
        Me.Fraerr.TabIndex = 34
        Me.Fraerr.Visible = False
        '
        'CmdMinimizeButton
        '
        Me.CmdMinimizeButton.BackColor = System.Drawing.SystemColors.Control
        Me.CmdMinimizeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdMinimizeButton.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdMinimizeButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdMinimizeButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdMinimizeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdMinimizeButton.Location = New System.Drawing.Point(216, 149)
        Me.CmdMinimizeButton.Name = "CmdMinimizeButton"
        Me.CmdMinimizeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdMinimizeButton.Size = New System.Drawing.Size(105, 23)
        Me.CmdMinimizeButton.TabIndex = 39
        Me.CmdMinimizeButton.Text = "&Minimise"
        Me.CmdMinimizeButton.UseVisualStyleBackColor = False
        '
        'CmderrValid
        '
        Me.CmderrValid.BackColor = System.Drawing.SystemColors.Control
        Me.CmderrValid.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmderrValid.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmderrValid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmderrValid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmderrValid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmderrValid.Location = New System.Drawing.Point(344, 153)
        Me.CmderrValid.Name = "CmderrValid"
        Me.CmderrValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmderrValid.Size = New System.Drawing.Size(105, 23)
        Me.CmderrValid.TabIndex = 36
        Me.CmderrValid.Text = "&Error recheck"
        Me.CmderrValid.UseVisualStyleBackColor = False
        '
        'Cmdbck2XML
        '
        Me.Cmdbck2XML.BackColor = System.Drawing.SystemColors.Control
        Me.Cmdbck2XML.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmdbck2XML.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Cmdbck2XML.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmdbck2XML.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmdbck2XML.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmdbck2XML.Location = New System.Drawing.Point(505, 151)
        Me.Cmdbck2XML.Name = "Cmdbck2XML"
        Me.Cmdbck2XML.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmdbck2XML.Size = New System.Drawing.Size(77, 23)
        Me.Cmdbck2XML.TabIndex = 35
        Me.Cmdbck2XML.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Cmdbck2XML.UseVisualStyleBackColor = False
        '
        'msfgxmlerr
        '
        Me.msfgxmlerr.Location = New System.Drawing.Point(7, 21)
        Me.msfgxmlerr.Name = "msfgxmlerr"
        Me.msfgxmlerr.OcxState = CType(resources.GetObject("msfgxmlerr.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgxmlerr.Size = New System.Drawing.Size(579, 139)
        Me.msfgxmlerr.TabIndex = 40
        '
        'Lblerr
        '
        Me.Lblerr.AutoSize = True
        Me.Lblerr.BackColor = System.Drawing.SystemColors.Control
        Me.Lblerr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblerr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblerr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lblerr.Location = New System.Drawing.Point(212, 3)
        Me.Lblerr.Name = "Lblerr"
        Me.Lblerr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblerr.Size = New System.Drawing.Size(176, 19)
        Me.Lblerr.TabIndex = 41
        Me.Lblerr.Text = "Errors in Enter Details"
        Me.Lblerr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ShapeContainer5
        '
        Me.ShapeContainer5.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer5.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer5.Name = "ShapeContainer5"
        Me.ShapeContainer5.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer5.Size = New System.Drawing.Size(593, 193)
        Me.ShapeContainer5.TabIndex = 42
        Me.ShapeContainer5.TabStop = False
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.SystemColors.Window
        Me.Shape1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Shape1.BorderWidth = 3
        Me.Shape1.FillColor = System.Drawing.Color.Black
        Me.Shape1.Location = New System.Drawing.Point(0, 0)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(593, 193)
        '
        'fraprogress
        '
        Me.fraprogress.BackColor = System.Drawing.SystemColors.Control
        Me.fraprogress.Controls.Add(Me.Progressbar_import)
        Me.fraprogress.Controls.Add(Me.lblimporttext)
        Me.fraprogress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraprogress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraprogress.Location = New System.Drawing.Point(0, 22)
        Me.fraprogress.Name = "fraprogress"
        Me.fraprogress.Padding = New System.Windows.Forms.Padding(0)
        Me.fraprogress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraprogress.Size = New System.Drawing.Size(511, 242)
        Me.fraprogress.TabIndex = 30
        Me.fraprogress.TabStop = False
        Me.fraprogress.Visible = False
        '
        'Progressbar_import
        '
        Me.Progressbar_import.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Progressbar_import.Location = New System.Drawing.Point(112, 104)
        Me.Progressbar_import.Name = "Progressbar_import"
        Me.Progressbar_import.Size = New System.Drawing.Size(334, 37)
        Me.Progressbar_import.TabIndex = 31
        '
        'lblimporttext
        '
        Me.lblimporttext.AutoSize = True
        Me.lblimporttext.BackColor = System.Drawing.SystemColors.Control
        Me.lblimporttext.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblimporttext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblimporttext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblimporttext.Location = New System.Drawing.Point(112, 74)
        Me.lblimporttext.Name = "lblimporttext"
        Me.lblimporttext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblimporttext.Size = New System.Drawing.Size(324, 16)
        Me.lblimporttext.TabIndex = 32
        Me.lblimporttext.Text = "Please wait. Periodic auto backup process going on...."
        '
        'frapb
        '
        Me.frapb.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.frapb.Controls.Add(Me.pb1)
        Me.frapb.Controls.Add(Me.lblpb)
        Me.frapb.Cursor = System.Windows.Forms.Cursors.Default
        Me.frapb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frapb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frapb.Location = New System.Drawing.Point(0, 22)
        Me.frapb.Name = "frapb"
        Me.frapb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frapb.Size = New System.Drawing.Size(459, 59)
        Me.frapb.TabIndex = 21
        Me.frapb.Text = "Frame1"
        Me.frapb.Visible = False
        '
        'pb1
        '
        Me.pb1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pb1.Location = New System.Drawing.Point(53, 28)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(345, 24)
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 22
        '
        'lblpb
        '
        Me.lblpb.AutoSize = True
        Me.lblpb.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblpb.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblpb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblpb.Location = New System.Drawing.Point(28, 8)
        Me.lblpb.Name = "lblpb"
        Me.lblpb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblpb.Size = New System.Drawing.Size(0, 16)
        Me.lblpb.TabIndex = 23
        '
        'optindustry
        '
        Me.optindustry.BackColor = System.Drawing.SystemColors.Control
        Me.optindustry.Cursor = System.Windows.Forms.Cursors.Default
        Me.optindustry.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optindustry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optindustry.Location = New System.Drawing.Point(616, 22)
        Me.optindustry.Name = "optindustry"
        Me.optindustry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optindustry.Size = New System.Drawing.Size(97, 16)
        Me.optindustry.TabIndex = 19
        Me.optindustry.TabStop = True
        Me.optindustry.Text = "&Industry wise"
        Me.optindustry.UseVisualStyleBackColor = False
        '
        'optconsolidated
        '
        Me.optconsolidated.BackColor = System.Drawing.SystemColors.Control
        Me.optconsolidated.Cursor = System.Windows.Forms.Cursors.Default
        Me.optconsolidated.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optconsolidated.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optconsolidated.Location = New System.Drawing.Point(480, 22)
        Me.optconsolidated.Name = "optconsolidated"
        Me.optconsolidated.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optconsolidated.Size = New System.Drawing.Size(97, 16)
        Me.optconsolidated.TabIndex = 18
        Me.optconsolidated.TabStop = True
        Me.optconsolidated.Text = "&Consolidated"
        Me.optconsolidated.UseVisualStyleBackColor = False
        '
        'fradummy
        '
        Me.fradummy.BackColor = System.Drawing.SystemColors.Control
        Me.fradummy.Controls.Add(Me.txtIgn)
        Me.fradummy.Controls.Add(Me.picfilter)
        Me.fradummy.Controls.Add(Me.picPrev)
        Me.fradummy.Controls.Add(Me.picNext)
        Me.fradummy.Controls.Add(Me.Pic_Name)
        Me.fradummy.Controls.Add(Me.piccomnHelp_Reconcile)
        Me.fradummy.Controls.Add(Me.FraReconcile)
        Me.fradummy.Controls.Add(Me.cmdcloseframe)
        Me.fradummy.Controls.Add(Me.picExcelImport)
        Me.fradummy.Controls.Add(Me.picok)
        Me.fradummy.Controls.Add(Me.picdelete)
        Me.fradummy.Controls.Add(Me.cmdTooltip)
        Me.fradummy.Controls.Add(Me.picRightedge)
        Me.fradummy.Controls.Add(Me.picLeftedge)
        Me.fradummy.Controls.Add(Me.Prg1)
        Me.fradummy.Controls.Add(Me.lblIgn)
        Me.fradummy.Controls.Add(Me.PicJson)
        Me.fradummy.Controls.Add(Me.picEreturn)
        Me.fradummy.Controls.Add(Me.Pic_QM)
        Me.fradummy.Controls.Add(Me.Pic_Note)
        Me.fradummy.Controls.Add(Me.lbl_Note)
        Me.fradummy.Controls.Add(Me.ImgPrint)
        Me.fradummy.Controls.Add(Me.ImgRedo)
        Me.fradummy.Controls.Add(Me.ImgUndo)
        Me.fradummy.Controls.Add(Me.lblchild)
        Me.fradummy.Controls.Add(Me.ShapeContainer3)
        Me.fradummy.Cursor = System.Windows.Forms.Cursors.Default
        Me.fradummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fradummy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fradummy.Location = New System.Drawing.Point(16, 119)
        Me.fradummy.Name = "fradummy"
        Me.fradummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fradummy.Size = New System.Drawing.Size(577, 89)
        Me.fradummy.TabIndex = 8
        Me.fradummy.Visible = False
        '
        'txtIgn
        '
        Me.txtIgn.AcceptsReturn = True
        Me.txtIgn.BackColor = System.Drawing.SystemColors.Window
        Me.txtIgn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIgn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIgn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIgn.ForeColor = System.Drawing.Color.Black
        Me.txtIgn.Location = New System.Drawing.Point(0, 0)
        Me.txtIgn.MaxLength = 2
        Me.txtIgn.Name = "txtIgn"
        Me.txtIgn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIgn.Size = New System.Drawing.Size(40, 22)
        Me.txtIgn.TabIndex = 50
        Me.txtIgn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtIgn.Visible = False
        '
        'FraReconcile
        '
        Me.FraReconcile.BackColor = System.Drawing.SystemColors.Window
        Me.FraReconcile.Controls.Add(Me.cmdReconcile)
        Me.FraReconcile.Controls.Add(Me.cmbreconcile)
        Me.FraReconcile.Controls.Add(Me.picRecosileHelp)
        Me.FraReconcile.Controls.Add(Me._optReconcile_0)
        Me.FraReconcile.Controls.Add(Me.lblreconcile)
        Me.FraReconcile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraReconcile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraReconcile.Location = New System.Drawing.Point(0, 0)
        Me.FraReconcile.Name = "FraReconcile"
        Me.FraReconcile.Padding = New System.Windows.Forms.Padding(0)
        Me.FraReconcile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraReconcile.Size = New System.Drawing.Size(81, 31)
        Me.FraReconcile.TabIndex = 56
        Me.FraReconcile.TabStop = False
        Me.FraReconcile.Visible = False
        '
        'cmdReconcile
        '
        Me.cmdReconcile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReconcile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReconcile.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdReconcile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdReconcile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReconcile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReconcile.Location = New System.Drawing.Point(0, 0)
        Me.cmdReconcile.Name = "cmdReconcile"
        Me.cmdReconcile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReconcile.Size = New System.Drawing.Size(73, 23)
        Me.cmdReconcile.TabIndex = 33
        Me.cmdReconcile.Text = "&Next"
        Me.cmdReconcile.UseVisualStyleBackColor = False
        Me.cmdReconcile.Visible = False
        '
        'cmbreconcile
        '
        Me.cmbreconcile.BackColor = System.Drawing.SystemColors.Window
        Me.cmbreconcile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbreconcile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbreconcile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbreconcile.Location = New System.Drawing.Point(0, 0)
        Me.cmbreconcile.Name = "cmbreconcile"
        Me.cmbreconcile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbreconcile.Size = New System.Drawing.Size(81, 24)
        Me.cmbreconcile.TabIndex = 59
        '
        '_optReconcile_0
        '
        Me._optReconcile_0.BackColor = System.Drawing.SystemColors.Control
        Me._optReconcile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optReconcile_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optReconcile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optReconcile.SetIndex(Me._optReconcile_0, CType(0, Short))
        Me._optReconcile_0.Location = New System.Drawing.Point(0, 0)
        Me._optReconcile_0.Name = "_optReconcile_0"
        Me._optReconcile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optReconcile_0.Size = New System.Drawing.Size(81, 19)
        Me._optReconcile_0.TabIndex = 57
        Me._optReconcile_0.TabStop = True
        Me._optReconcile_0.Text = "mismatch"
        Me._optReconcile_0.UseVisualStyleBackColor = False
        '
        'lblreconcile
        '
        Me.lblreconcile.AutoSize = True
        Me.lblreconcile.BackColor = System.Drawing.Color.Transparent
        Me.lblreconcile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblreconcile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblreconcile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblreconcile.Location = New System.Drawing.Point(0, 0)
        Me.lblreconcile.Name = "lblreconcile"
        Me.lblreconcile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblreconcile.Size = New System.Drawing.Size(0, 16)
        Me.lblreconcile.TabIndex = 63
        Me.lblreconcile.Visible = False
        '
        'cmdTooltip
        '
        Me.cmdTooltip.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTooltip.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdTooltip.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTooltip.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTooltip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTooltip.Location = New System.Drawing.Point(176, 30)
        Me.cmdTooltip.Name = "cmdTooltip"
        Me.cmdTooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTooltip.Size = New System.Drawing.Size(33, 23)
        Me.cmdTooltip.TabIndex = 12
        Me.cmdTooltip.Text = "?"
        Me.cmdTooltip.UseVisualStyleBackColor = False
        '
        'picRightedge
        '
        Me.picRightedge.BackColor = System.Drawing.SystemColors.Control
        Me.picRightedge.Cursor = System.Windows.Forms.Cursors.Default
        Me.picRightedge.Enabled = False
        Me.picRightedge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picRightedge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picRightedge.Location = New System.Drawing.Point(528, 52)
        Me.picRightedge.Name = "picRightedge"
        Me.picRightedge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picRightedge.Size = New System.Drawing.Size(31, 29)
        Me.picRightedge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRightedge.TabIndex = 11
        Me.picRightedge.TabStop = False
        '
        'picLeftedge
        '
        Me.picLeftedge.BackColor = System.Drawing.SystemColors.Control
        Me.picLeftedge.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLeftedge.Enabled = False
        Me.picLeftedge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLeftedge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLeftedge.Location = New System.Drawing.Point(16, 45)
        Me.picLeftedge.Name = "picLeftedge"
        Me.picLeftedge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLeftedge.Size = New System.Drawing.Size(31, 29)
        Me.picLeftedge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLeftedge.TabIndex = 10
        Me.picLeftedge.TabStop = False
        '
        'Prg1
        '
        Me.Prg1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Prg1.Location = New System.Drawing.Point(32, 45)
        Me.Prg1.Name = "Prg1"
        Me.Prg1.Size = New System.Drawing.Size(113, 16)
        Me.Prg1.TabIndex = 27
        Me.Prg1.Visible = False
        '
        'lblIgn
        '
        Me.lblIgn.AutoSize = True
        Me.lblIgn.BackColor = System.Drawing.Color.Transparent
        Me.lblIgn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIgn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIgn.ForeColor = System.Drawing.Color.Black
        Me.lblIgn.Location = New System.Drawing.Point(0, 0)
        Me.lblIgn.Name = "lblIgn"
        Me.lblIgn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIgn.Size = New System.Drawing.Size(203, 16)
        Me.lblIgn.TabIndex = 85
        Me.lblIgn.Text = "Ignore Tax difference up to Rs."
        Me.lblIgn.Visible = False
        '
        'Pic_Note
        '
        Me.Pic_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_Note.Location = New System.Drawing.Point(152, 52)
        Me.Pic_Note.Name = "Pic_Note"
        Me.Pic_Note.Size = New System.Drawing.Size(16, 14)
        Me.Pic_Note.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_Note.TabIndex = 90
        Me.Pic_Note.TabStop = False
        Me.Pic_Note.Visible = False
        '
        'lbl_Note
        '
        Me.lbl_Note.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Note.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Note.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_Note.Location = New System.Drawing.Point(72, 22)
        Me.lbl_Note.Name = "lbl_Note"
        Me.lbl_Note.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Note.Size = New System.Drawing.Size(24, 19)
        Me.lbl_Note.TabIndex = 25
        Me.lbl_Note.Visible = False
        '
        'ImgRedo
        '
        Me.ImgRedo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgRedo.Enabled = False
        Me.ImgRedo.Location = New System.Drawing.Point(472, 30)
        Me.ImgRedo.Name = "ImgRedo"
        Me.ImgRedo.Size = New System.Drawing.Size(16, 15)
        Me.ImgRedo.TabIndex = 92
        Me.ImgRedo.TabStop = False
        '
        'ImgUndo
        '
        Me.ImgUndo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgUndo.Enabled = False
        Me.ImgUndo.Location = New System.Drawing.Point(432, 30)
        Me.ImgUndo.Name = "ImgUndo"
        Me.ImgUndo.Size = New System.Drawing.Size(16, 15)
        Me.ImgUndo.TabIndex = 93
        Me.ImgUndo.TabStop = False
        '
        'lblchild
        '
        Me.lblchild.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblchild.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblchild.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblchild.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblchild.Location = New System.Drawing.Point(1, 0)
        Me.lblchild.Name = "lblchild"
        Me.lblchild.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblchild.Size = New System.Drawing.Size(574, 16)
        Me.lblchild.TabIndex = 9
        Me.lblchild.Text = "Sub Window"
        '
        'Lstfbt
        '
        Me.Lstfbt.BackColor = System.Drawing.SystemColors.Window
        Me.Lstfbt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lstfbt.CheckOnClick = True
        Me.Lstfbt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lstfbt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstfbt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lstfbt.Location = New System.Drawing.Point(184, 89)
        Me.Lstfbt.Name = "Lstfbt"
        Me.Lstfbt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstfbt.Size = New System.Drawing.Size(169, 77)
        Me.Lstfbt.TabIndex = 6
        Me.Lstfbt.Visible = False
        '
        'pictooltip
        '
        Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictooltip.Location = New System.Drawing.Point(16, 171)
        Me.pictooltip.Name = "pictooltip"
        Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictooltip.Size = New System.Drawing.Size(134, 19)
        Me.pictooltip.TabIndex = 4
        Me.pictooltip.TabStop = False
        Me.pictooltip.Visible = False
        '
        'lbltooltip
        '
        Me.lbltooltip.AutoSize = True
        Me.lbltooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbltooltip.Location = New System.Drawing.Point(-2, 22)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(144, 15)
        Me.lbltooltip.TabIndex = 5
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbltooltip.Visible = False
        '
        'lstsalaryitems
        '
        Me.lstsalaryitems.BackColor = System.Drawing.SystemColors.Window
        Me.lstsalaryitems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstsalaryitems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstsalaryitems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstsalaryitems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstsalaryitems.Location = New System.Drawing.Point(184, 89)
        Me.lstsalaryitems.Name = "lstsalaryitems"
        Me.lstsalaryitems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstsalaryitems.Size = New System.Drawing.Size(169, 80)
        Me.lstsalaryitems.Sorted = True
        Me.lstsalaryitems.TabIndex = 0
        Me.lstsalaryitems.Visible = False
        '
        'txtinput
        '
        Me.txtinput.AcceptsReturn = True
        Me.txtinput.BackColor = System.Drawing.SystemColors.Window
        Me.txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtinput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtinput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtinput.Location = New System.Drawing.Point(392, 193)
        Me.txtinput.MaxLength = 0
        Me.txtinput.Multiline = True
        Me.txtinput.Name = "txtinput"
        Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinput.Size = New System.Drawing.Size(81, 23)
        Me.txtinput.TabIndex = 1
        Me.txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtinput.Visible = False
        '
        'msfg1
        '
        Me.msfg1.Location = New System.Drawing.Point(8, 32)
        Me.msfg1.Name = "msfg1"
        Me.msfg1.OcxState = CType(resources.GetObject("msfg1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg1.Size = New System.Drawing.Size(719, 313)
        Me.msfg1.TabIndex = 3
        '
        'txtdummy
        '
        Me.txtdummy.AcceptsReturn = True
        Me.txtdummy.BackColor = System.Drawing.SystemColors.Window
        Me.txtdummy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdummy.Enabled = False
        Me.txtdummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdummy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdummy.Location = New System.Drawing.Point(72, 134)
        Me.txtdummy.MaxLength = 0
        Me.txtdummy.Name = "txtdummy"
        Me.txtdummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdummy.Size = New System.Drawing.Size(105, 20)
        Me.txtdummy.TabIndex = 2
        Me.txtdummy.Visible = False
        '
        'msfg_fbt
        '
        Me.msfg_fbt.Location = New System.Drawing.Point(8, 32)
        Me.msfg_fbt.Name = "msfg_fbt"
        Me.msfg_fbt.OcxState = CType(resources.GetObject("msfg_fbt.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg_fbt.Size = New System.Drawing.Size(719, 313)
        Me.msfg_fbt.TabIndex = 7
        Me.msfg_fbt.Visible = False
        '
        'Toolbar2
        '
        Me.Toolbar2.AutoSize = False
        Me.Toolbar2.BackColor = System.Drawing.SystemColors.Control
        Me.Toolbar2.CanOverflow = False
        Me.Toolbar2.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar2_Button1, Me._Toolbar2_Button2, Me._Toolbar2_Button3, Me._Toolbar2_Button4, Me._Toolbar2_Button5, Me._Toolbar2_Button6, Me._Toolbar2_Button7})
        Me.Toolbar2.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar2.Name = "Toolbar2"
        Me.Toolbar2.Size = New System.Drawing.Size(535, 23)
        Me.Toolbar2.TabIndex = 16
        '
        '_Toolbar2_Button1
        '
        Me._Toolbar2_Button1.AutoSize = False
        Me._Toolbar2_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button1.Name = "_Toolbar2_Button1"
        Me._Toolbar2_Button1.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button1.ToolTipText = " [Alt+F] "
        '
        '_Toolbar2_Button2
        '
        Me._Toolbar2_Button2.AutoSize = False
        Me._Toolbar2_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button2.Name = "_Toolbar2_Button2"
        Me._Toolbar2_Button2.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button2.ToolTipText = " [Alt+V] "
        '
        '_Toolbar2_Button3
        '
        Me._Toolbar2_Button3.AutoSize = False
        Me._Toolbar2_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button3.Name = "_Toolbar2_Button3"
        Me._Toolbar2_Button3.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button3.ToolTipText = " [Alt+T] "
        '
        '_Toolbar2_Button4
        '
        Me._Toolbar2_Button4.AutoSize = False
        Me._Toolbar2_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button4.Name = "_Toolbar2_Button4"
        Me._Toolbar2_Button4.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button4.ToolTipText = " [Alt+R] "
        '
        '_Toolbar2_Button5
        '
        Me._Toolbar2_Button5.AutoSize = False
        Me._Toolbar2_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button5.Name = "_Toolbar2_Button5"
        Me._Toolbar2_Button5.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button5.ToolTipText = " [Alt+N] "
        '
        '_Toolbar2_Button6
        '
        Me._Toolbar2_Button6.AutoSize = False
        Me._Toolbar2_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button6.Name = "_Toolbar2_Button6"
        Me._Toolbar2_Button6.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button6.ToolTipText = " [Alt+E] "
        '
        '_Toolbar2_Button7
        '
        Me._Toolbar2_Button7.AutoSize = False
        Me._Toolbar2_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button7.Name = "_Toolbar2_Button7"
        Me._Toolbar2_Button7.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar2_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button7.ToolTipText = " [Alt+W] "
        '
        'Toolbar1
        '
        Me.Toolbar1.AutoSize = False
        Me.Toolbar1.BackColor = System.Drawing.SystemColors.Control
        Me.Toolbar1.CanOverflow = False
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar1_Button1, Me._Toolbar1_Button2, Me._Toolbar1_Button3, Me._Toolbar1_Button4, Me._Toolbar1_Button5, Me._Toolbar1_Button6, Me._Toolbar1_Button7, Me._Toolbar1_Button8, Me._Toolbar1_Button9, Me._Toolbar1_Button10, Me._Toolbar1_Button11, Me._Toolbar1_Button12, Me._Toolbar1_Button13})
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.Size = New System.Drawing.Size(667, 23)
        Me.Toolbar1.TabIndex = 17
        '
        '_Toolbar1_Button1
        '
        Me._Toolbar1_Button1.AutoSize = False
        Me._Toolbar1_Button1.Name = "_Toolbar1_Button1"
        Me._Toolbar1_Button1.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button1.Tag = "NEW"
        Me._Toolbar1_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button1.ToolTipText = "New [Ctrl+N]"
        '
        '_Toolbar1_Button2
        '
        Me._Toolbar1_Button2.AutoSize = False
        Me._Toolbar1_Button2.Name = "_Toolbar1_Button2"
        Me._Toolbar1_Button2.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button2.Tag = "OPEN"
        Me._Toolbar1_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button2.ToolTipText = "Search & Open [Ctrl+F]"
        '
        '_Toolbar1_Button3
        '
        Me._Toolbar1_Button3.AutoSize = False
        Me._Toolbar1_Button3.Name = "_Toolbar1_Button3"
        Me._Toolbar1_Button3.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button3.Tag = "SAVE"
        Me._Toolbar1_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button3.ToolTipText = "Save [Ctrl+S] "
        '
        '_Toolbar1_Button4
        '
        Me._Toolbar1_Button4.AutoSize = False
        Me._Toolbar1_Button4.Name = "_Toolbar1_Button4"
        Me._Toolbar1_Button4.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button4.Tag = "EXPORT"
        Me._Toolbar1_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button4.ToolTipText = "Export to excel[Ctrl+E] "
        '
        '_Toolbar1_Button5
        '
        Me._Toolbar1_Button5.AutoSize = False
        Me._Toolbar1_Button5.Name = "_Toolbar1_Button5"
        Me._Toolbar1_Button5.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button5.Tag = "PRINT"
        Me._Toolbar1_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button5.ToolTipText = "Print[Ctrl+P] "
        '
        '_Toolbar1_Button6
        '
        Me._Toolbar1_Button6.AutoSize = False
        Me._Toolbar1_Button6.Name = "_Toolbar1_Button6"
        Me._Toolbar1_Button6.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button6.Tag = "HOME"
        Me._Toolbar1_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button6.ToolTipText = "Home Page"
        '
        '_Toolbar1_Button7
        '
        Me._Toolbar1_Button7.AutoSize = False
        Me._Toolbar1_Button7.Name = "_Toolbar1_Button7"
        Me._Toolbar1_Button7.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button7.Tag = "PAPER"
        Me._Toolbar1_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button7.ToolTipText = "Paper Return"
        '
        '_Toolbar1_Button8
        '
        Me._Toolbar1_Button8.AutoSize = False
        Me._Toolbar1_Button8.Name = "_Toolbar1_Button8"
        Me._Toolbar1_Button8.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button8.Tag = "ERETURN"
        Me._Toolbar1_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button8.ToolTipText = "e-Return"
        '
        '_Toolbar1_Button9
        '
        Me._Toolbar1_Button9.AutoSize = False
        Me._Toolbar1_Button9.Name = "_Toolbar1_Button9"
        Me._Toolbar1_Button9.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button9.Tag = "UNDO"
        Me._Toolbar1_Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_Toolbar1_Button10
        '
        Me._Toolbar1_Button10.AutoSize = False
        Me._Toolbar1_Button10.Name = "_Toolbar1_Button10"
        Me._Toolbar1_Button10.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button10.Tag = "REDO"
        Me._Toolbar1_Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_Toolbar1_Button11
        '
        Me._Toolbar1_Button11.AutoSize = False
        Me._Toolbar1_Button11.Name = "_Toolbar1_Button11"
        Me._Toolbar1_Button11.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button11.Tag = "CALLMANAGER"
        Me._Toolbar1_Button11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button11.ToolTipText = "Query manager"
        '
        '_Toolbar1_Button12
        '
        Me._Toolbar1_Button12.AutoSize = False
        Me._Toolbar1_Button12.Name = "_Toolbar1_Button12"
        Me._Toolbar1_Button12.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button12.Tag = "HELPFAQ"
        Me._Toolbar1_Button12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button12.ToolTipText = "Help [F1]"
        '
        '_Toolbar1_Button13
        '
        Me._Toolbar1_Button13.AutoSize = False
        Me._Toolbar1_Button13.Name = "_Toolbar1_Button13"
        Me._Toolbar1_Button13.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button13.Tag = "TALLYIMPORT"
        Me._Toolbar1_Button13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button13.ToolTipText = "Tally Import"
        '
        'Toolbar3
        '
        Me.Toolbar3.AutoSize = False
        Me.Toolbar3.BackColor = System.Drawing.SystemColors.Control
        Me.Toolbar3.CanOverflow = False
        Me.Toolbar3.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar3_Button1})
        Me.Toolbar3.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar3.Name = "Toolbar3"
        Me.Toolbar3.Size = New System.Drawing.Size(42, 23)
        Me.Toolbar3.TabIndex = 20
        '
        '_Toolbar3_Button1
        '
        Me._Toolbar3_Button1.AutoSize = False
        Me._Toolbar3_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button1.Name = "_Toolbar3_Button1"
        Me._Toolbar3_Button1.Size = New System.Drawing.Size(41, 22)
        Me._Toolbar3_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button1.ToolTipText = "Back [F5] "
        '
        'Toolbar4
        '
        Me.Toolbar4.AutoSize = False
        Me.Toolbar4.CanOverflow = False
        Me.Toolbar4.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar4_Button1, Me._Toolbar4_Button2, Me._Toolbar4_Button3, Me._Toolbar4_Button4, Me._Toolbar4_Button5, Me._Toolbar4_Button6, Me._Toolbar4_Button7, Me._Toolbar4_Button8})
        Me.Toolbar4.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar4.Name = "Toolbar4"
        Me.Toolbar4.Size = New System.Drawing.Size(265, 23)
        Me.Toolbar4.TabIndex = 24
        '
        '_Toolbar4_Button1
        '
        Me._Toolbar4_Button1.AutoSize = False
        Me._Toolbar4_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button1.Name = "_Toolbar4_Button1"
        Me._Toolbar4_Button1.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button1.Tag = "IT"
        Me._Toolbar4_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button1.ToolTipText = "[Ctrl+T]"
        '
        '_Toolbar4_Button2
        '
        Me._Toolbar4_Button2.AutoSize = False
        Me._Toolbar4_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button2.Name = "_Toolbar4_Button2"
        Me._Toolbar4_Button2.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button2.Tag = "ITR"
        Me._Toolbar4_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button2.ToolTipText = "[Ctrl+I]"
        '
        '_Toolbar4_Button3
        '
        Me._Toolbar4_Button3.AutoSize = False
        Me._Toolbar4_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button3.Name = "_Toolbar4_Button3"
        Me._Toolbar4_Button3.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button3.Tag = "3CD"
        Me._Toolbar4_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button3.ToolTipText = "[Ctrl+D]"
        '
        '_Toolbar4_Button4
        '
        Me._Toolbar4_Button4.AutoSize = False
        Me._Toolbar4_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button4.Name = "_Toolbar4_Button4"
        Me._Toolbar4_Button4.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button4.Tag = "TB"
        Me._Toolbar4_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button4.ToolTipText = "[Ctrl+B]"
        '
        '_Toolbar4_Button5
        '
        Me._Toolbar4_Button5.AutoSize = False
        Me._Toolbar4_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button5.Name = "_Toolbar4_Button5"
        Me._Toolbar4_Button5.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button5.Tag = "PL"
        Me._Toolbar4_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button5.ToolTipText = "[Ctrl+L]"
        '
        '_Toolbar4_Button6
        '
        Me._Toolbar4_Button6.AutoSize = False
        Me._Toolbar4_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button6.Name = "_Toolbar4_Button6"
        Me._Toolbar4_Button6.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button6.Tag = "BS"
        Me._Toolbar4_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button6.ToolTipText = "[Ctrl+/]"
        '
        '_Toolbar4_Button7
        '
        Me._Toolbar4_Button7.AutoSize = False
        Me._Toolbar4_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button7.Name = "_Toolbar4_Button7"
        Me._Toolbar4_Button7.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button7.Tag = "MISC"
        Me._Toolbar4_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button7.ToolTipText = "[Ctrl+M]"
        Me._Toolbar4_Button7.Visible = False
        '
        '_Toolbar4_Button8
        '
        Me._Toolbar4_Button8.AutoSize = False
        Me._Toolbar4_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar4_Button8.Name = "_Toolbar4_Button8"
        Me._Toolbar4_Button8.Size = New System.Drawing.Size(50, 22)
        Me._Toolbar4_Button8.Tag = "ANNUALRETURN"
        Me._Toolbar4_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar4_Button8.ToolTipText = " [Alt+9] "
        '
        'PBExportDesign
        '
        Me.PBExportDesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PBExportDesign.Location = New System.Drawing.Point(8, 111)
        Me.PBExportDesign.Name = "PBExportDesign"
        Me.PBExportDesign.Size = New System.Drawing.Size(113, 16)
        Me.PBExportDesign.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBExportDesign.TabIndex = 28
        Me.PBExportDesign.Visible = False
        '
        '_MsfgInter_0
        '
        Me.MsfgInter.SetIndex(Me._MsfgInter_0, 0)
        Me._MsfgInter_0.Location = New System.Drawing.Point(0, 24)
        Me._MsfgInter_0.Name = "_MsfgInter_0"
        Me._MsfgInter_0.OcxState = CType(resources.GetObject("_MsfgInter_0.OcxState"), System.Windows.Forms.AxHost.State)
        Me._MsfgInter_0.Size = New System.Drawing.Size(25, 25)
        Me._MsfgInter_0.TabIndex = 47
        Me._MsfgInter_0.Visible = False
        '
        'MsfgCond
        '
        Me.MsfgCond.Location = New System.Drawing.Point(0, 24)
        Me.MsfgCond.Name = "MsfgCond"
        Me.MsfgCond.OcxState = CType(resources.GetObject("MsfgCond.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgCond.Size = New System.Drawing.Size(34, 34)
        Me.MsfgCond.TabIndex = 48
        Me.MsfgCond.Visible = False
        '
        'MSFGFilter
        '
        Me.MSFGFilter.Location = New System.Drawing.Point(0, 24)
        Me.MSFGFilter.Name = "MSFGFilter"
        Me.MSFGFilter.OcxState = CType(resources.GetObject("MSFGFilter.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGFilter.Size = New System.Drawing.Size(25, 17)
        Me.MSFGFilter.TabIndex = 60
        Me.MSFGFilter.Visible = False
        '
        'MsfgLstCond
        '
        Me.MsfgLstCond.Location = New System.Drawing.Point(0, 24)
        Me.MsfgLstCond.Name = "MsfgLstCond"
        Me.MsfgLstCond.OcxState = CType(resources.GetObject("MsfgLstCond.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgLstCond.Size = New System.Drawing.Size(25, 17)
        Me.MsfgLstCond.TabIndex = 61
        Me.MsfgLstCond.Visible = False
        '
        'MsfgLstMsg
        '
        Me.MsfgLstMsg.Location = New System.Drawing.Point(0, 24)
        Me.MsfgLstMsg.Name = "MsfgLstMsg"
        Me.MsfgLstMsg.OcxState = CType(resources.GetObject("MsfgLstMsg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgLstMsg.Size = New System.Drawing.Size(25, 17)
        Me.MsfgLstMsg.TabIndex = 83
        Me.MsfgLstMsg.Visible = False
        '
        'MsfgMsg
        '
        Me.MsfgMsg.Location = New System.Drawing.Point(0, 24)
        Me.MsfgMsg.Name = "MsfgMsg"
        Me.MsfgMsg.OcxState = CType(resources.GetObject("MsfgMsg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgMsg.Size = New System.Drawing.Size(34, 34)
        Me.MsfgMsg.TabIndex = 84
        Me.MsfgMsg.Visible = False
        '
        'lblgtooltip
        '
        Me.lblgtooltip.AutoSize = True
        Me.lblgtooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblgtooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblgtooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgtooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgtooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblgtooltip.Location = New System.Drawing.Point(604, 4)
        Me.lblgtooltip.Name = "lblgtooltip"
        Me.lblgtooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgtooltip.Size = New System.Drawing.Size(144, 15)
        Me.lblgtooltip.TabIndex = 86
        Me.lblgtooltip.Text = "Enter the Source Name here"
        Me.lblgtooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblgtooltip.Visible = False
        '
        'mnuannualsummary
        '
        Me.mnuannualsummary.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnannualsummary01, Me._mnannualsummary02})
        Me.mnuannualsummary.Name = "mnuannualsummary"
        Me.mnuannualsummary.Size = New System.Drawing.Size(126, 18)
        Me.mnuannualsummary.Text = "ToolStripMenuItem1"
        '
        '_mnannualsummary01
        '
        Me._mnannualsummary01.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnugstr_01, Me._mnugstr_02})
        Me._mnannualsummary01.Name = "_mnannualsummary01"
        Me._mnannualsummary01.Size = New System.Drawing.Size(122, 22)
        Me._mnannualsummary01.Text = "GSTR-1"
        '
        '_mnannualsummary02
        '
        Me._mnannualsummary02.Name = "_mnannualsummary02"
        Me._mnannualsummary02.Size = New System.Drawing.Size(122, 22)
        Me._mnannualsummary02.Text = "GSTR-3B "
        '
        '_mnugstr_01
        '
        Me._mnugstr_01.Name = "_mnugstr_01"
        Me._mnugstr_01.Size = New System.Drawing.Size(232, 22)
        Me._mnugstr_01.Text = "Generate Annual Summary"
        '
        '_mnugstr_02
        '
        Me._mnugstr_02.Name = "_mnugstr_02"
        Me._mnugstr_02.Size = New System.Drawing.Size(232, 22)
        Me._mnugstr_02.Text = "All months' consolidated data"
        '
        'mnu_gstr2B_data
        '
        Me.mnu_gstr2B_data.Name = "mnu_gstr2B_data"
        Me.mnu_gstr2B_data.Size = New System.Drawing.Size(359, 22)
        Me.mnu_gstr2B_data.Tag = "GETDATA2B_ANNUAL"
        Me.mnu_gstr2B_data.Text = "Download GSTR-2B data"
        Me.mnu_gstr2B_data.Visible = False
        '
        'frmfbt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(760, 356)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblgtooltip)
        Me.Controls.Add(Me.fragstbetaedit)
        Me.Controls.Add(Me.Fralstfbt)
        Me.Controls.Add(Me.fragetimport)
        Me.Controls.Add(Me.MSFGWEBDT)
        Me.Controls.Add(Me.PictureBOT)
        Me.Controls.Add(Me.Picturetop)
        Me.Controls.Add(Me.Pictureright)
        Me.Controls.Add(Me.Pictureleft)
        Me.Controls.Add(Me.FraSearch)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.frmerrmax)
        Me.Controls.Add(Me.Fraerr)
        Me.Controls.Add(Me.fraprogress)
        Me.Controls.Add(Me.frapb)
        Me.Controls.Add(Me.optindustry)
        Me.Controls.Add(Me.optconsolidated)
        Me.Controls.Add(Me.Picexit)
        Me.Controls.Add(Me.fradummy)
        Me.Controls.Add(Me.Lstfbt)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.lstsalaryitems)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.msfg1)
        Me.Controls.Add(Me.txtdummy)
        Me.Controls.Add(Me.msfg_fbt)
        Me.Controls.Add(Me.Toolbar2)
        Me.Controls.Add(Me.Toolbar1)
        Me.Controls.Add(Me.Toolbar3)
        Me.Controls.Add(Me.Toolbar4)
        Me.Controls.Add(Me.PBExportDesign)
        Me.Controls.Add(Me._MsfgInter_0)
        Me.Controls.Add(Me.MsfgCond)
        Me.Controls.Add(Me.MSFGFilter)
        Me.Controls.Add(Me.MsfgLstCond)
        Me.Controls.Add(Me.MsfgLstMsg)
        Me.Controls.Add(Me.MsfgMsg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(35, 86)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmfbt"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sub Window"
        CType(Me.Picexit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picfilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Name, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.piccomnHelp_Reconcile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRecosileHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicJson, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picEreturn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.fragstbetaedit.ResumeLayout(False)
        Me.fragstbetaedit.PerformLayout()
        Me.Fralstfbt.ResumeLayout(False)
        Me.fragetimport.ResumeLayout(False)
        Me.fragetimport.PerformLayout()
        CType(Me.MSFGWEBDT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBOT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picturetop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pictureright, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pictureleft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraSearch.ResumeLayout(False)
        Me.FraSearch.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.picCmb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmerrmax.ResumeLayout(False)
        Me.frmerrmax.PerformLayout()
        Me.Fraerr.ResumeLayout(False)
        Me.Fraerr.PerformLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraprogress.ResumeLayout(False)
        Me.fraprogress.PerformLayout()
        Me.frapb.ResumeLayout(False)
        Me.frapb.PerformLayout()
        Me.fradummy.ResumeLayout(False)
        Me.fradummy.PerformLayout()
        Me.FraReconcile.ResumeLayout(False)
        Me.FraReconcile.PerformLayout()
        CType(Me.picRightedge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeftedge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_fbt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Toolbar2.ResumeLayout(False)
        Me.Toolbar2.PerformLayout()
        Me.Toolbar1.ResumeLayout(False)
        Me.Toolbar1.PerformLayout()
        Me.Toolbar3.ResumeLayout(False)
        Me.Toolbar3.PerformLayout()
        Me.Toolbar4.ResumeLayout(False)
        Me.Toolbar4.PerformLayout()
        CType(Me._MsfgInter_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLstCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLstMsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgMsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgInter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTXlXptData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTXlXptwithoutData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTimport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTtables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineChallanArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuRetunstps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusubGSTJson, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusubGSTereturn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusubXlExpt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnutallyimp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnutallyimpPurchases, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnutallymainimp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optReconcile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
