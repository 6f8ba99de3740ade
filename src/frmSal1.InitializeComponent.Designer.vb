Partial Class frmSal1
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSal1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.picPrev = New System.Windows.Forms.PictureBox
        Me.picNext = New System.Windows.Forms.PictureBox
        Me.picExcelImport = New System.Windows.Forms.PictureBox
        Me.cmdViewAll = New System.Windows.Forms.Button
        Me.cmdminimize = New System.Windows.Forms.Button
        Me.cmdcls = New System.Windows.Forms.Button
        Me.picdelete = New System.Windows.Forms.PictureBox
        Me.picok = New System.Windows.Forms.Panel
        Me.Pic_QM = New System.Windows.Forms.PictureBox
        Me.ImgHelp = New System.Windows.Forms.PictureBox
        Me.ImgPrint = New System.Windows.Forms.PictureBox
        Me.lblerrlist = New System.Windows.Forms.Label
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Line_right = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Line_left = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Line_bottom = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnurightclick = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurcinsert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurcdelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnusepbar = New System.Windows.Forms.ToolStripSeparator
        Me.mnurccut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurccopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnurcpaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPasteExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExcelImportRC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportOverwrite_rc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportAdd_rc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOther = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpenpath = New System.Windows.Forms.ToolStripMenuItem
        Me.mnucpy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnupst = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPasteExcel2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExcelImportRC1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportOverwrite_rc2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportAdd_rc2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_convert_input = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu_convert_output = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuIT_Act = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuIT_Rules = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuXLImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportFormat_1011B = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportFormat = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportWithData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportWithoutData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportData_1011B = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportOverwrite = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnumoredetails = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuexport_largedata = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuopensavedfile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuimportfile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnulargedatahelp = New System.Windows.Forms.ToolStripMenuItem
        Me.fratally = New System.Windows.Forms.Panel
        Me.pbtally = New System.Windows.Forms.ProgressBar
        Me.lbltally = New System.Windows.Forms.Label
        Me.Fralstfbt = New System.Windows.Forms.Panel
        Me.cmbokbutton = New System.Windows.Forms.Button
        Me.cmdsave = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.PicSWIcon = New System.Windows.Forms.PictureBox
        Me.PicClose = New System.Windows.Forms.PictureBox
        Me.PicMinimize = New System.Windows.Forms.PictureBox
        Me.Lstfbt = New WinCheckedListbox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.Fraerr = New System.Windows.Forms.Panel
        Me.cmdMinimizebutton = New System.Windows.Forms.Button
        Me.Cmdbck2XML = New System.Windows.Forms.Button
        Me.CmderrValid = New System.Windows.Forms.Button
        Me.msfgxmlerr = New AxwingridCAERPV1.Axwingrid
        Me.Lblerr = New System.Windows.Forms.Label
        Me.ShapeContainer5 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me._optview_0 = New System.Windows.Forms.RadioButton
        Me.picprint = New System.Windows.Forms.Button
        Me.pictooltip = New System.Windows.Forms.PictureBox
        Me.lbltooltip = New System.Windows.Forms.Label
        Me.picFormedgeleft = New System.Windows.Forms.PictureBox
        Me.picFormedgeright = New System.Windows.Forms.PictureBox
        Me.lstsalaryitems = New WinListBox
        Me.txtinput = New System.Windows.Forms.TextBox
        Me.msfg1 = New AxwingridCAERPV1.Axwingrid
        Me.txtdummy = New System.Windows.Forms.TextBox
        Me.Prg1 = New System.Windows.Forms.ProgressBar
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
        Me.PBExportDesign = New System.Windows.Forms.ProgressBar
        Me.Pic_Note = New System.Windows.Forms.PictureBox
        Me.lbl_Note = New System.Windows.Forms.Label
        Me.lblCaption = New System.Windows.Forms.Label
        Me.ImgRedo = New System.Windows.Forms.PictureBox
        Me.ImgUndo = New System.Windows.Forms.PictureBox
        Me.optview = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.lblgtooltip = New System.Windows.Forms.Label
        CType(Me.picPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.fratally.SuspendLayout()
        Me.Fralstfbt.SuspendLayout()
        CType(Me.PicSWIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Fraerr.SuspendLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormedgeleft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormedgeright, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picPrev
        '
        Me.picPrev.BackColor = System.Drawing.SystemColors.Control
        Me.picPrev.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPrev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPrev.Location = New System.Drawing.Point(576, 352)
        Me.picPrev.Name = "picPrev"
        Me.picPrev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPrev.Size = New System.Drawing.Size(57, 29)
        Me.picPrev.TabIndex = 40
        Me.picPrev.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picPrev, "Previous table")
        Me.picPrev.Visible = False
        '
        'picNext
        '
        Me.picNext.BackColor = System.Drawing.SystemColors.Control
        Me.picNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picNext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picNext.Location = New System.Drawing.Point(480, 352)
        Me.picNext.Name = "picNext"
        Me.picNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picNext.Size = New System.Drawing.Size(57, 29)
        Me.picNext.TabIndex = 39
        Me.picNext.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picNext, "Next table")
        Me.picNext.Visible = False
        '
        'picExcelImport
        '
        Me.picExcelImport.BackColor = System.Drawing.SystemColors.Control
        Me.picExcelImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExcelImport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExcelImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picExcelImport.Location = New System.Drawing.Point(144, 352)
        Me.picExcelImport.Name = "picExcelImport"
        Me.picExcelImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExcelImport.Size = New System.Drawing.Size(16, 16)
        Me.picExcelImport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExcelImport.TabIndex = 24
        Me.picExcelImport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picExcelImport, "Excel Import")
        Me.picExcelImport.Visible = False
        '
        'cmdViewAll
        '
        Me.cmdViewAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdViewAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdViewAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdViewAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewAll.Location = New System.Drawing.Point(224, 344)
        Me.cmdViewAll.Name = "cmdViewAll"
        Me.cmdViewAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdViewAll.Size = New System.Drawing.Size(41, 33)
        Me.cmdViewAll.TabIndex = 22
        Me.cmdViewAll.Text = "&View All"
        Me.ToolTip1.SetToolTip(Me.cmdViewAll, "View All Old Bills")
        Me.cmdViewAll.UseVisualStyleBackColor = False
        Me.cmdViewAll.Visible = False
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
        Me.cmdminimize.Location = New System.Drawing.Point(547, 6)
        Me.cmdminimize.Name = "cmdminimize"
        Me.cmdminimize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdminimize.Size = New System.Drawing.Size(17, 17)
        Me.cmdminimize.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.cmdminimize, "Minimize window")
        Me.cmdminimize.UseVisualStyleBackColor = False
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
        Me.cmdcls.Location = New System.Drawing.Point(571, 6)
        Me.cmdcls.Name = "cmdcls"
        Me.cmdcls.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcls.Size = New System.Drawing.Size(17, 17)
        Me.cmdcls.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cmdcls, "Close window")
        Me.cmdcls.UseVisualStyleBackColor = False
        '
        'picdelete
        '
        Me.picdelete.BackColor = System.Drawing.SystemColors.Control
        Me.picdelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.picdelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picdelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picdelete.Location = New System.Drawing.Point(376, 346)
        Me.picdelete.Name = "picdelete"
        Me.picdelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picdelete.Size = New System.Drawing.Size(33, 49)
        Me.picdelete.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picdelete.TabIndex = 0
        Me.picdelete.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picdelete, "Delete Table [Alt+D]")
        '
        'picok
        '
        Me.picok.BackColor = System.Drawing.SystemColors.Control
        Me.picok.Cursor = System.Windows.Forms.Cursors.Default
        Me.picok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picok.Location = New System.Drawing.Point(280, 346)
        Me.picok.Name = "picok"
        Me.picok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picok.Size = New System.Drawing.Size(41, 33)
        Me.picok.TabIndex = 5
        Me.picok.TabStop = True
        Me.ToolTip1.SetToolTip(Me.picok, "Back to Main [F12] ")
        '
        'Pic_QM
        '
        Me.Pic_QM.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_QM.Location = New System.Drawing.Point(160, 352)
        Me.Pic_QM.Name = "Pic_QM"
        Me.Pic_QM.Size = New System.Drawing.Size(16, 15)
        Me.Pic_QM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_QM.TabIndex = 41
        Me.Pic_QM.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pic_QM, "Query Manager")
        '
        'ImgHelp
        '
        Me.ImgHelp.Location = New System.Drawing.Point(624, 352)
        Me.ImgHelp.Name = "ImgHelp"
        Me.ImgHelp.Size = New System.Drawing.Size(18, 20)
        Me.ImgHelp.TabIndex = 43
        Me.ImgHelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgHelp, "Show Help")
        Me.ImgHelp.Visible = False
        '
        'ImgPrint
        '
        Me.ImgPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgPrint.Location = New System.Drawing.Point(424, 360)
        Me.ImgPrint.Name = "ImgPrint"
        Me.ImgPrint.Size = New System.Drawing.Size(16, 15)
        Me.ImgPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgPrint.TabIndex = 44
        Me.ImgPrint.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgPrint, "Print [Alt+P]")
        '
        'lblerrlist
        '
        Me.lblerrlist.AutoSize = True
        Me.lblerrlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblerrlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblerrlist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblerrlist.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblerrlist.ForeColor = System.Drawing.Color.White
        Me.lblerrlist.Location = New System.Drawing.Point(9, 24)
        Me.lblerrlist.Name = "lblerrlist"
        Me.lblerrlist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblerrlist.Size = New System.Drawing.Size(67, 18)
        Me.lblerrlist.TabIndex = 20
        Me.lblerrlist.Text = "Error List"
        Me.lblerrlist.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblerrlist, "Maximise Error List")
        Me.lblerrlist.Visible = False
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line_right})
        Me.ShapeContainer3.Size = New System.Drawing.Size(185, 73)
        Me.ShapeContainer3.TabIndex = 36
        Me.ShapeContainer3.TabStop = False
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
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line_left})
        Me.ShapeContainer2.Size = New System.Drawing.Size(150, 150)
        Me.ShapeContainer2.TabIndex = 0
        Me.ShapeContainer2.TabStop = False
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
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line_bottom})
        Me.ShapeContainer1.Size = New System.Drawing.Size(150, 150)
        Me.ShapeContainer1.TabIndex = 0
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
        'MainMenu1
        '
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurightclick, Me.mnuOther, Me.mnuXLImport})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 24)
        Me.MainMenu1.TabIndex = 47
        Me.MainMenu1.Visible = False
        '
        'mnurightclick
        '
        Me.mnurightclick.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurcinsert, Me.mnurcdelete, Me.mnusepbar, Me.mnurccut, Me.mnurccopy, Me.mnurcpaste, Me.mnuPasteExcel, Me.mnuExcelImportRC})
        Me.mnurightclick.Enabled = False
        Me.mnurightclick.Name = "mnurightclick"
        Me.mnurightclick.Size = New System.Drawing.Size(102, 20)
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
        'mnuPasteExcel
        '
        Me.mnuPasteExcel.Name = "mnuPasteExcel"
        Me.mnuPasteExcel.Size = New System.Drawing.Size(161, 22)
        Me.mnuPasteExcel.Text = "Paste from &Excel"
        Me.mnuPasteExcel.Visible = False
        '
        'mnuExcelImportRC
        '
        Me.mnuExcelImportRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwrite_rc, Me.mnuImportAdd_rc})
        Me.mnuExcelImportRC.Name = "mnuExcelImportRC"
        Me.mnuExcelImportRC.Size = New System.Drawing.Size(161, 22)
        Me.mnuExcelImportRC.Text = "Paste from &Excel"
        Me.mnuExcelImportRC.Visible = False
        '
        'mnuImportOverwrite_rc
        '
        Me.mnuImportOverwrite_rc.Name = "mnuImportOverwrite_rc"
        Me.mnuImportOverwrite_rc.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportOverwrite_rc.Text = "Overwrite"
        '
        'mnuImportAdd_rc
        '
        Me.mnuImportAdd_rc.Name = "mnuImportAdd_rc"
        Me.mnuImportAdd_rc.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportAdd_rc.Text = "Add to existing data"
        '
        'mnuOther
        '
        Me.mnuOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenpath, Me.mnucpy, Me.mnupst, Me.mnuPasteExcel2, Me.mnuExcelImportRC1, Me.mnu_convert_input, Me.mnu_convert_output, Me.mnuSection, Me.mnuIT_Act, Me.mnuIT_Rules})
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(71, 20)
        Me.mnuOther.Text = "Clipboard"
        Me.mnuOther.Visible = False
        '
        'mnuOpenpath
        '
        Me.mnuOpenpath.Name = "mnuOpenpath"
        Me.mnuOpenpath.Size = New System.Drawing.Size(169, 22)
        Me.mnuOpenpath.Text = "Open File/Folder"
        '
        'mnucpy
        '
        Me.mnucpy.Enabled = False
        Me.mnucpy.Name = "mnucpy"
        Me.mnucpy.Size = New System.Drawing.Size(169, 22)
        Me.mnucpy.Text = "Copy"
        '
        'mnupst
        '
        Me.mnupst.Enabled = False
        Me.mnupst.Name = "mnupst"
        Me.mnupst.Size = New System.Drawing.Size(169, 22)
        Me.mnupst.Text = "Paste"
        '
        'mnuPasteExcel2
        '
        Me.mnuPasteExcel2.Name = "mnuPasteExcel2"
        Me.mnuPasteExcel2.Size = New System.Drawing.Size(169, 22)
        Me.mnuPasteExcel2.Text = "Paste from Excel"
        Me.mnuPasteExcel2.Visible = False
        '
        'mnuExcelImportRC1
        '
        Me.mnuExcelImportRC1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwrite_rc2, Me.mnuImportAdd_rc2})
        Me.mnuExcelImportRC1.Name = "mnuExcelImportRC1"
        Me.mnuExcelImportRC1.Size = New System.Drawing.Size(169, 22)
        Me.mnuExcelImportRC1.Text = "Paste from Excel"
        Me.mnuExcelImportRC1.Visible = False
        '
        'mnuImportOverwrite_rc2
        '
        Me.mnuImportOverwrite_rc2.Name = "mnuImportOverwrite_rc2"
        Me.mnuImportOverwrite_rc2.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportOverwrite_rc2.Text = "Overwrite"
        '
        'mnuImportAdd_rc2
        '
        Me.mnuImportAdd_rc2.Name = "mnuImportAdd_rc2"
        Me.mnuImportAdd_rc2.Size = New System.Drawing.Size(180, 22)
        Me.mnuImportAdd_rc2.Text = "Add to existing data"
        '
        'mnu_convert_input
        '
        Me.mnu_convert_input.Name = "mnu_convert_input"
        Me.mnu_convert_input.Size = New System.Drawing.Size(169, 22)
        Me.mnu_convert_input.Text = "Convert to input"
        Me.mnu_convert_input.Visible = False
        '
        'mnu_convert_output
        '
        Me.mnu_convert_output.Name = "mnu_convert_output"
        Me.mnu_convert_output.Size = New System.Drawing.Size(169, 22)
        Me.mnu_convert_output.Text = "Convert to output"
        Me.mnu_convert_output.Visible = False
        '
        'mnuSection
        '
        Me.mnuSection.Name = "mnuSection"
        Me.mnuSection.Size = New System.Drawing.Size(169, 22)
        Me.mnuSection.Text = "Section: 89A"
        Me.mnuSection.Visible = False
        '
        'mnuIT_Act
        '
        Me.mnuIT_Act.Name = "mnuIT_Act"
        Me.mnuIT_Act.Size = New System.Drawing.Size(169, 22)
        Me.mnuIT_Act.Text = "Income Tax Act"
        '
        'mnuIT_Rules
        '
        Me.mnuIT_Rules.Name = "mnuIT_Rules"
        Me.mnuIT_Rules.Size = New System.Drawing.Size(169, 22)
        Me.mnuIT_Rules.Text = "                    Rules"
        '
        'mnuXLImport
        '
        Me.mnuXLImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportFormat_1011B, Me.mnuExportFormat, Me.mnuImportData_1011B, Me.mnuImportData, Me.mnumoredetails})
        Me.mnuXLImport.Name = "mnuXLImport"
        Me.mnuXLImport.Size = New System.Drawing.Size(85, 20)
        Me.mnuXLImport.Text = "Excel Import"
        Me.mnuXLImport.Visible = False
        '
        'mnuExportFormat_1011B
        '
        Me.mnuExportFormat_1011B.Name = "mnuExportFormat_1011B"
        Me.mnuExportFormat_1011B.Size = New System.Drawing.Size(213, 22)
        Me.mnuExportFormat_1011B.Text = "Export format"
        Me.mnuExportFormat_1011B.Visible = False
        '
        'mnuExportFormat
        '
        Me.mnuExportFormat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportWithData, Me.mnuExportWithoutData})
        Me.mnuExportFormat.Name = "mnuExportFormat"
        Me.mnuExportFormat.Size = New System.Drawing.Size(213, 22)
        Me.mnuExportFormat.Text = "Export format"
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
        'mnuImportData_1011B
        '
        Me.mnuImportData_1011B.Name = "mnuImportData_1011B"
        Me.mnuImportData_1011B.Size = New System.Drawing.Size(213, 22)
        Me.mnuImportData_1011B.Text = "Paste from Excel"
        Me.mnuImportData_1011B.Visible = False
        '
        'mnuImportData
        '
        Me.mnuImportData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportOverwrite, Me.mnuImportAdd})
        Me.mnuImportData.Name = "mnuImportData"
        Me.mnuImportData.Size = New System.Drawing.Size(213, 22)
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
        'mnumoredetails
        '
        Me.mnumoredetails.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexport_largedata, Me.mnuopensavedfile, Me.mnuimportfile, Me.mnulargedatahelp})
        Me.mnumoredetails.Name = "mnumoredetails"
        Me.mnumoredetails.Size = New System.Drawing.Size(213, 22)
        Me.mnumoredetails.Text = "Link Excel File (Large data)"
        Me.mnumoredetails.Visible = False
        '
        'mnuexport_largedata
        '
        Me.mnuexport_largedata.Name = "mnuexport_largedata"
        Me.mnuexport_largedata.Size = New System.Drawing.Size(192, 22)
        Me.mnuexport_largedata.Text = "Export format   "
        '
        'mnuopensavedfile
        '
        Me.mnuopensavedfile.Name = "mnuopensavedfile"
        Me.mnuopensavedfile.Size = New System.Drawing.Size(192, 22)
        Me.mnuopensavedfile.Text = "Open saved format"
        '
        'mnuimportfile
        '
        Me.mnuimportfile.Name = "mnuimportfile"
        Me.mnuimportfile.Size = New System.Drawing.Size(192, 22)
        Me.mnuimportfile.Text = "Link the file "
        '
        'mnulargedatahelp
        '
        Me.mnulargedatahelp.Name = "mnulargedatahelp"
        Me.mnulargedatahelp.Size = New System.Drawing.Size(192, 22)
        Me.mnulargedatahelp.Text = "Help on Excel File Link"
        '
        'fratally
        '
        Me.fratally.BackColor = System.Drawing.SystemColors.Control
        Me.fratally.Controls.Add(Me.pbtally)
        Me.fratally.Controls.Add(Me.lbltally)
        Me.fratally.Cursor = System.Windows.Forms.Cursors.Default
        Me.fratally.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fratally.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fratally.Location = New System.Drawing.Point(0, 24)
        Me.fratally.Name = "fratally"
        Me.fratally.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fratally.Size = New System.Drawing.Size(552, 100)
        Me.fratally.TabIndex = 36
        Me.fratally.Text = "Frame1"
        Me.fratally.Visible = False
        '
        'pbtally
        '
        Me.pbtally.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pbtally.Location = New System.Drawing.Point(22, 32)
        Me.pbtally.Name = "pbtally"
        Me.pbtally.Size = New System.Drawing.Size(509, 40)
        Me.pbtally.TabIndex = 37
        Me.pbtally.Visible = False
        '
        'lbltally
        '
        Me.lbltally.BackColor = System.Drawing.SystemColors.Control
        Me.lbltally.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltally.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltally.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbltally.Location = New System.Drawing.Point(17, 8)
        Me.lbltally.Name = "lbltally"
        Me.lbltally.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltally.Size = New System.Drawing.Size(225, 17)
        Me.lbltally.TabIndex = 38
        Me.lbltally.Text = "This process may take a while..."
        Me.lbltally.Visible = False
        '
        'Fralstfbt
        '
        Me.Fralstfbt.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Fralstfbt.Controls.Add(Me.cmbokbutton)
        Me.Fralstfbt.Controls.Add(Me.ShapeContainer3)
        Me.Fralstfbt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fralstfbt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fralstfbt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fralstfbt.Location = New System.Drawing.Point(328, 184)
        Me.Fralstfbt.Name = "Fralstfbt"
        Me.Fralstfbt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fralstfbt.Size = New System.Drawing.Size(185, 73)
        Me.Fralstfbt.TabIndex = 34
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
        Me.cmbokbutton.Location = New System.Drawing.Point(24, 8)
        Me.cmbokbutton.Name = "cmbokbutton"
        Me.cmbokbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbokbutton.Size = New System.Drawing.Size(59, 25)
        Me.cmbokbutton.TabIndex = 35
        Me.cmbokbutton.Text = "OK"
        Me.cmbokbutton.UseVisualStyleBackColor = False
        '
        'cmdsave
        '
        Me.cmdsave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdsave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdsave.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdsave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdsave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdsave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdsave.Location = New System.Drawing.Point(368, 352)
        Me.cmdsave.Name = "cmdsave"
        Me.cmdsave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdsave.Size = New System.Drawing.Size(57, 25)
        Me.cmdsave.TabIndex = 33
        Me.cmdsave.Text = "Save"
        Me.cmdsave.UseVisualStyleBackColor = False
        Me.cmdsave.Visible = False
        '
        'cmdNew
        '
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(296, 352)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(57, 25)
        Me.cmdNew.TabIndex = 32
        Me.cmdNew.Text = "New"
        Me.cmdNew.UseVisualStyleBackColor = False
        Me.cmdNew.Visible = False
        '
        'PicSWIcon
        '
        Me.PicSWIcon.BackColor = System.Drawing.SystemColors.Window
        Me.PicSWIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicSWIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicSWIcon.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicSWIcon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicSWIcon.Location = New System.Drawing.Point(0, 0)
        Me.PicSWIcon.Name = "PicSWIcon"
        Me.PicSWIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicSWIcon.Size = New System.Drawing.Size(9, 17)
        Me.PicSWIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicSWIcon.TabIndex = 31
        Me.PicSWIcon.TabStop = False
        '
        'PicClose
        '
        Me.PicClose.BackColor = System.Drawing.SystemColors.Control
        Me.PicClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicClose.Location = New System.Drawing.Point(728, 24)
        Me.PicClose.Name = "PicClose"
        Me.PicClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicClose.Size = New System.Drawing.Size(9, 17)
        Me.PicClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicClose.TabIndex = 28
        Me.PicClose.TabStop = False
        '
        'PicMinimize
        '
        Me.PicMinimize.BackColor = System.Drawing.SystemColors.Control
        Me.PicMinimize.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicMinimize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicMinimize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicMinimize.Location = New System.Drawing.Point(728, 24)
        Me.PicMinimize.Name = "PicMinimize"
        Me.PicMinimize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicMinimize.Size = New System.Drawing.Size(9, 17)
        Me.PicMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicMinimize.TabIndex = 27
        Me.PicMinimize.TabStop = False
        '
        'Lstfbt
        '
        Me.Lstfbt.BackColor = System.Drawing.SystemColors.Window
        Me.Lstfbt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lstfbt.CheckOnClick = True
        Me.Lstfbt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lstfbt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstfbt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lstfbt.Location = New System.Drawing.Point(0, 24)
        Me.Lstfbt.Name = "Lstfbt"
        Me.Lstfbt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstfbt.Size = New System.Drawing.Size(169, 92)
        Me.Lstfbt.TabIndex = 23
        Me.Lstfbt.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(552, 352)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(57, 25)
        Me.cmdExit.TabIndex = 21
        Me.cmdExit.Text = "&Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        Me.cmdExit.Visible = False
        '
        'Fraerr
        '
        Me.Fraerr.BackColor = System.Drawing.SystemColors.Control
        Me.Fraerr.Controls.Add(Me.cmdMinimizebutton)
        Me.Fraerr.Controls.Add(Me.Cmdbck2XML)
        Me.Fraerr.Controls.Add(Me.cmdminimize)
        Me.Fraerr.Controls.Add(Me.cmdcls)
        Me.Fraerr.Controls.Add(Me.CmderrValid)
        Me.Fraerr.Controls.Add(Me.msfgxmlerr)
        Me.Fraerr.Controls.Add(Me.Lblerr)
        Me.Fraerr.Controls.Add(Me.ShapeContainer5)
        Me.Fraerr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fraerr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fraerr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Fraerr.Location = New System.Drawing.Point(40, 112)
        Me.Fraerr.Name = "Fraerr"
        Me.Fraerr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fraerr.Size = New System.Drawing.Size(593, 193)
        Me.Fraerr.TabIndex = 13
        Me.Fraerr.Visible = False
        '
        'cmdMinimizebutton
        '
        Me.cmdMinimizebutton.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMinimizebutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMinimizebutton.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdMinimizebutton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMinimizebutton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMinimizebutton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMinimizebutton.Location = New System.Drawing.Point(224, 168)
        Me.cmdMinimizebutton.Name = "cmdMinimizebutton"
        Me.cmdMinimizebutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMinimizebutton.Size = New System.Drawing.Size(105, 25)
        Me.cmdMinimizebutton.TabIndex = 26
        Me.cmdMinimizebutton.Text = "&Minimise"
        Me.cmdMinimizebutton.UseVisualStyleBackColor = False
        '
        'Cmdbck2XML
        '
        Me.Cmdbck2XML.BackColor = System.Drawing.SystemColors.Control
        Me.Cmdbck2XML.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmdbck2XML.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Cmdbck2XML.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmdbck2XML.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmdbck2XML.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmdbck2XML.Location = New System.Drawing.Point(519, 168)
        Me.Cmdbck2XML.Name = "Cmdbck2XML"
        Me.Cmdbck2XML.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmdbck2XML.Size = New System.Drawing.Size(65, 25)
        Me.Cmdbck2XML.TabIndex = 19
        Me.Cmdbck2XML.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Cmdbck2XML.UseVisualStyleBackColor = False
        '
        'CmderrValid
        '
        Me.CmderrValid.BackColor = System.Drawing.SystemColors.Control
        Me.CmderrValid.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmderrValid.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmderrValid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmderrValid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmderrValid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmderrValid.Location = New System.Drawing.Point(352, 168)
        Me.CmderrValid.Name = "CmderrValid"
        Me.CmderrValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmderrValid.Size = New System.Drawing.Size(105, 25)
        Me.CmderrValid.TabIndex = 14
        Me.CmderrValid.Text = "&Error recheck"
        Me.CmderrValid.UseVisualStyleBackColor = False
        '
        'msfgxmlerr
        '
        Me.msfgxmlerr.Location = New System.Drawing.Point(6, 24)
        Me.msfgxmlerr.Name = "msfgxmlerr"
        Me.msfgxmlerr.OcxState = CType(resources.GetObject("msfgxmlerr.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgxmlerr.Size = New System.Drawing.Size(581, 143)
        Me.msfgxmlerr.TabIndex = 15
        '
        'Lblerr
        '
        Me.Lblerr.AutoSize = True
        Me.Lblerr.BackColor = System.Drawing.Color.Transparent
        Me.Lblerr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblerr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblerr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lblerr.Location = New System.Drawing.Point(181, 2)
        Me.Lblerr.Name = "Lblerr"
        Me.Lblerr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblerr.Size = New System.Drawing.Size(238, 19)
        Me.Lblerr.TabIndex = 16
        Me.Lblerr.Text = "Errors in ~subname~ subtable"
        Me.Lblerr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ShapeContainer5
        '
        Me.ShapeContainer5.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer5.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer5.Name = "ShapeContainer5"
        Me.ShapeContainer5.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer5.Size = New System.Drawing.Size(593, 193)
        Me.ShapeContainer5.TabIndex = 27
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
        '_optview_0
        '
        Me._optview_0.BackColor = System.Drawing.SystemColors.Control
        Me._optview_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optview_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optview_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optview.SetIndex(Me._optview_0, CType(0, Short))
        Me._optview_0.Location = New System.Drawing.Point(593, 27)
        Me._optview_0.Name = "_optview_0"
        Me._optview_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optview_0.Size = New System.Drawing.Size(75, 17)
        Me._optview_0.TabIndex = 12
        Me._optview_0.TabStop = True
        Me._optview_0.Text = "Option1"
        Me._optview_0.UseVisualStyleBackColor = False
        Me._optview_0.Visible = False
        '
        'picprint
        '
        Me.picprint.BackColor = System.Drawing.SystemColors.Control
        Me.picprint.Cursor = System.Windows.Forms.Cursors.Default
        Me.picprint.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.picprint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.picprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picprint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picprint.Location = New System.Drawing.Point(464, 352)
        Me.picprint.Name = "picprint"
        Me.picprint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picprint.Size = New System.Drawing.Size(57, 25)
        Me.picprint.TabIndex = 10
        Me.picprint.Text = "&Print"
        Me.picprint.UseVisualStyleBackColor = False
        Me.picprint.Visible = False
        '
        'pictooltip
        '
        Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictooltip.Location = New System.Drawing.Point(16, 184)
        Me.pictooltip.Name = "pictooltip"
        Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictooltip.Size = New System.Drawing.Size(134, 20)
        Me.pictooltip.TabIndex = 8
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
        Me.lbltooltip.Location = New System.Drawing.Point(-2, 24)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(145, 16)
        Me.lbltooltip.TabIndex = 9
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbltooltip.Visible = False
        '
        'picFormedgeleft
        '
        Me.picFormedgeleft.BackColor = System.Drawing.SystemColors.Control
        Me.picFormedgeleft.Cursor = System.Windows.Forms.Cursors.Default
        Me.picFormedgeleft.Enabled = False
        Me.picFormedgeleft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picFormedgeleft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picFormedgeleft.Location = New System.Drawing.Point(0, 360)
        Me.picFormedgeleft.Name = "picFormedgeleft"
        Me.picFormedgeleft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picFormedgeleft.Size = New System.Drawing.Size(31, 29)
        Me.picFormedgeleft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormedgeleft.TabIndex = 7
        Me.picFormedgeleft.TabStop = False
        '
        'picFormedgeright
        '
        Me.picFormedgeright.BackColor = System.Drawing.SystemColors.Control
        Me.picFormedgeright.Cursor = System.Windows.Forms.Cursors.Default
        Me.picFormedgeright.Enabled = False
        Me.picFormedgeright.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picFormedgeright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picFormedgeright.Location = New System.Drawing.Point(640, 360)
        Me.picFormedgeright.Name = "picFormedgeright"
        Me.picFormedgeright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picFormedgeright.Size = New System.Drawing.Size(31, 29)
        Me.picFormedgeright.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormedgeright.TabIndex = 6
        Me.picFormedgeright.TabStop = False
        '
        'lstsalaryitems
        '
        Me.lstsalaryitems.BackColor = System.Drawing.SystemColors.Window
        Me.lstsalaryitems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstsalaryitems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstsalaryitems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstsalaryitems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstsalaryitems.ItemHeight = 14
        Me.lstsalaryitems.Location = New System.Drawing.Point(184, 96)
        Me.lstsalaryitems.Name = "lstsalaryitems"
        Me.lstsalaryitems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstsalaryitems.Size = New System.Drawing.Size(169, 86)
        Me.lstsalaryitems.Sorted = True
        Me.lstsalaryitems.TabIndex = 1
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
        Me.txtinput.Location = New System.Drawing.Point(392, 208)
        Me.txtinput.MaxLength = 0
        Me.txtinput.Name = "txtinput"
        Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinput.Size = New System.Drawing.Size(81, 15)
        Me.txtinput.TabIndex = 2
        Me.txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtinput.Visible = False
        '
        'msfg1
        '
        Me.msfg1.Location = New System.Drawing.Point(8, 32)
        Me.msfg1.Name = "msfg1"
        Me.msfg1.OcxState = CType(resources.GetObject("msfg1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg1.Size = New System.Drawing.Size(719, 313)
        Me.msfg1.TabIndex = 4
        '
        'txtdummy
        '
        Me.txtdummy.AcceptsReturn = True
        Me.txtdummy.BackColor = System.Drawing.SystemColors.Window
        Me.txtdummy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdummy.Enabled = False
        Me.txtdummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdummy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdummy.Location = New System.Drawing.Point(72, 144)
        Me.txtdummy.MaxLength = 0
        Me.txtdummy.Name = "txtdummy"
        Me.txtdummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdummy.Size = New System.Drawing.Size(105, 20)
        Me.txtdummy.TabIndex = 3
        Me.txtdummy.Visible = False
        '
        'Prg1
        '
        Me.Prg1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Prg1.Location = New System.Drawing.Point(0, 344)
        Me.Prg1.Name = "Prg1"
        Me.Prg1.Size = New System.Drawing.Size(113, 17)
        Me.Prg1.TabIndex = 11
        Me.Prg1.Visible = False
        '
        'PBExportDesign
        '
        Me.PBExportDesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.PBExportDesign.Location = New System.Drawing.Point(0, 360)
        Me.PBExportDesign.Name = "PBExportDesign"
        Me.PBExportDesign.Size = New System.Drawing.Size(113, 17)
        Me.PBExportDesign.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBExportDesign.TabIndex = 25
        Me.PBExportDesign.Visible = False
        '
        'Pic_Note
        '
        Me.Pic_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_Note.Location = New System.Drawing.Point(128, 352)
        Me.Pic_Note.Name = "Pic_Note"
        Me.Pic_Note.Size = New System.Drawing.Size(16, 15)
        Me.Pic_Note.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_Note.TabIndex = 42
        Me.Pic_Note.TabStop = False
        Me.Pic_Note.Visible = False
        '
        'lbl_Note
        '
        Me.lbl_Note.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Note.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Note.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Note.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_Note.Location = New System.Drawing.Point(0, 376)
        Me.lbl_Note.Name = "lbl_Note"
        Me.lbl_Note.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Note.Size = New System.Drawing.Size(32, 13)
        Me.lbl_Note.TabIndex = 30
        Me.lbl_Note.Visible = False
        '
        'lblCaption
        '
        Me.lblCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.ForeColor = System.Drawing.SystemColors.Window
        Me.lblCaption.Location = New System.Drawing.Point(0, 24)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCaption.Size = New System.Drawing.Size(747, 19)
        Me.lblCaption.TabIndex = 29
        Me.lblCaption.Text = "FrmCaption"
        '
        'ImgRedo
        '
        Me.ImgRedo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgRedo.Enabled = False
        Me.ImgRedo.Location = New System.Drawing.Point(440, 352)
        Me.ImgRedo.Name = "ImgRedo"
        Me.ImgRedo.Size = New System.Drawing.Size(16, 16)
        Me.ImgRedo.TabIndex = 45
        Me.ImgRedo.TabStop = False
        '
        'ImgUndo
        '
        Me.ImgUndo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgUndo.Enabled = False
        Me.ImgUndo.Location = New System.Drawing.Point(416, 352)
        Me.ImgUndo.Name = "ImgUndo"
        Me.ImgUndo.Size = New System.Drawing.Size(16, 16)
        Me.ImgUndo.TabIndex = 46
        Me.ImgUndo.TabStop = False
        '
        'lblgtooltip
        '
        Me.lblgtooltip.AutoSize = True
        Me.lblgtooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblgtooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblgtooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgtooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgtooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblgtooltip.Location = New System.Drawing.Point(297, 171)
        Me.lblgtooltip.Name = "lblgtooltip"
        Me.lblgtooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgtooltip.Size = New System.Drawing.Size(144, 15)
        Me.lblgtooltip.TabIndex = 48
        Me.lblgtooltip.Text = "Enter the Source Name here"
        Me.lblgtooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblgtooltip.Visible = False
        '
        'frmSal1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(739, 383)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblgtooltip)
        Me.Controls.Add(Me.picPrev)
        Me.Controls.Add(Me.picNext)
        Me.Controls.Add(Me.fratally)
        Me.Controls.Add(Me.Fralstfbt)
        Me.Controls.Add(Me.cmdsave)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.PicSWIcon)
        Me.Controls.Add(Me.PicClose)
        Me.Controls.Add(Me.PicMinimize)
        Me.Controls.Add(Me.picExcelImport)
        Me.Controls.Add(Me.Lstfbt)
        Me.Controls.Add(Me.cmdViewAll)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.Fraerr)
        Me.Controls.Add(Me._optview_0)
        Me.Controls.Add(Me.picprint)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.picFormedgeleft)
        Me.Controls.Add(Me.picFormedgeright)
        Me.Controls.Add(Me.picdelete)
        Me.Controls.Add(Me.picok)
        Me.Controls.Add(Me.lstsalaryitems)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.msfg1)
        Me.Controls.Add(Me.txtdummy)
        Me.Controls.Add(Me.Prg1)
        Me.Controls.Add(Me.PBExportDesign)
        Me.Controls.Add(Me.Pic_QM)
        Me.Controls.Add(Me.Pic_Note)
        Me.Controls.Add(Me.lbl_Note)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.ImgHelp)
        Me.Controls.Add(Me.ImgPrint)
        Me.Controls.Add(Me.ImgRedo)
        Me.Controls.Add(Me.ImgUndo)
        Me.Controls.Add(Me.lblerrlist)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(36, 68)
        Me.Name = "frmSal1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.picPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExcelImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picdelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_QM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.fratally.ResumeLayout(False)
        Me.Fralstfbt.ResumeLayout(False)
        CType(Me.PicSWIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Fraerr.ResumeLayout(False)
        Me.Fraerr.PerformLayout()
        CType(Me.msfgxmlerr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormedgeleft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormedgeright, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Note, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgRedo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgUndo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
