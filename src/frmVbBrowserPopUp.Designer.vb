<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmVbBrowserPopUp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		If Avoidformloadforvarref = 0 Then form_load_manual()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents timeruserbtns As System.Windows.Forms.Timer
    Public WithEvents _PicUserBtns_3 As System.Windows.Forms.Button
    Public WithEvents _PicUserBtns_2 As System.Windows.Forms.Button
    Public WithEvents _PicUserBtns_1 As System.Windows.Forms.Button
    Public WithEvents _PicUserBtns_0 As System.Windows.Forms.Button
    Public WithEvents TmrURLchange As System.Windows.Forms.Timer
    Public WithEvents Timer_PgDn As System.Windows.Forms.Timer
    Public WithEvents PbNav As System.Windows.Forms.ProgressBar
    Public WithEvents lblNavMsg As System.Windows.Forms.Label
    Public WithEvents fraNavigProgress As System.Windows.Forms.Panel
    Public WithEvents pbFrm26ASDwnLd As System.Windows.Forms.ProgressBar
    Public WithEvents lblFrm26ASDwnLd As System.Windows.Forms.Label
    Public WithEvents fraFrm26ASDwnLd As System.Windows.Forms.Panel
    Public WithEvents txtfilepath As System.Windows.Forms.TextBox
    Public WithEvents Optquarter As System.Windows.Forms.RadioButton
    Public WithEvents OptAnnual As System.Windows.Forms.RadioButton
    Public WithEvents chkAdvSelfASSMNT As System.Windows.Forms.CheckBox
    Public WithEvents chkTDS As System.Windows.Forms.CheckBox
    Public WithEvents _picToolBar_0 As System.Windows.Forms.Panel
    Public WithEvents lblBack As System.Windows.Forms.Label
    Public WithEvents _imgToolbar_0 As System.Windows.Forms.PictureBox
    Public WithEvents _imgToolbar_1 As System.Windows.Forms.PictureBox
    Public WithEvents _picToolBar_1 As System.Windows.Forms.Panel
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents _imgToolbar_2 As System.Windows.Forms.PictureBox
    Public WithEvents Lblbrowse26as As System.Windows.Forms.Label
    Public WithEvents imgXlExport As System.Windows.Forms.PictureBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents FraToolbar As System.Windows.Forms.Panel
    Public CDOpen As System.Windows.Forms.OpenFileDialog
    Public CDSave As System.Windows.Forms.SaveFileDialog
    Public CDFont As System.Windows.Forms.FontDialog
    Public CDColor As System.Windows.Forms.ColorDialog
    Public CDPrint As System.Windows.Forms.PrintDialog
    Public WithEvents TmrPopUp As System.Windows.Forms.Timer
    Public WithEvents PicUserBtns As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents imgToolbar As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents picToolBar As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._PicUserBtns_3 = New System.Windows.Forms.Button
        Me._PicUserBtns_2 = New System.Windows.Forms.Button
        Me._PicUserBtns_1 = New System.Windows.Forms.Button
        Me._PicUserBtns_0 = New System.Windows.Forms.Button
        Me._picToolBar_1 = New System.Windows.Forms.Panel
        Me._imgToolbar_1 = New System.Windows.Forms.PictureBox
        Me._imgToolbar_2 = New System.Windows.Forms.PictureBox
        Me.imgXlExport = New System.Windows.Forms.PictureBox
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me.TmrURLchange = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_PgDn = New System.Windows.Forms.Timer(Me.components)
        Me.fraNavigProgress = New System.Windows.Forms.Panel
        Me.PbNav = New System.Windows.Forms.ProgressBar
        Me.lblNavMsg = New System.Windows.Forms.Label
        Me.fraFrm26ASDwnLd = New System.Windows.Forms.Panel
        Me.pbFrm26ASDwnLd = New System.Windows.Forms.ProgressBar
        Me.lblFrm26ASDwnLd = New System.Windows.Forms.Label
        Me.FraToolbar = New System.Windows.Forms.Panel
        Me.txtfilepath = New System.Windows.Forms.TextBox
        Me.Optquarter = New System.Windows.Forms.RadioButton
        Me.OptAnnual = New System.Windows.Forms.RadioButton
        Me.chkAdvSelfASSMNT = New System.Windows.Forms.CheckBox
        Me.chkTDS = New System.Windows.Forms.CheckBox
        Me._picToolBar_0 = New System.Windows.Forms.Panel
        Me.lblBack = New System.Windows.Forms.Label
        Me._imgToolbar_0 = New System.Windows.Forms.PictureBox
        Me.Lblbrowse26as = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CDOpen = New System.Windows.Forms.OpenFileDialog
        Me.CDSave = New System.Windows.Forms.SaveFileDialog
        Me.CDFont = New System.Windows.Forms.FontDialog
        Me.CDColor = New System.Windows.Forms.ColorDialog
        Me.CDPrint = New System.Windows.Forms.PrintDialog
        Me.TmrPopUp = New System.Windows.Forms.Timer(Me.components)
        Me.PicUserBtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.imgToolbar = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.picToolBar = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.lbl_note_26as = New System.Windows.Forms.Label
        Me._picToolBar_1.SuspendLayout()
        CType(Me._imgToolbar_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgToolbar_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgXlExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraNavigProgress.SuspendLayout()
        Me.fraFrm26ASDwnLd.SuspendLayout()
        Me.FraToolbar.SuspendLayout()
        CType(Me._imgToolbar_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgToolbar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picToolBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_PicUserBtns_3
        '
        Me._PicUserBtns_3.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_3.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_3.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_3, CType(3, Short))
        Me._PicUserBtns_3.Location = New System.Drawing.Point(168, 6)
        Me._PicUserBtns_3.Name = "_PicUserBtns_3"
        Me._PicUserBtns_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_3.Size = New System.Drawing.Size(65, 29)
        Me._PicUserBtns_3.TabIndex = 8
        Me._PicUserBtns_3.Tag = "Import"
        Me.ToolTip1.SetToolTip(Me._PicUserBtns_3, "Import data from Form 26AS to corresponding 'Welrezo CA ERP' table")
        Me._PicUserBtns_3.UseVisualStyleBackColor = False
        Me._PicUserBtns_3.Visible = False
        '
        '_PicUserBtns_2
        '
        Me._PicUserBtns_2.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_2.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_2.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_2, CType(2, Short))
        Me._PicUserBtns_2.Location = New System.Drawing.Point(120, 15)
        Me._PicUserBtns_2.Name = "_PicUserBtns_2"
        Me._PicUserBtns_2.Size = New System.Drawing.Size(73, 29)
        Me._PicUserBtns_2.TabIndex = 19
        Me._PicUserBtns_2.Tag = "To Excel"
        Me._PicUserBtns_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me._PicUserBtns_2, "Export to Excel")
        Me._PicUserBtns_2.UseVisualStyleBackColor = False
        Me._PicUserBtns_2.Visible = False
        '
        '_PicUserBtns_1
        '
        Me._PicUserBtns_1.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_1.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_1.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_1, CType(1, Short))
        Me._PicUserBtns_1.Location = New System.Drawing.Point(208, -7)
        Me._PicUserBtns_1.Name = "_PicUserBtns_1"
        Me._PicUserBtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_1.Size = New System.Drawing.Size(65, 29)
        Me._PicUserBtns_1.TabIndex = 18
        Me._PicUserBtns_1.Tag = "Cancel"
        Me.ToolTip1.SetToolTip(Me._PicUserBtns_1, "Exit")
        Me._PicUserBtns_1.UseVisualStyleBackColor = False
        Me._PicUserBtns_1.Visible = False
        '
        '_PicUserBtns_0
        '
        Me._PicUserBtns_0.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_0.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_0.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_0, CType(0, Short))
        Me._PicUserBtns_0.Location = New System.Drawing.Point(192, 0)
        Me._PicUserBtns_0.Name = "_PicUserBtns_0"
        Me._PicUserBtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_0.Size = New System.Drawing.Size(65, 24)
        Me._PicUserBtns_0.TabIndex = 17
        Me._PicUserBtns_0.Tag = "Browse"
        Me._PicUserBtns_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me._PicUserBtns_0, "Browse the file")
        Me._PicUserBtns_0.UseVisualStyleBackColor = False
        Me._PicUserBtns_0.Visible = False
        '
        '_picToolBar_1
        '
        Me._picToolBar_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me._picToolBar_1.Controls.Add(Me._imgToolbar_1)
        Me._picToolBar_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picToolBar_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picToolBar_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picToolBar.SetIndex(Me._picToolBar_1, CType(1, Short))
        Me._picToolBar_1.Location = New System.Drawing.Point(88, 0)
        Me._picToolBar_1.Name = "_picToolBar_1"
        Me._picToolBar_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picToolBar_1.Size = New System.Drawing.Size(33, 31)
        Me._picToolBar_1.TabIndex = 1
        Me._picToolBar_1.TabStop = True
        Me.ToolTip1.SetToolTip(Me._picToolBar_1, "Forward")
        '
        '_imgToolbar_1
        '
        Me._imgToolbar_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgToolbar.SetIndex(Me._imgToolbar_1, CType(1, Short))
        Me._imgToolbar_1.Location = New System.Drawing.Point(0, 0)
        Me._imgToolbar_1.Name = "_imgToolbar_1"
        Me._imgToolbar_1.Size = New System.Drawing.Size(32, 29)
        Me._imgToolbar_1.TabIndex = 0
        Me._imgToolbar_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgToolbar_1, "Forward")
        Me._imgToolbar_1.Visible = False
        '
        '_imgToolbar_2
        '
        Me._imgToolbar_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgToolbar.SetIndex(Me._imgToolbar_2, CType(2, Short))
        Me._imgToolbar_2.Location = New System.Drawing.Point(967, 7)
        Me._imgToolbar_2.Name = "_imgToolbar_2"
        Me._imgToolbar_2.Size = New System.Drawing.Size(22, 20)
        Me._imgToolbar_2.TabIndex = 18
        Me._imgToolbar_2.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgToolbar_2, "Query Manager")
        '
        'imgXlExport
        '
        Me.imgXlExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgXlExport.Location = New System.Drawing.Point(248, 7)
        Me.imgXlExport.Name = "imgXlExport"
        Me.imgXlExport.Size = New System.Drawing.Size(16, 15)
        Me.imgXlExport.TabIndex = 21
        Me.imgXlExport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imgXlExport, "Export data to Excel")
        Me.imgXlExport.Visible = False
        '
        'timeruserbtns
        '
        Me.timeruserbtns.Interval = 10
        '
        'TmrURLchange
        '
        Me.TmrURLchange.Enabled = True
        Me.TmrURLchange.Interval = 20000
        '
        'Timer_PgDn
        '
        Me.Timer_PgDn.Interval = 2000
        '
        'fraNavigProgress
        '
        Me.fraNavigProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.fraNavigProgress.Controls.Add(Me.PbNav)
        Me.fraNavigProgress.Controls.Add(Me.lblNavMsg)
        Me.fraNavigProgress.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraNavigProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraNavigProgress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraNavigProgress.Location = New System.Drawing.Point(0, 111)
        Me.fraNavigProgress.Name = "fraNavigProgress"
        Me.fraNavigProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraNavigProgress.Size = New System.Drawing.Size(305, 53)
        Me.fraNavigProgress.TabIndex = 13
        Me.fraNavigProgress.Visible = False
        '
        'PbNav
        '
        Me.PbNav.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PbNav.Location = New System.Drawing.Point(8, 22)
        Me.PbNav.Name = "PbNav"
        Me.PbNav.Size = New System.Drawing.Size(273, 23)
        Me.PbNav.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PbNav.TabIndex = 14
        '
        'lblNavMsg
        '
        Me.lblNavMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.lblNavMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNavMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNavMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNavMsg.Location = New System.Drawing.Point(32, 15)
        Me.lblNavMsg.Name = "lblNavMsg"
        Me.lblNavMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNavMsg.Size = New System.Drawing.Size(217, 8)
        Me.lblNavMsg.TabIndex = 15
        '
        'fraFrm26ASDwnLd
        '
        Me.fraFrm26ASDwnLd.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.fraFrm26ASDwnLd.Controls.Add(Me.pbFrm26ASDwnLd)
        Me.fraFrm26ASDwnLd.Controls.Add(Me.lblFrm26ASDwnLd)
        Me.fraFrm26ASDwnLd.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraFrm26ASDwnLd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFrm26ASDwnLd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraFrm26ASDwnLd.Location = New System.Drawing.Point(0, 52)
        Me.fraFrm26ASDwnLd.Name = "fraFrm26ASDwnLd"
        Me.fraFrm26ASDwnLd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFrm26ASDwnLd.Size = New System.Drawing.Size(289, 45)
        Me.fraFrm26ASDwnLd.TabIndex = 10
        Me.fraFrm26ASDwnLd.Visible = False
        '
        'pbFrm26ASDwnLd
        '
        Me.pbFrm26ASDwnLd.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pbFrm26ASDwnLd.Location = New System.Drawing.Point(8, 22)
        Me.pbFrm26ASDwnLd.Maximum = 10
        Me.pbFrm26ASDwnLd.Name = "pbFrm26ASDwnLd"
        Me.pbFrm26ASDwnLd.Size = New System.Drawing.Size(273, 16)
        Me.pbFrm26ASDwnLd.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbFrm26ASDwnLd.TabIndex = 11
        '
        'lblFrm26ASDwnLd
        '
        Me.lblFrm26ASDwnLd.AutoSize = True
        Me.lblFrm26ASDwnLd.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.lblFrm26ASDwnLd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFrm26ASDwnLd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrm26ASDwnLd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFrm26ASDwnLd.Location = New System.Drawing.Point(8, 7)
        Me.lblFrm26ASDwnLd.Name = "lblFrm26ASDwnLd"
        Me.lblFrm26ASDwnLd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFrm26ASDwnLd.Size = New System.Drawing.Size(138, 13)
        Me.lblFrm26ASDwnLd.TabIndex = 12
        Me.lblFrm26ASDwnLd.Text = "Importing Form 26AS data..."
        '
        'FraToolbar
        '
        Me.FraToolbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.FraToolbar.Controls.Add(Me.lbl_note_26as)
        Me.FraToolbar.Controls.Add(Me.txtfilepath)
        Me.FraToolbar.Controls.Add(Me.Optquarter)
        Me.FraToolbar.Controls.Add(Me.OptAnnual)
        Me.FraToolbar.Controls.Add(Me.chkAdvSelfASSMNT)
        Me.FraToolbar.Controls.Add(Me.chkTDS)
        Me.FraToolbar.Controls.Add(Me._picToolBar_0)
        Me.FraToolbar.Controls.Add(Me.lblBack)
        Me.FraToolbar.Controls.Add(Me._imgToolbar_0)
        Me.FraToolbar.Controls.Add(Me._picToolBar_1)
        Me.FraToolbar.Controls.Add(Me._imgToolbar_2)
        Me.FraToolbar.Controls.Add(Me.Lblbrowse26as)
        Me.FraToolbar.Controls.Add(Me.imgXlExport)
        Me.FraToolbar.Controls.Add(Me.Label21)
        Me.FraToolbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraToolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraToolbar.ForeColor = System.Drawing.Color.Black
        Me.FraToolbar.Location = New System.Drawing.Point(0, 0)
        Me.FraToolbar.Name = "FraToolbar"
        Me.FraToolbar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraToolbar.Size = New System.Drawing.Size(540, 31)
        Me.FraToolbar.TabIndex = 0
        Me.FraToolbar.Visible = False
        '
        'txtfilepath
        '
        Me.txtfilepath.AcceptsReturn = True
        Me.txtfilepath.BackColor = System.Drawing.SystemColors.Window
        Me.txtfilepath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtfilepath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtfilepath.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfilepath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtfilepath.Location = New System.Drawing.Point(304, 0)
        Me.txtfilepath.MaxLength = 0
        Me.txtfilepath.Name = "txtfilepath"
        Me.txtfilepath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtfilepath.Size = New System.Drawing.Size(340, 26)
        Me.txtfilepath.TabIndex = 16
        Me.txtfilepath.Visible = False
        '
        'Optquarter
        '
        Me.Optquarter.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Optquarter.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optquarter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Optquarter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optquarter.Location = New System.Drawing.Point(602, 1)
        Me.Optquarter.Name = "Optquarter"
        Me.Optquarter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optquarter.Size = New System.Drawing.Size(80, 31)
        Me.Optquarter.TabIndex = 7
        Me.Optquarter.TabStop = True
        Me.Optquarter.Text = "Quarterly"
        Me.Optquarter.UseVisualStyleBackColor = False
        Me.Optquarter.Visible = False
        '
        'OptAnnual
        '
        Me.OptAnnual.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.OptAnnual.Checked = True
        Me.OptAnnual.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAnnual.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptAnnual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptAnnual.Location = New System.Drawing.Point(527, 1)
        Me.OptAnnual.Name = "OptAnnual"
        Me.OptAnnual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAnnual.Size = New System.Drawing.Size(73, 31)
        Me.OptAnnual.TabIndex = 6
        Me.OptAnnual.TabStop = True
        Me.OptAnnual.Text = "Annual"
        Me.OptAnnual.UseVisualStyleBackColor = False
        Me.OptAnnual.Visible = False
        '
        'chkAdvSelfASSMNT
        '
        Me.chkAdvSelfASSMNT.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.chkAdvSelfASSMNT.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAdvSelfASSMNT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdvSelfASSMNT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAdvSelfASSMNT.Location = New System.Drawing.Point(352, 7)
        Me.chkAdvSelfASSMNT.Name = "chkAdvSelfASSMNT"
        Me.chkAdvSelfASSMNT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAdvSelfASSMNT.Size = New System.Drawing.Size(161, 17)
        Me.chkAdvSelfASSMNT.TabIndex = 5
        Me.chkAdvSelfASSMNT.Tag = "ADVANCE/SELFASSESSMENT"
        Me.chkAdvSelfASSMNT.Text = "Advance tax/ SA tax"
        Me.chkAdvSelfASSMNT.UseVisualStyleBackColor = False
        Me.chkAdvSelfASSMNT.Visible = False
        '
        'chkTDS
        '
        Me.chkTDS.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.chkTDS.Checked = True
        Me.chkTDS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTDS.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTDS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTDS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTDS.Location = New System.Drawing.Point(280, 7)
        Me.chkTDS.Name = "chkTDS"
        Me.chkTDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTDS.Size = New System.Drawing.Size(65, 17)
        Me.chkTDS.TabIndex = 4
        Me.chkTDS.Tag = "TDS"
        Me.chkTDS.Text = "TDS"
        Me.chkTDS.UseVisualStyleBackColor = False
        Me.chkTDS.Visible = False
        '
        '_picToolBar_0
        '
        Me._picToolBar_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me._picToolBar_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picToolBar_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picToolBar_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picToolBar.SetIndex(Me._picToolBar_0, CType(0, Short))
        Me._picToolBar_0.Location = New System.Drawing.Point(0, 0)
        Me._picToolBar_0.Name = "_picToolBar_0"
        Me._picToolBar_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picToolBar_0.Size = New System.Drawing.Size(81, 31)
        Me._picToolBar_0.TabIndex = 2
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
        Me.lblBack.Size = New System.Drawing.Size(33, 19)
        Me.lblBack.TabIndex = 3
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
        Me._imgToolbar_0.Size = New System.Drawing.Size(32, 29)
        Me._imgToolbar_0.TabIndex = 17
        Me._imgToolbar_0.TabStop = False
        Me._imgToolbar_0.Visible = False
        '
        'Lblbrowse26as
        '
        Me.Lblbrowse26as.BackColor = System.Drawing.Color.Transparent
        Me.Lblbrowse26as.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblbrowse26as.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblbrowse26as.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lblbrowse26as.Location = New System.Drawing.Point(0, 0)
        Me.Lblbrowse26as.Name = "Lblbrowse26as"
        Me.Lblbrowse26as.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblbrowse26as.Size = New System.Drawing.Size(353, 19)
        Me.Lblbrowse26as.TabIndex = 20
        Me.Lblbrowse26as.Text = "Please select 'zip'/'txt' file downloaded from IT website."
        Me.Lblbrowse26as.Visible = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(0, 30)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(81, 23)
        Me.Label21.TabIndex = 9
        '
        'TmrPopUp
        '
        Me.TmrPopUp.Interval = 10
        '
        'lbl_note_26as
        '
        Me.lbl_note_26as.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_note_26as.Location = New System.Drawing.Point(0, 0)
        Me.lbl_note_26as.Name = "lbl_note_26as"
        Me.lbl_note_26as.Size = New System.Drawing.Size(450, 20)
        Me.lbl_note_26as.TabIndex = 22
        Me.lbl_note_26as.Text = "Label1"
        Me.lbl_note_26as.UseCompatibleTextRendering = True
        Me.lbl_note_26as.Visible = False
        '
        'frmVbBrowserPopUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(312, 191)
        Me.Controls.Add(Me._PicUserBtns_3)
        Me.Controls.Add(Me._PicUserBtns_2)
        Me.Controls.Add(Me._PicUserBtns_1)
        Me.Controls.Add(Me._PicUserBtns_0)
        Me.Controls.Add(Me.fraNavigProgress)
        Me.Controls.Add(Me.fraFrm26ASDwnLd)
        Me.Controls.Add(Me.FraToolbar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MaximizeBox = False
        Me.Name = "frmVbBrowserPopUp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welrezo CA-ERP"
        Me._picToolBar_1.ResumeLayout(False)
        CType(Me._imgToolbar_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgToolbar_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgXlExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraNavigProgress.ResumeLayout(False)
        Me.fraFrm26ASDwnLd.ResumeLayout(False)
        Me.fraFrm26ASDwnLd.PerformLayout()
        Me.FraToolbar.ResumeLayout(False)
        Me.FraToolbar.PerformLayout()
        CType(Me._imgToolbar_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgToolbar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picToolBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lbl_note_26as As System.Windows.Forms.Label
#End Region
End Class
