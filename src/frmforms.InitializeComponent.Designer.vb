Partial Class frmforms
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmforms))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblerrlist = New System.Windows.Forms.Label()
        Me.cmdcls = New System.Windows.Forms.Button()
        Me.cmdminimize = New System.Windows.Forms.Button()
        Me.picNext = New System.Windows.Forms.Panel()
        Me.picPrev = New System.Windows.Forms.Panel()
        Me.picExcelImport = New System.Windows.Forms.PictureBox()
        Me.picok = New System.Windows.Forms.Panel()
        Me.picdelete = New System.Windows.Forms.PictureBox()
        Me.Pic_QM = New System.Windows.Forms.PictureBox()
        Me._lblkey_0 = New System.Windows.Forms.Label()
        Me.ShapeContainer5 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.ShXml = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.fraheadline = New Microsoft.VisualBasic.PowerPacks.LineShape()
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
        Me.Line_right = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line_left = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line_bottom = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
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
        Me.mnuOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexport = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuexportformats_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuexportformats_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuimport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexportvalues = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnusepbar2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpenpath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucpy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnupst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExcelImportRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOverwriteRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAddRC1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_convert_input = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_convert_output = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMMain = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnumiscsub_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSwXlImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexportformat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportWithData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportWithoutData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportOverwrite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fralstfbt = New System.Windows.Forms.Panel()
        Me.cmbokbutton = New System.Windows.Forms.Button()
        Me.LstDummy = New TelvaNix.WinListBox()
        Me._picFoldUnfold_0 = New System.Windows.Forms.PictureBox()
        Me.frapb = New System.Windows.Forms.Panel()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lblpb = New System.Windows.Forms.Label()
        Me.frmerrmax = New System.Windows.Forms.Panel()
        Me.Fraerr = New System.Windows.Forms.Panel()
        Me.CmdMinimizeButton = New System.Windows.Forms.Button()
        Me.CmderrValid = New System.Windows.Forms.Button()
        Me.Cmdbck2XML = New System.Windows.Forms.Button()
        Me.msfgxmlerr = New AxwingridCAERPV1.Axwingrid()
        Me.Lblerr = New System.Windows.Forms.Label()
        Me.ShapeContainer6 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.Progressbar = New System.Windows.Forms.ProgressBar()
        Me.fradummy = New System.Windows.Forms.Panel()
        Me.cmdcloseframe = New System.Windows.Forms.Button()
        Me.picprint = New System.Windows.Forms.Button()
        Me.picRightedge = New System.Windows.Forms.PictureBox()
        Me.picLeftedge = New System.Windows.Forms.PictureBox()
        Me.Prg1 = New System.Windows.Forms.ProgressBar()
        Me.cmdTooltip = New System.Windows.Forms.PictureBox()
        Me.Pic_Note = New System.Windows.Forms.PictureBox()
        Me.lbl_Note = New System.Windows.Forms.Label()
        Me.ImgRedo = New System.Windows.Forms.PictureBox()
        Me.ImgUndo = New System.Windows.Forms.PictureBox()
        Me.lblchild = New System.Windows.Forms.Label()
        Me.Lstfbt = New TelvaNix.WinCheckedListbox()
        Me.frahead = New System.Windows.Forms.Panel()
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
        Me._Toolbar2_Button6 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar2_Button7 = New System.Windows.Forms.ToolStripButton()
        Me.Toolbar3 = New System.Windows.Forms.ToolStrip()
        Me._Toolbar3_Button1 = New System.Windows.Forms.ToolStripButton()
        Me._Toolbar3_Button2 = New System.Windows.Forms.ToolStripButton()
        Me.lblxmlhelp = New System.Windows.Forms.Label()
        Me.txtdummy = New System.Windows.Forms.TextBox()
        Me.txtinput = New System.Windows.Forms.TextBox()
        Me.pictooltip = New System.Windows.Forms.PictureBox()
        Me.lbltooltip = New System.Windows.Forms.Label()
        Me.lstsalaryitems = New TelvaNix.WinListBox()
        Me.VScroll1 = New System.Windows.Forms.VScrollBar()
        Me._MSFGform1_0 = New AxwingridCAERPV1.Axwingrid()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.msfg_fbt = New AxwingridCAERPV1.Axwingrid()
        Me.FraMassImport = New System.Windows.Forms.Panel()
        Me.HScroll1 = New System.Windows.Forms.HScrollBar()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.PBExportDesign = New System.Windows.Forms.ProgressBar()
        Me.MSFGform1 = New TelvaNix.AxwingridArray(Me.components)
        Me.lblkey = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.mnuexportformats = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnumiscsub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.picFoldUnfold = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.lblgtooltip = New System.Windows.Forms.Label()
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.Fralstfbt.SuspendLayout()
        CType(Me._picFoldUnfold_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frapb.SuspendLayout()
        Me.frmerrmax.SuspendLayout()
        Me.Fraerr.SuspendLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fradummy.SuspendLayout()
        CType(Me.picRightedge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeftedge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdTooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frahead.SuspendLayout()
        Me.Toolbar1.SuspendLayout()
        Me.Toolbar2.SuspendLayout()
        Me.Toolbar3.SuspendLayout()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._MSFGform1_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfg_fbt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraMassImport.SuspendLayout()
        CType(Me.MSFGform1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblkey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuexportformats, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFoldUnfold, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.lblerrlist.TabIndex = 30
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
        Me.cmdcls.TabIndex = 28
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
        Me.cmdminimize.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.cmdminimize, "Minimize window")
        Me.cmdminimize.UseVisualStyleBackColor = False
        '
        'picNext
        '
        Me.picNext.BackColor = System.Drawing.SystemColors.Control
        Me.picNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picNext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picNext.Location = New System.Drawing.Point(488, 22)
        Me.picNext.Name = "picNext"
        Me.picNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picNext.Size = New System.Drawing.Size(57, 27)
        Me.picNext.TabIndex = 47
        Me.picNext.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picNext, "Next table")
        Me.picNext.Visible = False
        '
        'picPrev
        '
        Me.picPrev.BackColor = System.Drawing.SystemColors.Control
        Me.picPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPrev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPrev.Location = New System.Drawing.Point(488, 52)
        Me.picPrev.Name = "picPrev"
        Me.picPrev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPrev.Size = New System.Drawing.Size(57, 27)
        Me.picPrev.TabIndex = 46
        Me.picPrev.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picPrev, "Previous table")
        Me.picPrev.Visible = False
        '
        'picExcelImport
        '
        Me.picExcelImport.BackColor = System.Drawing.SystemColors.Control
        Me.picExcelImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExcelImport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExcelImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picExcelImport.Location = New System.Drawing.Point(112, 37)
        Me.picExcelImport.Name = "picExcelImport"
        Me.picExcelImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExcelImport.Size = New System.Drawing.Size(16, 16)
        Me.picExcelImport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExcelImport.TabIndex = 39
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
        Me.picok.TabIndex = 15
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
        'Pic_QM
        '
        Me.Pic_QM.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_QM.Location = New System.Drawing.Point(0, 59)
        Me.Pic_QM.Name = "Pic_QM"
        Me.Pic_QM.Size = New System.Drawing.Size(16, 14)
        Me.Pic_QM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_QM.TabIndex = 49
        Me.Pic_QM.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pic_QM, "Query Manager")
        '
        '_lblkey_0
        '
        Me._lblkey_0.AutoSize = True
        Me._lblkey_0.BackColor = System.Drawing.Color.Transparent
        Me._lblkey_0.Cursor = System.Windows.Forms.Cursors.Hand
        Me._lblkey_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblkey_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblkey.SetIndex(Me._lblkey_0, CType(0, Short))
        Me._lblkey_0.Location = New System.Drawing.Point(0, 1)
        Me._lblkey_0.Name = "_lblkey_0"
        Me._lblkey_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblkey_0.Size = New System.Drawing.Size(51, 16)
        Me._lblkey_0.TabIndex = 9
        Me._lblkey_0.Text = "Label1"
        Me.ToolTip1.SetToolTip(Me._lblkey_0, "Click me")
        Me._lblkey_0.Visible = False
        '
        'ShapeContainer5
        '
        Me.ShapeContainer5.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer5.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer5.Name = "ShapeContainer5"
        Me.ShapeContainer5.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.ShXml, Me.fraheadline})
        Me.ShapeContainer5.Size = New System.Drawing.Size(265, 38)
        Me.ShapeContainer5.TabIndex = 37
        Me.ShapeContainer5.TabStop = False
        '
        'ShXml
        '
        Me.ShXml.BackColor = System.Drawing.SystemColors.Window
        Me.ShXml.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ShXml.BorderWidth = 2
        Me.ShXml.FillColor = System.Drawing.Color.Black
        Me.ShXml.Location = New System.Drawing.Point(66, 6)
        Me.ShXml.Name = "ShXml"
        Me.ShXml.Size = New System.Drawing.Size(46, 19)
        Me.ShXml.Visible = False
        '
        'fraheadline
        '
        Me.fraheadline.BorderColor = System.Drawing.SystemColors.WindowText
        Me.fraheadline.Name = "fraheadline"
        Me.fraheadline.X1 = 0
        Me.fraheadline.X2 = 529
        Me.fraheadline.Y1 = 0
        Me.fraheadline.Y2 = 1
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.linetop, Me.Lineright, Me.Linebottom, Me.Lineleft})
        Me.ShapeContainer3.Size = New System.Drawing.Size(577, 89)
        Me.ShapeContainer3.TabIndex = 53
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
        Me.ShapeContainer2.TabIndex = 31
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
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line_right, Me.Line_left, Me.Line_bottom})
        Me.ShapeContainer1.Size = New System.Drawing.Size(185, 68)
        Me.ShapeContainer1.TabIndex = 50
        Me.ShapeContainer1.TabStop = False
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
        'Line_left
        '
        Me.Line_left.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line_left.Name = "Line_left"
        Me.Line_left.X1 = 0
        Me.Line_left.X2 = 0
        Me.Line_left.Y1 = 0
        Me.Line_left.Y2 = 72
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
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurightclick, Me.mnuOther, Me.mnuMMain, Me.mnuSwXlImport})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 49
        Me.MainMenu1.Visible = False
        '
        'mnurightclick
        '
        Me.mnurightclick.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurcinsert, Me.mnurcdelete, Me.mnusepbar, Me.mnurccut, Me.mnurccopy, Me.mnurcpaste, Me.mnuExcelImportRC})
        Me.mnurightclick.Enabled = False
        Me.mnurightclick.Name = "mnurightclick"
        Me.mnurightclick.Size = New System.Drawing.Size(102, 18)
        Me.mnurightclick.Text = "Rightclickmenu"
        Me.mnurightclick.Visible = False
        '
        'mnurcinsert
        '
        Me.mnurcinsert.Name = "mnurcinsert"
        Me.mnurcinsert.Size = New System.Drawing.Size(161, 22)
        Me.mnurcinsert.Text = "&Insert"
        '
        'mnurcdelete
        '
        Me.mnurcdelete.Name = "mnurcdelete"
        Me.mnurcdelete.Size = New System.Drawing.Size(161, 22)
        Me.mnurcdelete.Text = "&Delete"
        '
        'mnusepbar
        '
        Me.mnusepbar.Name = "mnusepbar"
        Me.mnusepbar.Size = New System.Drawing.Size(158, 6)
        '
        'mnurccut
        '
        Me.mnurccut.Name = "mnurccut"
        Me.mnurccut.Size = New System.Drawing.Size(161, 22)
        Me.mnurccut.Text = "C&ut"
        '
        'mnurccopy
        '
        Me.mnurccopy.Name = "mnurccopy"
        Me.mnurccopy.Size = New System.Drawing.Size(161, 22)
        Me.mnurccopy.Text = "&Copy"
        '
        'mnurcpaste
        '
        Me.mnurcpaste.Name = "mnurcpaste"
        Me.mnurcpaste.Size = New System.Drawing.Size(161, 22)
        Me.mnurcpaste.Text = "&Paste"
        '
        'mnuExcelImportRC
        '
        Me.mnuExcelImportRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwriteRC, Me.mnuImportAddRC})
        Me.mnuExcelImportRC.Name = "mnuExcelImportRC"
        Me.mnuExcelImportRC.Size = New System.Drawing.Size(161, 22)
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
        'mnuOther
        '
        Me.mnuOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexport, Me.mnuimport, Me.mnuexportvalues, Me.mnusepbar2, Me.mnuOpenpath, Me.mnucpy, Me.mnupst, Me.mnuExcelImportRC1, Me.mnu_convert_input, Me.mnu_convert_output})
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(45, 18)
        Me.mnuOther.Text = "tools"
        Me.mnuOther.Visible = False
        '
        'mnuexport
        '
        Me.mnuexport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuexportformats_0, Me._mnuexportformats_1})
        Me.mnuexport.Name = "mnuexport"
        Me.mnuexport.Size = New System.Drawing.Size(203, 22)
        Me.mnuexport.Text = "&Export  P&&L A/c and B/S"
        '
        '_mnuexportformats_0
        '
        Me.mnuexportformats.SetIndex(Me._mnuexportformats_0, CType(0, Short))
        Me._mnuexportformats_0.Name = "_mnuexportformats_0"
        Me._mnuexportformats_0.Size = New System.Drawing.Size(143, 22)
        Me._mnuexportformats_0.Text = "With data"
        '
        '_mnuexportformats_1
        '
        Me.mnuexportformats.SetIndex(Me._mnuexportformats_1, CType(1, Short))
        Me._mnuexportformats_1.Name = "_mnuexportformats_1"
        Me._mnuexportformats_1.Size = New System.Drawing.Size(143, 22)
        Me._mnuexportformats_1.Text = "Without data"
        '
        'mnuimport
        '
        Me.mnuimport.Name = "mnuimport"
        Me.mnuimport.Size = New System.Drawing.Size(203, 22)
        Me.mnuimport.Text = "&Import P&&L A/c and B/S"
        '
        'mnuexportvalues
        '
        Me.mnuexportvalues.Name = "mnuexportvalues"
        Me.mnuexportvalues.Size = New System.Drawing.Size(203, 22)
        Me.mnuexportvalues.Text = "Export ITR Info"
        '
        'mnusepbar2
        '
        Me.mnusepbar2.Name = "mnusepbar2"
        Me.mnusepbar2.Size = New System.Drawing.Size(200, 6)
        Me.mnusepbar2.Visible = False
        '
        'mnuOpenpath
        '
        Me.mnuOpenpath.Name = "mnuOpenpath"
        Me.mnuOpenpath.Size = New System.Drawing.Size(203, 22)
        Me.mnuOpenpath.Text = "Open File/Folder"
        '
        'mnucpy
        '
        Me.mnucpy.Enabled = False
        Me.mnucpy.Name = "mnucpy"
        Me.mnucpy.Size = New System.Drawing.Size(203, 22)
        Me.mnucpy.Text = "Copy"
        '
        'mnupst
        '
        Me.mnupst.Enabled = False
        Me.mnupst.Name = "mnupst"
        Me.mnupst.Size = New System.Drawing.Size(203, 22)
        Me.mnupst.Text = "Paste"
        '
        'mnuExcelImportRC1
        '
        Me.mnuExcelImportRC1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwriteRC1, Me.mnuImportAddRC1})
        Me.mnuExcelImportRC1.Name = "mnuExcelImportRC1"
        Me.mnuExcelImportRC1.Size = New System.Drawing.Size(203, 22)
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
        'mnu_convert_input
        '
        Me.mnu_convert_input.Name = "mnu_convert_input"
        Me.mnu_convert_input.Size = New System.Drawing.Size(203, 22)
        Me.mnu_convert_input.Text = "Convert to input"
        '
        'mnu_convert_output
        '
        Me.mnu_convert_output.Name = "mnu_convert_output"
        Me.mnu_convert_output.Size = New System.Drawing.Size(203, 22)
        Me.mnu_convert_output.Text = "Convert to output"
        '
        'mnuMMain
        '
        Me.mnuMMain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnumiscsub_0, Me._mnumiscsub_1})
        Me.mnuMMain.Name = "mnuMMain"
        Me.mnuMMain.Size = New System.Drawing.Size(44, 18)
        Me.mnuMMain.Text = "Misc"
        Me.mnuMMain.Visible = False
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
        Me.mnuSwXlImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexportformat, Me.mnuImportData})
        Me.mnuSwXlImport.Name = "mnuSwXlImport"
        Me.mnuSwXlImport.Size = New System.Drawing.Size(85, 18)
        Me.mnuSwXlImport.Text = "Excel Import"
        Me.mnuSwXlImport.Visible = False
        '
        'mnuexportformat
        '
        Me.mnuexportformat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportWithData, Me.mnuExportWithoutData})
        Me.mnuexportformat.Name = "mnuexportformat"
        Me.mnuexportformat.Size = New System.Drawing.Size(161, 22)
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
        Me.mnuImportData.Size = New System.Drawing.Size(161, 22)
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
        Me.Fralstfbt.TabIndex = 48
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
        Me.cmbokbutton.TabIndex = 49
        Me.cmbokbutton.Text = "OK"
        Me.cmbokbutton.UseVisualStyleBackColor = False
        '
        'LstDummy
        '
        Me.LstDummy.BackColor = System.Drawing.SystemColors.Window
        Me.LstDummy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstDummy.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstDummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstDummy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstDummy.Location = New System.Drawing.Point(280, 89)
        Me.LstDummy.Name = "LstDummy"
        Me.LstDummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstDummy.Size = New System.Drawing.Size(169, 28)
        Me.LstDummy.Sorted = True
        Me.LstDummy.TabIndex = 45
        Me.LstDummy.Visible = False
        '
        '_picFoldUnfold_0
        '
        Me._picFoldUnfold_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._picFoldUnfold_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picFoldUnfold_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picFoldUnfold_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picFoldUnfold.SetIndex(Me._picFoldUnfold_0, CType(0, Short))
        Me._picFoldUnfold_0.Location = New System.Drawing.Point(344, 37)
        Me._picFoldUnfold_0.Name = "_picFoldUnfold_0"
        Me._picFoldUnfold_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picFoldUnfold_0.Size = New System.Drawing.Size(17, 25)
        Me._picFoldUnfold_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picFoldUnfold_0.TabIndex = 34
        Me._picFoldUnfold_0.TabStop = False
        '
        'frapb
        '
        Me.frapb.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.frapb.Controls.Add(Me.pb1)
        Me.frapb.Controls.Add(Me.lblpb)
        Me.frapb.Cursor = System.Windows.Forms.Cursors.Default
        Me.frapb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frapb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frapb.Location = New System.Drawing.Point(80, 297)
        Me.frapb.Name = "frapb"
        Me.frapb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frapb.Size = New System.Drawing.Size(459, 59)
        Me.frapb.TabIndex = 31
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
        Me.pb1.TabIndex = 32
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
        Me.lblpb.TabIndex = 33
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
        Me.frmerrmax.TabIndex = 29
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
        Me.Fraerr.Controls.Add(Me.ShapeContainer6)
        Me.Fraerr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fraerr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fraerr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Fraerr.Location = New System.Drawing.Point(8, 267)
        Me.Fraerr.Name = "Fraerr"
        Me.Fraerr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fraerr.Size = New System.Drawing.Size(593, 193)
        Me.Fraerr.TabIndex = 22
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
        Me.CmdMinimizeButton.TabIndex = 38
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
        Me.CmderrValid.TabIndex = 24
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
        Me.Cmdbck2XML.TabIndex = 23
        Me.Cmdbck2XML.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Cmdbck2XML.UseVisualStyleBackColor = False
        '
        'msfgxmlerr
        '
        Me.msfgxmlerr.Location = New System.Drawing.Point(7, 21)
        Me.msfgxmlerr.Name = "msfgxmlerr"
        Me.msfgxmlerr.OcxState = CType(resources.GetObject("msfgxmlerr.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgxmlerr.Size = New System.Drawing.Size(579, 139)
        Me.msfgxmlerr.TabIndex = 25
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
        Me.Lblerr.TabIndex = 26
        Me.Lblerr.Text = "Errors in Enter Details"
        Me.Lblerr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ShapeContainer6
        '
        Me.ShapeContainer6.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer6.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer6.Name = "ShapeContainer6"
        Me.ShapeContainer6.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer6.Size = New System.Drawing.Size(593, 193)
        Me.ShapeContainer6.TabIndex = 39
        Me.ShapeContainer6.TabStop = False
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
        'Progressbar
        '
        Me.Progressbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Progressbar.Location = New System.Drawing.Point(256, 260)
        Me.Progressbar.Name = "Progressbar"
        Me.Progressbar.Size = New System.Drawing.Size(337, 23)
        Me.Progressbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progressbar.TabIndex = 19
        Me.Progressbar.Visible = False
        '
        'fradummy
        '
        Me.fradummy.BackColor = System.Drawing.SystemColors.Control
        Me.fradummy.Controls.Add(Me.picNext)
        Me.fradummy.Controls.Add(Me.picPrev)
        Me.fradummy.Controls.Add(Me.cmdcloseframe)
        Me.fradummy.Controls.Add(Me.picExcelImport)
        Me.fradummy.Controls.Add(Me.picprint)
        Me.fradummy.Controls.Add(Me.picok)
        Me.fradummy.Controls.Add(Me.picdelete)
        Me.fradummy.Controls.Add(Me.picRightedge)
        Me.fradummy.Controls.Add(Me.picLeftedge)
        Me.fradummy.Controls.Add(Me.Prg1)
        Me.fradummy.Controls.Add(Me.cmdTooltip)
        Me.fradummy.Controls.Add(Me.Pic_QM)
        Me.fradummy.Controls.Add(Me.Pic_Note)
        Me.fradummy.Controls.Add(Me.lbl_Note)
        Me.fradummy.Controls.Add(Me.ImgRedo)
        Me.fradummy.Controls.Add(Me.ImgUndo)
        Me.fradummy.Controls.Add(Me.lblchild)
        Me.fradummy.Controls.Add(Me.ShapeContainer3)
        Me.fradummy.Cursor = System.Windows.Forms.Cursors.Default
        Me.fradummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fradummy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fradummy.Location = New System.Drawing.Point(0, 141)
        Me.fradummy.Name = "fradummy"
        Me.fradummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fradummy.Size = New System.Drawing.Size(577, 89)
        Me.fradummy.TabIndex = 11
        Me.fradummy.Visible = False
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
        Me.cmdcloseframe.Size = New System.Drawing.Size(17, 16)
        Me.cmdcloseframe.TabIndex = 44
        Me.cmdcloseframe.UseVisualStyleBackColor = False
        '
        'picprint
        '
        Me.picprint.BackColor = System.Drawing.SystemColors.Control
        Me.picprint.Cursor = System.Windows.Forms.Cursors.Default
        Me.picprint.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.picprint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.picprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picprint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picprint.Location = New System.Drawing.Point(344, 30)
        Me.picprint.Name = "picprint"
        Me.picprint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picprint.Size = New System.Drawing.Size(57, 23)
        Me.picprint.TabIndex = 16
        Me.picprint.Text = "&Print"
        Me.picprint.UseVisualStyleBackColor = False
        Me.picprint.Visible = False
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
        Me.picRightedge.TabIndex = 13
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
        Me.picLeftedge.TabIndex = 12
        Me.picLeftedge.TabStop = False
        '
        'Prg1
        '
        Me.Prg1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Prg1.Location = New System.Drawing.Point(56, 45)
        Me.Prg1.Name = "Prg1"
        Me.Prg1.Size = New System.Drawing.Size(113, 16)
        Me.Prg1.TabIndex = 40
        Me.Prg1.Visible = False
        '
        'cmdTooltip
        '
        Me.cmdTooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTooltip.Location = New System.Drawing.Point(0, 0)
        Me.cmdTooltip.Name = "cmdTooltip"
        Me.cmdTooltip.Size = New System.Drawing.Size(16, 14)
        Me.cmdTooltip.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.cmdTooltip.TabIndex = 48
        Me.cmdTooltip.TabStop = False
        '
        'Pic_Note
        '
        Me.Pic_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_Note.Location = New System.Drawing.Point(168, 59)
        Me.Pic_Note.Name = "Pic_Note"
        Me.Pic_Note.Size = New System.Drawing.Size(16, 14)
        Me.Pic_Note.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_Note.TabIndex = 50
        Me.Pic_Note.TabStop = False
        Me.Pic_Note.Visible = False
        '
        'lbl_Note
        '
        Me.lbl_Note.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Note.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Note.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_Note.Location = New System.Drawing.Point(0, 52)
        Me.lbl_Note.Name = "lbl_Note"
        Me.lbl_Note.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Note.Size = New System.Drawing.Size(32, 12)
        Me.lbl_Note.TabIndex = 43
        Me.lbl_Note.Visible = False
        '
        'ImgRedo
        '
        Me.ImgRedo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgRedo.Enabled = False
        Me.ImgRedo.Location = New System.Drawing.Point(456, 37)
        Me.ImgRedo.Name = "ImgRedo"
        Me.ImgRedo.Size = New System.Drawing.Size(16, 15)
        Me.ImgRedo.TabIndex = 51
        Me.ImgRedo.TabStop = False
        '
        'ImgUndo
        '
        Me.ImgUndo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgUndo.Enabled = False
        Me.ImgUndo.Location = New System.Drawing.Point(424, 37)
        Me.ImgUndo.Name = "ImgUndo"
        Me.ImgUndo.Size = New System.Drawing.Size(16, 15)
        Me.ImgUndo.TabIndex = 52
        Me.ImgUndo.TabStop = False
        '
        'lblchild
        '
        Me.lblchild.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblchild.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblchild.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblchild.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblchild.Location = New System.Drawing.Point(1, 0)
        Me.lblchild.Name = "lblchild"
        Me.lblchild.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblchild.Size = New System.Drawing.Size(574, 16)
        Me.lblchild.TabIndex = 17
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
        Me.Lstfbt.Location = New System.Drawing.Point(80, 111)
        Me.Lstfbt.Name = "Lstfbt"
        Me.Lstfbt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstfbt.Size = New System.Drawing.Size(169, 77)
        Me.Lstfbt.TabIndex = 10
        Me.Lstfbt.Visible = False
        '
        'frahead
        '
        Me.frahead.BackColor = System.Drawing.SystemColors.Control
        Me.frahead.Controls.Add(Me.Toolbar1)
        Me.frahead.Controls.Add(Me.Toolbar2)
        Me.frahead.Controls.Add(Me.Toolbar3)
        Me.frahead.Controls.Add(Me.lblxmlhelp)
        Me.frahead.Controls.Add(Me._lblkey_0)
        Me.frahead.Controls.Add(Me.ShapeContainer5)
        Me.frahead.Cursor = System.Windows.Forms.Cursors.Default
        Me.frahead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frahead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frahead.Location = New System.Drawing.Point(24, 0)
        Me.frahead.Name = "frahead"
        Me.frahead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frahead.Size = New System.Drawing.Size(265, 38)
        Me.frahead.TabIndex = 8
        Me.frahead.Text = "Frame2"
        '
        'Toolbar1
        '
        Me.Toolbar1.AutoSize = False
        Me.Toolbar1.CanOverflow = False
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar1_Button1, Me._Toolbar1_Button2, Me._Toolbar1_Button3, Me._Toolbar1_Button4, Me._Toolbar1_Button5, Me._Toolbar1_Button6, Me._Toolbar1_Button7, Me._Toolbar1_Button8, Me._Toolbar1_Button9})
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.Size = New System.Drawing.Size(265, 23)
        Me.Toolbar1.TabIndex = 21
        '
        '_Toolbar1_Button1
        '
        Me._Toolbar1_Button1.AutoSize = False
        Me._Toolbar1_Button1.Name = "_Toolbar1_Button1"
        Me._Toolbar1_Button1.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button1.Tag = "EXPORT"
        Me._Toolbar1_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button1.ToolTipText = "Export Format/Import values"
        '
        '_Toolbar1_Button2
        '
        Me._Toolbar1_Button2.AutoSize = False
        Me._Toolbar1_Button2.Name = "_Toolbar1_Button2"
        Me._Toolbar1_Button2.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button2.Tag = "SAVE"
        Me._Toolbar1_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button2.ToolTipText = "Save"
        '
        '_Toolbar1_Button3
        '
        Me._Toolbar1_Button3.AutoSize = False
        Me._Toolbar1_Button3.Name = "_Toolbar1_Button3"
        Me._Toolbar1_Button3.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button3.Tag = "HOME"
        Me._Toolbar1_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button3.ToolTipText = "Home Page"
        '
        '_Toolbar1_Button4
        '
        Me._Toolbar1_Button4.AutoSize = False
        Me._Toolbar1_Button4.Name = "_Toolbar1_Button4"
        Me._Toolbar1_Button4.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button4.Tag = "PAPER"
        Me._Toolbar1_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button4.ToolTipText = "Paper Return [F8]"
        '
        '_Toolbar1_Button5
        '
        Me._Toolbar1_Button5.AutoSize = False
        Me._Toolbar1_Button5.Name = "_Toolbar1_Button5"
        Me._Toolbar1_Button5.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button5.Tag = "ERET"
        Me._Toolbar1_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button5.ToolTipText = "e-Return [F9]"
        '
        '_Toolbar1_Button6
        '
        Me._Toolbar1_Button6.AutoSize = False
        Me._Toolbar1_Button6.Name = "_Toolbar1_Button6"
        Me._Toolbar1_Button6.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button6.Tag = "UNDO"
        Me._Toolbar1_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_Toolbar1_Button7
        '
        Me._Toolbar1_Button7.AutoSize = False
        Me._Toolbar1_Button7.Name = "_Toolbar1_Button7"
        Me._Toolbar1_Button7.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button7.Tag = "REDO"
        Me._Toolbar1_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        '_Toolbar1_Button8
        '
        Me._Toolbar1_Button8.AutoSize = False
        Me._Toolbar1_Button8.Name = "_Toolbar1_Button8"
        Me._Toolbar1_Button8.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button8.Tag = "HELPFAQ"
        Me._Toolbar1_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button8.ToolTipText = "Help [F1]"
        '
        '_Toolbar1_Button9
        '
        Me._Toolbar1_Button9.AutoSize = False
        Me._Toolbar1_Button9.Name = "_Toolbar1_Button9"
        Me._Toolbar1_Button9.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button9.Tag = "CALLMANAGER"
        Me._Toolbar1_Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button9.ToolTipText = "Query manager"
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
        Me.Toolbar2.Size = New System.Drawing.Size(265, 23)
        Me.Toolbar2.TabIndex = 35
        '
        '_Toolbar2_Button1
        '
        Me._Toolbar2_Button1.AutoSize = False
        Me._Toolbar2_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button1.Name = "_Toolbar2_Button1"
        Me._Toolbar2_Button1.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button1.Tag = "IT"
        Me._Toolbar2_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button1.ToolTipText = "[Ctrl+T]"
        '
        '_Toolbar2_Button2
        '
        Me._Toolbar2_Button2.AutoSize = False
        Me._Toolbar2_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button2.Name = "_Toolbar2_Button2"
        Me._Toolbar2_Button2.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button2.Tag = "ITR"
        Me._Toolbar2_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button2.ToolTipText = "[Ctrl+I]"
        '
        '_Toolbar2_Button3
        '
        Me._Toolbar2_Button3.AutoSize = False
        Me._Toolbar2_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button3.Name = "_Toolbar2_Button3"
        Me._Toolbar2_Button3.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button3.Tag = "3CD"
        Me._Toolbar2_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button3.ToolTipText = "[Ctrl+D]"
        '
        '_Toolbar2_Button4
        '
        Me._Toolbar2_Button4.AutoSize = False
        Me._Toolbar2_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button4.Name = "_Toolbar2_Button4"
        Me._Toolbar2_Button4.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button4.Tag = "TB"
        Me._Toolbar2_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button4.ToolTipText = "[Ctrl+B]"
        '
        '_Toolbar2_Button5
        '
        Me._Toolbar2_Button5.AutoSize = False
        Me._Toolbar2_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button5.Name = "_Toolbar2_Button5"
        Me._Toolbar2_Button5.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button5.Tag = "PL"
        Me._Toolbar2_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button5.ToolTipText = "[Ctrl+L]"
        '
        '_Toolbar2_Button6
        '
        Me._Toolbar2_Button6.AutoSize = False
        Me._Toolbar2_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button6.Name = "_Toolbar2_Button6"
        Me._Toolbar2_Button6.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button6.Tag = "BS"
        Me._Toolbar2_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button6.ToolTipText = "[Ctrl+/]"
        '
        '_Toolbar2_Button7
        '
        Me._Toolbar2_Button7.AutoSize = False
        Me._Toolbar2_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button7.Name = "_Toolbar2_Button7"
        Me._Toolbar2_Button7.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button7.Tag = "MISC"
        Me._Toolbar2_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button7.ToolTipText = "[Ctrl+M]"
        Me._Toolbar2_Button7.Visible = False
        '
        'Toolbar3
        '
        Me.Toolbar3.AutoSize = False
        Me.Toolbar3.CanOverflow = False
        Me.Toolbar3.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar3_Button1, Me._Toolbar3_Button2})
        Me.Toolbar3.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar3.Name = "Toolbar3"
        Me.Toolbar3.Size = New System.Drawing.Size(265, 23)
        Me.Toolbar3.TabIndex = 36
        '
        '_Toolbar3_Button1
        '
        Me._Toolbar3_Button1.AutoSize = False
        Me._Toolbar3_Button1.BackColor = System.Drawing.Color.Transparent
        Me._Toolbar3_Button1.Name = "_Toolbar3_Button1"
        Me._Toolbar3_Button1.Size = New System.Drawing.Size(24, 22)
        Me._Toolbar3_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button1.ToolTipText = "Back[F5]"
        '
        '_Toolbar3_Button2
        '
        Me._Toolbar3_Button2.AutoSize = False
        Me._Toolbar3_Button2.BackColor = System.Drawing.Color.Transparent
        Me._Toolbar3_Button2.Name = "_Toolbar3_Button2"
        Me._Toolbar3_Button2.Size = New System.Drawing.Size(24, 22)
        Me._Toolbar3_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button2.ToolTipText = "Close[F5]"
        '
        'lblxmlhelp
        '
        Me.lblxmlhelp.AutoSize = True
        Me.lblxmlhelp.BackColor = System.Drawing.Color.Transparent
        Me.lblxmlhelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblxmlhelp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblxmlhelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblxmlhelp.Location = New System.Drawing.Point(70, 6)
        Me.lblxmlhelp.Name = "lblxmlhelp"
        Me.lblxmlhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblxmlhelp.Size = New System.Drawing.Size(44, 19)
        Me.lblxmlhelp.TabIndex = 20
        Me.lblxmlhelp.Text = "Help"
        Me.lblxmlhelp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblxmlhelp.Visible = False
        '
        'txtdummy
        '
        Me.txtdummy.AcceptsReturn = True
        Me.txtdummy.BackColor = System.Drawing.SystemColors.Window
        Me.txtdummy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdummy.Enabled = False
        Me.txtdummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdummy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdummy.Location = New System.Drawing.Point(56, 290)
        Me.txtdummy.MaxLength = 0
        Me.txtdummy.Name = "txtdummy"
        Me.txtdummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdummy.Size = New System.Drawing.Size(105, 20)
        Me.txtdummy.TabIndex = 6
        Me.txtdummy.Visible = False
        '
        'txtinput
        '
        Me.txtinput.AcceptsReturn = True
        Me.txtinput.BackColor = System.Drawing.SystemColors.Window
        Me.txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtinput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtinput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtinput.Location = New System.Drawing.Point(40, 238)
        Me.txtinput.MaxLength = 0
        Me.txtinput.Multiline = True
        Me.txtinput.Name = "txtinput"
        Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinput.Size = New System.Drawing.Size(81, 23)
        Me.txtinput.TabIndex = 5
        Me.txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtinput.Visible = False
        '
        'pictooltip
        '
        Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictooltip.Location = New System.Drawing.Point(232, 230)
        Me.pictooltip.Name = "pictooltip"
        Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictooltip.Size = New System.Drawing.Size(134, 19)
        Me.pictooltip.TabIndex = 3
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
        Me.lbltooltip.Location = New System.Drawing.Point(0, 22)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(144, 15)
        Me.lbltooltip.TabIndex = 4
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
        Me.lstsalaryitems.Location = New System.Drawing.Point(232, 253)
        Me.lstsalaryitems.Name = "lstsalaryitems"
        Me.lstsalaryitems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstsalaryitems.Size = New System.Drawing.Size(169, 80)
        Me.lstsalaryitems.Sorted = True
        Me.lstsalaryitems.TabIndex = 2
        Me.lstsalaryitems.Visible = False
        '
        'VScroll1
        '
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.LargeChange = 1
        Me.VScroll1.Location = New System.Drawing.Point(608, 22)
        Me.VScroll1.Maximum = 10
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(17, 476)
        Me.VScroll1.TabIndex = 1
        '
        '_MSFGform1_0
        '
        Me.MSFGform1.SetIndex(Me._MSFGform1_0, 0)
        Me._MSFGform1_0.Location = New System.Drawing.Point(32, 80)
        Me._MSFGform1_0.Name = "_MSFGform1_0"
        Me._MSFGform1_0.OcxState = CType(resources.GetObject("_MSFGform1_0.OcxState"), System.Windows.Forms.AxHost.State)
        Me._MSFGform1_0.Size = New System.Drawing.Size(578, 113)
        Me._MSFGform1_0.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 349)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(209, 68)
        Me.Frame1.TabIndex = 7
        Me.Frame1.Visible = False
        '
        'msfg_fbt
        '
        Me.msfg_fbt.Location = New System.Drawing.Point(0, 229)
        Me.msfg_fbt.Name = "msfg_fbt"
        Me.msfg_fbt.OcxState = CType(resources.GetObject("msfg_fbt.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg_fbt.Size = New System.Drawing.Size(719, 313)
        Me.msfg_fbt.TabIndex = 18
        Me.msfg_fbt.Visible = False
        '
        'FraMassImport
        '
        Me.FraMassImport.BackColor = System.Drawing.SystemColors.Control
        Me.FraMassImport.Controls.Add(Me.HScroll1)
        Me.FraMassImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraMassImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraMassImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraMassImport.Location = New System.Drawing.Point(0, 22)
        Me.FraMassImport.Name = "FraMassImport"
        Me.FraMassImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraMassImport.Size = New System.Drawing.Size(775, 742)
        Me.FraMassImport.TabIndex = 37
        '
        'HScroll1
        '
        Me.HScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScroll1.LargeChange = 1
        Me.HScroll1.Location = New System.Drawing.Point(488, -22)
        Me.HScroll1.Maximum = 32767
        Me.HScroll1.Name = "HScroll1"
        Me.HScroll1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScroll1.Size = New System.Drawing.Size(41, 17)
        Me.HScroll1.TabIndex = 42
        Me.HScroll1.TabStop = True
        '
        'PBExportDesign
        '
        Me.PBExportDesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PBExportDesign.Location = New System.Drawing.Point(16, 134)
        Me.PBExportDesign.Name = "PBExportDesign"
        Me.PBExportDesign.Size = New System.Drawing.Size(113, 16)
        Me.PBExportDesign.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBExportDesign.TabIndex = 41
        Me.PBExportDesign.Visible = False
        '
        'lblgtooltip
        '
        Me.lblgtooltip.AutoSize = True
        Me.lblgtooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblgtooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblgtooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgtooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgtooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblgtooltip.Location = New System.Drawing.Point(424, 6)
        Me.lblgtooltip.Name = "lblgtooltip"
        Me.lblgtooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgtooltip.Size = New System.Drawing.Size(144, 15)
        Me.lblgtooltip.TabIndex = 50
        Me.lblgtooltip.Text = "Enter the Source Name here"
        Me.lblgtooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblgtooltip.Visible = False
        '
        'frmforms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(626, 500)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblgtooltip)
        Me.Controls.Add(Me.Fralstfbt)
        Me.Controls.Add(Me.LstDummy)
        Me.Controls.Add(Me._picFoldUnfold_0)
        Me.Controls.Add(Me.frapb)
        Me.Controls.Add(Me.frmerrmax)
        Me.Controls.Add(Me.Fraerr)
        Me.Controls.Add(Me.Progressbar)
        Me.Controls.Add(Me.fradummy)
        Me.Controls.Add(Me.Lstfbt)
        Me.Controls.Add(Me.frahead)
        Me.Controls.Add(Me.txtdummy)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.lstsalaryitems)
        Me.Controls.Add(Me.VScroll1)
        Me.Controls.Add(Me._MSFGform1_0)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.msfg_fbt)
        Me.Controls.Add(Me.FraMassImport)
        Me.Controls.Add(Me.PBExportDesign)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmforms"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Fralstfbt.ResumeLayout(False)
        CType(Me._picFoldUnfold_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frapb.ResumeLayout(False)
        Me.frapb.PerformLayout()
        Me.frmerrmax.ResumeLayout(False)
        Me.frmerrmax.PerformLayout()
        Me.Fraerr.ResumeLayout(False)
        Me.Fraerr.PerformLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fradummy.ResumeLayout(False)
        Me.fradummy.PerformLayout()
        CType(Me.picRightedge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeftedge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdTooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frahead.ResumeLayout(False)
        Me.frahead.PerformLayout()
        Me.Toolbar1.ResumeLayout(False)
        Me.Toolbar1.PerformLayout()
        Me.Toolbar2.ResumeLayout(False)
        Me.Toolbar2.PerformLayout()
        Me.Toolbar3.ResumeLayout(False)
        Me.Toolbar3.PerformLayout()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGform1_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_fbt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraMassImport.ResumeLayout(False)
        CType(Me.MSFGform1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblkey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuexportformats, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFoldUnfold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
