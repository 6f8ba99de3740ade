Partial Class frmchallan0021
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmchallan0021))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picselfasttaxhelp = New System.Windows.Forms.PictureBox
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Line2_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line1_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line2_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line1_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.msfgtemp = New AxwingridCAERPV1.Axwingrid
        Me.fraprogress = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.fradetail = New System.Windows.Forms.Panel
        Me.lblArea = New System.Windows.Forms.Label
        Me.txtArea = New System.Windows.Forms.TextBox
        Me.txtfee = New System.Windows.Forms.TextBox
        Me.croptword = New System.Windows.Forms.RadioButton
        Me.croptdefault = New System.Windows.Forms.RadioButton
        Me.cmbastyear = New System.Windows.Forms.ComboBox
        Me.txtSc = New System.Windows.Forms.TextBox
        Me._txtname_2 = New System.Windows.Forms.TextBox
        Me.cmbpaidin = New System.Windows.Forms.ComboBox
        Me.txtdated = New System.Windows.Forms.TextBox
        Me.cmbdrawnon = New System.Windows.Forms.ComboBox
        Me.txtpaymentdate = New System.Windows.Forms.TextBox
        Me._txtname_3 = New System.Windows.Forms.TextBox
        Me._txtname_5 = New System.Windows.Forms.TextBox
        Me.txtinterest = New System.Windows.Forms.TextBox
        Me.txttax = New System.Windows.Forms.TextBox
        Me.txttotal = New System.Windows.Forms.TextBox
        Me._txtname_8 = New System.Windows.Forms.TextBox
        Me._txtname_0 = New System.Windows.Forms.TextBox
        Me._txtname_1 = New System.Windows.Forms.TextBox
        Me._txtname_7 = New System.Windows.Forms.TextBox
        Me._txtname_6 = New System.Windows.Forms.TextBox
        Me.cmdchallan = New System.Windows.Forms.Button
        Me.cmdclose = New System.Windows.Forms.Button
        Me.Cmdchalancolr = New System.Windows.Forms.Button
        Me.lblnote = New System.Windows.Forms.Label
        Me._Label1_18 = New System.Windows.Forms.Label
        Me._Label1_17 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_9 = New System.Windows.Forms.Label
        Me._Label1_11 = New System.Windows.Forms.Label
        Me._Label1_10 = New System.Windows.Forms.Label
        Me._Label1_12 = New System.Windows.Forms.Label
        Me._Label1_15 = New System.Windows.Forms.Label
        Me._Label1_14 = New System.Windows.Forms.Label
        Me._Label1_13 = New System.Windows.Forms.Label
        Me._Label1_7 = New System.Windows.Forms.Label
        Me._Label1_8 = New System.Windows.Forms.Label
        Me._lblstar_0 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label1_3 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._lblstar_1 = New System.Windows.Forms.Label
        Me._Label1_5 = New System.Windows.Forms.Label
        Me._Label1_6 = New System.Windows.Forms.Label
        Me._Label1_4 = New System.Windows.Forms.Label
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Me._Label1_16 = New System.Windows.Forms.Label
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Line1 = New LineShapeArray(Me.components)
        Me.Line2 = New LineShapeArray(Me.components)
        Me.lblstar = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.txtname = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.lbl_paychlln1 = New System.Windows.Forms.Label
        Me.lbl_paychlln2 = New System.Windows.Forms.Label
        CType(Me.picselfasttaxhelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraprogress.SuspendLayout()
        Me.fradetail.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblstar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtname, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picselfasttaxhelp
        '
        Me.picselfasttaxhelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picselfasttaxhelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picselfasttaxhelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picselfasttaxhelp.ForeColor = System.Drawing.Color.White
        Me.picselfasttaxhelp.Location = New System.Drawing.Point(104, 186)
        Me.picselfasttaxhelp.Name = "picselfasttaxhelp"
        Me.picselfasttaxhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picselfasttaxhelp.Size = New System.Drawing.Size(18, 20)
        Me.picselfasttaxhelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picselfasttaxhelp.TabIndex = 48
        Me.picselfasttaxhelp.TabStop = False
        Me.picselfasttaxhelp.Tag = "SPL_BUSINESS"
        Me.ToolTip1.SetToolTip(Me.picselfasttaxhelp, "Show Help")
        Me.picselfasttaxhelp.Visible = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line2_1, Me._Line1_1, Me._Line2_0, Me._Line1_0})
        Me.ShapeContainer1.Size = New System.Drawing.Size(287, 49)
        Me.ShapeContainer1.TabIndex = 35
        Me.ShapeContainer1.TabStop = False
        '
        '_Line2_1
        '
        Me._Line2_1.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line2.SetIndex(Me._Line2_1, CType(1, Short))
        Me._Line2_1.Name = "_Line2_1"
        Me._Line2_1.X1 = 286
        Me._Line2_1.X2 = 286
        Me._Line2_1.Y1 = 0
        Me._Line2_1.Y2 = 56
        '
        '_Line1_1
        '
        Me._Line1_1.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.X1 = 0
        Me._Line1_1.X2 = 286
        Me._Line1_1.Y1 = 52
        Me._Line1_1.Y2 = 52
        '
        '_Line2_0
        '
        Me._Line2_0.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line2.SetIndex(Me._Line2_0, CType(0, Short))
        Me._Line2_0.Name = "_Line2_0"
        Me._Line2_0.X1 = 0
        Me._Line2_0.X2 = 0
        Me._Line2_0.Y1 = 0
        Me._Line2_0.Y2 = 56
        '
        '_Line1_0
        '
        Me._Line1_0.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.X1 = 0
        Me._Line1_0.X2 = 286
        Me._Line1_0.Y1 = 0
        Me._Line1_0.Y2 = 0
        '
        'msfgtemp
        '
        Me.msfgtemp.Location = New System.Drawing.Point(285, 374)
        Me.msfgtemp.Name = "msfgtemp"
        Me.msfgtemp.OcxState = CType(resources.GetObject("msfgtemp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgtemp.Size = New System.Drawing.Size(33, 22)
        Me.msfgtemp.TabIndex = 47
        Me.msfgtemp.Visible = False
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
        Me.fraprogress.Location = New System.Drawing.Point(632, 74)
        Me.fraprogress.Name = "fraprogress"
        Me.fraprogress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraprogress.Size = New System.Drawing.Size(287, 49)
        Me.fraprogress.TabIndex = 31
        Me.fraprogress.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 6)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(273, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(96, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Press Esc to Cancel"
        '
        'fradetail
        '
        Me.fradetail.BackColor = System.Drawing.Color.DarkGray
        Me.fradetail.Controls.Add(Me.lblArea)
        Me.fradetail.Controls.Add(Me.txtArea)
        Me.fradetail.Controls.Add(Me.txtfee)
        Me.fradetail.Controls.Add(Me.picselfasttaxhelp)
        Me.fradetail.Controls.Add(Me.croptword)
        Me.fradetail.Controls.Add(Me.croptdefault)
        Me.fradetail.Controls.Add(Me.cmbastyear)
        Me.fradetail.Controls.Add(Me.txtSc)
        Me.fradetail.Controls.Add(Me._txtname_2)
        Me.fradetail.Controls.Add(Me.cmbpaidin)
        Me.fradetail.Controls.Add(Me.txtdated)
        Me.fradetail.Controls.Add(Me.cmbdrawnon)
        Me.fradetail.Controls.Add(Me.txtpaymentdate)
        Me.fradetail.Controls.Add(Me._txtname_3)
        Me.fradetail.Controls.Add(Me._txtname_5)
        Me.fradetail.Controls.Add(Me.txtinterest)
        Me.fradetail.Controls.Add(Me.txttax)
        Me.fradetail.Controls.Add(Me.txttotal)
        Me.fradetail.Controls.Add(Me._txtname_8)
        Me.fradetail.Controls.Add(Me._txtname_0)
        Me.fradetail.Controls.Add(Me._txtname_1)
        Me.fradetail.Controls.Add(Me._txtname_7)
        Me.fradetail.Controls.Add(Me._txtname_6)
        Me.fradetail.Controls.Add(Me.cmdchallan)
        Me.fradetail.Controls.Add(Me.cmdclose)
        Me.fradetail.Controls.Add(Me.Cmdchalancolr)
        Me.fradetail.Controls.Add(Me.lblnote)
        Me.fradetail.Controls.Add(Me._Label1_18)
        Me.fradetail.Controls.Add(Me._Label1_17)
        Me.fradetail.Controls.Add(Me._Label1_2)
        Me.fradetail.Controls.Add(Me._Label1_9)
        Me.fradetail.Controls.Add(Me._Label1_11)
        Me.fradetail.Controls.Add(Me._Label1_10)
        Me.fradetail.Controls.Add(Me._Label1_12)
        Me.fradetail.Controls.Add(Me._Label1_15)
        Me.fradetail.Controls.Add(Me._Label1_14)
        Me.fradetail.Controls.Add(Me._Label1_13)
        Me.fradetail.Controls.Add(Me._Label1_7)
        Me.fradetail.Controls.Add(Me._Label1_8)
        Me.fradetail.Controls.Add(Me._lblstar_0)
        Me.fradetail.Controls.Add(Me._Label1_0)
        Me.fradetail.Controls.Add(Me._Label1_3)
        Me.fradetail.Controls.Add(Me._Label1_1)
        Me.fradetail.Controls.Add(Me._lblstar_1)
        Me.fradetail.Controls.Add(Me._Label1_5)
        Me.fradetail.Controls.Add(Me._Label1_6)
        Me.fradetail.Controls.Add(Me._Label1_4)
        Me.fradetail.Controls.Add(Me.ShapeContainer2)
        Me.fradetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.fradetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fradetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fradetail.Location = New System.Drawing.Point(0, 0)
        Me.fradetail.Name = "fradetail"
        Me.fradetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fradetail.Size = New System.Drawing.Size(663, 417)
        Me.fradetail.TabIndex = 19
        '
        'lblArea
        '
        Me.lblArea.AutoSize = True
        Me.lblArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArea.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblArea.Location = New System.Drawing.Point(14, 87)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArea.Size = New System.Drawing.Size(92, 16)
        Me.lblArea.TabIndex = 58
        Me.lblArea.Text = "Area / Locality"
        '
        'txtArea
        '
        Me.txtArea.AcceptsReturn = True
        Me.txtArea.BackColor = System.Drawing.Color.White
        Me.txtArea.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtArea.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtArea.Enabled = False
        Me.txtArea.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtArea.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArea.Location = New System.Drawing.Point(104, 86)
        Me.txtArea.MaxLength = 50
        Me.txtArea.Name = "txtArea"
        Me.txtArea.ReadOnly = True
        Me.txtArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtArea.Size = New System.Drawing.Size(185, 22)
        Me.txtArea.TabIndex = 58
        '
        'txtfee
        '
        Me.txtfee.AcceptsReturn = True
        Me.txtfee.BackColor = System.Drawing.SystemColors.Window
        Me.txtfee.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtfee.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtfee.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfee.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtfee.Location = New System.Drawing.Point(104, 245)
        Me.txtfee.MaxLength = 12
        Me.txtfee.Name = "txtfee"
        Me.txtfee.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtfee.Size = New System.Drawing.Size(185, 22)
        Me.txtfee.TabIndex = 5
        '
        'croptword
        '
        Me.croptword.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.croptword.Cursor = System.Windows.Forms.Cursors.Default
        Me.croptword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.croptword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.croptword.Location = New System.Drawing.Point(320, 312)
        Me.croptword.Name = "croptword"
        Me.croptword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.croptword.Size = New System.Drawing.Size(57, 23)
        Me.croptword.TabIndex = 46
        Me.croptword.TabStop = True
        Me.croptword.Text = "Word"
        Me.croptword.UseVisualStyleBackColor = False
        Me.croptword.Visible = False
        '
        'croptdefault
        '
        Me.croptdefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.croptdefault.Checked = True
        Me.croptdefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.croptdefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.croptdefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.croptdefault.Location = New System.Drawing.Point(320, 334)
        Me.croptdefault.Name = "croptdefault"
        Me.croptdefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.croptdefault.Size = New System.Drawing.Size(57, 16)
        Me.croptdefault.TabIndex = 45
        Me.croptdefault.TabStop = True
        Me.croptdefault.Text = "Default"
        Me.croptdefault.UseVisualStyleBackColor = False
        Me.croptdefault.Visible = False
        '
        'cmbastyear
        '
        Me.cmbastyear.BackColor = System.Drawing.SystemColors.Window
        Me.cmbastyear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbastyear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbastyear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbastyear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbastyear.Location = New System.Drawing.Point(104, 349)
        Me.cmbastyear.Name = "cmbastyear"
        Me.cmbastyear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbastyear.Size = New System.Drawing.Size(185, 24)
        Me.cmbastyear.TabIndex = 14
        '
        'txtSc
        '
        Me.txtSc.AcceptsReturn = True
        Me.txtSc.BackColor = System.Drawing.SystemColors.Window
        Me.txtSc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSc.Location = New System.Drawing.Point(104, 282)
        Me.txtSc.MaxLength = 12
        Me.txtSc.Name = "txtSc"
        Me.txtSc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSc.Size = New System.Drawing.Size(185, 22)
        Me.txtSc.TabIndex = 6
        '
        '_txtname_2
        '
        Me._txtname_2.AcceptsReturn = True
        Me._txtname_2.BackColor = System.Drawing.Color.White
        Me._txtname_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_2, CType(2, Short))
        Me._txtname_2.Location = New System.Drawing.Point(104, 124)
        Me._txtname_2.MaxLength = 40
        Me._txtname_2.Name = "_txtname_2"
        Me._txtname_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_2.Size = New System.Drawing.Size(185, 22)
        Me._txtname_2.TabIndex = 1
        '
        'cmbpaidin
        '
        Me.cmbpaidin.BackColor = System.Drawing.SystemColors.Window
        Me.cmbpaidin.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbpaidin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbpaidin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbpaidin.Items.AddRange(New Object() {"Cash", "Cheque No: ", "A/c No: "})
        Me.cmbpaidin.Location = New System.Drawing.Point(416, 163)
        Me.cmbpaidin.Name = "cmbpaidin"
        Me.cmbpaidin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbpaidin.Size = New System.Drawing.Size(185, 24)
        Me.cmbpaidin.TabIndex = 10
        Me.cmbpaidin.Text = "Cash"
        '
        'txtdated
        '
        Me.txtdated.AcceptsReturn = True
        Me.txtdated.BackColor = System.Drawing.SystemColors.Window
        Me.txtdated.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtdated.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdated.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdated.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdated.Location = New System.Drawing.Point(416, 201)
        Me.txtdated.MaxLength = 0
        Me.txtdated.Name = "txtdated"
        Me.txtdated.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdated.Size = New System.Drawing.Size(185, 22)
        Me.txtdated.TabIndex = 11
        '
        'cmbdrawnon
        '
        Me.cmbdrawnon.BackColor = System.Drawing.SystemColors.Window
        Me.cmbdrawnon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbdrawnon.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbdrawnon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbdrawnon.Location = New System.Drawing.Point(416, 238)
        Me.cmbdrawnon.Name = "cmbdrawnon"
        Me.cmbdrawnon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbdrawnon.Size = New System.Drawing.Size(185, 24)
        Me.cmbdrawnon.TabIndex = 12
        Me.cmbdrawnon.Text = "RBI"
        '
        'txtpaymentdate
        '
        Me.txtpaymentdate.AcceptsReturn = True
        Me.txtpaymentdate.BackColor = System.Drawing.SystemColors.Window
        Me.txtpaymentdate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpaymentdate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtpaymentdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpaymentdate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpaymentdate.Location = New System.Drawing.Point(416, 275)
        Me.txtpaymentdate.MaxLength = 0
        Me.txtpaymentdate.Name = "txtpaymentdate"
        Me.txtpaymentdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtpaymentdate.Size = New System.Drawing.Size(185, 22)
        Me.txtpaymentdate.TabIndex = 13
        '
        '_txtname_3
        '
        Me._txtname_3.AcceptsReturn = True
        Me._txtname_3.BackColor = System.Drawing.Color.White
        Me._txtname_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_3.ForeColor = System.Drawing.SystemColors.MenuText
        Me.txtname.SetIndex(Me._txtname_3, CType(3, Short))
        Me._txtname_3.Location = New System.Drawing.Point(104, 155)
        Me._txtname_3.MaxLength = 7
        Me._txtname_3.Name = "_txtname_3"
        Me._txtname_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_3.Size = New System.Drawing.Size(185, 22)
        Me._txtname_3.TabIndex = 2
        '
        '_txtname_5
        '
        Me._txtname_5.AcceptsReturn = True
        Me._txtname_5.BackColor = System.Drawing.Color.White
        Me._txtname_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_5, CType(5, Short))
        Me._txtname_5.Location = New System.Drawing.Point(416, 119)
        Me._txtname_5.MaxLength = 0
        Me._txtname_5.Name = "_txtname_5"
        Me._txtname_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_5.Size = New System.Drawing.Size(185, 22)
        Me._txtname_5.TabIndex = 9
        '
        'txtinterest
        '
        Me.txtinterest.AcceptsReturn = True
        Me.txtinterest.BackColor = System.Drawing.SystemColors.Window
        Me.txtinterest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtinterest.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtinterest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinterest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtinterest.Location = New System.Drawing.Point(103, 217)
        Me.txtinterest.MaxLength = 12
        Me.txtinterest.Name = "txtinterest"
        Me.txtinterest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinterest.Size = New System.Drawing.Size(185, 22)
        Me.txtinterest.TabIndex = 4
        '
        'txttax
        '
        Me.txttax.AcceptsReturn = True
        Me.txttax.BackColor = System.Drawing.SystemColors.Window
        Me.txttax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txttax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txttax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txttax.Location = New System.Drawing.Point(104, 186)
        Me.txttax.MaxLength = 12
        Me.txttax.Name = "txttax"
        Me.txttax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txttax.Size = New System.Drawing.Size(185, 22)
        Me.txttax.TabIndex = 3
        '
        'txttotal
        '
        Me.txttotal.AcceptsReturn = True
        Me.txttotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.txttotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txttotal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txttotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txttotal.Location = New System.Drawing.Point(104, 312)
        Me.txttotal.MaxLength = 0
        Me.txttotal.Name = "txttotal"
        Me.txttotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txttotal.Size = New System.Drawing.Size(185, 22)
        Me.txttotal.TabIndex = 18
        '
        '_txtname_8
        '
        Me._txtname_8.AcceptsReturn = True
        Me._txtname_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtname_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_8, CType(8, Short))
        Me._txtname_8.Location = New System.Drawing.Point(416, 86)
        Me._txtname_8.MaxLength = 0
        Me._txtname_8.Name = "_txtname_8"
        Me._txtname_8.ReadOnly = True
        Me._txtname_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_8.Size = New System.Drawing.Size(185, 22)
        Me._txtname_8.TabIndex = 28
        '
        '_txtname_0
        '
        Me._txtname_0.AcceptsReturn = True
        Me._txtname_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtname_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_0, CType(0, Short))
        Me._txtname_0.Location = New System.Drawing.Point(104, 15)
        Me._txtname_0.MaxLength = 100
        Me._txtname_0.Name = "_txtname_0"
        Me._txtname_0.ReadOnly = True
        Me._txtname_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_0.Size = New System.Drawing.Size(185, 22)
        Me._txtname_0.TabIndex = 33
        '
        '_txtname_1
        '
        Me._txtname_1.AcceptsReturn = True
        Me._txtname_1.BackColor = System.Drawing.Color.White
        Me._txtname_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_1, CType(1, Short))
        Me._txtname_1.Location = New System.Drawing.Point(104, 52)
        Me._txtname_1.MaxLength = 180
        Me._txtname_1.Multiline = True
        Me._txtname_1.Name = "_txtname_1"
        Me._txtname_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_1.Size = New System.Drawing.Size(185, 20)
        Me._txtname_1.TabIndex = 0
        '
        '_txtname_7
        '
        Me._txtname_7.AcceptsReturn = True
        Me._txtname_7.BackColor = System.Drawing.Color.White
        Me._txtname_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_7, CType(7, Short))
        Me._txtname_7.Location = New System.Drawing.Point(416, 52)
        Me._txtname_7.MaxLength = 40
        Me._txtname_7.Name = "_txtname_7"
        Me._txtname_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_7.Size = New System.Drawing.Size(185, 22)
        Me._txtname_7.TabIndex = 8
        '
        '_txtname_6
        '
        Me._txtname_6.AcceptsReturn = True
        Me._txtname_6.BackColor = System.Drawing.Color.White
        Me._txtname_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtname_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtname_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtname_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.SetIndex(Me._txtname_6, CType(6, Short))
        Me._txtname_6.Location = New System.Drawing.Point(416, 15)
        Me._txtname_6.MaxLength = 12
        Me._txtname_6.Name = "_txtname_6"
        Me._txtname_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtname_6.Size = New System.Drawing.Size(185, 22)
        Me._txtname_6.TabIndex = 7
        '
        'cmdchallan
        '
        Me.cmdchallan.BackColor = System.Drawing.SystemColors.Control
        Me.cmdchallan.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdchallan.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdchallan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdchallan.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdchallan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdchallan.Location = New System.Drawing.Point(384, 319)
        Me.cmdchallan.Name = "cmdchallan"
        Me.cmdchallan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdchallan.Size = New System.Drawing.Size(105, 31)
        Me.cmdchallan.TabIndex = 15
        Me.cmdchallan.Text = "&Show Challan"
        Me.cmdchallan.UseVisualStyleBackColor = False
        '
        'cmdclose
        '
        Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdclose.Location = New System.Drawing.Point(496, 319)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdclose.Size = New System.Drawing.Size(105, 31)
        Me.cmdclose.TabIndex = 16
        Me.cmdclose.Text = "&Close"
        Me.cmdclose.UseVisualStyleBackColor = False
        '
        'Cmdchalancolr
        '
        Me.Cmdchalancolr.BackColor = System.Drawing.SystemColors.Control
        Me.Cmdchalancolr.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmdchalancolr.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Cmdchalancolr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmdchalancolr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmdchalancolr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmdchalancolr.Location = New System.Drawing.Point(384, 319)
        Me.Cmdchalancolr.Name = "Cmdchalancolr"
        Me.Cmdchalancolr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmdchalancolr.Size = New System.Drawing.Size(65, 31)
        Me.Cmdchalancolr.TabIndex = 17
        Me.Cmdchalancolr.Text = "Challan (Colou&r)"
        Me.Cmdchalancolr.UseVisualStyleBackColor = False
        Me.Cmdchalancolr.Visible = False
        '
        'lblnote
        '
        Me.lblnote.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblnote.Location = New System.Drawing.Point(0, 0)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(4, 15)
        Me.lblnote.TabIndex = 50
        Me.lblnote.Visible = False
        '
        '_Label1_18
        '
        Me._Label1_18.AutoSize = True
        Me._Label1_18.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_18, CType(18, Short))
        Me._Label1_18.Location = New System.Drawing.Point(16, 245)
        Me._Label1_18.Name = "_Label1_18"
        Me._Label1_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_18.Size = New System.Drawing.Size(92, 16)
        Me._Label1_18.TabIndex = 49
        Me._Label1_18.Text = "234F Late Fee"
        '
        '_Label1_17
        '
        Me._Label1_17.AutoSize = True
        Me._Label1_17.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_17, CType(17, Short))
        Me._Label1_17.Location = New System.Drawing.Point(16, 275)
        Me._Label1_17.Name = "_Label1_17"
        Me._Label1_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_17.Size = New System.Drawing.Size(128, 16)
        Me._Label1_17.TabIndex = 44
        Me._Label1_17.Text = "Surcharge with Cess"
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(14, 128)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(76, 16)
        Me._Label1_2.TabIndex = 42
        Me._Label1_2.Text = "City / Place"
        '
        '_Label1_9
        '
        Me._Label1_9.AutoSize = True
        Me._Label1_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_9, CType(9, Short))
        Me._Label1_9.Location = New System.Drawing.Point(320, 167)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(52, 16)
        Me._Label1_9.TabIndex = 41
        Me._Label1_9.Text = "Paid in "
        '
        '_Label1_11
        '
        Me._Label1_11.AutoSize = True
        Me._Label1_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_11, CType(11, Short))
        Me._Label1_11.Location = New System.Drawing.Point(320, 204)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(91, 16)
        Me._Label1_11.TabIndex = 40
        Me._Label1_11.Text = "Cheque Date :"
        '
        '_Label1_10
        '
        Me._Label1_10.AutoSize = True
        Me._Label1_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_10, CType(10, Short))
        Me._Label1_10.Location = New System.Drawing.Point(320, 241)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(65, 16)
        Me._Label1_10.TabIndex = 39
        Me._Label1_10.Text = "Drawn On"
        '
        '_Label1_12
        '
        Me._Label1_12.AutoSize = True
        Me._Label1_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_12, CType(12, Short))
        Me._Label1_12.Location = New System.Drawing.Point(320, 279)
        Me._Label1_12.Name = "_Label1_12"
        Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_12.Size = New System.Drawing.Size(95, 16)
        Me._Label1_12.TabIndex = 38
        Me._Label1_12.Text = "Payment Date:"
        '
        '_Label1_15
        '
        Me._Label1_15.AutoSize = True
        Me._Label1_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_15, CType(15, Short))
        Me._Label1_15.Location = New System.Drawing.Point(14, 221)
        Me._Label1_15.Name = "_Label1_15"
        Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_15.Size = New System.Drawing.Size(51, 16)
        Me._Label1_15.TabIndex = 37
        Me._Label1_15.Text = "Interest"
        '
        '_Label1_14
        '
        Me._Label1_14.AutoSize = True
        Me._Label1_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_14, CType(14, Short))
        Me._Label1_14.Location = New System.Drawing.Point(16, 189)
        Me._Label1_14.Name = "_Label1_14"
        Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_14.Size = New System.Drawing.Size(89, 16)
        Me._Label1_14.TabIndex = 36
        Me._Label1_14.Text = "Tax with Cess"
        '
        '_Label1_13
        '
        Me._Label1_13.AutoSize = True
        Me._Label1_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_13, CType(13, Short))
        Me._Label1_13.Location = New System.Drawing.Point(14, 312)
        Me._Label1_13.Name = "_Label1_13"
        Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_13.Size = New System.Drawing.Size(83, 16)
        Me._Label1_13.TabIndex = 35
        Me._Label1_13.Text = "Total Amount"
        '
        '_Label1_7
        '
        Me._Label1_7.AutoSize = True
        Me._Label1_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_7, CType(7, Short))
        Me._Label1_7.Location = New System.Drawing.Point(320, 90)
        Me._Label1_7.Name = "_Label1_7"
        Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_7.Size = New System.Drawing.Size(46, 16)
        Me._Label1_7.TabIndex = 30
        Me._Label1_7.Text = "Status"
        '
        '_Label1_8
        '
        Me._Label1_8.AutoSize = True
        Me._Label1_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_8, CType(8, Short))
        Me._Label1_8.Location = New System.Drawing.Point(320, 123)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(39, 16)
        Me._Label1_8.TabIndex = 29
        Me._Label1_8.Text = "State"
        '
        '_lblstar_0
        '
        Me._lblstar_0.AutoSize = True
        Me._lblstar_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._lblstar_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblstar_0.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblstar_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblstar.SetIndex(Me._lblstar_0, CType(0, Short))
        Me._lblstar_0.Location = New System.Drawing.Point(288, 59)
        Me._lblstar_0.Name = "_lblstar_0"
        Me._lblstar_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblstar_0.Size = New System.Drawing.Size(28, 31)
        Me._lblstar_0.TabIndex = 27
        Me._lblstar_0.Text = "*"
        Me._lblstar_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(14, 19)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(50, 16)
        Me._Label1_0.TabIndex = 26
        Me._Label1_0.Text = "Name  "
        '
        '_Label1_3
        '
        Me._Label1_3.AutoSize = True
        Me._Label1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
        Me._Label1_3.Location = New System.Drawing.Point(14, 160)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(65, 16)
        Me._Label1_3.TabIndex = 25
        Me._Label1_3.Text = "Pin Code "
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(14, 52)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(60, 16)
        Me._Label1_1.TabIndex = 24
        Me._Label1_1.Text = "Address "
        '
        '_lblstar_1
        '
        Me._lblstar_1.AutoSize = True
        Me._lblstar_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._lblstar_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblstar_1.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblstar_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblstar.SetIndex(Me._lblstar_1, CType(1, Short))
        Me._lblstar_1.Location = New System.Drawing.Point(600, 15)
        Me._lblstar_1.Name = "_lblstar_1"
        Me._lblstar_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblstar_1.Size = New System.Drawing.Size(28, 31)
        Me._lblstar_1.TabIndex = 23
        Me._lblstar_1.Text = "*"
        Me._lblstar_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Label1_5
        '
        Me._Label1_5.AutoSize = True
        Me._Label1_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(320, 19)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(38, 16)
        Me._Label1_5.TabIndex = 22
        Me._Label1_5.Text = "PAN "
        '
        '_Label1_6
        '
        Me._Label1_6.AutoSize = True
        Me._Label1_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
        Me._Label1_6.Location = New System.Drawing.Point(320, 56)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(80, 16)
        Me._Label1_6.TabIndex = 21
        Me._Label1_6.Text = "Ward/Circle "
        '
        '_Label1_4
        '
        Me._Label1_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
        Me._Label1_4.Location = New System.Drawing.Point(16, 342)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(76, 30)
        Me._Label1_4.TabIndex = 20
        Me._Label1_4.Text = "Assessment Year "
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(663, 417)
        Me.ShapeContainer2.TabIndex = 52
        Me.ShapeContainer2.TabStop = False
        '
        'Shape1
        '
        Me.Shape1.BackColor = System.Drawing.SystemColors.Control
        Me.Shape1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Shape1.FillColor = System.Drawing.Color.Black
        Me.Shape1.Location = New System.Drawing.Point(0, -8)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(625, 433)
        '
        '_Label1_16
        '
        Me._Label1_16.AutoSize = True
        Me._Label1_16.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(Me._Label1_16, CType(16, Short))
        Me._Label1_16.Location = New System.Drawing.Point(0, 52)
        Me._Label1_16.Name = "_Label1_16"
        Me._Label1_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_16.Size = New System.Drawing.Size(67, 16)
        Me._Label1_16.TabIndex = 43
        Me._Label1_16.Text = "Surcharge"
        '
        'lbl_paychlln1
        '
        Me.lbl_paychlln1.BackColor = System.Drawing.Color.Transparent
        Me.lbl_paychlln1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_paychlln1.ForeColor = System.Drawing.Color.DarkBlue
        Me.lbl_paychlln1.Location = New System.Drawing.Point(14, 0)
        Me.lbl_paychlln1.Name = "lbl_paychlln1"
        Me.lbl_paychlln1.Size = New System.Drawing.Size(27, 16)
        Me.lbl_paychlln1.TabIndex = 54
        Me.lbl_paychlln1.Text = "challan1"
        Me.lbl_paychlln1.Visible = False
        '
        'lbl_paychlln2
        '
        Me.lbl_paychlln2.AutoSize = True
        Me.lbl_paychlln2.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_paychlln2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_paychlln2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_paychlln2.Location = New System.Drawing.Point(71, 0)
        Me.lbl_paychlln2.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_paychlln2.Name = "lbl_paychlln2"
        Me.lbl_paychlln2.Size = New System.Drawing.Size(86, 16)
        Me.lbl_paychlln2.TabIndex = 57
        Me.lbl_paychlln2.Text = "certain banks"
        Me.lbl_paychlln2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lbl_paychlln2.Visible = False
        '
        'frmchallan0021
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(665, 420)
        Me.Controls.Add(Me.lbl_paychlln2)
        Me.Controls.Add(Me.lbl_paychlln1)
        Me.Controls.Add(Me.msfgtemp)
        Me.Controls.Add(Me.fraprogress)
        Me.Controls.Add(Me.fradetail)
        Me.Controls.Add(Me._Label1_16)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmchallan0021"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "            "
        CType(Me.picselfasttaxhelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraprogress.ResumeLayout(False)
        Me.fraprogress.PerformLayout()
        Me.fradetail.ResumeLayout(False)
        Me.fradetail.PerformLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblstar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtname, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
