Partial Class frmMIS
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMIS))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Sh2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Sh1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me.Lst_AssessDetail = New WinCheckedListbox
        Me.Fra_MIS = New System.Windows.Forms.Panel
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.cmdExporttoexcel = New System.Windows.Forms.Button
        Me.Lst_CompDetail = New WinCheckedListbox
        Me.cmbAssessmentyr = New System.Windows.Forms.ComboBox
        Me.lststatus = New WinCheckedListbox
        Me.Command2 = New System.Windows.Forms.Button
        Me.Pic_satatus = New System.Windows.Forms.PictureBox
        Me.Pic_Assess_Det = New System.Windows.Forms.PictureBox
        Me.Pic_compDet = New System.Windows.Forms.PictureBox
        Me.Txt_Assesedet_1 = New System.Windows.Forms.TextBox
        Me.Txt_compDet_1 = New System.Windows.Forms.TextBox
        Me.txt_Satus_1 = New System.Windows.Forms.TextBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LblAY = New System.Windows.Forms.Label
        Me.LblStat = New System.Windows.Forms.Label
        Me.LblAssDet = New System.Windows.Forms.Label
        Me.LblComp = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdadop1 = New System.Windows.Forms.Button
        Me._Check1_0 = New System.Windows.Forms.CheckBox
        Me.cmdSelectall = New System.Windows.Forms.Button
        Me.cmdSelectnone = New System.Windows.Forms.Button
        Me.cmdselectnonecomp = New System.Windows.Forms.Button
        Me.cmdselectallcomp = New System.Windows.Forms.Button
        Me._chkcomp_0 = New System.Windows.Forms.CheckBox
        Me.txtNamesearch = New System.Windows.Forms.TextBox
        Me.msfgMISExportData = New AxwingridCAERPV1.Axwingrid
        Me._Lblchkbox_1 = New System.Windows.Forms.Label
        Me._Lblchkbox_0 = New System.Windows.Forms.Label
        Me.lblNamesearch = New System.Windows.Forms.Label
        Me.lblAssessmentyr = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Check1 = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Lblchkbox = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.chkcomp = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Fra_MIS.SuspendLayout()
        CType(Me.Pic_satatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Assess_Det, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_compDet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgMISExportData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Check1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lblchkbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkcomp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(437, 434)
        Me.ShapeContainer2.TabIndex = 33
        Me.ShapeContainer2.TabStop = False
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.SystemColors.Window
        Me.Shape1.FillColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.Shape1.Location = New System.Drawing.Point(40, 73)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(351, 193)
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Sh2, Me.Sh1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(431, 371)
        Me.ShapeContainer1.TabIndex = 34
        Me.ShapeContainer1.TabStop = False
        '
        'Sh2
        '
        Me.Sh2.BackColor = System.Drawing.SystemColors.Window
        Me.Sh2.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Sh2.FillColor = System.Drawing.Color.Black
        Me.Sh2.Location = New System.Drawing.Point(16, 152)
        Me.Sh2.Name = "Sh2"
        Me.Sh2.Size = New System.Drawing.Size(561, 73)
        '
        'Sh1
        '
        Me.Sh1.BackColor = System.Drawing.SystemColors.Window
        Me.Sh1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Sh1.FillColor = System.Drawing.Color.Black
        Me.Sh1.Location = New System.Drawing.Point(16, 72)
        Me.Sh1.Name = "Sh1"
        Me.Sh1.Size = New System.Drawing.Size(561, 73)
        '
        'Lst_AssessDetail
        '
        Me.Lst_AssessDetail.BackColor = System.Drawing.SystemColors.Window
        Me.Lst_AssessDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lst_AssessDetail.CheckOnClick = True
        Me.Lst_AssessDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lst_AssessDetail.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lst_AssessDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lst_AssessDetail.Location = New System.Drawing.Point(203, 102)
        Me.Lst_AssessDetail.Name = "Lst_AssessDetail"
        Me.Lst_AssessDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lst_AssessDetail.Size = New System.Drawing.Size(170, 70)
        Me.Lst_AssessDetail.TabIndex = 33
        Me.Lst_AssessDetail.Visible = False
        '
        'Fra_MIS
        '
        Me.Fra_MIS.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Fra_MIS.Controls.Add(Me.cmdcancel)
        Me.Fra_MIS.Controls.Add(Me.cmdExporttoexcel)
        Me.Fra_MIS.Controls.Add(Me.Lst_CompDetail)
        Me.Fra_MIS.Controls.Add(Me.cmbAssessmentyr)
        Me.Fra_MIS.Controls.Add(Me.lststatus)
        Me.Fra_MIS.Controls.Add(Me.Command2)
        Me.Fra_MIS.Controls.Add(Me.Pic_satatus)
        Me.Fra_MIS.Controls.Add(Me.Pic_Assess_Det)
        Me.Fra_MIS.Controls.Add(Me.Pic_compDet)
        Me.Fra_MIS.Controls.Add(Me.Txt_Assesedet_1)
        Me.Fra_MIS.Controls.Add(Me.Txt_compDet_1)
        Me.Fra_MIS.Controls.Add(Me.txt_Satus_1)
        Me.Fra_MIS.Controls.Add(Me.ProgressBar1)
        Me.Fra_MIS.Controls.Add(Me.LblAY)
        Me.Fra_MIS.Controls.Add(Me.LblStat)
        Me.Fra_MIS.Controls.Add(Me.LblAssDet)
        Me.Fra_MIS.Controls.Add(Me.LblComp)
        Me.Fra_MIS.Controls.Add(Me.Label2)
        Me.Fra_MIS.Controls.Add(Me.ShapeContainer2)
        Me.Fra_MIS.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fra_MIS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fra_MIS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fra_MIS.Location = New System.Drawing.Point(0, 0)
        Me.Fra_MIS.Name = "Fra_MIS"
        Me.Fra_MIS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fra_MIS.Size = New System.Drawing.Size(437, 434)
        Me.Fra_MIS.TabIndex = 20
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(230, 279)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(73, 31)
        Me.cmdcancel.TabIndex = 5
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'cmdExporttoexcel
        '
        Me.cmdExporttoexcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.cmdExporttoexcel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExporttoexcel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdExporttoexcel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExporttoexcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExporttoexcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExporttoexcel.Location = New System.Drawing.Point(104, 279)
        Me.cmdExporttoexcel.Name = "cmdExporttoexcel"
        Me.cmdExporttoexcel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExporttoexcel.Size = New System.Drawing.Size(73, 31)
        Me.cmdExporttoexcel.TabIndex = 4
        Me.cmdExporttoexcel.Text = "Sho&w"
        Me.cmdExporttoexcel.UseVisualStyleBackColor = False
        '
        'Lst_CompDetail
        '
        Me.Lst_CompDetail.BackColor = System.Drawing.SystemColors.Window
        Me.Lst_CompDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lst_CompDetail.CheckOnClick = True
        Me.Lst_CompDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lst_CompDetail.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lst_CompDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lst_CompDetail.Location = New System.Drawing.Point(204, 167)
        Me.Lst_CompDetail.Name = "Lst_CompDetail"
        Me.Lst_CompDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lst_CompDetail.Size = New System.Drawing.Size(170, 70)
        Me.Lst_CompDetail.TabIndex = 26
        Me.Lst_CompDetail.Visible = False
        '
        'cmbAssessmentyr
        '
        Me.cmbAssessmentyr.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAssessmentyr.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAssessmentyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAssessmentyr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAssessmentyr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAssessmentyr.Items.AddRange(New Object() {"2003-2004", "2004-2005", "2005-2006", "2006-2007"})
        Me.cmbAssessmentyr.Location = New System.Drawing.Point(276, 15)
        Me.cmbAssessmentyr.Name = "cmbAssessmentyr"
        Me.cmbAssessmentyr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAssessmentyr.Size = New System.Drawing.Size(94, 24)
        Me.cmbAssessmentyr.TabIndex = 6
        Me.cmbAssessmentyr.TabStop = False
        '
        'lststatus
        '
        Me.lststatus.BackColor = System.Drawing.SystemColors.Window
        Me.lststatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lststatus.CheckOnClick = True
        Me.lststatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lststatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lststatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lststatus.Location = New System.Drawing.Point(203, 229)
        Me.lststatus.Name = "lststatus"
        Me.lststatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lststatus.Size = New System.Drawing.Size(170, 19)
        Me.lststatus.TabIndex = 25
        Me.lststatus.Visible = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Command2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Command2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(104, 279)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(73, 31)
        Me.Command2.TabIndex = 24
        Me.Command2.Text = "Sho&w"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Pic_satatus
        '
        Me.Pic_satatus.BackColor = System.Drawing.SystemColors.Window
        Me.Pic_satatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_satatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_satatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pic_satatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pic_satatus.Location = New System.Drawing.Point(353, 209)
        Me.Pic_satatus.Name = "Pic_satatus"
        Me.Pic_satatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic_satatus.Size = New System.Drawing.Size(25, 25)
        Me.Pic_satatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pic_satatus.TabIndex = 23
        Me.Pic_satatus.TabStop = False
        '
        'Pic_Assess_Det
        '
        Me.Pic_Assess_Det.BackColor = System.Drawing.SystemColors.Window
        Me.Pic_Assess_Det.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_Assess_Det.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_Assess_Det.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pic_Assess_Det.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pic_Assess_Det.Location = New System.Drawing.Point(353, 85)
        Me.Pic_Assess_Det.Name = "Pic_Assess_Det"
        Me.Pic_Assess_Det.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic_Assess_Det.Size = New System.Drawing.Size(24, 24)
        Me.Pic_Assess_Det.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pic_Assess_Det.TabIndex = 22
        Me.Pic_Assess_Det.TabStop = False
        '
        'Pic_compDet
        '
        Me.Pic_compDet.BackColor = System.Drawing.SystemColors.Window
        Me.Pic_compDet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_compDet.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic_compDet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pic_compDet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pic_compDet.Location = New System.Drawing.Point(353, 148)
        Me.Pic_compDet.Name = "Pic_compDet"
        Me.Pic_compDet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic_compDet.Size = New System.Drawing.Size(25, 25)
        Me.Pic_compDet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pic_compDet.TabIndex = 21
        Me.Pic_compDet.TabStop = False
        '
        'Txt_Assesedet_1
        '
        Me.Txt_Assesedet_1.AcceptsReturn = True
        Me.Txt_Assesedet_1.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_Assesedet_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_Assesedet_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txt_Assesedet_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Assesedet_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txt_Assesedet_1.Location = New System.Drawing.Point(204, 84)
        Me.Txt_Assesedet_1.MaxLength = 0
        Me.Txt_Assesedet_1.Name = "Txt_Assesedet_1"
        Me.Txt_Assesedet_1.ReadOnly = True
        Me.Txt_Assesedet_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txt_Assesedet_1.Size = New System.Drawing.Size(170, 22)
        Me.Txt_Assesedet_1.TabIndex = 0
        Me.Txt_Assesedet_1.Text = "All info"
        '
        'Txt_compDet_1
        '
        Me.Txt_compDet_1.AcceptsReturn = True
        Me.Txt_compDet_1.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_compDet_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_compDet_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txt_compDet_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_compDet_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txt_compDet_1.Location = New System.Drawing.Point(204, 145)
        Me.Txt_compDet_1.MaxLength = 0
        Me.Txt_compDet_1.Name = "Txt_compDet_1"
        Me.Txt_compDet_1.ReadOnly = True
        Me.Txt_compDet_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txt_compDet_1.Size = New System.Drawing.Size(170, 22)
        Me.Txt_compDet_1.TabIndex = 1
        Me.Txt_compDet_1.Text = "All data"
        '
        'txt_Satus_1
        '
        Me.txt_Satus_1.AcceptsReturn = True
        Me.txt_Satus_1.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Satus_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Satus_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt_Satus_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Satus_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Satus_1.Location = New System.Drawing.Point(204, 207)
        Me.txt_Satus_1.MaxLength = 0
        Me.txt_Satus_1.Name = "txt_Satus_1"
        Me.txt_Satus_1.ReadOnly = True
        Me.txt_Satus_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt_Satus_1.Size = New System.Drawing.Size(170, 22)
        Me.txt_Satus_1.TabIndex = 3
        Me.txt_Satus_1.Text = "All status"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(72, 319)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(273, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 27
        Me.ProgressBar1.Visible = False
        '
        'LblAY
        '
        Me.LblAY.AutoSize = True
        Me.LblAY.BackColor = System.Drawing.Color.Transparent
        Me.LblAY.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblAY.Location = New System.Drawing.Point(200, 15)
        Me.LblAY.Name = "LblAY"
        Me.LblAY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblAY.Size = New System.Drawing.Size(69, 16)
        Me.LblAY.TabIndex = 32
        Me.LblAY.Text = "Asst. Year"
        '
        'LblStat
        '
        Me.LblStat.AutoSize = True
        Me.LblStat.BackColor = System.Drawing.Color.Transparent
        Me.LblStat.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblStat.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblStat.Location = New System.Drawing.Point(56, 207)
        Me.LblStat.Name = "LblStat"
        Me.LblStat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblStat.Size = New System.Drawing.Size(46, 16)
        Me.LblStat.TabIndex = 31
        Me.LblStat.Text = "Status"
        '
        'LblAssDet
        '
        Me.LblAssDet.AutoSize = True
        Me.LblAssDet.BackColor = System.Drawing.Color.Transparent
        Me.LblAssDet.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblAssDet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAssDet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblAssDet.Location = New System.Drawing.Point(56, 84)
        Me.LblAssDet.Name = "LblAssDet"
        Me.LblAssDet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblAssDet.Size = New System.Drawing.Size(90, 16)
        Me.LblAssDet.TabIndex = 30
        Me.LblAssDet.Text = "Assessee Info"
        '
        'LblComp
        '
        Me.LblComp.AutoSize = True
        Me.LblComp.BackColor = System.Drawing.Color.Transparent
        Me.LblComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblComp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblComp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblComp.Location = New System.Drawing.Point(56, 146)
        Me.LblComp.Name = "LblComp"
        Me.LblComp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblComp.Size = New System.Drawing.Size(110, 16)
        Me.LblComp.TabIndex = 29
        Me.LblComp.Text = "Computation data"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(152, 349)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Press Esc to Cancel"
        Me.Label2.Visible = False
        '
        'cmdadop1
        '
        Me.cmdadop1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdadop1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdadop1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdadop1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdadop1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdadop1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdadop1.Location = New System.Drawing.Point(32, 237)
        Me.cmdadop1.Name = "cmdadop1"
        Me.cmdadop1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdadop1.Size = New System.Drawing.Size(153, 23)
        Me.cmdadop1.TabIndex = 18
        Me.cmdadop1.Text = "A&dvanced Options"
        Me.cmdadop1.UseVisualStyleBackColor = False
        '
        '_Check1_0
        '
        Me._Check1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Check1.SetIndex(Me._Check1_0, CType(0, Short))
        Me._Check1_0.Location = New System.Drawing.Point(24, 74)
        Me._Check1_0.Name = "_Check1_0"
        Me._Check1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_0.Size = New System.Drawing.Size(153, 23)
        Me._Check1_0.TabIndex = 7
        Me._Check1_0.Text = "Check1"
        Me._Check1_0.UseVisualStyleBackColor = False
        '
        'cmdSelectall
        '
        Me.cmdSelectall.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectall.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectall.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdSelectall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSelectall.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectall.Location = New System.Drawing.Point(488, 82)
        Me.cmdSelectall.Name = "cmdSelectall"
        Me.cmdSelectall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectall.Size = New System.Drawing.Size(73, 23)
        Me.cmdSelectall.TabIndex = 8
        Me.cmdSelectall.Text = "Select &All"
        Me.cmdSelectall.UseVisualStyleBackColor = False
        '
        'cmdSelectnone
        '
        Me.cmdSelectnone.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectnone.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectnone.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdSelectnone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSelectnone.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectnone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectnone.Location = New System.Drawing.Point(488, 119)
        Me.cmdSelectnone.Name = "cmdSelectnone"
        Me.cmdSelectnone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectnone.Size = New System.Drawing.Size(73, 23)
        Me.cmdSelectnone.TabIndex = 9
        Me.cmdSelectnone.Text = "Select &None"
        Me.cmdSelectnone.UseVisualStyleBackColor = False
        '
        'cmdselectnonecomp
        '
        Me.cmdselectnonecomp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdselectnonecomp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdselectnonecomp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdselectnonecomp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdselectnonecomp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdselectnonecomp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdselectnonecomp.Location = New System.Drawing.Point(488, 193)
        Me.cmdselectnonecomp.Name = "cmdselectnonecomp"
        Me.cmdselectnonecomp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdselectnonecomp.Size = New System.Drawing.Size(73, 23)
        Me.cmdselectnonecomp.TabIndex = 12
        Me.cmdselectnonecomp.Text = "Select N&one"
        Me.cmdselectnonecomp.UseVisualStyleBackColor = False
        '
        'cmdselectallcomp
        '
        Me.cmdselectallcomp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdselectallcomp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdselectallcomp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdselectallcomp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdselectallcomp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdselectallcomp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdselectallcomp.Location = New System.Drawing.Point(488, 156)
        Me.cmdselectallcomp.Name = "cmdselectallcomp"
        Me.cmdselectallcomp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdselectallcomp.Size = New System.Drawing.Size(73, 23)
        Me.cmdselectallcomp.TabIndex = 11
        Me.cmdselectallcomp.Text = "Select A&ll"
        Me.cmdselectallcomp.UseVisualStyleBackColor = False
        '
        '_chkcomp_0
        '
        Me._chkcomp_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkcomp_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkcomp_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkcomp_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkcomp.SetIndex(Me._chkcomp_0, CType(0, Short))
        Me._chkcomp_0.Location = New System.Drawing.Point(24, 149)
        Me._chkcomp_0.Name = "_chkcomp_0"
        Me._chkcomp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkcomp_0.Size = New System.Drawing.Size(153, 23)
        Me._chkcomp_0.TabIndex = 10
        Me._chkcomp_0.Text = "Check2"
        Me._chkcomp_0.UseVisualStyleBackColor = False
        '
        'txtNamesearch
        '
        Me.txtNamesearch.AcceptsReturn = True
        Me.txtNamesearch.BackColor = System.Drawing.SystemColors.Window
        Me.txtNamesearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNamesearch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNamesearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNamesearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNamesearch.Location = New System.Drawing.Point(176, 7)
        Me.txtNamesearch.MaxLength = 0
        Me.txtNamesearch.Name = "txtNamesearch"
        Me.txtNamesearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNamesearch.Size = New System.Drawing.Size(161, 20)
        Me.txtNamesearch.TabIndex = 2
        '
        'msfgMISExportData
        '
        Me.msfgMISExportData.Location = New System.Drawing.Point(216, 256)
        Me.msfgMISExportData.Name = "msfgMISExportData"
        Me.msfgMISExportData.OcxState = CType(resources.GetObject("msfgMISExportData.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgMISExportData.Size = New System.Drawing.Size(33, 17)
        Me.msfgMISExportData.TabIndex = 19
        Me.msfgMISExportData.Visible = False
        '
        '_Lblchkbox_1
        '
        Me._Lblchkbox_1.AutoSize = True
        Me._Lblchkbox_1.BackColor = System.Drawing.SystemColors.Control
        Me._Lblchkbox_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Lblchkbox_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Lblchkbox_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lblchkbox.SetIndex(Me._Lblchkbox_1, CType(1, Short))
        Me._Lblchkbox_1.Location = New System.Drawing.Point(188, 136)
        Me._Lblchkbox_1.Name = "_Lblchkbox_1"
        Me._Lblchkbox_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Lblchkbox_1.Size = New System.Drawing.Size(135, 16)
        Me._Lblchkbox_1.TabIndex = 17
        Me._Lblchkbox_1.Text = "Computation details"
        Me._Lblchkbox_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Lblchkbox_0
        '
        Me._Lblchkbox_0.AutoSize = True
        Me._Lblchkbox_0.BackColor = System.Drawing.SystemColors.Control
        Me._Lblchkbox_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Lblchkbox_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Lblchkbox_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lblchkbox.SetIndex(Me._Lblchkbox_0, CType(0, Short))
        Me._Lblchkbox_0.Location = New System.Drawing.Point(208, 59)
        Me._Lblchkbox_0.Name = "_Lblchkbox_0"
        Me._Lblchkbox_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Lblchkbox_0.Size = New System.Drawing.Size(112, 16)
        Me._Lblchkbox_0.TabIndex = 16
        Me._Lblchkbox_0.Text = "Assessee Details"
        Me._Lblchkbox_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNamesearch
        '
        Me.lblNamesearch.AutoSize = True
        Me.lblNamesearch.BackColor = System.Drawing.Color.Transparent
        Me.lblNamesearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNamesearch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNamesearch.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNamesearch.Location = New System.Drawing.Point(16, 13)
        Me.lblNamesearch.Name = "lblNamesearch"
        Me.lblNamesearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNamesearch.Size = New System.Drawing.Size(154, 16)
        Me.lblNamesearch.TabIndex = 13
        Me.lblNamesearch.Text = "Assessee  Name  Having"
        '
        'lblAssessmentyr
        '
        Me.lblAssessmentyr.AutoSize = True
        Me.lblAssessmentyr.BackColor = System.Drawing.Color.Transparent
        Me.lblAssessmentyr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAssessmentyr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssessmentyr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAssessmentyr.Location = New System.Drawing.Point(352, 13)
        Me.lblAssessmentyr.Name = "lblAssessmentyr"
        Me.lblAssessmentyr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAssessmentyr.Size = New System.Drawing.Size(111, 16)
        Me.lblAssessmentyr.TabIndex = 15
        Me.lblAssessmentyr.Text = "Assessment Year"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(16, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Status"
        '
        'frmMIS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(431, 371)
        Me.Controls.Add(Me.Lst_AssessDetail)
        Me.Controls.Add(Me.Fra_MIS)
        Me.Controls.Add(Me.cmdadop1)
        Me.Controls.Add(Me._Check1_0)
        Me.Controls.Add(Me.cmdSelectall)
        Me.Controls.Add(Me.cmdSelectnone)
        Me.Controls.Add(Me.cmdselectnonecomp)
        Me.Controls.Add(Me.cmdselectallcomp)
        Me.Controls.Add(Me._chkcomp_0)
        Me.Controls.Add(Me.txtNamesearch)
        Me.Controls.Add(Me.msfgMISExportData)
        Me.Controls.Add(Me._Lblchkbox_1)
        Me.Controls.Add(Me._Lblchkbox_0)
        Me.Controls.Add(Me.lblNamesearch)
        Me.Controls.Add(Me.lblAssessmentyr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMIS"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welrezo CA-ERP - MIS report"
        Me.Fra_MIS.ResumeLayout(False)
        Me.Fra_MIS.PerformLayout()
        CType(Me.Pic_satatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Assess_Det, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_compDet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgMISExportData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Check1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lblchkbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkcomp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
