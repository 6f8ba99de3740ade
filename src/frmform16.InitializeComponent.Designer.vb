Partial Class frmform16
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmform16))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line3_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line3_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line2_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line2_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line1_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line1_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.fra16partB = New System.Windows.Forms.Panel
		Me.cmdform16partb = New System.Windows.Forms.Button
		Me._txtemployernam_16B_0 = New System.Windows.Forms.TextBox
		Me._txtemployernam_16B_1 = New System.Windows.Forms.TextBox
		Me._txtemployernam_16B_2 = New System.Windows.Forms.TextBox
		Me.cmdclose16_B = New System.Windows.Forms.Button
		Me._lblemployername_11 = New System.Windows.Forms.Label
		Me._lblemployername_12 = New System.Windows.Forms.Label
		Me._lblemployername_13 = New System.Windows.Forms.Label
		Me._lblemployername_14 = New System.Windows.Forms.Label
		Me.pictooltip = New System.Windows.Forms.PictureBox
		Me.lbltooltip = New System.Windows.Forms.Label
		Me.fraprogress = New System.Windows.Forms.Panel
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label2 = New System.Windows.Forms.Label
		Me.fraacknum = New System.Windows.Forms.Panel
		Me.txtQ1 = New System.Windows.Forms.TextBox
		Me.txtQ2 = New System.Windows.Forms.TextBox
		Me.txtQ3 = New System.Windows.Forms.TextBox
		Me.txtQ4 = New System.Windows.Forms.TextBox
		Me._lblacknum_16 = New System.Windows.Forms.Label
		Me.lblQ1 = New System.Windows.Forms.Label
		Me.lblQ2 = New System.Windows.Forms.Label
		Me.lblQ3 = New System.Windows.Forms.Label
		Me.lblQ4 = New System.Windows.Forms.Label
		Me.fradetail = New System.Windows.Forms.Panel
		Me._txtCIT_0 = New System.Windows.Forms.TextBox
		Me._txtCIT_2 = New System.Windows.Forms.TextBox
		Me._txtCIT_1 = New System.Windows.Forms.TextBox
		Me._txtemployernam_1 = New System.Windows.Forms.TextBox
		Me._txtemployernam_2 = New System.Windows.Forms.TextBox
		Me._txtemployernam_3 = New System.Windows.Forms.TextBox
		Me._txtemployernam_4 = New System.Windows.Forms.TextBox
		Me._txtemployernam_0 = New System.Windows.Forms.TextBox
		Me.cmdform16 = New System.Windows.Forms.Button
		Me.cmdclose = New System.Windows.Forms.Button
		Me.txtform16grid = New System.Windows.Forms.TextBox
		Me._txtemployernam_8 = New System.Windows.Forms.TextBox
		Me._txtemployernam_7 = New System.Windows.Forms.TextBox
		Me._txtemployernam_6 = New System.Windows.Forms.TextBox
		Me._txtemployernam_5 = New System.Windows.Forms.TextBox
		Me.cmbmasterrec = New System.Windows.Forms.ComboBox
		Me.cmdupdate = New System.Windows.Forms.Button
		Me.cmddelete = New System.Windows.Forms.Button
		Me.cmdform16aa = New System.Windows.Forms.Button
		Me.MSFGform16 = New AxwingridCAERPV1.Axwingrid
		Me.LblCITDetails = New System.Windows.Forms.Label
		Me._LblCit_0 = New System.Windows.Forms.Label
		Me._LblCit_1 = New System.Windows.Forms.Label
		Me._LblCit_2 = New System.Windows.Forms.Label
		Me._lblemployername_0 = New System.Windows.Forms.Label
		Me._lblemployername_1 = New System.Windows.Forms.Label
		Me._lblemployername_2 = New System.Windows.Forms.Label
		Me._lblemployername_3 = New System.Windows.Forms.Label
		Me._lblemployername_4 = New System.Windows.Forms.Label
		Me._lblemployername_9 = New System.Windows.Forms.Label
		Me._lblemployername_10 = New System.Windows.Forms.Label
		Me._lblemployername_8 = New System.Windows.Forms.Label
		Me._lblemployername_7 = New System.Windows.Forms.Label
		Me._lblemployername_6 = New System.Windows.Forms.Label
		Me._lblemployername_5 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.LblCit = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Line1 = New LineShapeArray(Me.components)
		Me.Line2 = New LineShapeArray(Me.components)
		Me.Line3 = New LineShapeArray(Me.components)
		Me.lblacknum = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.lblemployername = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.txtCIT = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.txtemployernam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.txtemployernam_16B = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.fra16partB.SuspendLayout()
		CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraprogress.SuspendLayout()
		Me.fraacknum.SuspendLayout()
		Me.fradetail.SuspendLayout()
		CType(Me.MSFGform16, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LblCit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Line2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Line3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblacknum, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblemployername, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtCIT, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtemployernam, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtemployernam_16B, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ShapeContainer2
		'
		Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer2.Name = "ShapeContainer2"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line3_0, Me._Line3_1})
		Me.ShapeContainer2.Size = New System.Drawing.Size(713, 501)
		Me.ShapeContainer2.TabIndex = 50
		Me.ShapeContainer2.TabStop = False
		'
		'_Line3_0
		'
		Me._Line3_0.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line3.SetIndex(Me._Line3_0, CType(0, Short))
		Me._Line3_0.Name = "_Line3_0"
		Me._Line3_0.X1 = 0
		Me._Line3_0.X2 = 766
		Me._Line3_0.Y1 = 48
		Me._Line3_0.Y2 = 48
		'
		'_Line3_1
		'
		Me._Line3_1.BorderColor = System.Drawing.SystemColors.Window
		Me.Line3.SetIndex(Me._Line3_1, CType(1, Short))
		Me._Line3_1.Name = "_Line3_1"
		Me._Line3_1.X1 = 0
		Me._Line3_1.X2 = 766
		Me._Line3_1.Y1 = 49
		Me._Line3_1.Y2 = 49
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line2_1, Me._Line2_0, Me._Line1_1, Me._Line1_0})
		Me.ShapeContainer1.Size = New System.Drawing.Size(289, 45)
		Me.ShapeContainer1.TabIndex = 46
		Me.ShapeContainer1.TabStop = False
		'
		'_Line2_1
		'
		Me._Line2_1.BorderColor = System.Drawing.SystemColors.Window
		Me.Line2.SetIndex(Me._Line2_1, CType(1, Short))
		Me._Line2_1.Name = "_Line2_1"
		Me._Line2_1.X1 = 0
		Me._Line2_1.X2 = 288
		Me._Line2_1.Y1 = 48
		Me._Line2_1.Y2 = 48
		'
		'_Line2_0
		'
		Me._Line2_0.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line2.SetIndex(Me._Line2_0, CType(0, Short))
		Me._Line2_0.Name = "_Line2_0"
		Me._Line2_0.X1 = 0
		Me._Line2_0.X2 = 288
		Me._Line2_0.Y1 = 0
		Me._Line2_0.Y2 = 0
		'
		'_Line1_1
		'
		Me._Line1_1.BorderColor = System.Drawing.SystemColors.Window
		Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
		Me._Line1_1.Name = "_Line1_1"
		Me._Line1_1.X1 = 288
		Me._Line1_1.X2 = 288
		Me._Line1_1.Y1 = 0
		Me._Line1_1.Y2 = 48
		'
		'_Line1_0
		'
		Me._Line1_0.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
		Me._Line1_0.Name = "_Line1_0"
		Me._Line1_0.X1 = 0
		Me._Line1_0.X2 = 0
		Me._Line1_0.Y1 = 0
		Me._Line1_0.Y2 = 48
		'
		'fra16partB
		'
		Me.fra16partB.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
		Me.fra16partB.Controls.Add(Me.cmdform16partb)
		Me.fra16partB.Controls.Add(Me._txtemployernam_16B_0)
		Me.fra16partB.Controls.Add(Me._txtemployernam_16B_1)
		Me.fra16partB.Controls.Add(Me._txtemployernam_16B_2)
		Me.fra16partB.Controls.Add(Me.cmdclose16_B)
		Me.fra16partB.Controls.Add(Me._lblemployername_11)
		Me.fra16partB.Controls.Add(Me._lblemployername_12)
		Me.fra16partB.Controls.Add(Me._lblemployername_13)
		Me.fra16partB.Controls.Add(Me._lblemployername_14)
		Me.fra16partB.Cursor = System.Windows.Forms.Cursors.Default
		Me.fra16partB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fra16partB.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fra16partB.Location = New System.Drawing.Point(0, 0)
		Me.fra16partB.Name = "fra16partB"
		Me.fra16partB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fra16partB.Size = New System.Drawing.Size(465, 253)
		Me.fra16partB.TabIndex = 52
		Me.fra16partB.Text = "Frame1"
		Me.fra16partB.Visible = False
		'
		'cmdform16partb
		'
		Me.cmdform16partb.BackColor = System.Drawing.SystemColors.Control
		Me.cmdform16partb.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdform16partb.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdform16partb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdform16partb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdform16partb.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdform16partb.Location = New System.Drawing.Point(200, 178)
		Me.cmdform16partb.Name = "cmdform16partb"
		Me.cmdform16partb.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdform16partb.Size = New System.Drawing.Size(113, 38)
		Me.cmdform16partb.TabIndex = 56
		Me.cmdform16partb.Text = "&Show"
		Me.cmdform16partb.UseVisualStyleBackColor = False
		'
		'_txtemployernam_16B_0
		'
		Me._txtemployernam_16B_0.AcceptsReturn = True
		Me._txtemployernam_16B_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_16B_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_16B_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_16B_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_16B_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam_16B.SetIndex(Me._txtemployernam_16B_0, CType(0, Short))
		Me._txtemployernam_16B_0.Location = New System.Drawing.Point(184, 56)
		Me._txtemployernam_16B_0.MaxLength = 0
		Me._txtemployernam_16B_0.Name = "_txtemployernam_16B_0"
		Me._txtemployernam_16B_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_16B_0.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_16B_0.TabIndex = 53
		'
		'_txtemployernam_16B_1
		'
		Me._txtemployernam_16B_1.AcceptsReturn = True
		Me._txtemployernam_16B_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_16B_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_16B_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_16B_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_16B_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam_16B.SetIndex(Me._txtemployernam_16B_1, CType(1, Short))
		Me._txtemployernam_16B_1.Location = New System.Drawing.Point(184, 87)
		Me._txtemployernam_16B_1.MaxLength = 0
		Me._txtemployernam_16B_1.Name = "_txtemployernam_16B_1"
		Me._txtemployernam_16B_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_16B_1.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_16B_1.TabIndex = 54
		'
		'_txtemployernam_16B_2
		'
		Me._txtemployernam_16B_2.AcceptsReturn = True
		Me._txtemployernam_16B_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_16B_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_16B_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_16B_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_16B_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam_16B.SetIndex(Me._txtemployernam_16B_2, CType(2, Short))
		Me._txtemployernam_16B_2.Location = New System.Drawing.Point(184, 119)
		Me._txtemployernam_16B_2.MaxLength = 0
		Me._txtemployernam_16B_2.Name = "_txtemployernam_16B_2"
		Me._txtemployernam_16B_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_16B_2.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_16B_2.TabIndex = 55
		'
		'cmdclose16_B
		'
		Me.cmdclose16_B.BackColor = System.Drawing.SystemColors.Control
		Me.cmdclose16_B.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdclose16_B.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdclose16_B.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdclose16_B.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdclose16_B.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdclose16_B.Location = New System.Drawing.Point(344, 178)
		Me.cmdclose16_B.Name = "cmdclose16_B"
		Me.cmdclose16_B.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdclose16_B.Size = New System.Drawing.Size(97, 38)
		Me.cmdclose16_B.TabIndex = 57
		Me.cmdclose16_B.Text = "&Close"
		Me.cmdclose16_B.UseVisualStyleBackColor = False
		'
		'_lblemployername_11
		'
		Me._lblemployername_11.AutoSize = True
		Me._lblemployername_11.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_11, CType(11, Short))
		Me._lblemployername_11.Location = New System.Drawing.Point(24, 22)
		Me._lblemployername_11.Name = "_lblemployername_11"
		Me._lblemployername_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_11.Size = New System.Drawing.Size(319, 16)
		Me._lblemployername_11.TabIndex = 61
		Me._lblemployername_11.Text = "Details of person responsible for deduction of tax"
		'
		'_lblemployername_12
		'
		Me._lblemployername_12.AutoSize = True
		Me._lblemployername_12.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_12, CType(12, Short))
		Me._lblemployername_12.Location = New System.Drawing.Point(24, 56)
		Me._lblemployername_12.Name = "_lblemployername_12"
		Me._lblemployername_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_12.Size = New System.Drawing.Size(42, 16)
		Me._lblemployername_12.TabIndex = 60
		Me._lblemployername_12.Text = "Name"
		'
		'_lblemployername_13
		'
		Me._lblemployername_13.AutoSize = True
		Me._lblemployername_13.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_13, CType(13, Short))
		Me._lblemployername_13.Location = New System.Drawing.Point(24, 87)
		Me._lblemployername_13.Name = "_lblemployername_13"
		Me._lblemployername_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_13.Size = New System.Drawing.Size(92, 16)
		Me._lblemployername_13.TabIndex = 59
		Me._lblemployername_13.Text = "Father's Name"
		'
		'_lblemployername_14
		'
		Me._lblemployername_14.AutoSize = True
		Me._lblemployername_14.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_14, CType(14, Short))
		Me._lblemployername_14.Location = New System.Drawing.Point(24, 119)
		Me._lblemployername_14.Name = "_lblemployername_14"
		Me._lblemployername_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_14.Size = New System.Drawing.Size(76, 16)
		Me._lblemployername_14.TabIndex = 58
		Me._lblemployername_14.Text = "Designation"
		'
		'pictooltip
		'
		Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.pictooltip.Location = New System.Drawing.Point(0, 0)
		Me.pictooltip.Name = "pictooltip"
		Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.pictooltip.Size = New System.Drawing.Size(134, 19)
		Me.pictooltip.TabIndex = 50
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
		Me.lbltooltip.Location = New System.Drawing.Point(-2, 0)
		Me.lbltooltip.Name = "lbltooltip"
		Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltooltip.Size = New System.Drawing.Size(144, 15)
		Me.lbltooltip.TabIndex = 51
		Me.lbltooltip.Text = "Enter the Source Name here"
		Me.lbltooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lbltooltip.Visible = False
		'
		'fraprogress
		'
		Me.fraprogress.BackColor = System.Drawing.SystemColors.Control
		Me.fraprogress.Controls.Add(Me.ProgressBar1)
		Me.fraprogress.Controls.Add(Me.Label2)
		Me.fraprogress.Controls.Add(Me.ShapeContainer1)
		Me.fraprogress.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraprogress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraprogress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraprogress.Location = New System.Drawing.Point(197, 329)
		Me.fraprogress.Name = "fraprogress"
		Me.fraprogress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraprogress.Size = New System.Drawing.Size(289, 45)
		Me.fraprogress.TabIndex = 43
		Me.fraprogress.Visible = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 7)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(273, 23)
		Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
		Me.ProgressBar1.TabIndex = 44
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(88, 30)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(128, 16)
		Me.Label2.TabIndex = 45
		Me.Label2.Text = "Press Esc to Cancel"
		'
		'fraacknum
		'
		Me.fraacknum.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
		Me.fraacknum.Controls.Add(Me.txtQ1)
		Me.fraacknum.Controls.Add(Me.txtQ2)
		Me.fraacknum.Controls.Add(Me.txtQ3)
		Me.fraacknum.Controls.Add(Me.txtQ4)
		Me.fraacknum.Controls.Add(Me._lblacknum_16)
		Me.fraacknum.Controls.Add(Me.lblQ1)
		Me.fraacknum.Controls.Add(Me.lblQ2)
		Me.fraacknum.Controls.Add(Me.lblQ3)
		Me.fraacknum.Controls.Add(Me.lblQ4)
		Me.fraacknum.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraacknum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraacknum.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraacknum.Location = New System.Drawing.Point(302, 220)
		Me.fraacknum.Name = "fraacknum"
		Me.fraacknum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraacknum.Size = New System.Drawing.Size(369, 69)
		Me.fraacknum.TabIndex = 33
		'
		'txtQ1
		'
		Me.txtQ1.AcceptsReturn = True
		Me.txtQ1.BackColor = System.Drawing.SystemColors.Window
		Me.txtQ1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtQ1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtQ1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtQ1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtQ1.Location = New System.Drawing.Point(48, 15)
		Me.txtQ1.MaxLength = 0
		Me.txtQ1.Name = "txtQ1"
		Me.txtQ1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtQ1.Size = New System.Drawing.Size(129, 22)
		Me.txtQ1.TabIndex = 37
		'
		'txtQ2
		'
		Me.txtQ2.AcceptsReturn = True
		Me.txtQ2.BackColor = System.Drawing.SystemColors.Window
		Me.txtQ2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtQ2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtQ2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtQ2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtQ2.Location = New System.Drawing.Point(48, 45)
		Me.txtQ2.MaxLength = 0
		Me.txtQ2.Name = "txtQ2"
		Me.txtQ2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtQ2.Size = New System.Drawing.Size(129, 22)
		Me.txtQ2.TabIndex = 36
		'
		'txtQ3
		'
		Me.txtQ3.AcceptsReturn = True
		Me.txtQ3.BackColor = System.Drawing.SystemColors.Window
		Me.txtQ3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtQ3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtQ3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtQ3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtQ3.Location = New System.Drawing.Point(236, 15)
		Me.txtQ3.MaxLength = 0
		Me.txtQ3.Name = "txtQ3"
		Me.txtQ3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtQ3.Size = New System.Drawing.Size(129, 22)
		Me.txtQ3.TabIndex = 35
		'
		'txtQ4
		'
		Me.txtQ4.AcceptsReturn = True
		Me.txtQ4.BackColor = System.Drawing.SystemColors.Window
		Me.txtQ4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtQ4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtQ4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtQ4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtQ4.Location = New System.Drawing.Point(236, 45)
		Me.txtQ4.MaxLength = 0
		Me.txtQ4.Name = "txtQ4"
		Me.txtQ4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtQ4.Size = New System.Drawing.Size(129, 22)
		Me.txtQ4.TabIndex = 34
		'
		'_lblacknum_16
		'
		Me._lblacknum_16.AutoSize = True
		Me._lblacknum_16.BackColor = System.Drawing.Color.Transparent
		Me._lblacknum_16.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblacknum_16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblacknum_16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblacknum.SetIndex(Me._lblacknum_16, CType(16, Short))
		Me._lblacknum_16.Location = New System.Drawing.Point(24, 0)
		Me._lblacknum_16.Name = "_lblacknum_16"
		Me._lblacknum_16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblacknum_16.Size = New System.Drawing.Size(180, 16)
		Me._lblacknum_16.TabIndex = 42
		Me._lblacknum_16.Text = "Receipt no. of e-TDS return"
		'
		'lblQ1
		'
		Me.lblQ1.AutoSize = True
		Me.lblQ1.BackColor = System.Drawing.Color.Transparent
		Me.lblQ1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQ1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblQ1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblQ1.Location = New System.Drawing.Point(25, 19)
		Me.lblQ1.Name = "lblQ1"
		Me.lblQ1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQ1.Size = New System.Drawing.Size(25, 16)
		Me.lblQ1.TabIndex = 41
		Me.lblQ1.Text = "Q1"
		'
		'lblQ2
		'
		Me.lblQ2.AutoSize = True
		Me.lblQ2.BackColor = System.Drawing.Color.Transparent
		Me.lblQ2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQ2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblQ2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblQ2.Location = New System.Drawing.Point(24, 49)
		Me.lblQ2.Name = "lblQ2"
		Me.lblQ2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQ2.Size = New System.Drawing.Size(25, 16)
		Me.lblQ2.TabIndex = 40
		Me.lblQ2.Text = "Q2"
		'
		'lblQ3
		'
		Me.lblQ3.AutoSize = True
		Me.lblQ3.BackColor = System.Drawing.Color.Transparent
		Me.lblQ3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQ3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblQ3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblQ3.Location = New System.Drawing.Point(212, 19)
		Me.lblQ3.Name = "lblQ3"
		Me.lblQ3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQ3.Size = New System.Drawing.Size(25, 16)
		Me.lblQ3.TabIndex = 39
		Me.lblQ3.Text = "Q3"
		'
		'lblQ4
		'
		Me.lblQ4.AutoSize = True
		Me.lblQ4.BackColor = System.Drawing.Color.Transparent
		Me.lblQ4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQ4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblQ4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblQ4.Location = New System.Drawing.Point(212, 49)
		Me.lblQ4.Name = "lblQ4"
		Me.lblQ4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQ4.Size = New System.Drawing.Size(25, 16)
		Me.lblQ4.TabIndex = 38
		Me.lblQ4.Text = "Q4"
		'
		'fradetail
		'
		Me.fradetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
		Me.fradetail.Controls.Add(Me._txtCIT_0)
		Me.fradetail.Controls.Add(Me._txtCIT_2)
		Me.fradetail.Controls.Add(Me._txtCIT_1)
		Me.fradetail.Controls.Add(Me._txtemployernam_1)
		Me.fradetail.Controls.Add(Me._txtemployernam_2)
		Me.fradetail.Controls.Add(Me._txtemployernam_3)
		Me.fradetail.Controls.Add(Me._txtemployernam_4)
		Me.fradetail.Controls.Add(Me._txtemployernam_0)
		Me.fradetail.Controls.Add(Me.cmdform16)
		Me.fradetail.Controls.Add(Me.cmdclose)
		Me.fradetail.Controls.Add(Me.txtform16grid)
		Me.fradetail.Controls.Add(Me._txtemployernam_8)
		Me.fradetail.Controls.Add(Me._txtemployernam_7)
		Me.fradetail.Controls.Add(Me._txtemployernam_6)
		Me.fradetail.Controls.Add(Me._txtemployernam_5)
		Me.fradetail.Controls.Add(Me.cmbmasterrec)
		Me.fradetail.Controls.Add(Me.cmdupdate)
		Me.fradetail.Controls.Add(Me.cmddelete)
		Me.fradetail.Controls.Add(Me.cmdform16aa)
		Me.fradetail.Controls.Add(Me.MSFGform16)
		Me.fradetail.Controls.Add(Me.LblCITDetails)
		Me.fradetail.Controls.Add(Me._LblCit_0)
		Me.fradetail.Controls.Add(Me._LblCit_1)
		Me.fradetail.Controls.Add(Me._LblCit_2)
		Me.fradetail.Controls.Add(Me._lblemployername_0)
		Me.fradetail.Controls.Add(Me._lblemployername_1)
		Me.fradetail.Controls.Add(Me._lblemployername_2)
		Me.fradetail.Controls.Add(Me._lblemployername_3)
		Me.fradetail.Controls.Add(Me._lblemployername_4)
		Me.fradetail.Controls.Add(Me._lblemployername_9)
		Me.fradetail.Controls.Add(Me._lblemployername_10)
		Me.fradetail.Controls.Add(Me._lblemployername_8)
		Me.fradetail.Controls.Add(Me._lblemployername_7)
		Me.fradetail.Controls.Add(Me._lblemployername_6)
		Me.fradetail.Controls.Add(Me._lblemployername_5)
		Me.fradetail.Controls.Add(Me.Label1)
		Me.fradetail.Controls.Add(Me.ShapeContainer2)
		Me.fradetail.Cursor = System.Windows.Forms.Cursors.Default
		Me.fradetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fradetail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fradetail.Location = New System.Drawing.Point(0, 0)
		Me.fradetail.Name = "fradetail"
		Me.fradetail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fradetail.Size = New System.Drawing.Size(713, 501)
		Me.fradetail.TabIndex = 0
		'
		'_txtCIT_0
		'
		Me._txtCIT_0.AcceptsReturn = True
		Me._txtCIT_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtCIT_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtCIT_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtCIT_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtCIT_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCIT.SetIndex(Me._txtCIT_0, CType(0, Short))
		Me._txtCIT_0.Location = New System.Drawing.Point(120, 282)
		Me._txtCIT_0.MaxLength = 0
		Me._txtCIT_0.Multiline = True
		Me._txtCIT_0.Name = "_txtCIT_0"
		Me._txtCIT_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtCIT_0.Size = New System.Drawing.Size(241, 20)
		Me._txtCIT_0.TabIndex = 6
		'
		'_txtCIT_2
		'
		Me._txtCIT_2.AcceptsReturn = True
		Me._txtCIT_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtCIT_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtCIT_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtCIT_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtCIT_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCIT.SetIndex(Me._txtCIT_2, CType(2, Short))
		Me._txtCIT_2.Location = New System.Drawing.Point(304, 334)
		Me._txtCIT_2.MaxLength = 7
		Me._txtCIT_2.Name = "_txtCIT_2"
		Me._txtCIT_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtCIT_2.Size = New System.Drawing.Size(57, 22)
		Me._txtCIT_2.TabIndex = 8
		'
		'_txtCIT_1
		'
		Me._txtCIT_1.AcceptsReturn = True
		Me._txtCIT_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtCIT_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtCIT_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtCIT_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtCIT_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCIT.SetIndex(Me._txtCIT_1, CType(1, Short))
		Me._txtCIT_1.Location = New System.Drawing.Point(120, 334)
		Me._txtCIT_1.MaxLength = 0
		Me._txtCIT_1.Name = "_txtCIT_1"
		Me._txtCIT_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtCIT_1.Size = New System.Drawing.Size(119, 22)
		Me._txtCIT_1.TabIndex = 7
		'
		'_txtemployernam_1
		'
		Me._txtemployernam_1.AcceptsReturn = True
		Me._txtemployernam_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_1, CType(1, Short))
		Me._txtemployernam_1.Location = New System.Drawing.Point(104, 104)
		Me._txtemployernam_1.MaxLength = 0
		Me._txtemployernam_1.Multiline = True
		Me._txtemployernam_1.Name = "_txtemployernam_1"
		Me._txtemployernam_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_1.Size = New System.Drawing.Size(185, 20)
		Me._txtemployernam_1.TabIndex = 2
		'
		'_txtemployernam_2
		'
		Me._txtemployernam_2.AcceptsReturn = True
		Me._txtemployernam_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_2, CType(2, Short))
		Me._txtemployernam_2.Location = New System.Drawing.Point(104, 163)
		Me._txtemployernam_2.MaxLength = 12
		Me._txtemployernam_2.Name = "_txtemployernam_2"
		Me._txtemployernam_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_2.Size = New System.Drawing.Size(185, 22)
		Me._txtemployernam_2.TabIndex = 3
		'
		'_txtemployernam_3
		'
		Me._txtemployernam_3.AcceptsReturn = True
		Me._txtemployernam_3.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_3, CType(3, Short))
		Me._txtemployernam_3.Location = New System.Drawing.Point(104, 193)
		Me._txtemployernam_3.MaxLength = 12
		Me._txtemployernam_3.Name = "_txtemployernam_3"
		Me._txtemployernam_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_3.Size = New System.Drawing.Size(185, 22)
		Me._txtemployernam_3.TabIndex = 4
		'
		'_txtemployernam_4
		'
		Me._txtemployernam_4.AcceptsReturn = True
		Me._txtemployernam_4.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_4, CType(4, Short))
		Me._txtemployernam_4.Location = New System.Drawing.Point(104, 223)
		Me._txtemployernam_4.MaxLength = 0
		Me._txtemployernam_4.Name = "_txtemployernam_4"
		Me._txtemployernam_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_4.Size = New System.Drawing.Size(185, 22)
		Me._txtemployernam_4.TabIndex = 5
		'
		'_txtemployernam_0
		'
		Me._txtemployernam_0.AcceptsReturn = True
		Me._txtemployernam_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_0, CType(0, Short))
		Me._txtemployernam_0.Location = New System.Drawing.Point(104, 74)
		Me._txtemployernam_0.MaxLength = 0
		Me._txtemployernam_0.Name = "_txtemployernam_0"
		Me._txtemployernam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_0.Size = New System.Drawing.Size(185, 22)
		Me._txtemployernam_0.TabIndex = 1
		'
		'cmdform16
		'
		Me.cmdform16.BackColor = System.Drawing.SystemColors.Control
		Me.cmdform16.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdform16.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdform16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdform16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdform16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdform16.Location = New System.Drawing.Point(424, 433)
		Me.cmdform16.Name = "cmdform16"
		Me.cmdform16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdform16.Size = New System.Drawing.Size(113, 31)
		Me.cmdform16.TabIndex = 14
		Me.cmdform16.Text = "&Show Form 16"
		Me.cmdform16.UseVisualStyleBackColor = False
		'
		'cmdclose
		'
		Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdclose.Location = New System.Drawing.Point(572, 433)
		Me.cmdclose.Name = "cmdclose"
		Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdclose.Size = New System.Drawing.Size(97, 31)
		Me.cmdclose.TabIndex = 16
		Me.cmdclose.Text = "&Close"
		Me.cmdclose.UseVisualStyleBackColor = False
		'
		'txtform16grid
		'
		Me.txtform16grid.AcceptsReturn = True
		Me.txtform16grid.BackColor = System.Drawing.SystemColors.Window
		Me.txtform16grid.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtform16grid.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtform16grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtform16grid.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.txtform16grid.Location = New System.Drawing.Point(56, 434)
		Me.txtform16grid.MaxLength = 0
		Me.txtform16grid.Name = "txtform16grid"
		Me.txtform16grid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtform16grid.Size = New System.Drawing.Size(25, 15)
		Me.txtform16grid.TabIndex = 20
		Me.txtform16grid.Visible = False
		'
		'_txtemployernam_8
		'
		Me._txtemployernam_8.AcceptsReturn = True
		Me._txtemployernam_8.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_8, CType(8, Short))
		Me._txtemployernam_8.Location = New System.Drawing.Point(480, 191)
		Me._txtemployernam_8.MaxLength = 0
		Me._txtemployernam_8.Name = "_txtemployernam_8"
		Me._txtemployernam_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_8.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_8.TabIndex = 12
		'
		'_txtemployernam_7
		'
		Me._txtemployernam_7.AcceptsReturn = True
		Me._txtemployernam_7.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_7, CType(7, Short))
		Me._txtemployernam_7.Location = New System.Drawing.Point(480, 162)
		Me._txtemployernam_7.MaxLength = 0
		Me._txtemployernam_7.Name = "_txtemployernam_7"
		Me._txtemployernam_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_7.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_7.TabIndex = 11
		'
		'_txtemployernam_6
		'
		Me._txtemployernam_6.AcceptsReturn = True
		Me._txtemployernam_6.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_6, CType(6, Short))
		Me._txtemployernam_6.Location = New System.Drawing.Point(480, 132)
		Me._txtemployernam_6.MaxLength = 0
		Me._txtemployernam_6.Name = "_txtemployernam_6"
		Me._txtemployernam_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_6.Size = New System.Drawing.Size(189, 22)
		Me._txtemployernam_6.TabIndex = 10
		'
		'_txtemployernam_5
		'
		Me._txtemployernam_5.AcceptsReturn = True
		Me._txtemployernam_5.BackColor = System.Drawing.SystemColors.Window
		Me._txtemployernam_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._txtemployernam_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtemployernam_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtemployernam_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtemployernam.SetIndex(Me._txtemployernam_5, CType(5, Short))
		Me._txtemployernam_5.Location = New System.Drawing.Point(480, 74)
		Me._txtemployernam_5.MaxLength = 0
		Me._txtemployernam_5.Multiline = True
		Me._txtemployernam_5.Name = "_txtemployernam_5"
		Me._txtemployernam_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtemployernam_5.Size = New System.Drawing.Size(189, 20)
		Me._txtemployernam_5.TabIndex = 9
		'
		'cmbmasterrec
		'
		Me.cmbmasterrec.BackColor = System.Drawing.SystemColors.Window
		Me.cmbmasterrec.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbmasterrec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbmasterrec.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbmasterrec.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbmasterrec.Location = New System.Drawing.Point(136, 9)
		Me.cmbmasterrec.Name = "cmbmasterrec"
		Me.cmbmasterrec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbmasterrec.Size = New System.Drawing.Size(152, 24)
		Me.cmbmasterrec.TabIndex = 17
		'
		'cmdupdate
		'
		Me.cmdupdate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdupdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdupdate.Enabled = False
		Me.cmdupdate.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdupdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdupdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdupdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdupdate.Location = New System.Drawing.Point(328, 5)
		Me.cmdupdate.Name = "cmdupdate"
		Me.cmdupdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdupdate.Size = New System.Drawing.Size(137, 31)
		Me.cmdupdate.TabIndex = 18
		Me.cmdupdate.Text = "Update master record"
		Me.cmdupdate.UseVisualStyleBackColor = False
		'
		'cmddelete
		'
		Me.cmddelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmddelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmddelete.Enabled = False
		Me.cmddelete.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmddelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmddelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmddelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmddelete.Location = New System.Drawing.Point(532, 5)
		Me.cmddelete.Name = "cmddelete"
		Me.cmddelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmddelete.Size = New System.Drawing.Size(137, 31)
		Me.cmddelete.TabIndex = 19
		Me.cmddelete.Text = "Delete current master record"
		Me.cmddelete.UseVisualStyleBackColor = False
		'
		'cmdform16aa
		'
		Me.cmdform16aa.BackColor = System.Drawing.SystemColors.Control
		Me.cmdform16aa.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdform16aa.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdform16aa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdform16aa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdform16aa.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdform16aa.Location = New System.Drawing.Point(424, 434)
		Me.cmdform16aa.Name = "cmdform16aa"
		Me.cmdform16aa.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdform16aa.Size = New System.Drawing.Size(113, 31)
		Me.cmdform16aa.TabIndex = 15
		Me.cmdform16aa.Text = "&Show Form 16AA"
		Me.cmdform16aa.UseVisualStyleBackColor = False
		Me.cmdform16aa.Visible = False
		'
		'MSFGform16
		'
		Me.MSFGform16.Location = New System.Drawing.Point(19, 317)
		Me.MSFGform16.Name = "MSFGform16"
		Me.MSFGform16.OcxState = CType(resources.GetObject("MSFGform16.OcxState"), System.Windows.Forms.AxHost.State)
		Me.MSFGform16.Size = New System.Drawing.Size(668, 139)
		Me.MSFGform16.TabIndex = 13
		'
		'LblCITDetails
		'
		Me.LblCITDetails.BackColor = System.Drawing.Color.Transparent
		Me.LblCITDetails.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblCITDetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblCITDetails.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.LblCITDetails.Location = New System.Drawing.Point(16, 253)
		Me.LblCITDetails.Name = "LblCITDetails"
		Me.LblCITDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblCITDetails.Size = New System.Drawing.Size(81, 16)
		Me.LblCITDetails.TabIndex = 49
		Me.LblCITDetails.Text = "CIT Details"
		'
		'_LblCit_0
		'
		Me._LblCit_0.AutoSize = True
		Me._LblCit_0.BackColor = System.Drawing.Color.Transparent
		Me._LblCit_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblCit_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblCit_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.LblCit.SetIndex(Me._LblCit_0, CType(0, Short))
		Me._LblCit_0.Location = New System.Drawing.Point(16, 282)
		Me._LblCit_0.Name = "_LblCit_0"
		Me._LblCit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblCit_0.Size = New System.Drawing.Size(56, 16)
		Me._LblCit_0.TabIndex = 48
		Me._LblCit_0.Text = "Address"
		'
		'_LblCit_1
		'
		Me._LblCit_1.BackColor = System.Drawing.Color.Transparent
		Me._LblCit_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblCit_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblCit_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.LblCit.SetIndex(Me._LblCit_1, CType(1, Short))
		Me._LblCit_1.Location = New System.Drawing.Point(16, 342)
		Me._LblCit_1.Name = "_LblCit_1"
		Me._LblCit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblCit_1.Size = New System.Drawing.Size(25, 16)
		Me._LblCit_1.TabIndex = 47
		Me._LblCit_1.Text = "City"
		'
		'_LblCit_2
		'
		Me._LblCit_2.AutoSize = True
		Me._LblCit_2.BackColor = System.Drawing.Color.Transparent
		Me._LblCit_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblCit_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblCit_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.LblCit.SetIndex(Me._LblCit_2, CType(2, Short))
		Me._LblCit_2.Location = New System.Drawing.Point(248, 343)
		Me._LblCit_2.Name = "_LblCit_2"
		Me._LblCit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblCit_2.Size = New System.Drawing.Size(29, 16)
		Me._LblCit_2.TabIndex = 46
		Me._LblCit_2.Text = "PIN"
		'
		'_lblemployername_0
		'
		Me._lblemployername_0.AutoSize = True
		Me._lblemployername_0.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_0, CType(0, Short))
		Me._lblemployername_0.Location = New System.Drawing.Point(19, 78)
		Me._lblemployername_0.Name = "_lblemployername_0"
		Me._lblemployername_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_0.Size = New System.Drawing.Size(42, 16)
		Me._lblemployername_0.TabIndex = 32
		Me._lblemployername_0.Text = "Name"
		'
		'_lblemployername_1
		'
		Me._lblemployername_1.AutoSize = True
		Me._lblemployername_1.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_1, CType(1, Short))
		Me._lblemployername_1.Location = New System.Drawing.Point(19, 104)
		Me._lblemployername_1.Name = "_lblemployername_1"
		Me._lblemployername_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_1.Size = New System.Drawing.Size(56, 16)
		Me._lblemployername_1.TabIndex = 31
		Me._lblemployername_1.Text = "Address"
		'
		'_lblemployername_2
		'
		Me._lblemployername_2.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_2, CType(2, Short))
		Me._lblemployername_2.Location = New System.Drawing.Point(19, 167)
		Me._lblemployername_2.Name = "_lblemployername_2"
		Me._lblemployername_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_2.Size = New System.Drawing.Size(33, 16)
		Me._lblemployername_2.TabIndex = 30
		Me._lblemployername_2.Text = "TAN"
		'
		'_lblemployername_3
		'
		Me._lblemployername_3.AutoSize = True
		Me._lblemployername_3.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_3, CType(3, Short))
		Me._lblemployername_3.Location = New System.Drawing.Point(19, 197)
		Me._lblemployername_3.Name = "_lblemployername_3"
		Me._lblemployername_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_3.Size = New System.Drawing.Size(34, 16)
		Me._lblemployername_3.TabIndex = 29
		Me._lblemployername_3.Text = "PAN"
		'
		'_lblemployername_4
		'
		Me._lblemployername_4.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_4, CType(4, Short))
		Me._lblemployername_4.Location = New System.Drawing.Point(19, 227)
		Me._lblemployername_4.Name = "_lblemployername_4"
		Me._lblemployername_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_4.Size = New System.Drawing.Size(73, 16)
		Me._lblemployername_4.TabIndex = 28
		Me._lblemployername_4.Text = "TDS Circle"
		'
		'_lblemployername_9
		'
		Me._lblemployername_9.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_9, CType(9, Short))
		Me._lblemployername_9.Location = New System.Drawing.Point(19, 52)
		Me._lblemployername_9.Name = "_lblemployername_9"
		Me._lblemployername_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_9.Size = New System.Drawing.Size(129, 16)
		Me._lblemployername_9.TabIndex = 27
		Me._lblemployername_9.Text = "Employers details"
		'
		'_lblemployername_10
		'
		Me._lblemployername_10.AutoSize = True
		Me._lblemployername_10.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_10, CType(10, Short))
		Me._lblemployername_10.Location = New System.Drawing.Point(328, 195)
		Me._lblemployername_10.Name = "_lblemployername_10"
		Me._lblemployername_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_10.Size = New System.Drawing.Size(76, 16)
		Me._lblemployername_10.TabIndex = 26
		Me._lblemployername_10.Text = "Designation"
		'
		'_lblemployername_8
		'
		Me._lblemployername_8.AutoSize = True
		Me._lblemployername_8.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_8, CType(8, Short))
		Me._lblemployername_8.Location = New System.Drawing.Point(328, 165)
		Me._lblemployername_8.Name = "_lblemployername_8"
		Me._lblemployername_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_8.Size = New System.Drawing.Size(92, 16)
		Me._lblemployername_8.TabIndex = 25
		Me._lblemployername_8.Text = "Father's Name"
		'
		'_lblemployername_7
		'
		Me._lblemployername_7.AutoSize = True
		Me._lblemployername_7.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_7, CType(7, Short))
		Me._lblemployername_7.Location = New System.Drawing.Point(328, 136)
		Me._lblemployername_7.Name = "_lblemployername_7"
		Me._lblemployername_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_7.Size = New System.Drawing.Size(42, 16)
		Me._lblemployername_7.TabIndex = 24
		Me._lblemployername_7.Text = "Name"
		'
		'_lblemployername_6
		'
		Me._lblemployername_6.AutoSize = True
		Me._lblemployername_6.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_6, CType(6, Short))
		Me._lblemployername_6.Location = New System.Drawing.Point(328, 102)
		Me._lblemployername_6.Name = "_lblemployername_6"
		Me._lblemployername_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_6.Size = New System.Drawing.Size(319, 16)
		Me._lblemployername_6.TabIndex = 23
		Me._lblemployername_6.Text = "Details of person responsible for deduction of tax"
		'
		'_lblemployername_5
		'
		Me._lblemployername_5.AutoSize = True
		Me._lblemployername_5.BackColor = System.Drawing.Color.Transparent
		Me._lblemployername_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblemployername_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblemployername_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblemployername.SetIndex(Me._lblemployername_5, CType(5, Short))
		Me._lblemployername_5.Location = New System.Drawing.Point(328, 78)
		Me._lblemployername_5.Name = "_lblemployername_5"
		Me._lblemployername_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblemployername_5.Size = New System.Drawing.Size(152, 16)
		Me._lblemployername_5.TabIndex = 22
		Me._lblemployername_5.Text = "Designation of Employee"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(19, 6)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(162, 16)
		Me.Label1.TabIndex = 21
		Me.Label1.Text = "Select from master record:"
		'
		'frmform16
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(707, 472)
		Me.Controls.Add(Me.fra16partB)
		Me.Controls.Add(Me.pictooltip)
		Me.Controls.Add(Me.lbltooltip)
		Me.Controls.Add(Me.fraprogress)
		Me.Controls.Add(Me.fraacknum)
		Me.Controls.Add(Me.fradetail)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(43, 81)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmform16"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Tax Computation - Form No. 16"
		Me.fra16partB.ResumeLayout(False)
		Me.fra16partB.PerformLayout()
		CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraprogress.ResumeLayout(False)
		Me.fraprogress.PerformLayout()
		Me.fraacknum.ResumeLayout(False)
		Me.fraacknum.PerformLayout()
		Me.fradetail.ResumeLayout(False)
		Me.fradetail.PerformLayout()
		CType(Me.MSFGform16, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LblCit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Line2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Line3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblacknum, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblemployername, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtCIT, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtemployernam, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtemployernam_16B, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
