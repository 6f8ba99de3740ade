Partial Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Me._lblHeading_5 = New System.Windows.Forms.Label()
        Me._lblHeading_2 = New System.Windows.Forms.Label()
        Me._lblHeading_4 = New System.Windows.Forms.Label()
        Me._lblHeading_3 = New System.Windows.Forms.Label()
        Me._lblHeading_0 = New System.Windows.Forms.Label()
        Me._lblHeading_1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtdummy = New System.Windows.Forms.TextBox()
        Me._Toolbar_3 = New System.Windows.Forms.ToolStrip()
        Me.__Toolbar_3_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar_4 = New System.Windows.Forms.ToolStrip()
        Me.__Toolbar_4_Button1 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button2 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button3 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button4 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button5 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button6 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button7 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button8 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button9 = New System.Windows.Forms.ToolStripButton()
        Me.__Toolbar_4_Button10 = New System.Windows.Forms.ToolStripButton()
        Me.FraMassImport = New System.Windows.Forms.Panel()
        Me.CmdCancelMI = New System.Windows.Forms.Button()
        Me._PbarMassImport_0 = New System.Windows.Forms.ProgressBar()
        Me._PbarMassImport_1 = New System.Windows.Forms.ProgressBar()
        Me.lblResumeRecreateMIS = New System.Windows.Forms.Label()
        Me._Label2_5 = New System.Windows.Forms.Label()
        Me._Label2_3 = New System.Windows.Forms.Label()
        Me.LblMassImport = New System.Windows.Forms.Label()
        Me._Toolbar_5 = New System.Windows.Forms.ToolStrip()
        Me.__Toolbar_5_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._MSHFlexInter_0 = New AxwingridCAERPV1.Axwingrid()
        Me.fraGSTdetail = New System.Windows.Forms.Panel()
        Me._txtname_23 = New System.Windows.Forms.TextBox()
        Me._txtname_20 = New System.Windows.Forms.TextBox()
        Me.lst_qrmp = New TelvaNix.WinCheckedListbox()
        Me._ChkArray_10 = New System.Windows.Forms.CheckBox()
        Me.pbdemohelp = New System.Windows.Forms.PictureBox()
        Me._txtname_18 = New System.Windows.Forms.TextBox()
        Me._Picasstyear1_2 = New System.Windows.Forms.PictureBox()
        Me._ChkArray_9 = New System.Windows.Forms.CheckBox()
        Me._Command1_3 = New System.Windows.Forms.Button()
        Me._Command1_2 = New System.Windows.Forms.Button()
        Me._txtname_16 = New System.Windows.Forms.TextBox()
        Me._txtname_13 = New System.Windows.Forms.TextBox()
        Me._picNext_1 = New System.Windows.Forms.Panel()
        Me._Command1_0 = New System.Windows.Forms.Button()
        Me._txtname_17 = New System.Windows.Forms.TextBox()
        Me._txtname_15 = New System.Windows.Forms.TextBox()
        Me._txtname_14 = New System.Windows.Forms.TextBox()
        Me._txtname_12 = New System.Windows.Forms.TextBox()
        Me._txtname_11 = New System.Windows.Forms.TextBox()
        Me._Command1_1 = New System.Windows.Forms.Button()
        Me.lblunregcopy = New System.Windows.Forms.Label()
        Me.lblgstdemocount = New System.Windows.Forms.Label()
        Me._Label1_31 = New System.Windows.Forms.Label()
        Me._Label1_30 = New System.Windows.Forms.Label()
        Me._Label1_29 = New System.Windows.Forms.Label()
        Me._Label1_27 = New System.Windows.Forms.Label()
        Me._Label1_23 = New System.Windows.Forms.Label()
        Me._Label1_18 = New System.Windows.Forms.Label()
        Me._Label1_26 = New System.Windows.Forms.Label()
        Me._Label1_25 = New System.Windows.Forms.Label()
        Me._Label1_24 = New System.Windows.Forms.Label()
        Me._Label1_22 = New System.Windows.Forms.Label()
        Me._Label1_21 = New System.Windows.Forms.Label()
        Me._Label1_19 = New System.Windows.Forms.Label()
        Me._Label1_16 = New System.Windows.Forms.Label()
        Me._Label1_17 = New System.Windows.Forms.Label()
        Me.lbldummy = New System.Windows.Forms.Label()
        Me.ChkArray = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Command1 = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label3 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label8 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Lines = New TelvaNix.LineShapeArray(Me.components)
        Me.MSFGsw = New TelvaNix.AxwingridArray(Me.components)
        Me.MSHFlexInter = New TelvaNix.AxwingridArray(Me.components)
        Me.MnuPyImportArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MsfgInter = New TelvaNix.AxwingridArray(Me.components)
        Me.PbarMassImport = New Microsoft.VisualBasic.Compatibility.VB6.ProgressBarArray(Me.components)
        Me.PicCmb = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.PicSeparateWindow = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.Picasstyear1 = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.Toolbar = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripArray(Me.components)
        Me.chkSenior_new = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.chkShowAll = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmbArray = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cmdErrorWindow = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.framovepannel = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.lblErrWarningButton = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblHeading = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblalt = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblct = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblhot = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblreg = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lstPin = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me.mnu9genannualreport = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuForm3CEB = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGST3B_Web = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR1ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR2ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR3ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR4ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR5ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR6ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR7ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTR_1A_ereturnArr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGST_RETURN = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuGSTmonth = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuItrdata = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuOnlineChallanArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuOtherFormsDept = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuOtherFormsOnline = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuQutrGSTmonth = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuRecentList = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuSrvcTxPop = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuTBItr1 = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuTrialBalanceMainSub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnu_form61_array = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuexpndCollapse = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuformBA_Wtx = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuformline = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuformlineITR = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnumiscsub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnumiscsubs = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubDownData2 = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubEReturn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTErtrn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTPapertrn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTR4Annual_Arr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTR9 = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGSTR9C = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGetData = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGstForms = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubGstr9exp = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubPaperReturn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubcmpAprJun = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubcmpJanMar = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubcmpJulSep = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubcmpOctDec = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubfile = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubotherItrdata = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnusubsummary = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnutemplateArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.picNext = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.picSplBusinessHelp = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.picleft = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.txtname = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.Shape = New TelvaNix.OvalShapeArray(Me.components)
        Me.ShpGSTTXTBorder = New TelvaNix.OvalShapeArray(Me.components)
        Me.shpTxtBorder = New TelvaNix.OvalShapeArray(Me.components)
        Me.lblgtooltip = New System.Windows.Forms.Label()
        CType(Me._Picasstyear1_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Picasstyear1_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDownloadUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picSplBusinessHelp_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PicSeparateWindow_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PicSeparateWindow_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPANvalidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picSplBusinessHelp_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picSplBusinessHelp_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picQuarterHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgclosefile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.fraonlinefeature.SuspendLayout()
        Me.FraTraining.SuspendLayout()
        CType(Me.PicTraining, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frabetaedit.SuspendLayout()
        Me.Fraoffer.SuspendLayout()
        CType(Me.PicfreeOffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Toolbar_0.SuspendLayout()
        Me.FrmXML.SuspendLayout()
        CType(Me.msfgWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgxml, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picdummy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Fraerr.SuspendLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._MSFGsw_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraprogress.SuspendLayout()
        Me.frapanel.SuspendLayout()
        Me._framovepannel_2.SuspendLayout()
        Me._framovepannel_1.SuspendLayout()
        Me._framovepannel_0.SuspendLayout()
        CType(Me._picleft_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picleft_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Toolbar_1.SuspendLayout()
        Me._Toolbar_2.SuspendLayout()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fradetail.SuspendLayout()
        CType(Me._MsfgInter_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frarevised.SuspendLayout()
        CType(Me.msfgfocus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frastatusdetails.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me._PicCmb_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._PicCmb_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSenior.SuspendLayout()
        Me.Fragender.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me._Toolbar_3.SuspendLayout()
        Me._Toolbar_4.SuspendLayout()
        Me.FraMassImport.SuspendLayout()
        Me._Toolbar_5.SuspendLayout()
        CType(Me._MSHFlexInter_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraGSTdetail.SuspendLayout()
        CType(Me.pbdemohelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Picasstyear1_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Command1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGsw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSHFlexInter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuPyImportArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgInter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PbarMassImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCmb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSeparateWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picasstyear1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Toolbar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSenior_new, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdErrorWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.framovepannel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblErrWarningButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblHeading, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblalt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblhot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblreg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstPin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnu9genannualreport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuForm3CEB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGST3B_Web, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR1ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR2ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR3ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR4ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR5ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR6ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR7ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTR_1A_ereturnArr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGST_RETURN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuGSTmonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuItrdata, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuOnlineChallanArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuOtherFormsDept, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuOtherFormsOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuQutrGSTmonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuRecentList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuSrvcTxPop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuTBItr1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuTrialBalanceMainSub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnu_form61_array, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuexpndCollapse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuformBA_Wtx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuformline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuformlineITR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnumiscsubs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubDownData2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubEReturn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTErtrn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTPapertrn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTR4Annual_Arr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTR9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGSTR9C, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGetData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGstForms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubGstr9exp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubPaperReturn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubcmpAprJun, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubcmpJanMar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubcmpJulSep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubcmpOctDec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubotherItrdata, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnusubsummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnutemplateArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplBusinessHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picleft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Shape, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShpGSTTXTBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.shpTxtBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_lblErrWarningButton_2
        '
        Me._lblErrWarningButton_2.AutoSize = True
        Me._lblErrWarningButton_2.BackColor = System.Drawing.Color.Transparent
        Me._lblErrWarningButton_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblErrWarningButton_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblErrWarningButton_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblErrWarningButton.SetIndex(Me._lblErrWarningButton_2, CType(2, Short))
        Me._lblErrWarningButton_2.Location = New System.Drawing.Point(0, 0)
        Me._lblErrWarningButton_2.Name = "_lblErrWarningButton_2"
        Me._lblErrWarningButton_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblErrWarningButton_2.Size = New System.Drawing.Size(0, 19)
        Me._lblErrWarningButton_2.TabIndex = 232
        Me._lblErrWarningButton_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblErrWarningButton_2, "Click here to see the Warnings")
        Me._lblErrWarningButton_2.Visible = False
        '
        '_lblErrWarningButton_3
        '
        Me._lblErrWarningButton_3.AutoSize = True
        Me._lblErrWarningButton_3.BackColor = System.Drawing.Color.Transparent
        Me._lblErrWarningButton_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblErrWarningButton_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblErrWarningButton_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblErrWarningButton.SetIndex(Me._lblErrWarningButton_3, CType(3, Short))
        Me._lblErrWarningButton_3.Location = New System.Drawing.Point(0, 0)
        Me._lblErrWarningButton_3.Name = "_lblErrWarningButton_3"
        Me._lblErrWarningButton_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblErrWarningButton_3.Size = New System.Drawing.Size(0, 19)
        Me._lblErrWarningButton_3.TabIndex = 233
        Me._lblErrWarningButton_3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblErrWarningButton_3, "Click here to see the Warnings")
        Me._lblErrWarningButton_3.Visible = False
        '
        '_lblErrWarningButton_1
        '
        Me._lblErrWarningButton_1.BackColor = System.Drawing.Color.Transparent
        Me._lblErrWarningButton_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblErrWarningButton_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblErrWarningButton_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblErrWarningButton_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblErrWarningButton.SetIndex(Me._lblErrWarningButton_1, CType(1, Short))
        Me._lblErrWarningButton_1.Location = New System.Drawing.Point(504, 4)
        Me._lblErrWarningButton_1.Name = "_lblErrWarningButton_1"
        Me._lblErrWarningButton_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblErrWarningButton_1.Size = New System.Drawing.Size(120, 21)
        Me._lblErrWarningButton_1.TabIndex = 177
        Me._lblErrWarningButton_1.Text = "Warnings"
        Me._lblErrWarningButton_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblErrWarningButton_1, "Click here to see the Warnings")
        '
        '_lblErrWarningButton_0
        '
        Me._lblErrWarningButton_0.BackColor = System.Drawing.Color.Transparent
        Me._lblErrWarningButton_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblErrWarningButton_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblErrWarningButton_0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblErrWarningButton_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblErrWarningButton.SetIndex(Me._lblErrWarningButton_0, CType(0, Short))
        Me._lblErrWarningButton_0.Location = New System.Drawing.Point(322, 4)
        Me._lblErrWarningButton_0.Name = "_lblErrWarningButton_0"
        Me._lblErrWarningButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblErrWarningButton_0.Size = New System.Drawing.Size(100, 21)
        Me._lblErrWarningButton_0.TabIndex = 176
        Me._lblErrWarningButton_0.Text = "Errors"
        Me._lblErrWarningButton_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._lblErrWarningButton_0, "Click here to see the Errors")
        '
        '_cmdErrorWindow_1
        '
        Me._cmdErrorWindow_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdErrorWindow_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._cmdErrorWindow_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdErrorWindow_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._cmdErrorWindow_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._cmdErrorWindow_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdErrorWindow_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdErrorWindow.SetIndex(Me._cmdErrorWindow_1, CType(1, Short))
        Me._cmdErrorWindow_1.Location = New System.Drawing.Point(563, 1)
        Me._cmdErrorWindow_1.Name = "_cmdErrorWindow_1"
        Me._cmdErrorWindow_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdErrorWindow_1.Size = New System.Drawing.Size(17, 16)
        Me._cmdErrorWindow_1.TabIndex = 157
        Me.ToolTip1.SetToolTip(Me._cmdErrorWindow_1, "Close window")
        Me._cmdErrorWindow_1.UseVisualStyleBackColor = False
        '
        '_cmdErrorWindow_0
        '
        Me._cmdErrorWindow_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdErrorWindow_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._cmdErrorWindow_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdErrorWindow_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._cmdErrorWindow_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._cmdErrorWindow_0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdErrorWindow_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdErrorWindow.SetIndex(Me._cmdErrorWindow_0, CType(0, Short))
        Me._cmdErrorWindow_0.Location = New System.Drawing.Point(539, 1)
        Me._cmdErrorWindow_0.Name = "_cmdErrorWindow_0"
        Me._cmdErrorWindow_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdErrorWindow_0.Size = New System.Drawing.Size(17, 16)
        Me._cmdErrorWindow_0.TabIndex = 156
        Me.ToolTip1.SetToolTip(Me._cmdErrorWindow_0, "Minimize window")
        Me._cmdErrorWindow_0.UseVisualStyleBackColor = False
        '
        '_Picasstyear1_1
        '
        Me._Picasstyear1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me._Picasstyear1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picasstyear1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picasstyear1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picasstyear1.SetIndex(Me._Picasstyear1_1, CType(1, Short))
        Me._Picasstyear1_1.Location = New System.Drawing.Point(536, 15)
        Me._Picasstyear1_1.Name = "_Picasstyear1_1"
        Me._Picasstyear1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picasstyear1_1.Size = New System.Drawing.Size(17, 17)
        Me._Picasstyear1_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._Picasstyear1_1.TabIndex = 187
        Me._Picasstyear1_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._Picasstyear1_1, "Change Status")
        '
        '_Picasstyear1_0
        '
        Me._Picasstyear1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me._Picasstyear1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picasstyear1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picasstyear1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picasstyear1.SetIndex(Me._Picasstyear1_0, CType(0, Short))
        Me._Picasstyear1_0.Location = New System.Drawing.Point(352, 15)
        Me._Picasstyear1_0.Name = "_Picasstyear1_0"
        Me._Picasstyear1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picasstyear1_0.Size = New System.Drawing.Size(17, 17)
        Me._Picasstyear1_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._Picasstyear1_0.TabIndex = 186
        Me._Picasstyear1_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._Picasstyear1_0, "Change Assessment Year")
        '
        'PicDownloadUpdate
        '
        Me.PicDownloadUpdate.BackColor = System.Drawing.Color.White
        Me.PicDownloadUpdate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicDownloadUpdate.ForeColor = System.Drawing.Color.White
        Me.PicDownloadUpdate.Location = New System.Drawing.Point(736, 7)
        Me.PicDownloadUpdate.Name = "PicDownloadUpdate"
        Me.PicDownloadUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicDownloadUpdate.Size = New System.Drawing.Size(17, 21)
        Me.PicDownloadUpdate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicDownloadUpdate.TabIndex = 185
        Me.PicDownloadUpdate.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicDownloadUpdate, "Online PAN Validation")
        Me.PicDownloadUpdate.Visible = False
        '
        '_picSplBusinessHelp_2
        '
        Me._picSplBusinessHelp_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._picSplBusinessHelp_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picSplBusinessHelp_2.ForeColor = System.Drawing.Color.White
        Me.picSplBusinessHelp.SetIndex(Me._picSplBusinessHelp_2, CType(2, Short))
        Me._picSplBusinessHelp_2.Location = New System.Drawing.Point(0, 0)
        Me._picSplBusinessHelp_2.Name = "_picSplBusinessHelp_2"
        Me._picSplBusinessHelp_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picSplBusinessHelp_2.Size = New System.Drawing.Size(18, 20)
        Me._picSplBusinessHelp_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picSplBusinessHelp_2.TabIndex = 253
        Me._picSplBusinessHelp_2.TabStop = False
        Me._picSplBusinessHelp_2.Tag = "LOCALITY_POST"
        Me.ToolTip1.SetToolTip(Me._picSplBusinessHelp_2, "Show Help")
        Me._picSplBusinessHelp_2.Visible = False
        '
        '_PicSeparateWindow_1
        '
        Me._PicSeparateWindow_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me._PicSeparateWindow_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicSeparateWindow_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicSeparateWindow_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicSeparateWindow.SetIndex(Me._PicSeparateWindow_1, CType(1, Short))
        Me._PicSeparateWindow_1.Location = New System.Drawing.Point(344, 74)
        Me._PicSeparateWindow_1.Name = "_PicSeparateWindow_1"
        Me._PicSeparateWindow_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicSeparateWindow_1.Size = New System.Drawing.Size(9, 9)
        Me._PicSeparateWindow_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PicSeparateWindow_1.TabIndex = 189
        Me._PicSeparateWindow_1.TabStop = False
        Me._PicSeparateWindow_1.Tag = "ADDRESS"
        Me.ToolTip1.SetToolTip(Me._PicSeparateWindow_1, "Enter Address in separate window")
        Me._PicSeparateWindow_1.Visible = False
        '
        '_PicSeparateWindow_0
        '
        Me._PicSeparateWindow_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me._PicSeparateWindow_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicSeparateWindow_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicSeparateWindow_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicSeparateWindow.SetIndex(Me._PicSeparateWindow_0, CType(0, Short))
        Me._PicSeparateWindow_0.Location = New System.Drawing.Point(344, 30)
        Me._PicSeparateWindow_0.Name = "_PicSeparateWindow_0"
        Me._PicSeparateWindow_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicSeparateWindow_0.Size = New System.Drawing.Size(9, 9)
        Me._PicSeparateWindow_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PicSeparateWindow_0.TabIndex = 188
        Me._PicSeparateWindow_0.TabStop = False
        Me._PicSeparateWindow_0.Tag = "NAME"
        Me.ToolTip1.SetToolTip(Me._PicSeparateWindow_0, "Assessee name as per PAN database")
        Me._PicSeparateWindow_0.Visible = False
        '
        'PicPANvalidation
        '
        Me.PicPANvalidation.BackColor = System.Drawing.Color.White
        Me.PicPANvalidation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicPANvalidation.ForeColor = System.Drawing.Color.White
        Me.PicPANvalidation.Location = New System.Drawing.Point(0, 0)
        Me.PicPANvalidation.Name = "PicPANvalidation"
        Me.PicPANvalidation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicPANvalidation.Size = New System.Drawing.Size(20, 20)
        Me.PicPANvalidation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicPANvalidation.TabIndex = 184
        Me.PicPANvalidation.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicPANvalidation, "Online PAN Validation")
        Me.PicPANvalidation.Visible = False
        '
        '_picSplBusinessHelp_1
        '
        Me._picSplBusinessHelp_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._picSplBusinessHelp_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picSplBusinessHelp_1.ForeColor = System.Drawing.Color.White
        Me.picSplBusinessHelp.SetIndex(Me._picSplBusinessHelp_1, CType(1, Short))
        Me._picSplBusinessHelp_1.Location = New System.Drawing.Point(331, 305)
        Me._picSplBusinessHelp_1.Name = "_picSplBusinessHelp_1"
        Me._picSplBusinessHelp_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picSplBusinessHelp_1.Size = New System.Drawing.Size(18, 20)
        Me._picSplBusinessHelp_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picSplBusinessHelp_1.TabIndex = 243
        Me._picSplBusinessHelp_1.TabStop = False
        Me._picSplBusinessHelp_1.Tag = "CURR_DATE"
        Me.ToolTip1.SetToolTip(Me._picSplBusinessHelp_1, "Show Help")
        '
        '_Label1_32
        '
        Me._Label1_32.AutoSize = True
        Me._Label1_32.BackColor = System.Drawing.Color.Transparent
        Me._Label1_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_32.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_32, CType(32, Short))
        Me._Label1_32.Location = New System.Drawing.Point(48, 7)
        Me._Label1_32.Name = "_Label1_32"
        Me._Label1_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_32.Size = New System.Drawing.Size(0, 16)
        Me._Label1_32.TabIndex = 230
        Me.ToolTip1.SetToolTip(Me._Label1_32, "Click here to edit.")
        Me._Label1_32.Visible = False
        '
        'lblerrlist
        '
        Me.lblerrlist.AutoSize = True
        Me.lblerrlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblerrlist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblerrlist.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblerrlist.ForeColor = System.Drawing.Color.White
        Me.lblerrlist.Location = New System.Drawing.Point(5, 356)
        Me.lblerrlist.Name = "lblerrlist"
        Me.lblerrlist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblerrlist.Size = New System.Drawing.Size(65, 16)
        Me.lblerrlist.TabIndex = 245
        Me.lblerrlist.Text = "Error List"
        Me.lblerrlist.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblerrlist, "Maximise Error List")
        Me.lblerrlist.Visible = False
        '
        '_picNext_0
        '
        Me._picNext_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me._picNext_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picNext_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picNext_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picNext.SetIndex(Me._picNext_0, CType(0, Short))
        Me._picNext_0.Location = New System.Drawing.Point(696, 468)
        Me._picNext_0.Name = "_picNext_0"
        Me._picNext_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picNext_0.Size = New System.Drawing.Size(79, 22)
        Me._picNext_0.TabIndex = 34
        Me._picNext_0.TabStop = True
        Me.ToolTip1.SetToolTip(Me._picNext_0, "To Compute [ F5 ]")
        '
        '_picSplBusinessHelp_0
        '
        Me._picSplBusinessHelp_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._picSplBusinessHelp_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picSplBusinessHelp_0.ForeColor = System.Drawing.Color.White
        Me.picSplBusinessHelp.SetIndex(Me._picSplBusinessHelp_0, CType(0, Short))
        Me._picSplBusinessHelp_0.Location = New System.Drawing.Point(240, 211)
        Me._picSplBusinessHelp_0.Name = "_picSplBusinessHelp_0"
        Me._picSplBusinessHelp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picSplBusinessHelp_0.Size = New System.Drawing.Size(18, 20)
        Me._picSplBusinessHelp_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picSplBusinessHelp_0.TabIndex = 170
        Me._picSplBusinessHelp_0.TabStop = False
        Me._picSplBusinessHelp_0.Tag = "SPL_BUSINESS"
        Me.ToolTip1.SetToolTip(Me._picSplBusinessHelp_0, "Show Help")
        '
        'picQuarterHelp
        '
        Me.picQuarterHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picQuarterHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.picQuarterHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picQuarterHelp.ForeColor = System.Drawing.Color.White
        Me.picQuarterHelp.Location = New System.Drawing.Point(0, 0)
        Me.picQuarterHelp.Name = "picQuarterHelp"
        Me.picQuarterHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picQuarterHelp.Size = New System.Drawing.Size(18, 20)
        Me.picQuarterHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQuarterHelp.TabIndex = 225
        Me.picQuarterHelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picQuarterHelp, "Show Help")
        Me.picQuarterHelp.Visible = False
        '
        'imgclosefile
        '
        Me.imgclosefile.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgclosefile.Location = New System.Drawing.Point(1000, 22)
        Me.imgclosefile.Name = "imgclosefile"
        Me.imgclosefile.Size = New System.Drawing.Size(16, 13)
        Me.imgclosefile.TabIndex = 260
        Me.imgclosefile.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imgclosefile, "Close File")
        '
        'ShapeContainer8
        '
        Me.ShapeContainer8.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer8.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer8.Name = "ShapeContainer8"
        Me.ShapeContainer8.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape_4})
        Me.ShapeContainer8.Size = New System.Drawing.Size(150, 150)
        Me.ShapeContainer8.TabIndex = 0
        Me.ShapeContainer8.TabStop = False
        '
        '_Shape_4
        '
        Me._Shape_4.BackColor = System.Drawing.SystemColors.Window
        Me._Shape_4.BorderColor = System.Drawing.SystemColors.WindowText
        Me._Shape_4.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Me._Shape_4.FillColor = System.Drawing.Color.Black
        Me.Shape.SetIndex(Me._Shape_4, 4)
        Me._Shape_4.Location = New System.Drawing.Point(8, 4)
        Me._Shape_4.Name = "_Shape_4"
        Me._Shape_4.Size = New System.Drawing.Size(65, 17)
        Me._Shape_4.Visible = False
        '
        'ShapeContainer7
        '
        Me.ShapeContainer7.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer7.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer7.Name = "ShapeContainer7"
        Me.ShapeContainer7.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._ShpGSTTXTBorder_0})
        Me.ShapeContainer7.Size = New System.Drawing.Size(744, 500)
        Me.ShapeContainer7.TabIndex = 263
        Me.ShapeContainer7.TabStop = False
        '
        '_ShpGSTTXTBorder_0
        '
        Me._ShpGSTTXTBorder_0.BackColor = System.Drawing.SystemColors.Window
        Me._ShpGSTTXTBorder_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me._ShpGSTTXTBorder_0.FillColor = System.Drawing.Color.Black
        Me.ShpGSTTXTBorder.SetIndex(Me._ShpGSTTXTBorder_0, 0)
        Me._ShpGSTTXTBorder_0.Location = New System.Drawing.Point(8, 408)
        Me._ShpGSTTXTBorder_0.Name = "_ShpGSTTXTBorder_0"
        Me._ShpGSTTXTBorder_0.Size = New System.Drawing.Size(89, 65)
        Me._ShpGSTTXTBorder_0.Visible = False
        '
        'ShapeContainer6
        '
        Me.ShapeContainer6.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer6.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer6.Name = "ShapeContainer6"
        Me.ShapeContainer6.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Shape_0})
        Me.ShapeContainer6.Size = New System.Drawing.Size(150, 150)
        Me.ShapeContainer6.TabIndex = 0
        Me.ShapeContainer6.TabStop = False
        '
        '_Shape_0
        '
        Me._Shape_0.BackColor = System.Drawing.SystemColors.Window
        Me._Shape_0.BorderColor = System.Drawing.SystemColors.WindowText
        Me._Shape_0.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Me._Shape_0.FillColor = System.Drawing.Color.Black
        Me.Shape.SetIndex(Me._Shape_0, 0)
        Me._Shape_0.Location = New System.Drawing.Point(8, 4)
        Me._Shape_0.Name = "_Shape_0"
        Me._Shape_0.Size = New System.Drawing.Size(65, 17)
        Me._Shape_0.Visible = False
        '
        'ShapeContainer5
        '
        Me.ShapeContainer5.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer5.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer5.Name = "ShapeContainer5"
        Me.ShapeContainer5.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._shpTxtBorder_0, Me._Shape_2, Me._Shape_1})
        Me.ShapeContainer5.Size = New System.Drawing.Size(361, 447)
        Me.ShapeContainer5.TabIndex = 259
        Me.ShapeContainer5.TabStop = False
        '
        '_shpTxtBorder_0
        '
        Me._shpTxtBorder_0.BackColor = System.Drawing.SystemColors.Window
        Me._shpTxtBorder_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me._shpTxtBorder_0.FillColor = System.Drawing.Color.Black
        Me.shpTxtBorder.SetIndex(Me._shpTxtBorder_0, 0)
        Me._shpTxtBorder_0.Location = New System.Drawing.Point(0, 0)
        Me._shpTxtBorder_0.Name = "_shpTxtBorder_0"
        Me._shpTxtBorder_0.Size = New System.Drawing.Size(89, 65)
        Me._shpTxtBorder_0.Visible = False
        '
        '_Shape_2
        '
        Me._Shape_2.BackColor = System.Drawing.SystemColors.Window
        Me._Shape_2.BorderColor = System.Drawing.SystemColors.WindowText
        Me._Shape_2.BorderStyle = System.Drawing.Drawing2D.DashStyle.Custom
        Me._Shape_2.FillColor = System.Drawing.Color.Black
        Me.Shape.SetIndex(Me._Shape_2, 2)
        Me._Shape_2.Location = New System.Drawing.Point(256, 328)
        Me._Shape_2.Name = "_Shape_2"
        Me._Shape_2.SelectionColor = System.Drawing.Color.Transparent
        Me._Shape_2.Size = New System.Drawing.Size(89, 25)
        '
        '_Shape_1
        '
        Me._Shape_1.BackColor = System.Drawing.SystemColors.Window
        Me._Shape_1.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me._Shape_1.FillColor = System.Drawing.Color.Black
        Me.Shape.SetIndex(Me._Shape_1, 1)
        Me._Shape_1.Location = New System.Drawing.Point(24, 400)
        Me._Shape_1.Name = "_Shape_1"
        Me._Shape_1.Size = New System.Drawing.Size(313, 33)
        '
        'ShapeContainer4
        '
        Me.ShapeContainer4.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer4.Name = "ShapeContainer4"
        Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.ShReg, Me.ShXml, Me.shpassessborder})
        Me.ShapeContainer4.Size = New System.Drawing.Size(953, 38)
        Me.ShapeContainer4.TabIndex = 216
        Me.ShapeContainer4.TabStop = False
        '
        'ShReg
        '
        Me.ShReg.BackColor = System.Drawing.SystemColors.Window
        Me.ShReg.BorderColor = System.Drawing.SystemColors.InactiveCaption
    End Sub
#End Region
End Class
