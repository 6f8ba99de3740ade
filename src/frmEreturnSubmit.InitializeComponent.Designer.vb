Partial Class frmEreturnSubmit
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEreturnSubmit))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.txtMassDOB = New System.Windows.Forms.TextBox
Me.txtPasswordMassStatus = New System.Windows.Forms.TextBox
Me._picToolBar_3 = New System.Windows.Forms.Panel
Me._picToolBar_1 = New System.Windows.Forms.Panel
Me._imgToolbar_1 = New System.Windows.Forms.PictureBox
Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
Me.Shape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
Me.msfgmsg = New AxwingridCAERPV1.Axwingrid
Me.framsg = New System.Windows.Forms.Panel
Me.LblBrowserMsg = New System.Windows.Forms.Label
Me.tmrDialogboxfill = New System.Windows.Forms.Timer(components)
Me.tmr_adhaar = New System.Windows.Forms.Timer(components)
Me.Tmr_e_Veryfy = New System.Windows.Forms.Timer(components)
Me.tmr_PCD = New System.Windows.Forms.Timer(components)
Me.TmrURLchange = New System.Windows.Forms.Timer(Me.components)
Me.tmr_webPage_error = New System.Windows.Forms.Timer(components)
Me.TmrjavaMsg = New System.Windows.Forms.Timer(components)
Me.ProcessingStatusTmr = New System.Windows.Forms.Timer(Me.components)
Me.DialogBoxOpn_Tmr = New System.Windows.Forms.Timer(Me.components)
Me.fraMassStatus = New System.Windows.Forms.Panel
Me._cmdContinueMassStatus_0 = New System.Windows.Forms.Button
Me.cmdCancelMassStatus = New System.Windows.Forms.Button
Me._cmdContinueMassStatus_1 = New System.Windows.Forms.Button
Me.cmdSkipMassStatus = New System.Windows.Forms.Button
Me.pbMassStatus = New System.Windows.Forms.ProgressBar
Me.LblMassDOB = New System.Windows.Forms.Label
Me.lblMassEfiling2 = New System.Windows.Forms.Label
Me.lblMassEfiling = New System.Windows.Forms.Label
Me.lblPasswordMassStatus = New System.Windows.Forms.Label
Me.FraMsgEnterDOB = New System.Windows.Forms.Panel
Me.lblMsgEnterCode = New System.Windows.Forms.Label
Me.timer_unloadForm = New System.Windows.Forms.Timer(Me.components)
Me.TimerMessageBlink = New System.Windows.Forms.Timer(Me.components)
Me.FraToolbar = New System.Windows.Forms.Panel
Me.cmdskiplogin = New System.Windows.Forms.Button
Me.Fra26AS = New System.Windows.Forms.Panel
Me._OptQuater_1 = New System.Windows.Forms.RadioButton
Me._OptAnnual_0 = New System.Windows.Forms.RadioButton
Me._OptXlExport_2 = New System.Windows.Forms.RadioButton
Me._optview_1 = New System.Windows.Forms.RadioButton
Me._OptImport_0 = New System.Windows.Forms.RadioButton
Me.cmdFillSignFile = New System.Windows.Forms.Button
Me.cmdCopySignPath = New System.Windows.Forms.Button
Me.Label10 = New System.Windows.Forms.Label
Me._picToolBar_2 = New System.Windows.Forms.Panel
Me._imgToolbar_2 = New System.Windows.Forms.PictureBox
Me.LblRetry = New System.Windows.Forms.Label
Me.cmdViewxml = New System.Windows.Forms.Button
Me.TxtXmlFilePath = New System.Windows.Forms.TextBox
Me._picToolBar_0 = New System.Windows.Forms.Panel
Me.lblBack = New System.Windows.Forms.Label
Me._imgToolbar_0 = New System.Windows.Forms.PictureBox
Me.lblassesseename = New System.Windows.Forms.Label
Me.lbl26AS = New System.Windows.Forms.Label
Me.lblMultiXMLdownload = New System.Windows.Forms.Label
Me.LblFilePath = New System.Windows.Forms.Label
Me.Label21 = New System.Windows.Forms.Label
Me.tmrNav = New System.Windows.Forms.Timer(Me.components)
Me.fraNavigProgress = New System.Windows.Forms.Panel
Me.PbNav = New System.Windows.Forms.ProgressBar
Me.lblNavMsg = New System.Windows.Forms.Label
Me.Frasavedetails = New System.Windows.Forms.Panel
Me.txtpassword = New System.Windows.Forms.TextBox
Me.txtassesseename = New System.Windows.Forms.TextBox
Me.txtpan = New System.Windows.Forms.TextBox
Me.cmdsave = New System.Windows.Forms.Button
Me.Cmdsavingcancel = New System.Windows.Forms.Button
Me.Label11 = New System.Windows.Forms.Label
Me.Label6 = New System.Windows.Forms.Label
Me.Label7 = New System.Windows.Forms.Label
Me.Label9 = New System.Windows.Forms.Label
Me.Label5 = New System.Windows.Forms.Label
Me.Label8 = New System.Windows.Forms.Label
Me.fradetails = New System.Windows.Forms.Panel
Me.Cmdlogin = New System.Windows.Forms.Button
Me.Optdiff = New System.Windows.Forms.RadioButton
Me.Optsame = New System.Windows.Forms.RadioButton
Me.cmdstop = New System.Windows.Forms.Button
Me.prgbar_navigate = New System.Windows.Forms.ProgressBar
Me.lbloption = New System.Windows.Forms.Label
Me.lblassessee = New System.Windows.Forms.Label
Me.Label12 = New System.Windows.Forms.Label
Me.Label13 = New System.Windows.Forms.Label
Me.Label14 = New System.Windows.Forms.Label
Me.lblpan = New System.Windows.Forms.Label
Me.Label15 = New System.Windows.Forms.Label
Me.chkshow = New System.Windows.Forms.CheckBox
Me.cmdxml = New System.Windows.Forms.Button
Me.EreturnTimer = New System.Windows.Forms.Timer(Me.components)
Me.frausername = New System.Windows.Forms.Panel
Me.cmdupload = New System.Windows.Forms.Button
Me.cmdbrowsefile = New System.Windows.Forms.Button
Me.cmdcancel = New System.Windows.Forms.Button
Me.Optnotdigital = New System.Windows.Forms.RadioButton
Me.Optdigital = New System.Windows.Forms.RadioButton
Me.txtpath = New System.Windows.Forms.TextBox
Me.txtpass = New System.Windows.Forms.TextBox
Me.txtname = New System.Windows.Forms.TextBox
Me.lblwait = New System.Windows.Forms.Label
Me.Label4 = New System.Windows.Forms.Label
Me.Label1 = New System.Windows.Forms.Label
Me.Label2 = New System.Windows.Forms.Label
Me.Label3 = New System.Windows.Forms.Label
Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
Me.pb = New System.Windows.Forms.ProgressBar
Me.msfGrid = New AxwingridCAERPV1.Axwingrid
Me.MSFGProcessingStatus = New AxwingridCAERPV1.Axwingrid
Me.MsfgEvents = New AxwingridCAERPV1.Axwingrid
Me.MSFGCAdetails = New AxwingridCAERPV1.Axwingrid
Me.MSFg_befornav = New AxwingridCAERPV1.Axwingrid
Me.LbldecessedFile = New System.Windows.Forms.Label
Me.Lbl_skipADDCA = New System.Windows.Forms.Label
Me.LblAddCALink = New System.Windows.Forms.Label
Me.LblUsbToken = New System.Windows.Forms.Label
Me.lblwarning = New System.Windows.Forms.Label
Me.imgforward = New System.Windows.Forms.PictureBox
Me.imgback = New System.Windows.Forms.PictureBox
Me.OptAnnual = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
Me.OptImport = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
Me.OptQuater = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
Me.OptXlExport = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
Me.cmdContinueMassStatus = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.imgToolbar = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
Me.optview = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
Me.picToolBar = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
Me._picToolBar_1.SuspendLayout()
CType(Me._imgToolbar_1, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.msfgmsg, System.ComponentModel.ISupportInitialize).BeginInit()
Me.framsg.SuspendLayout()
Me.fraMassStatus.SuspendLayout()
Me.FraMsgEnterDOB.SuspendLayout()
Me.FraToolbar.SuspendLayout()
Me.Fra26AS.SuspendLayout()
Me._picToolBar_2.SuspendLayout()
CType(Me._imgToolbar_2, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me._imgToolbar_0, System.ComponentModel.ISupportInitialize).BeginInit()
Me.fraNavigProgress.SuspendLayout()
Me.Frasavedetails.SuspendLayout()
Me.fradetails.SuspendLayout()
Me.frausername.SuspendLayout()
CType(Me.msfGrid, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.MSFGProcessingStatus, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.MsfgEvents, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.MSFGCAdetails, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.MSFg_befornav, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.imgforward, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.imgback, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.OptAnnual, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.OptImport, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.OptQuater, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.OptXlExport, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdContinueMassStatus, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.imgToolbar, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.optview, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.picToolBar, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'txtMassDOB
'
Me.txtMassDOB.AcceptsReturn = True
Me.txtMassDOB.BackColor = System.Drawing.SystemColors.Window
Me.txtMassDOB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtMassDOB.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtMassDOB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtMassDOB.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtMassDOB.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtMassDOB.Location = New System.Drawing.Point(136, 8)
Me.txtMassDOB.MaxLength = 0
Me.txtMassDOB.Name = "txtMassDOB"
Me.txtMassDOB.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtMassDOB.Size = New System.Drawing.Size(89, 22)
Me.txtMassDOB.TabIndex = 58
Me.ToolTip1.SetToolTip(Me.txtMassDOB, "Date of birth(DD/MM/YYYY)")
Me.txtMassDOB.Visible = False
'
'txtPasswordMassStatus
'
Me.txtPasswordMassStatus.AcceptsReturn = True
Me.txtPasswordMassStatus.BackColor = System.Drawing.SystemColors.Window
Me.txtPasswordMassStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtPasswordMassStatus.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtPasswordMassStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtPasswordMassStatus.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtPasswordMassStatus.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtPasswordMassStatus.Location = New System.Drawing.Point(80, 0)
Me.txtPasswordMassStatus.MaxLength = 0
Me.txtPasswordMassStatus.Name = "txtPasswordMassStatus"
Me.txtPasswordMassStatus.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
Me.txtPasswordMassStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtPasswordMassStatus.Size = New System.Drawing.Size(185, 22)
Me.txtPasswordMassStatus.TabIndex = 57
Me.ToolTip1.SetToolTip(Me.txtPasswordMassStatus, "Login password for Income Tax e-filing website")
Me.txtPasswordMassStatus.Visible = False
'
'_picToolBar_3
'
Me._picToolBar_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._picToolBar_3.BackgroundImage = CType(resources.GetObject("_picToolBar_3.BackgroundImage"), System.Drawing.Image)
Me._picToolBar_3.Cursor = System.Windows.Forms.Cursors.Default
Me._picToolBar_3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picToolBar_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.picToolBar.SetIndex(Me._picToolBar_3, CType(3, Short))
Me._picToolBar_3.Location = New System.Drawing.Point(264, 8)
Me._picToolBar_3.Name = "_picToolBar_3"
Me._picToolBar_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picToolBar_3.Size = New System.Drawing.Size(29, 29)
Me._picToolBar_3.TabIndex = 79
Me._picToolBar_3.TabStop = True
Me.ToolTip1.SetToolTip(Me._picToolBar_3, "Query Manager")
'
'_picToolBar_1
'
Me._picToolBar_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._picToolBar_1.Controls.Add(Me._imgToolbar_1)
Me._picToolBar_1.Cursor = System.Windows.Forms.Cursors.Default
Me._picToolBar_1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picToolBar_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.picToolBar.SetIndex(Me._picToolBar_1, CType(1, Short))
Me._picToolBar_1.Location = New System.Drawing.Point(88, 0)
Me._picToolBar_1.Name = "_picToolBar_1"
Me._picToolBar_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picToolBar_1.Size = New System.Drawing.Size(33, 33)
Me._picToolBar_1.TabIndex = 45
Me._picToolBar_1.TabStop = True
Me.ToolTip1.SetToolTip(Me._picToolBar_1, "Forward")
'
'_imgToolbar_1
'
Me._imgToolbar_1.Cursor = System.Windows.Forms.Cursors.Default
Me.imgToolbar.SetIndex(Me._imgToolbar_1, CType(1, Short))
Me._imgToolbar_1.Location = New System.Drawing.Point(0, 0)
Me._imgToolbar_1.Name = "_imgToolbar_1"
Me._imgToolbar_1.Size = New System.Drawing.Size(32, 31)
Me._imgToolbar_1.TabIndex = 0
Me._imgToolbar_1.TabStop = False
Me.ToolTip1.SetToolTip(Me._imgToolbar_1, "Forward")
'
'ShapeContainer2
'
Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
Me.ShapeContainer2.Name = "ShapeContainer2"
Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
Me.ShapeContainer2.Size = New System.Drawing.Size(561, 249)
Me.ShapeContainer2.TabIndex = 14
Me.ShapeContainer2.TabStop = False
'
'Shape1
'
Me.Shape1.BackColor = System.Drawing.SystemColors.Window
Me.Shape1.BorderColor = System.Drawing.SystemColors.WindowText
Me.Shape1.FillColor = System.Drawing.Color.Black
Me.Shape1.Location = New System.Drawing.Point(328, 16)
Me.Shape1.Name = "Shape1"
Me.Shape1.Size = New System.Drawing.Size(113, 49)
Me.Shape1.Visible = False
'
'ShapeContainer1
'
Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
Me.ShapeContainer1.Name = "ShapeContainer1"
Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape2})
Me.ShapeContainer1.Size = New System.Drawing.Size(412, 289)
Me.ShapeContainer1.TabIndex = 40
Me.ShapeContainer1.TabStop = False
'
'Shape2
'
Me.Shape2.BackColor = System.Drawing.SystemColors.Window
Me.Shape2.BorderColor = System.Drawing.SystemColors.WindowText
Me.Shape2.FillColor = System.Drawing.Color.Black
Me.Shape2.Location = New System.Drawing.Point(50, 82)
Me.Shape2.Name = "Shape2"
Me.Shape2.Size = New System.Drawing.Size(321, 70)
'
'msfgmsg
'
Me.msfgmsg.Location = New System.Drawing.Point(320, 216)
Me.msfgmsg.Name = "msfgmsg"
Me.msfgmsg.OcxState = CType(resources.GetObject("msfgmsg.OcxState"), System.Windows.Forms.AxHost.State)
Me.msfgmsg.Size = New System.Drawing.Size(161, 121)
Me.msfgmsg.TabIndex = 95
Me.msfgmsg.Visible = False
'
'framsg
'
Me.framsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.framsg.Controls.Add(Me.LblBrowserMsg)
Me.framsg.Cursor = System.Windows.Forms.Cursors.Default
Me.framsg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.framsg.ForeColor = System.Drawing.SystemColors.WindowText
Me.framsg.Location = New System.Drawing.Point(0, 0)
Me.framsg.Name = "framsg"
Me.framsg.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.framsg.Size = New System.Drawing.Size(561, 49)
Me.framsg.TabIndex = 88
Me.framsg.Visible = False
'
'LblBrowserMsg
'
Me.LblBrowserMsg.BackColor = System.Drawing.Color.Transparent
Me.LblBrowserMsg.Cursor = System.Windows.Forms.Cursors.Default
Me.LblBrowserMsg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblBrowserMsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
Me.LblBrowserMsg.Location = New System.Drawing.Point(16, 8)
Me.LblBrowserMsg.Name = "LblBrowserMsg"
Me.LblBrowserMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblBrowserMsg.Size = New System.Drawing.Size(529, 17)
Me.LblBrowserMsg.TabIndex = 89
Me.LblBrowserMsg.Text = "inside framsg"
'
'tmr_PCD
'
Me.tmr_PCD.Interval = 1000
'
'TmrURLchange
'
Me.TmrURLchange.Interval = 20000
'
'tmr_webPage_error
'
Me.tmr_webPage_error.Interval = 20000
'
'ProcessingStatusTmr
'
Me.ProcessingStatusTmr.Interval = 1
'
'DialogBoxOpn_Tmr
'
Me.DialogBoxOpn_Tmr.Interval = 200
'
'fraMassStatus
'
Me.fraMassStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.fraMassStatus.Controls.Add(Me.txtMassDOB)
Me.fraMassStatus.Controls.Add(Me._cmdContinueMassStatus_0)
Me.fraMassStatus.Controls.Add(Me.cmdCancelMassStatus)
Me.fraMassStatus.Controls.Add(Me.txtPasswordMassStatus)
Me.fraMassStatus.Controls.Add(Me._cmdContinueMassStatus_1)
Me.fraMassStatus.Controls.Add(Me.cmdSkipMassStatus)
Me.fraMassStatus.Controls.Add(Me.pbMassStatus)
Me.fraMassStatus.Controls.Add(Me.LblMassDOB)
Me.fraMassStatus.Controls.Add(Me.lblMassEfiling2)
Me.fraMassStatus.Controls.Add(Me.lblMassEfiling)
Me.fraMassStatus.Controls.Add(Me.lblPasswordMassStatus)
Me.fraMassStatus.Cursor = System.Windows.Forms.Cursors.Default
Me.fraMassStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraMassStatus.ForeColor = System.Drawing.SystemColors.WindowText
Me.fraMassStatus.Location = New System.Drawing.Point(80, 488)
Me.fraMassStatus.Name = "fraMassStatus"
Me.fraMassStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraMassStatus.Size = New System.Drawing.Size(305, 81)
Me.fraMassStatus.TabIndex = 55
Me.fraMassStatus.Visible = False
'
'_cmdContinueMassStatus_0
'
Me._cmdContinueMassStatus_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._cmdContinueMassStatus_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdContinueMassStatus_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me._cmdContinueMassStatus_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me._cmdContinueMassStatus_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdContinueMassStatus_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdContinueMassStatus.SetIndex(Me._cmdContinueMassStatus_0, CType(0, Short))
Me._cmdContinueMassStatus_0.Location = New System.Drawing.Point(32, 48)
Me._cmdContinueMassStatus_0.Name = "_cmdContinueMassStatus_0"
Me._cmdContinueMassStatus_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdContinueMassStatus_0.Size = New System.Drawing.Size(81, 25)
Me._cmdContinueMassStatus_0.TabIndex = 60
Me._cmdContinueMassStatus_0.Text = "Continue"
Me._cmdContinueMassStatus_0.UseVisualStyleBackColor = False
Me._cmdContinueMassStatus_0.Visible = False
'
'cmdCancelMassStatus
'
Me.cmdCancelMassStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdCancelMassStatus.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancelMassStatus.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdCancelMassStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdCancelMassStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancelMassStatus.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancelMassStatus.Location = New System.Drawing.Point(160, 48)
Me.cmdCancelMassStatus.Name = "cmdCancelMassStatus"
Me.cmdCancelMassStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancelMassStatus.Size = New System.Drawing.Size(81, 25)
Me.cmdCancelMassStatus.TabIndex = 61
Me.cmdCancelMassStatus.Text = "Cancel"
Me.cmdCancelMassStatus.UseVisualStyleBackColor = False
'
'_cmdContinueMassStatus_1
'
Me._cmdContinueMassStatus_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._cmdContinueMassStatus_1.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdContinueMassStatus_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me._cmdContinueMassStatus_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me._cmdContinueMassStatus_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdContinueMassStatus_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdContinueMassStatus.SetIndex(Me._cmdContinueMassStatus_1, CType(1, Short))
Me._cmdContinueMassStatus_1.Location = New System.Drawing.Point(32, 48)
Me._cmdContinueMassStatus_1.Name = "_cmdContinueMassStatus_1"
Me._cmdContinueMassStatus_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdContinueMassStatus_1.Size = New System.Drawing.Size(81, 25)
Me._cmdContinueMassStatus_1.TabIndex = 59
Me._cmdContinueMassStatus_1.Text = "Continue"
Me._cmdContinueMassStatus_1.UseVisualStyleBackColor = False
Me._cmdContinueMassStatus_1.Visible = False
'
'cmdSkipMassStatus
'
Me.cmdSkipMassStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdSkipMassStatus.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdSkipMassStatus.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdSkipMassStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdSkipMassStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdSkipMassStatus.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdSkipMassStatus.Location = New System.Drawing.Point(80, 48)
Me.cmdSkipMassStatus.Name = "cmdSkipMassStatus"
Me.cmdSkipMassStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdSkipMassStatus.Size = New System.Drawing.Size(113, 25)
Me.cmdSkipMassStatus.TabIndex = 56
Me.cmdSkipMassStatus.Text = "Skip this case"
Me.cmdSkipMassStatus.UseVisualStyleBackColor = False
Me.cmdSkipMassStatus.Visible = False
'
'pbMassStatus
'
Me.pbMassStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
Me.pbMassStatus.Location = New System.Drawing.Point(8, 24)
Me.pbMassStatus.Name = "pbMassStatus"
Me.pbMassStatus.Size = New System.Drawing.Size(273, 25)
Me.pbMassStatus.Style = System.Windows.Forms.ProgressBarStyle.Continuous
Me.pbMassStatus.TabIndex = 62
'
'LblMassDOB
'
Me.LblMassDOB.AutoSize = True
Me.LblMassDOB.BackColor = System.Drawing.Color.Transparent
Me.LblMassDOB.Cursor = System.Windows.Forms.Cursors.Default
Me.LblMassDOB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblMassDOB.ForeColor = System.Drawing.SystemColors.WindowText
Me.LblMassDOB.Location = New System.Drawing.Point(8, 8)
Me.LblMassDOB.Name = "LblMassDOB"
Me.LblMassDOB.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblMassDOB.Size = New System.Drawing.Size(36, 16)
Me.LblMassDOB.TabIndex = 69
Me.LblMassDOB.Text = "DOB"
Me.LblMassDOB.Visible = False
'
'lblMassEfiling2
'
Me.lblMassEfiling2.BackColor = System.Drawing.Color.Transparent
Me.lblMassEfiling2.Cursor = System.Windows.Forms.Cursors.Default
Me.lblMassEfiling2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblMassEfiling2.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblMassEfiling2.Location = New System.Drawing.Point(8, 56)
Me.lblMassEfiling2.Name = "lblMassEfiling2"
Me.lblMassEfiling2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblMassEfiling2.Size = New System.Drawing.Size(289, 41)
Me.lblMassEfiling2.TabIndex = 65
Me.lblMassEfiling2.Text = "Time Required"
'
'lblMassEfiling
'
Me.lblMassEfiling.BackColor = System.Drawing.Color.Transparent
Me.lblMassEfiling.Cursor = System.Windows.Forms.Cursors.Default
Me.lblMassEfiling.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblMassEfiling.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblMassEfiling.Location = New System.Drawing.Point(8, 24)
Me.lblMassEfiling.Name = "lblMassEfiling"
Me.lblMassEfiling.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblMassEfiling.Size = New System.Drawing.Size(281, 65)
Me.lblMassEfiling.TabIndex = 64
'
'lblPasswordMassStatus
'
Me.lblPasswordMassStatus.AutoSize = True
Me.lblPasswordMassStatus.BackColor = System.Drawing.Color.Transparent
Me.lblPasswordMassStatus.Cursor = System.Windows.Forms.Cursors.Default
Me.lblPasswordMassStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblPasswordMassStatus.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblPasswordMassStatus.Location = New System.Drawing.Point(8, 0)
Me.lblPasswordMassStatus.Name = "lblPasswordMassStatus"
Me.lblPasswordMassStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblPasswordMassStatus.Size = New System.Drawing.Size(65, 16)
Me.lblPasswordMassStatus.TabIndex = 63
Me.lblPasswordMassStatus.Text = "Password"
Me.lblPasswordMassStatus.Visible = False
'
'FraMsgEnterDOB
'
Me.FraMsgEnterDOB.BackColor = System.Drawing.Color.White
Me.FraMsgEnterDOB.Controls.Add(Me.lblMsgEnterCode)
Me.FraMsgEnterDOB.Cursor = System.Windows.Forms.Cursors.Default
Me.FraMsgEnterDOB.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FraMsgEnterDOB.ForeColor = System.Drawing.SystemColors.WindowText
Me.FraMsgEnterDOB.Location = New System.Drawing.Point(0, 0)
Me.FraMsgEnterDOB.Name = "FraMsgEnterDOB"
Me.FraMsgEnterDOB.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.FraMsgEnterDOB.Size = New System.Drawing.Size(441, 49)
Me.FraMsgEnterDOB.TabIndex = 49
Me.FraMsgEnterDOB.Text = "Frame1"
Me.FraMsgEnterDOB.Visible = False
'
'lblMsgEnterCode
'
Me.lblMsgEnterCode.AutoSize = True
Me.lblMsgEnterCode.BackColor = System.Drawing.Color.Transparent
Me.lblMsgEnterCode.Cursor = System.Windows.Forms.Cursors.Default
Me.lblMsgEnterCode.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblMsgEnterCode.ForeColor = System.Drawing.Color.Red
Me.lblMsgEnterCode.Location = New System.Drawing.Point(5, 8)
Me.lblMsgEnterCode.Name = "lblMsgEnterCode"
Me.lblMsgEnterCode.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblMsgEnterCode.Size = New System.Drawing.Size(169, 18)
Me.lblMsgEnterCode.TabIndex = 50
Me.lblMsgEnterCode.Text = "enter verification code"
Me.lblMsgEnterCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'timer_unloadForm
'
Me.timer_unloadForm.Interval = 500
'
'TimerMessageBlink
'
Me.TimerMessageBlink.Interval = 750
'
'FraToolbar
'
Me.FraToolbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.FraToolbar.Controls.Add(Me.cmdskiplogin)
Me.FraToolbar.Controls.Add(Me.Fra26AS)
Me.FraToolbar.Controls.Add(Me._OptXlExport_2)
Me.FraToolbar.Controls.Add(Me._optview_1)
Me.FraToolbar.Controls.Add(Me._OptImport_0)
Me.FraToolbar.Controls.Add(Me.cmdFillSignFile)
Me.FraToolbar.Controls.Add(Me.cmdCopySignPath)
Me.FraToolbar.Controls.Add(Me._picToolBar_3)
Me.FraToolbar.Controls.Add(Me.Label10)
Me.FraToolbar.Controls.Add(Me._picToolBar_2)
Me.FraToolbar.Controls.Add(Me.cmdViewxml)
Me.FraToolbar.Controls.Add(Me.TxtXmlFilePath)
Me.FraToolbar.Controls.Add(Me._picToolBar_0)
Me.FraToolbar.Controls.Add(Me.lblBack)
Me.FraToolbar.Controls.Add(Me._imgToolbar_0)
Me.FraToolbar.Controls.Add(Me._picToolBar_1)
Me.FraToolbar.Controls.Add(Me.lblassesseename)
Me.FraToolbar.Controls.Add(Me.lbl26AS)
Me.FraToolbar.Controls.Add(Me.lblMultiXMLdownload)
Me.FraToolbar.Controls.Add(Me.LblFilePath)
Me.FraToolbar.Controls.Add(Me.Label21)
Me.FraToolbar.Cursor = System.Windows.Forms.Cursors.Default
Me.FraToolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FraToolbar.ForeColor = System.Drawing.Color.Black
Me.FraToolbar.Location = New System.Drawing.Point(48, 320)
Me.FraToolbar.Name = "FraToolbar"
Me.FraToolbar.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.FraToolbar.Size = New System.Drawing.Size(540, 33)
Me.FraToolbar.TabIndex = 44
Me.FraToolbar.Visible = False
'
'cmdskiplogin
'
Me.cmdskiplogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdskiplogin.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdskiplogin.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdskiplogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdskiplogin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdskiplogin.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdskiplogin.Location = New System.Drawing.Point(400, 4)
Me.cmdskiplogin.Name = "cmdskiplogin"
Me.cmdskiplogin.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdskiplogin.Size = New System.Drawing.Size(120, 22)
Me.cmdskiplogin.TabIndex = 93
Me.cmdskiplogin.Text = "Skip this assessee"
Me.cmdskiplogin.UseVisualStyleBackColor = False
Me.cmdskiplogin.Visible = False
'
'Fra26AS
'
Me.Fra26AS.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Fra26AS.Controls.Add(Me._OptQuater_1)
Me.Fra26AS.Controls.Add(Me._OptAnnual_0)
Me.Fra26AS.Cursor = System.Windows.Forms.Cursors.Default
Me.Fra26AS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Fra26AS.ForeColor = System.Drawing.SystemColors.ControlText
Me.Fra26AS.Location = New System.Drawing.Point(0, 0)
Me.Fra26AS.Name = "Fra26AS"
Me.Fra26AS.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Fra26AS.Size = New System.Drawing.Size(201, 33)
Me.Fra26AS.TabIndex = 90
Me.Fra26AS.Visible = False
'
'_OptQuater_1
'
Me._OptQuater_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._OptQuater_1.Cursor = System.Windows.Forms.Cursors.Default
Me._OptQuater_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._OptQuater_1.ForeColor = System.Drawing.SystemColors.WindowText
Me.OptQuater.SetIndex(Me._OptQuater_1, CType(1, Short))
Me._OptQuater_1.Location = New System.Drawing.Point(88, 0)
Me._OptQuater_1.Name = "_OptQuater_1"
Me._OptQuater_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._OptQuater_1.Size = New System.Drawing.Size(81, 33)
Me._OptQuater_1.TabIndex = 92
Me._OptQuater_1.TabStop = True
Me._OptQuater_1.Text = "Quaterly"
Me._OptQuater_1.UseVisualStyleBackColor = False
Me._OptQuater_1.Visible = False
'
'_OptAnnual_0
'
Me._OptAnnual_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._OptAnnual_0.Checked = True
Me._OptAnnual_0.Cursor = System.Windows.Forms.Cursors.Default
Me._OptAnnual_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._OptAnnual_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.OptAnnual.SetIndex(Me._OptAnnual_0, CType(0, Short))
Me._OptAnnual_0.Location = New System.Drawing.Point(0, 0)
Me._OptAnnual_0.Name = "_OptAnnual_0"
Me._OptAnnual_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._OptAnnual_0.Size = New System.Drawing.Size(81, 33)
Me._OptAnnual_0.TabIndex = 91
Me._OptAnnual_0.TabStop = True
Me._OptAnnual_0.Text = "Annual"
Me._OptAnnual_0.UseVisualStyleBackColor = False
Me._OptAnnual_0.Visible = False
'
'_OptXlExport_2
'
Me._OptXlExport_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._OptXlExport_2.Cursor = System.Windows.Forms.Cursors.Default
Me._OptXlExport_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._OptXlExport_2.ForeColor = System.Drawing.SystemColors.WindowText
Me.OptXlExport.SetIndex(Me._OptXlExport_2, CType(2, Short))
Me._OptXlExport_2.Location = New System.Drawing.Point(0, 0)
Me._OptXlExport_2.Name = "_OptXlExport_2"
Me._OptXlExport_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._OptXlExport_2.Size = New System.Drawing.Size(201, 33)
Me._OptXlExport_2.TabIndex = 86
Me._OptXlExport_2.TabStop = True
Me._OptXlExport_2.Text = "Export to Excel"
Me._OptXlExport_2.UseVisualStyleBackColor = False
Me._OptXlExport_2.Visible = False
'
'_optview_1
'
Me._optview_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._optview_1.Cursor = System.Windows.Forms.Cursors.Default
Me._optview_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._optview_1.ForeColor = System.Drawing.SystemColors.WindowText
Me.optview.SetIndex(Me._optview_1, CType(1, Short))
Me._optview_1.Location = New System.Drawing.Point(0, 0)
Me._optview_1.Name = "_optview_1"
Me._optview_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._optview_1.Size = New System.Drawing.Size(81, 33)
Me._optview_1.TabIndex = 85
Me._optview_1.TabStop = True
Me._optview_1.Text = "View"
Me._optview_1.UseVisualStyleBackColor = False
Me._optview_1.Visible = False
'
'_OptImport_0
'
Me._OptImport_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._OptImport_0.Cursor = System.Windows.Forms.Cursors.Default
Me._OptImport_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._OptImport_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.OptImport.SetIndex(Me._OptImport_0, CType(0, Short))
Me._OptImport_0.Location = New System.Drawing.Point(0, 0)
Me._OptImport_0.Name = "_OptImport_0"
Me._OptImport_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._OptImport_0.Size = New System.Drawing.Size(81, 33)
Me._OptImport_0.TabIndex = 84
Me._OptImport_0.TabStop = True
Me._OptImport_0.Text = "Import"
Me._OptImport_0.UseVisualStyleBackColor = False
Me._OptImport_0.Visible = False
'
'cmdFillSignFile
'
Me.cmdFillSignFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdFillSignFile.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdFillSignFile.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdFillSignFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdFillSignFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdFillSignFile.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdFillSignFile.Location = New System.Drawing.Point(296, 16)
Me.cmdFillSignFile.Name = "cmdFillSignFile"
Me.cmdFillSignFile.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdFillSignFile.Size = New System.Drawing.Size(129, 29)
Me.cmdFillSignFile.TabIndex = 82
Me.cmdFillSignFile.Text = "Attach Signature file"
Me.cmdFillSignFile.UseVisualStyleBackColor = False
Me.cmdFillSignFile.Visible = False
'
'cmdCopySignPath
'
Me.cmdCopySignPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdCopySignPath.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCopySignPath.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdCopySignPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdCopySignPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCopySignPath.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCopySignPath.Location = New System.Drawing.Point(32, 0)
Me.cmdCopySignPath.Name = "cmdCopySignPath"
Me.cmdCopySignPath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCopySignPath.Size = New System.Drawing.Size(153, 29)
Me.cmdCopySignPath.TabIndex = 81
Me.cmdCopySignPath.Text = "Copy Signature file path"
Me.cmdCopySignPath.UseVisualStyleBackColor = False
Me.cmdCopySignPath.Visible = False
'
'Label10
'
Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label10.Location = New System.Drawing.Point(32, 6)
Me.Label10.Name = "Label10"
Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label10.Size = New System.Drawing.Size(31, 20)
Me.Label10.TabIndex = 80
Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.Label10.Visible = False
'
'_picToolBar_2
'
Me._picToolBar_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._picToolBar_2.Controls.Add(Me._imgToolbar_2)
Me._picToolBar_2.Controls.Add(Me.LblRetry)
Me._picToolBar_2.Cursor = System.Windows.Forms.Cursors.Default
Me._picToolBar_2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picToolBar_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.picToolBar.SetIndex(Me._picToolBar_2, CType(2, Short))
Me._picToolBar_2.Location = New System.Drawing.Point(136, 0)
Me._picToolBar_2.Name = "_picToolBar_2"
Me._picToolBar_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picToolBar_2.Size = New System.Drawing.Size(81, 33)
Me._picToolBar_2.TabIndex = 77
Me._picToolBar_2.TabStop = True
Me._picToolBar_2.Visible = False
'
'_imgToolbar_2
'
Me._imgToolbar_2.Cursor = System.Windows.Forms.Cursors.Default
Me.imgToolbar.SetIndex(Me._imgToolbar_2, CType(2, Short))
Me._imgToolbar_2.Location = New System.Drawing.Point(0, 0)
Me._imgToolbar_2.Name = "_imgToolbar_2"
Me._imgToolbar_2.Size = New System.Drawing.Size(32, 31)
Me._imgToolbar_2.TabIndex = 0
Me._imgToolbar_2.TabStop = False
'
'LblRetry
'
Me.LblRetry.BackColor = System.Drawing.Color.Transparent
Me.LblRetry.Cursor = System.Windows.Forms.Cursors.Default
Me.LblRetry.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblRetry.ForeColor = System.Drawing.SystemColors.ControlText
Me.LblRetry.Location = New System.Drawing.Point(32, 6)
Me.LblRetry.Name = "LblRetry"
Me.LblRetry.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblRetry.Size = New System.Drawing.Size(33, 20)
Me.LblRetry.TabIndex = 78
Me.LblRetry.Text = "Retry"
Me.LblRetry.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'cmdViewxml
'
Me.cmdViewxml.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.cmdViewxml.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdViewxml.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdViewxml.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdViewxml.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdViewxml.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdViewxml.Location = New System.Drawing.Point(128, 0)
Me.cmdViewxml.Name = "cmdViewxml"
Me.cmdViewxml.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdViewxml.Size = New System.Drawing.Size(65, 29)
Me.cmdViewxml.TabIndex = 67
Me.cmdViewxml.Text = "&View xml"
Me.cmdViewxml.UseVisualStyleBackColor = False
Me.cmdViewxml.Visible = False
'
'TxtXmlFilePath
'
Me.TxtXmlFilePath.AcceptsReturn = True
Me.TxtXmlFilePath.BackColor = System.Drawing.Color.White
Me.TxtXmlFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.TxtXmlFilePath.Cursor = System.Windows.Forms.Cursors.IBeam
Me.TxtXmlFilePath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.TxtXmlFilePath.ForeColor = System.Drawing.Color.Black
Me.TxtXmlFilePath.Location = New System.Drawing.Point(376, 0)
Me.TxtXmlFilePath.MaxLength = 0
Me.TxtXmlFilePath.Name = "TxtXmlFilePath"
Me.TxtXmlFilePath.ReadOnly = True
Me.TxtXmlFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.TxtXmlFilePath.Size = New System.Drawing.Size(667, 22)
Me.TxtXmlFilePath.TabIndex = 52
Me.TxtXmlFilePath.Visible = False
'
'_picToolBar_0
'
Me._picToolBar_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me._picToolBar_0.Cursor = System.Windows.Forms.Cursors.Default
Me._picToolBar_0.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picToolBar_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.picToolBar.SetIndex(Me._picToolBar_0, CType(0, Short))
Me._picToolBar_0.Location = New System.Drawing.Point(0, 0)
Me._picToolBar_0.Name = "_picToolBar_0"
Me._picToolBar_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picToolBar_0.Size = New System.Drawing.Size(81, 33)
Me._picToolBar_0.TabIndex = 46
Me._picToolBar_0.TabStop = True
'
'lblBack
'
Me.lblBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.lblBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.lblBack.Cursor = System.Windows.Forms.Cursors.Default
Me.lblBack.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblBack.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblBack.Location = New System.Drawing.Point(32, 6)
Me.lblBack.Name = "lblBack"
Me.lblBack.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblBack.Size = New System.Drawing.Size(33, 20)
Me.lblBack.TabIndex = 47
Me.lblBack.Text = "Back"
Me.lblBack.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.lblBack.Visible = False
'
'_imgToolbar_0
'
Me._imgToolbar_0.Cursor = System.Windows.Forms.Cursors.Default
Me.imgToolbar.SetIndex(Me._imgToolbar_0, CType(0, Short))
Me._imgToolbar_0.Location = New System.Drawing.Point(0, 0)
Me._imgToolbar_0.Name = "_imgToolbar_0"
Me._imgToolbar_0.Size = New System.Drawing.Size(32, 31)
Me._imgToolbar_0.TabIndex = 94
Me._imgToolbar_0.TabStop = False
'
'lblassesseename
'
Me.lblassesseename.BackColor = System.Drawing.Color.Transparent
Me.lblassesseename.Cursor = System.Windows.Forms.Cursors.Default
Me.lblassesseename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblassesseename.ForeColor = System.Drawing.Color.Blue
Me.lblassesseename.Location = New System.Drawing.Point(267, 4)
Me.lblassesseename.Name = "lblassesseename"
Me.lblassesseename.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblassesseename.Size = New System.Drawing.Size(121, 20)
Me.lblassesseename.TabIndex = 94
Me.lblassesseename.Visible = False
'
'lbl26AS
'
Me.lbl26AS.BackColor = System.Drawing.Color.Transparent
Me.lbl26AS.Cursor = System.Windows.Forms.Cursors.Default
Me.lbl26AS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl26AS.ForeColor = System.Drawing.SystemColors.ControlText
Me.lbl26AS.Location = New System.Drawing.Point(0, 0)
Me.lbl26AS.Name = "lbl26AS"
Me.lbl26AS.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lbl26AS.Size = New System.Drawing.Size(73, 17)
Me.lbl26AS.TabIndex = 87
Me.lbl26AS.Text = "26AS"
Me.lbl26AS.Visible = False
'
'lblMultiXMLdownload
'
Me.lblMultiXMLdownload.AutoSize = True
Me.lblMultiXMLdownload.BackColor = System.Drawing.Color.Transparent
Me.lblMultiXMLdownload.Cursor = System.Windows.Forms.Cursors.Default
Me.lblMultiXMLdownload.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblMultiXMLdownload.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblMultiXMLdownload.Location = New System.Drawing.Point(0, 0)
Me.lblMultiXMLdownload.Name = "lblMultiXMLdownload"
Me.lblMultiXMLdownload.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblMultiXMLdownload.Size = New System.Drawing.Size(0, 16)
Me.lblMultiXMLdownload.TabIndex = 83
Me.lblMultiXMLdownload.Visible = False
'
'LblFilePath
'
Me.LblFilePath.BackColor = System.Drawing.Color.Transparent
Me.LblFilePath.Cursor = System.Windows.Forms.Cursors.Default
Me.LblFilePath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblFilePath.ForeColor = System.Drawing.SystemColors.ControlText
Me.LblFilePath.Location = New System.Drawing.Point(184, 0)
Me.LblFilePath.Name = "LblFilePath"
Me.LblFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblFilePath.Size = New System.Drawing.Size(129, 17)
Me.LblFilePath.TabIndex = 51
Me.LblFilePath.Text = "Path of the XML file :"
Me.LblFilePath.Visible = False
'
'Label21
'
Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label21.Location = New System.Drawing.Point(0, 32)
Me.Label21.Name = "Label21"
Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label21.Size = New System.Drawing.Size(81, 25)
Me.Label21.TabIndex = 48
'
'tmrNav
'
Me.tmrNav.Interval = 500
'
'fraNavigProgress
'
Me.fraNavigProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.fraNavigProgress.Controls.Add(Me.PbNav)
Me.fraNavigProgress.Controls.Add(Me.lblNavMsg)
Me.fraNavigProgress.Cursor = System.Windows.Forms.Cursors.Default
Me.fraNavigProgress.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraNavigProgress.ForeColor = System.Drawing.SystemColors.WindowText
Me.fraNavigProgress.Location = New System.Drawing.Point(152, 472)
Me.fraNavigProgress.Name = "fraNavigProgress"
Me.fraNavigProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraNavigProgress.Size = New System.Drawing.Size(305, 57)
Me.fraNavigProgress.TabIndex = 41
Me.fraNavigProgress.Visible = False
'
'PbNav
'
Me.PbNav.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
Me.PbNav.Location = New System.Drawing.Point(8, 24)
Me.PbNav.Name = "PbNav"
Me.PbNav.Size = New System.Drawing.Size(273, 25)
Me.PbNav.Style = System.Windows.Forms.ProgressBarStyle.Continuous
Me.PbNav.TabIndex = 42
'
'lblNavMsg
'
Me.lblNavMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.lblNavMsg.Cursor = System.Windows.Forms.Cursors.Default
Me.lblNavMsg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblNavMsg.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblNavMsg.Location = New System.Drawing.Point(32, 16)
Me.lblNavMsg.Name = "lblNavMsg"
Me.lblNavMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblNavMsg.Size = New System.Drawing.Size(217, 9)
Me.lblNavMsg.TabIndex = 43
'
'Frasavedetails
'
Me.Frasavedetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Frasavedetails.Controls.Add(Me.txtpassword)
Me.Frasavedetails.Controls.Add(Me.txtassesseename)
Me.Frasavedetails.Controls.Add(Me.txtpan)
Me.Frasavedetails.Controls.Add(Me.cmdsave)
Me.Frasavedetails.Controls.Add(Me.Cmdsavingcancel)
Me.Frasavedetails.Controls.Add(Me.Label11)
Me.Frasavedetails.Controls.Add(Me.Label6)
Me.Frasavedetails.Controls.Add(Me.Label7)
Me.Frasavedetails.Controls.Add(Me.Label9)
Me.Frasavedetails.Controls.Add(Me.Label5)
Me.Frasavedetails.Controls.Add(Me.Label8)
Me.Frasavedetails.Cursor = System.Windows.Forms.Cursors.Default
Me.Frasavedetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Frasavedetails.ForeColor = System.Drawing.Color.Black
Me.Frasavedetails.Location = New System.Drawing.Point(0, 0)
Me.Frasavedetails.Name = "Frasavedetails"
Me.Frasavedetails.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Frasavedetails.Size = New System.Drawing.Size(412, 281)
Me.Frasavedetails.TabIndex = 25
Me.Frasavedetails.Visible = False
'
'txtpassword
'
Me.txtpassword.AcceptsReturn = True
Me.txtpassword.BackColor = System.Drawing.SystemColors.Window
Me.txtpassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtpassword.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtpassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtpassword.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtpassword.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtpassword.Location = New System.Drawing.Point(155, 130)
Me.txtpassword.MaxLength = 0
Me.txtpassword.Name = "txtpassword"
Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
Me.txtpassword.ReadOnly = True
Me.txtpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtpassword.Size = New System.Drawing.Size(201, 22)
Me.txtpassword.TabIndex = 53
'
'txtassesseename
'
Me.txtassesseename.AcceptsReturn = True
Me.txtassesseename.BackColor = System.Drawing.SystemColors.Window
Me.txtassesseename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtassesseename.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtassesseename.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtassesseename.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtassesseename.Location = New System.Drawing.Point(155, 56)
Me.txtassesseename.MaxLength = 0
Me.txtassesseename.Name = "txtassesseename"
Me.txtassesseename.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtassesseename.Size = New System.Drawing.Size(201, 22)
Me.txtassesseename.TabIndex = 28
'
'txtpan
'
Me.txtpan.AcceptsReturn = True
Me.txtpan.BackColor = System.Drawing.SystemColors.Window
Me.txtpan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtpan.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtpan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtpan.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtpan.Location = New System.Drawing.Point(155, 95)
Me.txtpan.MaxLength = 0
Me.txtpan.Name = "txtpan"
Me.txtpan.ReadOnly = True
Me.txtpan.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtpan.Size = New System.Drawing.Size(201, 22)
Me.txtpan.TabIndex = 29
'
'cmdsave
'
Me.cmdsave.BackColor = System.Drawing.SystemColors.Control
Me.cmdsave.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdsave.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdsave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdsave.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdsave.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdsave.Location = New System.Drawing.Point(176, 246)
Me.cmdsave.Name = "cmdsave"
Me.cmdsave.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdsave.Size = New System.Drawing.Size(83, 33)
Me.cmdsave.TabIndex = 27
Me.cmdsave.Text = "Yes"
Me.cmdsave.UseVisualStyleBackColor = False
'
'Cmdsavingcancel
'
Me.Cmdsavingcancel.BackColor = System.Drawing.SystemColors.Control
Me.Cmdsavingcancel.Cursor = System.Windows.Forms.Cursors.Default
Me.Cmdsavingcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.Cmdsavingcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.Cmdsavingcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Cmdsavingcancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.Cmdsavingcancel.Location = New System.Drawing.Point(260, 246)
Me.Cmdsavingcancel.Name = "Cmdsavingcancel"
Me.Cmdsavingcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Cmdsavingcancel.Size = New System.Drawing.Size(83, 33)
Me.Cmdsavingcancel.TabIndex = 26
Me.Cmdsavingcancel.Text = "No"
Me.Cmdsavingcancel.UseVisualStyleBackColor = False
'
'Label11
'
Me.Label11.BackColor = System.Drawing.Color.Transparent
Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label11.Location = New System.Drawing.Point(20, 134)
Me.Label11.Name = "Label11"
Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label11.Size = New System.Drawing.Size(73, 17)
Me.Label11.TabIndex = 54
Me.Label11.Text = "Password"
'
'Label6
'
Me.Label6.BackColor = System.Drawing.Color.Transparent
Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label6.Location = New System.Drawing.Point(20, 60)
Me.Label6.Name = "Label6"
Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label6.Size = New System.Drawing.Size(89, 17)
Me.Label6.TabIndex = 34
Me.Label6.Text = "Assesse Name"
'
'Label7
'
Me.Label7.AutoSize = True
Me.Label7.BackColor = System.Drawing.Color.Transparent
Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label7.Location = New System.Drawing.Point(20, 94)
Me.Label7.Name = "Label7"
Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label7.Size = New System.Drawing.Size(85, 16)
Me.Label7.TabIndex = 33
Me.Label7.Text = "User ID(PAN)"
'
'Label9
'
Me.Label9.BackColor = System.Drawing.Color.Transparent
Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label9.Location = New System.Drawing.Point(4, 15)
Me.Label9.Name = "Label9"
Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label9.Size = New System.Drawing.Size(405, 25)
Me.Label9.TabIndex = 32
Me.Label9.Text = "Save Login  User ID and Password "
Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'Label5
'
Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label5.Location = New System.Drawing.Point(0, 32)
Me.Label5.Name = "Label5"
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.Size = New System.Drawing.Size(81, 25)
Me.Label5.TabIndex = 31
'
'Label8
'
Me.Label8.BackColor = System.Drawing.Color.Transparent
Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label8.Location = New System.Drawing.Point(20, 181)
Me.Label8.Name = "Label8"
Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label8.Size = New System.Drawing.Size(370, 54)
Me.Label8.TabIndex = 30
Me.Label8.Text = "You can save 'User ID' and 'Password' values. Next time, Welrezo CA ERP will automa" & _
    "tically fill these values  for easy uploading in Income Tax e-Filing Website. Do" & _
    " you want to save?"
'
'fradetails
'
Me.fradetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.fradetails.Controls.Add(Me.Cmdlogin)
Me.fradetails.Controls.Add(Me.Optdiff)
Me.fradetails.Controls.Add(Me.Optsame)
Me.fradetails.Controls.Add(Me.cmdstop)
Me.fradetails.Controls.Add(Me.prgbar_navigate)
Me.fradetails.Controls.Add(Me.lbloption)
Me.fradetails.Controls.Add(Me.lblassessee)
Me.fradetails.Controls.Add(Me.Label12)
Me.fradetails.Controls.Add(Me.Label13)
Me.fradetails.Controls.Add(Me.Label14)
Me.fradetails.Controls.Add(Me.lblpan)
Me.fradetails.Controls.Add(Me.Label15)
Me.fradetails.Controls.Add(Me.ShapeContainer1)
Me.fradetails.Cursor = System.Windows.Forms.Cursors.Default
Me.fradetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fradetails.ForeColor = System.Drawing.SystemColors.ControlText
Me.fradetails.Location = New System.Drawing.Point(462, 233)
Me.fradetails.Name = "fradetails"
Me.fradetails.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fradetails.Size = New System.Drawing.Size(412, 289)
Me.fradetails.TabIndex = 17
Me.fradetails.Text = "Frame1"
'
'Cmdlogin
'
Me.Cmdlogin.BackColor = System.Drawing.SystemColors.Control
Me.Cmdlogin.Cursor = System.Windows.Forms.Cursors.Default
Me.Cmdlogin.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.Cmdlogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.Cmdlogin.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Cmdlogin.ForeColor = System.Drawing.SystemColors.ControlText
Me.Cmdlogin.Location = New System.Drawing.Point(82, 249)
Me.Cmdlogin.Name = "Cmdlogin"
Me.Cmdlogin.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Cmdlogin.Size = New System.Drawing.Size(74, 31)
Me.Cmdlogin.TabIndex = 39
Me.Cmdlogin.Text = "Continue"
Me.Cmdlogin.UseVisualStyleBackColor = False
Me.Cmdlogin.Visible = False
'
'Optdiff
'
Me.Optdiff.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Optdiff.Cursor = System.Windows.Forms.Cursors.Default
Me.Optdiff.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Optdiff.ForeColor = System.Drawing.SystemColors.ControlText
Me.Optdiff.Location = New System.Drawing.Point(222, 180)
Me.Optdiff.Name = "Optdiff"
Me.Optdiff.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Optdiff.Size = New System.Drawing.Size(173, 19)
Me.Optdiff.TabIndex = 37
Me.Optdiff.TabStop = True
Me.Optdiff.Text = "Different  assessee"
Me.Optdiff.UseVisualStyleBackColor = False
Me.Optdiff.Visible = False
'
'Optsame
'
Me.Optsame.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Optsame.Checked = True
Me.Optsame.Cursor = System.Windows.Forms.Cursors.Default
Me.Optsame.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Optsame.ForeColor = System.Drawing.SystemColors.ControlText
Me.Optsame.Location = New System.Drawing.Point(222, 156)
Me.Optsame.Name = "Optsame"
Me.Optsame.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Optsame.Size = New System.Drawing.Size(129, 20)
Me.Optsame.TabIndex = 36
Me.Optsame.TabStop = True
Me.Optsame.Text = "Above assessee"
Me.Optsame.UseVisualStyleBackColor = False
Me.Optsame.Visible = False
'
'cmdstop
'
Me.cmdstop.BackColor = System.Drawing.SystemColors.Control
Me.cmdstop.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdstop.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdstop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdstop.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdstop.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdstop.Location = New System.Drawing.Point(157, 249)
Me.cmdstop.Name = "cmdstop"
Me.cmdstop.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdstop.Size = New System.Drawing.Size(74, 31)
Me.cmdstop.TabIndex = 35
Me.cmdstop.Text = "Stop"
Me.cmdstop.UseVisualStyleBackColor = False
'
'prgbar_navigate
'
Me.prgbar_navigate.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
Me.prgbar_navigate.Location = New System.Drawing.Point(50, 225)
Me.prgbar_navigate.Name = "prgbar_navigate"
Me.prgbar_navigate.Size = New System.Drawing.Size(321, 14)
Me.prgbar_navigate.TabIndex = 18
'
'lbloption
'
Me.lbloption.BackColor = System.Drawing.Color.Transparent
Me.lbloption.Cursor = System.Windows.Forms.Cursors.Default
Me.lbloption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbloption.ForeColor = System.Drawing.SystemColors.ControlText
Me.lbloption.Location = New System.Drawing.Point(49, 159)
Me.lbloption.Name = "lbloption"
Me.lbloption.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lbloption.Size = New System.Drawing.Size(170, 16)
Me.lbloption.TabIndex = 38
Me.lbloption.Text = "Do you want to login for"
Me.lbloption.Visible = False
'
'lblassessee
'
Me.lblassessee.AutoSize = True
Me.lblassessee.BackColor = System.Drawing.Color.Transparent
Me.lblassessee.Cursor = System.Windows.Forms.Cursors.Default
Me.lblassessee.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblassessee.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblassessee.Location = New System.Drawing.Point(178, 88)
Me.lblassessee.Name = "lblassessee"
Me.lblassessee.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblassessee.Size = New System.Drawing.Size(0, 16)
Me.lblassessee.TabIndex = 24
'
'Label12
'
Me.Label12.BackColor = System.Drawing.Color.Transparent
Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
Me.Label12.Location = New System.Drawing.Point(2, 16)
Me.Label12.Name = "Label12"
Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label12.Size = New System.Drawing.Size(407, 21)
Me.Label12.TabIndex = 23
Me.Label12.Text = "Logging Income Tax e-Filing website"
Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'Label13
'
Me.Label13.BackColor = System.Drawing.Color.Transparent
Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
Me.Label13.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label13.Location = New System.Drawing.Point(58, 88)
Me.Label13.Name = "Label13"
Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label13.Size = New System.Drawing.Size(115, 27)
Me.Label13.TabIndex = 22
Me.Label13.Text = "Assessee Name :"
'
'Label14
'
Me.Label14.BackColor = System.Drawing.Color.Transparent
Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
Me.Label14.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label14.Location = New System.Drawing.Point(58, 128)
Me.Label14.Name = "Label14"
Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label14.Size = New System.Drawing.Size(115, 27)
Me.Label14.TabIndex = 21
Me.Label14.Text = "PAN                     :"
'
'lblpan
'
Me.lblpan.AutoSize = True
Me.lblpan.BackColor = System.Drawing.Color.Transparent
Me.lblpan.Cursor = System.Windows.Forms.Cursors.Default
Me.lblpan.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblpan.ForeColor = System.Drawing.SystemColors.WindowText
Me.lblpan.Location = New System.Drawing.Point(178, 127)
Me.lblpan.Name = "lblpan"
Me.lblpan.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblpan.Size = New System.Drawing.Size(0, 16)
Me.lblpan.TabIndex = 20
'
'Label15
'
Me.Label15.AutoSize = True
Me.Label15.BackColor = System.Drawing.Color.Transparent
Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
Me.Label15.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label15.Location = New System.Drawing.Point(50, 203)
Me.Label15.Name = "Label15"
Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label15.Size = New System.Drawing.Size(108, 16)
Me.Label15.TabIndex = 19
Me.Label15.Text = "Please wait....."
'
'chkshow
'
Me.chkshow.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.chkshow.Cursor = System.Windows.Forms.Cursors.Default
Me.chkshow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkshow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
Me.chkshow.Location = New System.Drawing.Point(71, 400)
Me.chkshow.Name = "chkshow"
Me.chkshow.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkshow.Size = New System.Drawing.Size(348, 43)
Me.chkshow.TabIndex = 15
Me.chkshow.Text = "Do not show this window if valid e-Return is generated."
Me.chkshow.UseVisualStyleBackColor = False
Me.chkshow.Visible = False
'
'cmdxml
'
Me.cmdxml.BackColor = System.Drawing.SystemColors.Control
Me.cmdxml.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdxml.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdxml.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdxml.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdxml.Location = New System.Drawing.Point(838, 125)
Me.cmdxml.Name = "cmdxml"
Me.cmdxml.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdxml.Size = New System.Drawing.Size(103, 31)
Me.cmdxml.TabIndex = 14
Me.cmdxml.Text = "Autofill  file path and upload"
Me.cmdxml.UseVisualStyleBackColor = False
Me.cmdxml.Visible = False
'
'EreturnTimer
'
Me.EreturnTimer.Interval = 1000
'
'frausername
'
Me.frausername.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.frausername.Controls.Add(Me.cmdupload)
Me.frausername.Controls.Add(Me.cmdbrowsefile)
Me.frausername.Controls.Add(Me.cmdcancel)
Me.frausername.Controls.Add(Me.Optnotdigital)
Me.frausername.Controls.Add(Me.Optdigital)
Me.frausername.Controls.Add(Me.txtpath)
Me.frausername.Controls.Add(Me.txtpass)
Me.frausername.Controls.Add(Me.txtname)
Me.frausername.Controls.Add(Me.lblwait)
Me.frausername.Controls.Add(Me.Label4)
Me.frausername.Controls.Add(Me.Label1)
Me.frausername.Controls.Add(Me.Label2)
Me.frausername.Controls.Add(Me.Label3)
Me.frausername.Controls.Add(Me.ShapeContainer2)
Me.frausername.Cursor = System.Windows.Forms.Cursors.Default
Me.frausername.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.frausername.ForeColor = System.Drawing.SystemColors.ControlText
Me.frausername.Location = New System.Drawing.Point(464, 0)
Me.frausername.Name = "frausername"
Me.frausername.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.frausername.Size = New System.Drawing.Size(561, 249)
Me.frausername.TabIndex = 0
Me.frausername.Visible = False
'
'cmdupload
'
Me.cmdupload.BackColor = System.Drawing.SystemColors.Control
Me.cmdupload.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdupload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdupload.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdupload.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdupload.Location = New System.Drawing.Point(120, 160)
Me.cmdupload.Name = "cmdupload"
Me.cmdupload.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdupload.Size = New System.Drawing.Size(73, 33)
Me.cmdupload.TabIndex = 12
Me.cmdupload.Text = "Continue"
Me.cmdupload.UseVisualStyleBackColor = False
Me.cmdupload.Visible = False
'
'cmdbrowsefile
'
Me.cmdbrowsefile.BackColor = System.Drawing.SystemColors.Control
Me.cmdbrowsefile.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdbrowsefile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdbrowsefile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdbrowsefile.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdbrowsefile.Location = New System.Drawing.Point(456, 96)
Me.cmdbrowsefile.Name = "cmdbrowsefile"
Me.cmdbrowsefile.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdbrowsefile.Size = New System.Drawing.Size(81, 26)
Me.cmdbrowsefile.TabIndex = 11
Me.cmdbrowsefile.Text = "&Browse"
Me.cmdbrowsefile.UseVisualStyleBackColor = False
Me.cmdbrowsefile.Visible = False
'
'cmdcancel
'
Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
Me.cmdcancel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdcancel.Location = New System.Drawing.Point(216, 160)
Me.cmdcancel.Name = "cmdcancel"
Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdcancel.Size = New System.Drawing.Size(73, 33)
Me.cmdcancel.TabIndex = 10
Me.cmdcancel.Text = "Cancel"
Me.cmdcancel.UseVisualStyleBackColor = False
Me.cmdcancel.Visible = False
'
'Optnotdigital
'
Me.Optnotdigital.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Optnotdigital.Checked = True
Me.Optnotdigital.Cursor = System.Windows.Forms.Cursors.Default
Me.Optnotdigital.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Optnotdigital.ForeColor = System.Drawing.SystemColors.ControlText
Me.Optnotdigital.Location = New System.Drawing.Point(392, 40)
Me.Optnotdigital.Name = "Optnotdigital"
Me.Optnotdigital.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Optnotdigital.Size = New System.Drawing.Size(41, 17)
Me.Optnotdigital.TabIndex = 9
Me.Optnotdigital.TabStop = True
Me.Optnotdigital.Text = "No"
Me.Optnotdigital.UseVisualStyleBackColor = False
Me.Optnotdigital.Visible = False
'
'Optdigital
'
Me.Optdigital.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.Optdigital.Cursor = System.Windows.Forms.Cursors.Default
Me.Optdigital.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Optdigital.ForeColor = System.Drawing.SystemColors.ControlText
Me.Optdigital.Location = New System.Drawing.Point(336, 40)
Me.Optdigital.Name = "Optdigital"
Me.Optdigital.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Optdigital.Size = New System.Drawing.Size(41, 17)
Me.Optdigital.TabIndex = 8
Me.Optdigital.TabStop = True
Me.Optdigital.Text = "Yes"
Me.Optdigital.UseVisualStyleBackColor = False
Me.Optdigital.Visible = False
'
'txtpath
'
Me.txtpath.AcceptsReturn = True
Me.txtpath.BackColor = System.Drawing.SystemColors.Window
Me.txtpath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtpath.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtpath.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtpath.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtpath.Location = New System.Drawing.Point(120, 96)
Me.txtpath.MaxLength = 0
Me.txtpath.Name = "txtpath"
Me.txtpath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtpath.Size = New System.Drawing.Size(333, 21)
Me.txtpath.TabIndex = 7
Me.txtpath.Visible = False
'
'txtpass
'
Me.txtpass.AcceptsReturn = True
Me.txtpass.BackColor = System.Drawing.SystemColors.Window
Me.txtpass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtpass.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtpass.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtpass.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtpass.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtpass.Location = New System.Drawing.Point(120, 56)
Me.txtpass.MaxLength = 0
Me.txtpass.Name = "txtpass"
Me.txtpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
Me.txtpass.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtpass.Size = New System.Drawing.Size(137, 21)
Me.txtpass.TabIndex = 6
Me.txtpass.Visible = False
'
'txtname
'
Me.txtname.AcceptsReturn = True
Me.txtname.BackColor = System.Drawing.SystemColors.Window
Me.txtname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.txtname.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtname.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtname.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtname.Location = New System.Drawing.Point(120, 16)
Me.txtname.MaxLength = 0
Me.txtname.Name = "txtname"
Me.txtname.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtname.Size = New System.Drawing.Size(137, 21)
Me.txtname.TabIndex = 5
Me.txtname.Visible = False
'
'lblwait
'
Me.lblwait.BackColor = System.Drawing.Color.Transparent
Me.lblwait.Cursor = System.Windows.Forms.Cursors.Default
Me.lblwait.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblwait.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblwait.Location = New System.Drawing.Point(121, 41)
Me.lblwait.Name = "lblwait"
Me.lblwait.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblwait.Size = New System.Drawing.Size(345, 17)
Me.lblwait.TabIndex = 13
Me.lblwait.Text = " Income Tax e-Filing Website is being opened. Please Wait."
'
'Label4
'
Me.Label4.BackColor = System.Drawing.Color.Transparent
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label4.Location = New System.Drawing.Point(336, 24)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(105, 17)
Me.Label4.TabIndex = 4
Me.Label4.Text = "Digital Signature"
Me.Label4.Visible = False
'
'Label1
'
Me.Label1.BackColor = System.Drawing.Color.Transparent
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(8, 16)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(73, 17)
Me.Label1.TabIndex = 3
Me.Label1.Text = "User Name"
Me.Label1.Visible = False
'
'Label2
'
Me.Label2.BackColor = System.Drawing.Color.Transparent
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(8, 56)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(65, 17)
Me.Label2.TabIndex = 2
Me.Label2.Text = "Password"
Me.Label2.Visible = False
'
'Label3
'
Me.Label3.BackColor = System.Drawing.Color.Transparent
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label3.Location = New System.Drawing.Point(8, 96)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(113, 17)
Me.Label3.TabIndex = 1
Me.Label3.Text = "e-Return file  path"
Me.Label3.Visible = False
'
'pb
'
Me.pb.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
Me.pb.Location = New System.Drawing.Point(26, -2)
Me.pb.Name = "pb"
Me.pb.Size = New System.Drawing.Size(337, 17)
Me.pb.TabIndex = 16
Me.pb.Visible = False
'
'msfGrid
'
Me.msfGrid.Location = New System.Drawing.Point(0, 512)
Me.msfGrid.Name = "msfGrid"
Me.msfGrid.OcxState = CType(resources.GetObject("msfGrid.OcxState"), System.Windows.Forms.AxHost.State)
Me.msfGrid.Size = New System.Drawing.Size(17, 25)
Me.msfGrid.TabIndex = 66
Me.msfGrid.Visible = False
'
'MSFGProcessingStatus
'
Me.MSFGProcessingStatus.Location = New System.Drawing.Point(0, 304)
Me.MSFGProcessingStatus.Name = "MSFGProcessingStatus"
Me.MSFGProcessingStatus.OcxState = CType(resources.GetObject("MSFGProcessingStatus.OcxState"), System.Windows.Forms.AxHost.State)
Me.MSFGProcessingStatus.Size = New System.Drawing.Size(41, 33)
Me.MSFGProcessingStatus.TabIndex = 70
Me.MSFGProcessingStatus.Visible = False
'
'MsfgEvents
'
Me.MsfgEvents.Location = New System.Drawing.Point(0, 0)
Me.MsfgEvents.Name = "MsfgEvents"
Me.MsfgEvents.OcxState = CType(resources.GetObject("MsfgEvents.OcxState"), System.Windows.Forms.AxHost.State)
Me.MsfgEvents.Size = New System.Drawing.Size(17, 17)
Me.MsfgEvents.TabIndex = 71
Me.MsfgEvents.Visible = False
'
'MSFGCAdetails
'
Me.MSFGCAdetails.Location = New System.Drawing.Point(0, 352)
Me.MSFGCAdetails.Name = "MSFGCAdetails"
Me.MSFGCAdetails.OcxState = CType(resources.GetObject("MSFGCAdetails.OcxState"), System.Windows.Forms.AxHost.State)
Me.MSFGCAdetails.Size = New System.Drawing.Size(65, 49)
Me.MSFGCAdetails.TabIndex = 72
Me.MSFGCAdetails.Visible = False
'
'MSFg_befornav
'
Me.MSFg_befornav.Location = New System.Drawing.Point(128, 296)
Me.MSFg_befornav.Name = "MSFg_befornav"
Me.MSFg_befornav.OcxState = CType(resources.GetObject("MSFg_befornav.OcxState"), System.Windows.Forms.AxHost.State)
Me.MSFg_befornav.Size = New System.Drawing.Size(17, 9)
Me.MSFg_befornav.TabIndex = 74
Me.MSFg_befornav.Visible = False
'
'LbldecessedFile
'
Me.LbldecessedFile.BackColor = System.Drawing.Color.Transparent
Me.LbldecessedFile.Cursor = System.Windows.Forms.Cursors.Default
Me.LbldecessedFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LbldecessedFile.ForeColor = System.Drawing.Color.Blue
Me.LbldecessedFile.Location = New System.Drawing.Point(0, 0)
Me.LbldecessedFile.Name = "LbldecessedFile"
Me.LbldecessedFile.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LbldecessedFile.Size = New System.Drawing.Size(735, 10)
Me.LbldecessedFile.TabIndex = 76
Me.LbldecessedFile.Text = "Login as representative assesse[          ].To know  password, go to ‘Online’ " & _
    "menu --> ‘e-Filing Password’ -->'Export'"
Me.LbldecessedFile.Visible = False
'
'Lbl_skipADDCA
'
Me.Lbl_skipADDCA.BackColor = System.Drawing.Color.Transparent
Me.Lbl_skipADDCA.Cursor = System.Windows.Forms.Cursors.Default
Me.Lbl_skipADDCA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Lbl_skipADDCA.ForeColor = System.Drawing.Color.Blue
Me.Lbl_skipADDCA.Location = New System.Drawing.Point(0, 24)
Me.Lbl_skipADDCA.Name = "Lbl_skipADDCA"
Me.Lbl_skipADDCA.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Lbl_skipADDCA.Size = New System.Drawing.Size(735, 20)
Me.Lbl_skipADDCA.TabIndex = 75
Me.Lbl_skipADDCA.Text = "Click here to skip the 'AddCA' process and to proceed with uploading of e-report."
Me.Lbl_skipADDCA.Visible = False
'
'LblAddCALink
'
Me.LblAddCALink.AutoSize = True
Me.LblAddCALink.BackColor = System.Drawing.Color.Transparent
Me.LblAddCALink.Cursor = System.Windows.Forms.Cursors.Default
Me.LblAddCALink.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblAddCALink.ForeColor = System.Drawing.Color.Blue
Me.LblAddCALink.Location = New System.Drawing.Point(0, 0)
Me.LblAddCALink.Name = "LblAddCALink"
Me.LblAddCALink.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblAddCALink.Size = New System.Drawing.Size(741, 16)
Me.LblAddCALink.TabIndex = 73
Me.LblAddCALink.Text = "If CA is not registered with the IT e-filing website, go to Welrezo CA-ERP -> 'Onl" & _
    "ine' menu -> 'CA Report e-filing' -> 'Register CA'"
Me.LblAddCALink.Visible = False
'
'LblUsbToken
'
Me.LblUsbToken.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.LblUsbToken.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.LblUsbToken.ForeColor = System.Drawing.Color.Blue
Me.LblUsbToken.Location = New System.Drawing.Point(0, 0)
Me.LblUsbToken.Name = "LblUsbToken"
Me.LblUsbToken.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.LblUsbToken.Size = New System.Drawing.Size(273, 33)
Me.LblUsbToken.TabIndex = 68
Me.LblUsbToken.Visible = False
'
'lblwarning
'
Me.lblwarning.BackColor = System.Drawing.Color.Transparent
Me.lblwarning.Cursor = System.Windows.Forms.Cursors.Default
Me.lblwarning.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblwarning.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblwarning.Location = New System.Drawing.Point(58, 462)
Me.lblwarning.Name = "lblwarning"
Me.lblwarning.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblwarning.Size = New System.Drawing.Size(344, 41)
Me.lblwarning.TabIndex = 40
Me.lblwarning.Text = "If 'Warning-Security' message comes at the time of opening the Income Tax Website" & _
    ", please click  'Always' or 'Yes'."
'
'imgforward
'
Me.imgforward.Location = New System.Drawing.Point(752, 72)
Me.imgforward.Name = "imgforward"
Me.imgforward.Size = New System.Drawing.Size(33, 31)
Me.imgforward.TabIndex = 96
Me.imgforward.TabStop = False
Me.imgforward.Visible = False
'
'imgback
'
Me.imgback.Location = New System.Drawing.Point(752, 23)
Me.imgback.Name = "imgback"
Me.imgback.Size = New System.Drawing.Size(32, 31)
Me.imgback.TabIndex = 97
Me.imgback.TabStop = False
Me.imgback.Visible = False
'
'frmEreturnSubmit
'
Me.AcceptButton = Me.cmdupload
Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
Me.ClientSize = New System.Drawing.Size(792, 551)
Me.Controls.Add(Me.msfgmsg)
Me.Controls.Add(Me.framsg)
Me.Controls.Add(Me.fraMassStatus)
Me.Controls.Add(Me.FraMsgEnterDOB)
Me.Controls.Add(Me.FraToolbar)
Me.Controls.Add(Me.fraNavigProgress)
Me.Controls.Add(Me.Frasavedetails)
Me.Controls.Add(Me.fradetails)
Me.Controls.Add(Me.chkshow)
Me.Controls.Add(Me.cmdxml)
Me.Controls.Add(Me.frausername)
Me.Controls.Add(Me.pb)
Me.Controls.Add(Me.msfGrid)
Me.Controls.Add(Me.MSFGProcessingStatus)
Me.Controls.Add(Me.MsfgEvents)
Me.Controls.Add(Me.MSFGCAdetails)
Me.Controls.Add(Me.MSFg_befornav)
Me.Controls.Add(Me.LbldecessedFile)
Me.Controls.Add(Me.Lbl_skipADDCA)
Me.Controls.Add(Me.LblAddCALink)
Me.Controls.Add(Me.LblUsbToken)
Me.Controls.Add(Me.lblwarning)
Me.Controls.Add(Me.imgforward)
Me.Controls.Add(Me.imgback)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Location = New System.Drawing.Point(11, 37)
Me.MaximizeBox = False
Me.Name = "frmEreturnSubmit"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
Me.Text = "E-Return filing"
Me._picToolBar_1.ResumeLayout(False)
CType(Me._imgToolbar_1, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.msfgmsg, System.ComponentModel.ISupportInitialize).EndInit()
Me.framsg.ResumeLayout(False)
Me.fraMassStatus.ResumeLayout(False)
Me.fraMassStatus.PerformLayout()
Me.FraMsgEnterDOB.ResumeLayout(False)
Me.FraMsgEnterDOB.PerformLayout()
Me.FraToolbar.ResumeLayout(False)
Me.FraToolbar.PerformLayout()
Me.Fra26AS.ResumeLayout(False)
Me._picToolBar_2.ResumeLayout(False)
CType(Me._imgToolbar_2, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me._imgToolbar_0, System.ComponentModel.ISupportInitialize).EndInit()
Me.fraNavigProgress.ResumeLayout(False)
Me.Frasavedetails.ResumeLayout(False)
Me.Frasavedetails.PerformLayout()
Me.fradetails.ResumeLayout(False)
Me.fradetails.PerformLayout()
Me.frausername.ResumeLayout(False)
Me.frausername.PerformLayout()
CType(Me.msfGrid, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.MSFGProcessingStatus, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.MsfgEvents, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.MSFGCAdetails, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.MSFg_befornav, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.imgforward, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.imgback, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.OptAnnual, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.OptImport, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.OptQuater, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.OptXlExport, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdContinueMassStatus, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.imgToolbar, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.optview, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.picToolBar, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
#End Region
End Class
