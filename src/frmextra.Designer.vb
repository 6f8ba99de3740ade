Partial Class frmextra
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmextra))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicAdvTaxPlanExport = New System.Windows.Forms.PictureBox
        Me.PicAdvTaxHelp = New System.Windows.Forms.PictureBox
        Me.Pichelp = New System.Windows.Forms.PictureBox
        Me.lstadv = New TelvaNix.WinListBox
        Me.Picbox = New System.Windows.Forms.PictureBox
        Me.cmbFilter = New System.Windows.Forms.ComboBox
        Me.pictooltip = New System.Windows.Forms.PictureBox
        Me.lbltooltip = New System.Windows.Forms.Label
        Me.picT = New System.Windows.Forms.PictureBox
        Me.picR = New System.Windows.Forms.PictureBox
        Me.picL = New System.Windows.Forms.PictureBox
        Me.picB = New System.Windows.Forms.PictureBox
        Me.cmbAssessmentyr = New System.Windows.Forms.ComboBox
        Me.txtextra = New System.Windows.Forms.TextBox
        Me.cmbnames = New System.Windows.Forms.ComboBox
        Me.MSFGextra = New AxwingridCAERPV1.Axwingrid
        Me.msfgMISDetail = New AxwingridCAERPV1.Axwingrid
        Me.MSFGFilter = New AxwingridCAERPV1.Axwingrid
        Me.MsfgLstCond = New AxwingridCAERPV1.Axwingrid
        Me.MsfgCondition = New AxwingridCAERPV1.Axwingrid
        Me.msfgtemp = New AxwingridCAERPV1.Axwingrid
        Me.lblfilter = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pic_taxunderold_regime_help = New System.Windows.Forms.PictureBox
        Me.lbl_note = New System.Windows.Forms.Label
        CType(Me.PicAdvTaxPlanExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAdvTaxHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pichelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGextra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgMISDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgLstCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_taxunderold_regime_help, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicAdvTaxPlanExport
        '
        Me.PicAdvTaxPlanExport.BackColor = System.Drawing.SystemColors.Window
        Me.PicAdvTaxPlanExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicAdvTaxPlanExport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicAdvTaxPlanExport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicAdvTaxPlanExport.Location = New System.Drawing.Point(0, 0)
        Me.PicAdvTaxPlanExport.Name = "PicAdvTaxPlanExport"
        Me.PicAdvTaxPlanExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicAdvTaxPlanExport.Size = New System.Drawing.Size(18, 20)
        Me.PicAdvTaxPlanExport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicAdvTaxPlanExport.TabIndex = 20
        Me.PicAdvTaxPlanExport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicAdvTaxPlanExport, "Export to Excel [Alt+E]")
        Me.PicAdvTaxPlanExport.Visible = False
        '
        'PicAdvTaxHelp
        '
        Me.PicAdvTaxHelp.BackColor = System.Drawing.SystemColors.Window
        Me.PicAdvTaxHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicAdvTaxHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicAdvTaxHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicAdvTaxHelp.Location = New System.Drawing.Point(0, 0)
        Me.PicAdvTaxHelp.Name = "PicAdvTaxHelp"
        Me.PicAdvTaxHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicAdvTaxHelp.Size = New System.Drawing.Size(18, 20)
        Me.PicAdvTaxHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicAdvTaxHelp.TabIndex = 19
        Me.PicAdvTaxHelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicAdvTaxHelp, "Show Help [F1]")
        Me.PicAdvTaxHelp.Visible = False
        '
        'Pichelp
        '
        Me.Pichelp.BackColor = System.Drawing.SystemColors.Window
        Me.Pichelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pichelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pichelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pichelp.Location = New System.Drawing.Point(667, 155)
        Me.Pichelp.Name = "Pichelp"
        Me.Pichelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pichelp.Size = New System.Drawing.Size(20, 20)
        Me.Pichelp.TabIndex = 23
        Me.Pichelp.TabStop = False
        Me.Pichelp.Visible = False
        '
        'lstadv
        '
        Me.lstadv.BackColor = System.Drawing.SystemColors.Window
        Me.lstadv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstadv.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstadv.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstadv.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstadv.IntegralHeight = False
        Me.lstadv.ItemHeight = 16
        Me.lstadv.Location = New System.Drawing.Point(667, 230)
        Me.lstadv.Name = "lstadv"
        Me.lstadv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstadv.Size = New System.Drawing.Size(81, 40)
        Me.lstadv.TabIndex = 22
        Me.lstadv.Visible = False
        '
        'Picbox
        '
        Me.Picbox.BackColor = System.Drawing.SystemColors.Control
        Me.Picbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picbox.Location = New System.Drawing.Point(0, 0)
        Me.Picbox.Name = "Picbox"
        Me.Picbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picbox.Size = New System.Drawing.Size(65, 31)
        Me.Picbox.TabIndex = 21
        Me.Picbox.TabStop = False
        Me.Picbox.Visible = False
        '
        'cmbFilter
        '
        Me.cmbFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFilter.Location = New System.Drawing.Point(480, 74)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFilter.Size = New System.Drawing.Size(163, 24)
        Me.cmbFilter.Sorted = True
        Me.cmbFilter.TabIndex = 3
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
        Me.pictooltip.TabIndex = 12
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
        Me.lbltooltip.TabIndex = 13
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbltooltip.Visible = False
        '
        'picT
        '
        Me.picT.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picT.Cursor = System.Windows.Forms.Cursors.Default
        Me.picT.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picT.Location = New System.Drawing.Point(8, 178)
        Me.picT.Name = "picT"
        Me.picT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picT.Size = New System.Drawing.Size(103, 2)
        Me.picT.TabIndex = 11
        Me.picT.TabStop = False
        Me.picT.Visible = False
        '
        'picR
        '
        Me.picR.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picR.Cursor = System.Windows.Forms.Cursors.Default
        Me.picR.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picR.Location = New System.Drawing.Point(104, 52)
        Me.picR.Name = "picR"
        Me.picR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picR.Size = New System.Drawing.Size(2, 133)
        Me.picR.TabIndex = 10
        Me.picR.TabStop = False
        Me.picR.Visible = False
        '
        'picL
        '
        Me.picL.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picL.Cursor = System.Windows.Forms.Cursors.Default
        Me.picL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picL.Location = New System.Drawing.Point(8, 52)
        Me.picL.Name = "picL"
        Me.picL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picL.Size = New System.Drawing.Size(2, 133)
        Me.picL.TabIndex = 9
        Me.picL.TabStop = False
        Me.picL.Visible = False
        '
        'picB
        '
        Me.picB.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picB.Cursor = System.Windows.Forms.Cursors.Default
        Me.picB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picB.Location = New System.Drawing.Point(0, 52)
        Me.picB.Name = "picB"
        Me.picB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picB.Size = New System.Drawing.Size(103, 2)
        Me.picB.TabIndex = 8
        Me.picB.TabStop = False
        Me.picB.Visible = False
        '
        'cmbAssessmentyr
        '
        Me.cmbAssessmentyr.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAssessmentyr.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAssessmentyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAssessmentyr.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAssessmentyr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAssessmentyr.Items.AddRange(New Object() {"2003-2004", "2004-2005", "2005-2006", "2006-2007"})
        Me.cmbAssessmentyr.Location = New System.Drawing.Point(416, 37)
        Me.cmbAssessmentyr.Name = "cmbAssessmentyr"
        Me.cmbAssessmentyr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAssessmentyr.Size = New System.Drawing.Size(105, 24)
        Me.cmbAssessmentyr.TabIndex = 4
        '
        'txtextra
        '
        Me.txtextra.AcceptsReturn = True
        Me.txtextra.BackColor = System.Drawing.SystemColors.Window
        Me.txtextra.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtextra.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtextra.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtextra.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtextra.Location = New System.Drawing.Point(40, 215)
        Me.txtextra.MaxLength = 0
        Me.txtextra.Multiline = True
        Me.txtextra.Name = "txtextra"
        Me.txtextra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtextra.Size = New System.Drawing.Size(25, 20)
        Me.txtextra.TabIndex = 5
        Me.txtextra.Visible = False
        '
        'cmbnames
        '
        Me.cmbnames.BackColor = System.Drawing.SystemColors.Window
        Me.cmbnames.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbnames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbnames.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbnames.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbnames.Location = New System.Drawing.Point(121, 37)
        Me.cmbnames.Name = "cmbnames"
        Me.cmbnames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbnames.Size = New System.Drawing.Size(163, 24)
        Me.cmbnames.Sorted = True
        Me.cmbnames.TabIndex = 2
        '
        'MSFGextra
        '
        Me.MSFGextra.Location = New System.Drawing.Point(0, 120)
        Me.MSFGextra.Name = "MSFGextra"
        Me.MSFGextra.OcxState = CType(resources.GetObject("MSFGextra.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGextra.Size = New System.Drawing.Size(649, 321)
        Me.MSFGextra.TabIndex = 1
        '
        'msfgMISDetail
        '
        Me.msfgMISDetail.Location = New System.Drawing.Point(0, 0)
        Me.msfgMISDetail.Name = "msfgMISDetail"
        Me.msfgMISDetail.OcxState = CType(resources.GetObject("msfgMISDetail.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgMISDetail.Size = New System.Drawing.Size(65, 25)
        Me.msfgMISDetail.TabIndex = 7
        Me.msfgMISDetail.Visible = False
        '
        'MSFGFilter
        '
        Me.MSFGFilter.Location = New System.Drawing.Point(616, 56)
        Me.MSFGFilter.Name = "MSFGFilter"
        Me.MSFGFilter.OcxState = CType(resources.GetObject("MSFGFilter.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGFilter.Size = New System.Drawing.Size(25, 17)
        Me.MSFGFilter.TabIndex = 14
        Me.MSFGFilter.Visible = False
        '
        'MsfgLstCond
        '
        Me.MsfgLstCond.Location = New System.Drawing.Point(648, 56)
        Me.MsfgLstCond.Name = "MsfgLstCond"
        Me.MsfgLstCond.OcxState = CType(resources.GetObject("MsfgLstCond.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgLstCond.Size = New System.Drawing.Size(25, 17)
        Me.MsfgLstCond.TabIndex = 15
        Me.MsfgLstCond.Visible = False
        '
        'MsfgCondition
        '
        Me.MsfgCondition.Location = New System.Drawing.Point(680, 56)
        Me.MsfgCondition.Name = "MsfgCondition"
        Me.MsfgCondition.OcxState = CType(resources.GetObject("MsfgCondition.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgCondition.Size = New System.Drawing.Size(25, 17)
        Me.MsfgCondition.TabIndex = 17
        Me.MsfgCondition.Visible = False
        '
        'msfgtemp
        '
        Me.msfgtemp.Location = New System.Drawing.Point(712, 56)
        Me.msfgtemp.Name = "msfgtemp"
        Me.msfgtemp.OcxState = CType(resources.GetObject("msfgtemp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgtemp.Size = New System.Drawing.Size(25, 17)
        Me.msfgtemp.TabIndex = 18
        Me.msfgtemp.Visible = False
        '
        'lblfilter
        '
        Me.lblfilter.AutoSize = True
        Me.lblfilter.BackColor = System.Drawing.Color.Transparent
        Me.lblfilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfilter.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblfilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblfilter.Location = New System.Drawing.Point(424, 82)
        Me.lblfilter.Name = "lblfilter"
        Me.lblfilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfilter.Size = New System.Drawing.Size(53, 16)
        Me.lblfilter.TabIndex = 16
        Me.lblfilter.Text = "Filter:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(344, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(73, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Asst. Year:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(6, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Assessee Name"
        '
        'pic_taxunderold_regime_help
        '
        Me.pic_taxunderold_regime_help.BackColor = System.Drawing.SystemColors.Window
        Me.pic_taxunderold_regime_help.Cursor = System.Windows.Forms.Cursors.Default
        Me.pic_taxunderold_regime_help.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pic_taxunderold_regime_help.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pic_taxunderold_regime_help.Location = New System.Drawing.Point(712, 155)
        Me.pic_taxunderold_regime_help.Name = "pic_taxunderold_regime_help"
        Me.pic_taxunderold_regime_help.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pic_taxunderold_regime_help.Size = New System.Drawing.Size(20, 20)
        Me.pic_taxunderold_regime_help.TabIndex = 24
        Me.pic_taxunderold_regime_help.TabStop = False
        Me.pic_taxunderold_regime_help.Visible = False
        '
        'lbl_note
        '
        Me.lbl_note.AutoSize = True
        Me.lbl_note.BackColor = System.Drawing.Color.Transparent
        Me.lbl_note.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lbl_note.ForeColor = System.Drawing.Color.DarkRed
        Me.lbl_note.Location = New System.Drawing.Point(574, 20)
        Me.lbl_note.Name = "lbl_note"
        Me.lbl_note.Size = New System.Drawing.Size(521, 16)
        Me.lbl_note.TabIndex = 25
        Me.lbl_note.Text = "Note: ^ Tax is computed at 115BAC rates by default. If opting for Old regime, sel" & _
            "ect 'Yes'."
        Me.lbl_note.Visible = False
        '
        'frmextra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ClientSize = New System.Drawing.Size(758, 490)
        Me.Controls.Add(Me.lbl_note)
        Me.Controls.Add(Me.pic_taxunderold_regime_help)
        Me.Controls.Add(Me.Pichelp)
        Me.Controls.Add(Me.lstadv)
        Me.Controls.Add(Me.Picbox)
        Me.Controls.Add(Me.PicAdvTaxPlanExport)
        Me.Controls.Add(Me.PicAdvTaxHelp)
        Me.Controls.Add(Me.cmbFilter)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.picT)
        Me.Controls.Add(Me.picR)
        Me.Controls.Add(Me.picL)
        Me.Controls.Add(Me.picB)
        Me.Controls.Add(Me.cmbAssessmentyr)
        Me.Controls.Add(Me.txtextra)
        Me.Controls.Add(Me.cmbnames)
        Me.Controls.Add(Me.MSFGextra)
        Me.Controls.Add(Me.msfgMISDetail)
        Me.Controls.Add(Me.MSFGFilter)
        Me.Controls.Add(Me.MsfgLstCond)
        Me.Controls.Add(Me.MsfgCondition)
        Me.Controls.Add(Me.msfgtemp)
        Me.Controls.Add(Me.lblfilter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmextra"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Refund Details"
        CType(Me.PicAdvTaxPlanExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAdvTaxHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pichelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGextra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgMISDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLstCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_taxunderold_regime_help, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
