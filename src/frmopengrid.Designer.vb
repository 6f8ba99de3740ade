<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmopengrid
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
	Public WithEvents MnuDeleteFile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuRightClick As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents _PicUserbtns_3 As System.Windows.Forms.Button
	Public WithEvents timeruserbtns As System.Windows.Forms.Timer
	Public WithEvents _PicUserbtns_2 As System.Windows.Forms.Button
	Public WithEvents _PicUserbtns_1 As System.Windows.Forms.Button
	Public WithEvents _PicUserbtns_0 As System.Windows.Forms.Button
	Public WithEvents PicHelp As System.Windows.Forms.PictureBox
	Public WithEvents txtpath As System.Windows.Forms.TextBox
	Public WithEvents TimerYearScroll As System.Windows.Forms.Timer
	Public WithEvents CmbYear As System.Windows.Forms.ComboBox
	Public WithEvents PBSearch As System.Windows.Forms.ProgressBar
	Public WithEvents LblPBCaption As System.Windows.Forms.Label
	Public WithEvents LblPressEsc As System.Windows.Forms.Label
	Public WithEvents FraSearch As System.Windows.Forms.Panel
	Public WithEvents TimerFind As System.Windows.Forms.Timer
	Public WithEvents TxtSearch As System.Windows.Forms.TextBox
	Public WithEvents TxtFind As System.Windows.Forms.TextBox
	Public WithEvents List1 As WinListBox
	Public WithEvents File1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Public WithEvents msfg1 As AxwingridCAERPV1.Axwingrid
	Public WithEvents cmdup As System.Windows.Forms.PictureBox
	Public WithEvents lblmsg As System.Windows.Forms.Label
	Public WithEvents LblFind As System.Windows.Forms.Label
	Public WithEvents ImgSearch As System.Windows.Forms.PictureBox
	Public WithEvents lblcount As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents PicUserbtns As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmopengrid))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmbYear = New System.Windows.Forms.ComboBox
        Me.cmdup = New System.Windows.Forms.PictureBox
        Me.ImgSearch = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuRightClick = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuDeleteFile = New System.Windows.Forms.ToolStripMenuItem
        Me._PicUserbtns_3 = New System.Windows.Forms.Button
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me._PicUserbtns_2 = New System.Windows.Forms.Button
        Me._PicUserbtns_1 = New System.Windows.Forms.Button
        Me._PicUserbtns_0 = New System.Windows.Forms.Button
        Me.PicHelp = New System.Windows.Forms.PictureBox
        Me.txtpath = New System.Windows.Forms.TextBox
        Me.TimerYearScroll = New System.Windows.Forms.Timer(Me.components)
        Me.FraSearch = New System.Windows.Forms.Panel
        Me.PBSearch = New System.Windows.Forms.ProgressBar
        Me.LblPBCaption = New System.Windows.Forms.Label
        Me.LblPressEsc = New System.Windows.Forms.Label
        Me.TimerFind = New System.Windows.Forms.Timer(Me.components)
        Me.TxtSearch = New System.Windows.Forms.TextBox
        Me.TxtFind = New System.Windows.Forms.TextBox
        Me.List1 = New WinListBox
        Me.File1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.msfg1 = New AxwingridCAERPV1.Axwingrid
        Me.lblmsg = New System.Windows.Forms.Label
        Me.LblFind = New System.Windows.Forms.Label
        Me.lblcount = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PicUserbtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fdbrowse = New System.Windows.Forms.FolderBrowserDialog
        Me.lbltooltip = New System.Windows.Forms.Label
        CType(Me.cmdup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.PicHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraSearch.SuspendLayout()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserbtns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmbYear
        '
        Me.CmbYear.BackColor = System.Drawing.SystemColors.Window
        Me.CmbYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbYear.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbYear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbYear.Location = New System.Drawing.Point(272, 22)
        Me.CmbYear.Name = "CmbYear"
        Me.CmbYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbYear.Size = New System.Drawing.Size(137, 24)
        Me.CmbYear.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.CmbYear, "Select Asst. Year")
        '
        'cmdup
        '
        Me.cmdup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdup.Location = New System.Drawing.Point(0, 245)
        Me.cmdup.Name = "cmdup"
        Me.cmdup.Size = New System.Drawing.Size(33, 31)
        Me.cmdup.TabIndex = 20
        Me.cmdup.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdup, "UP")
        '
        'ImgSearch
        '
        Me.ImgSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgSearch.Location = New System.Drawing.Point(0, 22)
        Me.ImgSearch.Name = "ImgSearch"
        Me.ImgSearch.Size = New System.Drawing.Size(43, 42)
        Me.ImgSearch.TabIndex = 21
        Me.ImgSearch.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgSearch, "Search")
        '
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRightClick})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 22
        Me.MainMenu1.Visible = False
        '
        'mnuRightClick
        '
        Me.mnuRightClick.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDeleteFile})
        Me.mnuRightClick.Name = "mnuRightClick"
        Me.mnuRightClick.Size = New System.Drawing.Size(102, 18)
        Me.mnuRightClick.Text = "Rightclickmenu"
        Me.mnuRightClick.Visible = False
        '
        'MnuDeleteFile
        '
        Me.MnuDeleteFile.Name = "MnuDeleteFile"
        Me.MnuDeleteFile.Size = New System.Drawing.Size(107, 22)
        Me.MnuDeleteFile.Text = "Delete"
        '
        '_PicUserbtns_3
        '
        Me._PicUserbtns_3.AutoSize = True
        Me._PicUserbtns_3.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserbtns_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserbtns_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserbtns_3.FlatAppearance.BorderSize = 2
        Me._PicUserbtns_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserbtns_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserbtns_3.ForeColor = System.Drawing.Color.Black
        Me.PicUserbtns.SetIndex(Me._PicUserbtns_3, CType(3, Short))
        Me._PicUserbtns_3.Location = New System.Drawing.Point(0, 22)
        Me._PicUserbtns_3.Name = "_PicUserbtns_3"
        Me._PicUserbtns_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserbtns_3.Size = New System.Drawing.Size(49, 23)
        Me._PicUserbtns_3.TabIndex = 19
        Me._PicUserbtns_3.Tag = "Advanced Search"
        Me._PicUserbtns_3.UseVisualStyleBackColor = False
        '
        'timeruserbtns
        '
        Me.timeruserbtns.Interval = 10
        '
        '_PicUserbtns_2
        '
        Me._PicUserbtns_2.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserbtns_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserbtns_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserbtns_2.FlatAppearance.BorderSize = 2
        Me._PicUserbtns_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserbtns_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserbtns_2.ForeColor = System.Drawing.Color.Black
        Me.PicUserbtns.SetIndex(Me._PicUserbtns_2, CType(2, Short))
        Me._PicUserbtns_2.Location = New System.Drawing.Point(48, 342)
        Me._PicUserbtns_2.Name = "_PicUserbtns_2"
        Me._PicUserbtns_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserbtns_2.Size = New System.Drawing.Size(50, 20)
        Me._PicUserbtns_2.TabIndex = 16
        Me._PicUserbtns_2.Tag = "Browse"
        Me._PicUserbtns_2.UseVisualStyleBackColor = False
        '
        '_PicUserbtns_1
        '
        Me._PicUserbtns_1.AutoSize = True
        Me._PicUserbtns_1.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserbtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserbtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserbtns_1.FlatAppearance.BorderSize = 2
        Me._PicUserbtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserbtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserbtns_1.ForeColor = System.Drawing.Color.Black
        Me.PicUserbtns.SetIndex(Me._PicUserbtns_1, CType(1, Short))
        Me._PicUserbtns_1.Location = New System.Drawing.Point(160, 22)
        Me._PicUserbtns_1.Name = "_PicUserbtns_1"
        Me._PicUserbtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserbtns_1.Size = New System.Drawing.Size(41, 23)
        Me._PicUserbtns_1.TabIndex = 15
        Me._PicUserbtns_1.TabStop = False
        Me._PicUserbtns_1.Tag = "Cancel"
        Me._PicUserbtns_1.UseVisualStyleBackColor = False
        '
        '_PicUserbtns_0
        '
        Me._PicUserbtns_0.AutoSize = True
        Me._PicUserbtns_0.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserbtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserbtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserbtns_0.FlatAppearance.BorderSize = 2
        Me._PicUserbtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserbtns_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserbtns_0.ForeColor = System.Drawing.Color.Black
        Me.PicUserbtns.SetIndex(Me._PicUserbtns_0, CType(0, Short))
        Me._PicUserbtns_0.Location = New System.Drawing.Point(96, 22)
        Me._PicUserbtns_0.Name = "_PicUserbtns_0"
        Me._PicUserbtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserbtns_0.Size = New System.Drawing.Size(49, 23)
        Me._PicUserbtns_0.TabIndex = 14
        Me._PicUserbtns_0.Tag = "Open"
        Me._PicUserbtns_0.UseVisualStyleBackColor = False
        '
        'PicHelp
        '
        Me.PicHelp.BackColor = System.Drawing.SystemColors.Window
        Me.PicHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicHelp.Location = New System.Drawing.Point(72, 22)
        Me.PicHelp.Name = "PicHelp"
        Me.PicHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicHelp.Size = New System.Drawing.Size(18, 20)
        Me.PicHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicHelp.TabIndex = 18
        Me.PicHelp.TabStop = False
        Me.PicHelp.Visible = False
        '
        'txtpath
        '
        Me.txtpath.AcceptsReturn = True
        Me.txtpath.BackColor = System.Drawing.SystemColors.Control
        Me.txtpath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtpath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtpath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpath.Location = New System.Drawing.Point(120, 334)
        Me.txtpath.MaxLength = 0
        Me.txtpath.Name = "txtpath"
        Me.txtpath.ReadOnly = True
        Me.txtpath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtpath.Size = New System.Drawing.Size(177, 15)
        Me.txtpath.TabIndex = 17
        '
        'TimerYearScroll
        '
        Me.TimerYearScroll.Interval = 200
        '
        'FraSearch
        '
        Me.FraSearch.BackColor = System.Drawing.SystemColors.Info
        Me.FraSearch.Controls.Add(Me.PBSearch)
        Me.FraSearch.Controls.Add(Me.LblPBCaption)
        Me.FraSearch.Controls.Add(Me.LblPressEsc)
        Me.FraSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraSearch.Location = New System.Drawing.Point(32, 111)
        Me.FraSearch.Name = "FraSearch"
        Me.FraSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraSearch.Size = New System.Drawing.Size(294, 99)
        Me.FraSearch.TabIndex = 9
        Me.FraSearch.Visible = False
        '
        'PBSearch
        '
        Me.PBSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PBSearch.Location = New System.Drawing.Point(20, 37)
        Me.PBSearch.Name = "PBSearch"
        Me.PBSearch.Size = New System.Drawing.Size(250, 13)
        Me.PBSearch.TabIndex = 10
        '
        'LblPBCaption
        '
        Me.LblPBCaption.BackColor = System.Drawing.Color.Transparent
        Me.LblPBCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPBCaption.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPBCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblPBCaption.Location = New System.Drawing.Point(20, 15)
        Me.LblPBCaption.Name = "LblPBCaption"
        Me.LblPBCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPBCaption.Size = New System.Drawing.Size(267, 16)
        Me.LblPBCaption.TabIndex = 12
        Me.LblPBCaption.Text = "Searching for files. Please wait…"
        '
        'LblPressEsc
        '
        Me.LblPressEsc.BackColor = System.Drawing.Color.Transparent
        Me.LblPressEsc.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPressEsc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPressEsc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblPressEsc.Location = New System.Drawing.Point(67, 67)
        Me.LblPressEsc.Name = "LblPressEsc"
        Me.LblPressEsc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPressEsc.Size = New System.Drawing.Size(204, 16)
        Me.LblPressEsc.TabIndex = 11
        Me.LblPressEsc.Text = "Press 'Esc' to cancel the process."
        '
        'TimerFind
        '
        Me.TimerFind.Enabled = True
        Me.TimerFind.Interval = 1800
        '
        'TxtSearch
        '
        Me.TxtSearch.AcceptsReturn = True
        Me.TxtSearch.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtSearch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSearch.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.TxtSearch.Location = New System.Drawing.Point(0, 282)
        Me.TxtSearch.MaxLength = 0
        Me.TxtSearch.Name = "TxtSearch"
        Me.TxtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtSearch.Size = New System.Drawing.Size(267, 22)
        Me.TxtSearch.TabIndex = 7
        '
        'TxtFind
        '
        Me.TxtFind.AcceptsReturn = True
        Me.TxtFind.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtFind.Location = New System.Drawing.Point(0, 334)
        Me.TxtFind.MaxLength = 0
        Me.TxtFind.Name = "TxtFind"
        Me.TxtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtFind.Size = New System.Drawing.Size(41, 20)
        Me.TxtFind.TabIndex = 6
        Me.TxtFind.Visible = False
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.Location = New System.Drawing.Point(312, 357)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(81, 17)
        Me.List1.Sorted = True
        Me.List1.TabIndex = 2
        Me.List1.Visible = False
        '
        'File1
        '
        Me.File1.BackColor = System.Drawing.SystemColors.Window
        Me.File1.Cursor = System.Windows.Forms.Cursors.Default
        Me.File1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.File1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.File1.FormattingEnabled = True
        Me.File1.Location = New System.Drawing.Point(312, 342)
        Me.File1.Name = "File1"
        Me.File1.Pattern = "*.tax"
        Me.File1.Size = New System.Drawing.Size(97, 17)
        Me.File1.TabIndex = 1
        Me.File1.Visible = False
        '
        'msfg1
        '
        Me.msfg1.Location = New System.Drawing.Point(8, 64)
        Me.msfg1.Name = "msfg1"
        Me.msfg1.OcxState = CType(resources.GetObject("msfg1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg1.Size = New System.Drawing.Size(400, 297)
        Me.msfg1.TabIndex = 0
        '
        'lblmsg
        '
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmsg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.ForeColor = System.Drawing.Color.Red
        Me.lblmsg.Location = New System.Drawing.Point(0, 22)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmsg.Size = New System.Drawing.Size(57, 16)
        Me.lblmsg.TabIndex = 8
        Me.lblmsg.Text = "File not found !"
        Me.lblmsg.Visible = False
        '
        'LblFind
        '
        Me.LblFind.BackColor = System.Drawing.SystemColors.Control
        Me.LblFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblFind.Location = New System.Drawing.Point(0, 52)
        Me.LblFind.Name = "LblFind"
        Me.LblFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblFind.Size = New System.Drawing.Size(200, 16)
        Me.LblFind.TabIndex = 5
        Me.LblFind.Visible = False
        '
        'lblcount
        '
        Me.lblcount.AutoSize = True
        Me.lblcount.BackColor = System.Drawing.Color.Transparent
        Me.lblcount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblcount.Location = New System.Drawing.Point(240, 30)
        Me.lblcount.Name = "lblcount"
        Me.lblcount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcount.Size = New System.Drawing.Size(39, 13)
        Me.lblcount.TabIndex = 4
        Me.lblcount.Text = "Label3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(54, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Look in:"
        '
        'fdbrowse
        '
        '
        'lbltooltip
        '
        Me.lbltooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbltooltip.Location = New System.Drawing.Point(427, 64)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(133, 19)
        Me.lbltooltip.TabIndex = 49
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.Visible = False
        '
        'frmopengrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(717, 507)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me._PicUserbtns_3)
        Me.Controls.Add(Me._PicUserbtns_2)
        Me.Controls.Add(Me._PicUserbtns_1)
        Me.Controls.Add(Me._PicUserbtns_0)
        Me.Controls.Add(Me.PicHelp)
        Me.Controls.Add(Me.txtpath)
        Me.Controls.Add(Me.CmbYear)
        Me.Controls.Add(Me.FraSearch)
        Me.Controls.Add(Me.TxtSearch)
        Me.Controls.Add(Me.TxtFind)
        Me.Controls.Add(Me.List1)
        Me.Controls.Add(Me.File1)
        Me.Controls.Add(Me.msfg1)
        Me.Controls.Add(Me.cmdup)
        Me.Controls.Add(Me.lblmsg)
        Me.Controls.Add(Me.LblFind)
        Me.Controls.Add(Me.ImgSearch)
        Me.Controls.Add(Me.lblcount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmopengrid"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open 2004-2005 Files"
        CType(Me.cmdup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.PicHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraSearch.ResumeLayout(False)
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserbtns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fdbrowse As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents lbltooltip As System.Windows.Forms.Label
#End Region
End Class
