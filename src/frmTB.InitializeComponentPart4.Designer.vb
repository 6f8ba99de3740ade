Partial Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTB))
        Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar1_Button1, Me._Toolbar1_Button2, Me._Toolbar1_Button3, Me._Toolbar1_Button4, Me._Toolbar1_Button5, Me._Toolbar1_Button6, Me._Toolbar1_Button7, Me._Toolbar1_Button8, Me._Toolbar1_Button9})
        '
        '_Toolbar1_Button1
        '
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.Size = New System.Drawing.Size(1078, 23)
        Me.Toolbar1.TabIndex = 8
        '_Toolbar1_Button1
        '
        Me._Toolbar1_Button1.AutoSize = False
        Me._Toolbar1_Button1.Name = "_Toolbar1_Button1"
        Me._Toolbar1_Button1.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button1.Tag = "SAVE"
        Me._Toolbar1_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button1.ToolTipText = "Save [Ctrl+S] "
        '
        '_Toolbar1_Button2
        '
        Me._Toolbar1_Button2.AutoSize = False
        Me._Toolbar1_Button2.Name = "_Toolbar1_Button2"
        Me._Toolbar1_Button2.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button2.Tag = "PRINTPREV"
        Me._Toolbar1_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button2.ToolTipText = "Preview and Print [Ctrl+P] "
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
        Me._Toolbar1_Button4.Tag = "EXPORTEXCEL"
        Me._Toolbar1_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button4.ToolTipText = "Export to excel[Ctrl+E] "
        Me._Toolbar1_Button4.Visible = False
        '
        '_Toolbar1_Button5
        '
        Me._Toolbar1_Button5.AutoSize = False
        Me._Toolbar1_Button5.Name = "_Toolbar1_Button5"
        Me._Toolbar1_Button5.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button5.Tag = "TALLYRE"
        Me._Toolbar1_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button5.ToolTipText = "Tally Re-Import[Ctrl+R]"
        '
        '_Toolbar1_Button6
        '
        Me._Toolbar1_Button6.AutoSize = False
        Me._Toolbar1_Button6.Name = "_Toolbar1_Button6"
        Me._Toolbar1_Button6.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button6.Tag = "EXPORTITR"
        Me._Toolbar1_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button6.ToolTipText = "Export to ITR[Ctrl+X] "
        '
        '_Toolbar1_Button7
        '
        Me._Toolbar1_Button7.AutoSize = False
        Me._Toolbar1_Button7.Name = "_Toolbar1_Button7"
        Me._Toolbar1_Button7.Size = New System.Drawing.Size(23, 22)
        Me._Toolbar1_Button7.Tag = "NORMAL"
        Me._Toolbar1_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar1_Button7.ToolTipText = "Normal View [Alt+V+U]"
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
        Me.Toolbar2.CanOverflow = False
        Me.Toolbar2.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar2_Button1, Me._Toolbar2_Button2, Me._Toolbar2_Button3, Me._Toolbar2_Button4, Me._Toolbar2_Button5})
        '
        '_Toolbar2_Button1
        '
        Me.Toolbar2.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar2.Name = "Toolbar2"
        Me.Toolbar2.Size = New System.Drawing.Size(1078, 23)
        Me.Toolbar2.TabIndex = 9
        '_Toolbar2_Button1
        '
        Me._Toolbar2_Button1.AutoSize = False
        Me._Toolbar2_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button1.Name = "_Toolbar2_Button1"
        Me._Toolbar2_Button1.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button1.ToolTipText = " [Alt+F] "
        '
        '_Toolbar2_Button2
        '
        Me._Toolbar2_Button2.AutoSize = False
        Me._Toolbar2_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button2.Name = "_Toolbar2_Button2"
        Me._Toolbar2_Button2.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button2.ToolTipText = "[Alt+D]"
        '
        '_Toolbar2_Button3
        '
        Me._Toolbar2_Button3.AutoSize = False
        Me._Toolbar2_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button3.Name = "_Toolbar2_Button3"
        Me._Toolbar2_Button3.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button3.ToolTipText = " [Alt+V] "
        '
        '_Toolbar2_Button4
        '
        Me._Toolbar2_Button4.AutoSize = False
        Me._Toolbar2_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button4.Name = "_Toolbar2_Button4"
        Me._Toolbar2_Button4.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button4.ToolTipText = " [Alt+T] "
        Me._Toolbar2_Button4.Visible = False
        '
        '_Toolbar2_Button5
        '
        Me._Toolbar2_Button5.AutoSize = False
        Me._Toolbar2_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar2_Button5.Name = "_Toolbar2_Button5"
        Me._Toolbar2_Button5.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar2_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar2_Button5.ToolTipText = " [Alt+E] "
        '
        'msfgroundoff
        '
        Me.msfgroundoff.Location = New System.Drawing.Point(16, 608)
        Me.msfgroundoff.Name = "msfgroundoff"
        Me.msfgroundoff.OcxState = CType(resources.GetObject("msfgroundoff.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgroundoff.Size = New System.Drawing.Size(33, 17)
        Me.msfgroundoff.TabIndex = 10
        Me.msfgroundoff.Visible = False
        '
        'msfgtrialbalsdf
        '
        Me.msfgtrialbalsdf.Location = New System.Drawing.Point(16, 592)
        Me.msfgtrialbalsdf.Name = "msfgtrialbalsdf"
        Me.msfgtrialbalsdf.OcxState = CType(resources.GetObject("msfgtrialbalsdf.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgtrialbalsdf.Size = New System.Drawing.Size(33, 17)
        Me.msfgtrialbalsdf.TabIndex = 11
        Me.msfgtrialbalsdf.Visible = False
        '
        'msfgcondn
        '
        Me.msfgcondn.Location = New System.Drawing.Point(16, 688)
        Me.msfgcondn.Name = "msfgcondn"
        Me.msfgcondn.OcxState = CType(resources.GetObject("msfgcondn.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgcondn.Size = New System.Drawing.Size(33, 17)
        Me.msfgcondn.TabIndex = 12
        Me.msfgcondn.Visible = False
        '
        'MsfgXmlRead
        '
        Me.MsfgXmlRead.Location = New System.Drawing.Point(16, 656)
        Me.MsfgXmlRead.Name = "MsfgXmlRead"
        Me.MsfgXmlRead.OcxState = CType(resources.GetObject("MsfgXmlRead.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgXmlRead.Size = New System.Drawing.Size(33, 17)
        Me.MsfgXmlRead.TabIndex = 13
        Me.MsfgXmlRead.Visible = False
        '
        'Toolbar3
        '
        Me.Toolbar3.AutoSize = False
        Me.Toolbar3.CanOverflow = False
        Me.Toolbar3.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._Toolbar3_Button1, Me._Toolbar3_Button2, Me._Toolbar3_Button3, Me._Toolbar3_Button4, Me._Toolbar3_Button5, Me._Toolbar3_Button6, Me._Toolbar3_Button7})
        '
        '_Toolbar3_Button1
        '
        Me.Toolbar3.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar3.Name = "Toolbar3"
        Me.Toolbar3.Size = New System.Drawing.Size(1078, 23)
        Me.Toolbar3.TabIndex = 16
        '_Toolbar3_Button1
        '
        Me._Toolbar3_Button1.AutoSize = False
        Me._Toolbar3_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button1.Name = "_Toolbar3_Button1"
        Me._Toolbar3_Button1.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button1.Tag = "IT"
        Me._Toolbar3_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button1.ToolTipText = "[Ctrl+T]"
        '
        '_Toolbar3_Button2
        '
        Me._Toolbar3_Button2.AutoSize = False
        Me._Toolbar3_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button2.Name = "_Toolbar3_Button2"
        Me._Toolbar3_Button2.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button2.Tag = "ITR"
        Me._Toolbar3_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button2.ToolTipText = "[Ctrl+I]"
        '
        '_Toolbar3_Button3
        '
        Me._Toolbar3_Button3.AutoSize = False
        Me._Toolbar3_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button3.Name = "_Toolbar3_Button3"
        Me._Toolbar3_Button3.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button3.Tag = "3CD"
        Me._Toolbar3_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button3.ToolTipText = "[Ctrl+D]"
        '
        '_Toolbar3_Button4
        '
        Me._Toolbar3_Button4.AutoSize = False
        Me._Toolbar3_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button4.Name = "_Toolbar3_Button4"
        Me._Toolbar3_Button4.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button4.Tag = "TB"
        Me._Toolbar3_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button4.ToolTipText = "[Ctrl+B]"
        '
        '_Toolbar3_Button5
        '
        Me._Toolbar3_Button5.AutoSize = False
        Me._Toolbar3_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button5.Name = "_Toolbar3_Button5"
        Me._Toolbar3_Button5.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button5.Tag = "PL"
        Me._Toolbar3_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button5.ToolTipText = "[Ctrl+L]"
        '
        '_Toolbar3_Button6
        '
        Me._Toolbar3_Button6.AutoSize = False
        Me._Toolbar3_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button6.Name = "_Toolbar3_Button6"
        Me._Toolbar3_Button6.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button6.Tag = "BS"
        Me._Toolbar3_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button6.ToolTipText = "[ Ctrl+/ ]"
        '
        '_Toolbar3_Button7
        '
        Me._Toolbar3_Button7.AutoSize = False
        Me._Toolbar3_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._Toolbar3_Button7.Name = "_Toolbar3_Button7"
        Me._Toolbar3_Button7.Size = New System.Drawing.Size(52, 22)
        Me._Toolbar3_Button7.Tag = "MISC"
        Me._Toolbar3_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._Toolbar3_Button7.ToolTipText = "[Ctrl+M]"
        Me._Toolbar3_Button7.Visible = False
        '
        'MsfgCrDr
        '
        Me.MsfgCrDr.Location = New System.Drawing.Point(72, 600)
        Me.MsfgCrDr.Name = "MsfgCrDr"
        Me.MsfgCrDr.OcxState = CType(resources.GetObject("MsfgCrDr.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgCrDr.Size = New System.Drawing.Size(38, 16)
        Me.MsfgCrDr.TabIndex = 20
        Me.MsfgCrDr.Visible = False
        '
        'CommonDialog1Open
        '
        Me.CommonDialog1Open.Filter = "ITX files(*.itx)|*.itx"
        '
        'CommonDialog1Save
        '
        Me.CommonDialog1Save.Filter = "ITX files(*.itx)|*.itx"
        '
        'MSFgTrialBal
        '
        Me.MSFgTrialBal.Location = New System.Drawing.Point(8, 64)
        Me.MSFgTrialBal.Name = "MSFgTrialBal"
        Me.MSFgTrialBal.OcxState = CType(resources.GetObject("MSFgTrialBal.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFgTrialBal.Size = New System.Drawing.Size(1030, 480)
        Me.MSFgTrialBal.TabIndex = 1
        Me.MSFgTrialBal.Visible = False
        '
        'fraAdjEntry
        '
        Me.fraAdjEntry.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.fraAdjEntry.Controls.Add(Me.lstAdjentry)
        Me.fraAdjEntry.Controls.Add(Me.txtAdjentry)
        Me.fraAdjEntry.Controls.Add(Me.MsfgLedgerAmount)
        Me.fraAdjEntry.Controls.Add(Me.MsfgLedgerNotFound)
        Me.fraAdjEntry.Controls.Add(Me.MsfgClosingEntry)
        Me.fraAdjEntry.Controls.Add(Me.lblAmountDr)
        Me.fraAdjEntry.Controls.Add(Me.lblAmountCr)
        Me.fraAdjEntry.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAdjEntry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraAdjEntry.Location = New System.Drawing.Point(0, 22)
        Me.fraAdjEntry.Name = "fraAdjEntry"
        Me.fraAdjEntry.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAdjEntry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAdjEntry.Size = New System.Drawing.Size(969, 672)
        Me.fraAdjEntry.TabIndex = 59
        Me.fraAdjEntry.TabStop = False
        Me.fraAdjEntry.Visible = False
        '
        'lstAdjentry
        '
        Me.lstAdjentry.BackColor = System.Drawing.SystemColors.Window
        Me.lstAdjentry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAdjentry.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAdjentry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAdjentry.ItemHeight = 16
        Me.lstAdjentry.Location = New System.Drawing.Point(16, 260)
        Me.lstAdjentry.Name = "lstAdjentry"
        Me.lstAdjentry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAdjentry.Size = New System.Drawing.Size(41, 4)
        Me.lstAdjentry.Sorted = True
        Me.lstAdjentry.TabIndex = 61
        Me.lstAdjentry.Visible = False
        '
        'txtAdjentry
        '
        Me.txtAdjentry.AcceptsReturn = True
        Me.txtAdjentry.BackColor = System.Drawing.SystemColors.Window
        Me.txtAdjentry.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAdjentry.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdjentry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAdjentry.Location = New System.Drawing.Point(16, 223)
        Me.txtAdjentry.MaxLength = 0
        Me.txtAdjentry.Name = "txtAdjentry"
        Me.txtAdjentry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAdjentry.Size = New System.Drawing.Size(26, 22)
        Me.txtAdjentry.TabIndex = 60
        Me.txtAdjentry.Visible = False
        '
        'MsfgLedgerAmount
        '
        Me.MsfgLedgerAmount.Location = New System.Drawing.Point(16, 208)
        Me.MsfgLedgerAmount.Name = "MsfgLedgerAmount"
        Me.MsfgLedgerAmount.OcxState = CType(resources.GetObject("MsfgLedgerAmount.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgLedgerAmount.Size = New System.Drawing.Size(30, 19)
        Me.MsfgLedgerAmount.TabIndex = 62
        Me.MsfgLedgerAmount.Visible = False
        '
        'MsfgLedgerNotFound
        '
        Me.MsfgLedgerNotFound.Location = New System.Drawing.Point(16, 320)
        Me.MsfgLedgerNotFound.Name = "MsfgLedgerNotFound"
        Me.MsfgLedgerNotFound.OcxState = CType(resources.GetObject("MsfgLedgerNotFound.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgLedgerNotFound.Size = New System.Drawing.Size(27, 33)
        Me.MsfgLedgerNotFound.TabIndex = 63
        Me.MsfgLedgerNotFound.Visible = False
        '
        'MsfgClosingEntry
        '
        Me.MsfgClosingEntry.Location = New System.Drawing.Point(64, 216)
        Me.MsfgClosingEntry.Name = "MsfgClosingEntry"
        Me.MsfgClosingEntry.OcxState = CType(resources.GetObject("MsfgClosingEntry.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgClosingEntry.Size = New System.Drawing.Size(70, 33)
        Me.MsfgClosingEntry.TabIndex = 64
        Me.MsfgClosingEntry.Visible = False
        '
        'lblAmountDr
        '
        Me.lblAmountDr.AutoSize = True
        Me.lblAmountDr.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.lblAmountDr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmountDr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmountDr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblAmountDr.Location = New System.Drawing.Point(288, 483)
        Me.lblAmountDr.Name = "lblAmountDr"
        Me.lblAmountDr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmountDr.Size = New System.Drawing.Size(0, 18)
        Me.lblAmountDr.TabIndex = 66
        '
        'lblAmountCr
        '
        Me.lblAmountCr.AutoSize = True
        Me.lblAmountCr.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.lblAmountCr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmountCr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmountCr.ForeColor = System.Drawing.Color.Red
        Me.lblAmountCr.Location = New System.Drawing.Point(592, 483)
        Me.lblAmountCr.Name = "lblAmountCr"
        Me.lblAmountCr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmountCr.Size = New System.Drawing.Size(0, 18)
        Me.lblAmountCr.TabIndex = 65
        '
        'FraRepair
        '
        Me.FraRepair.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.FraRepair.Controls.Add(Me._PicUserBtns_5)
        Me.FraRepair.Controls.Add(Me._imgclose_5)
        Me.FraRepair.Controls.Add(Me.lblRepair)
        Me.FraRepair.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraRepair.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraRepair.Location = New System.Drawing.Point(328, 126)
        Me.FraRepair.Name = "FraRepair"
        Me.FraRepair.Padding = New System.Windows.Forms.Padding(0)
        Me.FraRepair.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraRepair.Size = New System.Drawing.Size(491, 271)
        Me.FraRepair.TabIndex = 75
        Me.FraRepair.TabStop = False
        Me.FraRepair.Visible = False
        '
        '_PicUserBtns_5
        '
        Me._PicUserBtns_5.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_5, CType(5, Short))
        Me._PicUserBtns_5.Location = New System.Drawing.Point(176, 193)
        Me._PicUserBtns_5.Name = "_PicUserBtns_5"
        Me._PicUserBtns_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_5.Size = New System.Drawing.Size(130, 36)
        Me._PicUserBtns_5.TabIndex = 78
        Me._PicUserBtns_5.Tag = "OK"
        Me._PicUserBtns_5.UseVisualStyleBackColor = False
        '
        '_imgclose_5
        '
        Me._imgclose_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgclose.SetIndex(Me._imgclose_5, CType(5, Short))
        Me._imgclose_5.Location = New System.Drawing.Point(464, 15)
        Me._imgclose_5.Name = "_imgclose_5"
        Me._imgclose_5.Size = New System.Drawing.Size(16, 13)
        Me._imgclose_5.TabIndex = 79
        Me._imgclose_5.TabStop = False
        Me._imgclose_5.Tag = "FRAREPAIR"
        Me._imgclose_5.Visible = False
        '
        'lblRepair
        '
        Me.lblRepair.AutoSize = True
        Me.lblRepair.BackColor = System.Drawing.Color.Transparent
        Me.lblRepair.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRepair.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepair.ForeColor = System.Drawing.Color.Black
        Me.lblRepair.Location = New System.Drawing.Point(24, 67)
        Me.lblRepair.Name = "lblRepair"
        Me.lblRepair.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRepair.Size = New System.Drawing.Size(34, 16)
        Me.lblRepair.TabIndex = 76
        Me.lblRepair.Text = "Tally"
        '
        'fraDelTB
        '
        Me.fraDelTB.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraDelTB.Controls.Add(Me._PicUserBtns_6)
        Me.fraDelTB.Controls.Add(Me._PicUserBtns_7)
        Me.fraDelTB.Controls.Add(Me.chkTB)
        Me.fraDelTB.Controls.Add(Me.chkEntrDet)
        Me.fraDelTB.Controls.Add(Me._imgclose_2)
        Me.fraDelTB.Controls.Add(Me.Label1)
        Me.fraDelTB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDelTB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDelTB.Location = New System.Drawing.Point(384, 171)
        Me.fraDelTB.Name = "fraDelTB"
        Me.fraDelTB.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDelTB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDelTB.Size = New System.Drawing.Size(339, 199)
        Me.fraDelTB.TabIndex = 21
        Me.fraDelTB.TabStop = False
        Me.fraDelTB.Visible = False
        '
        '_PicUserBtns_6
        '
        Me._PicUserBtns_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._PicUserBtns_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_6.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_6.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_6, CType(6, Short))
        Me._PicUserBtns_6.Location = New System.Drawing.Point(176, 141)
        Me._PicUserBtns_6.Name = "_PicUserBtns_6"
        Me._PicUserBtns_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_6.Size = New System.Drawing.Size(98, 36)
        Me._PicUserBtns_6.TabIndex = 26
        Me._PicUserBtns_6.Tag = "Cancel"
        Me._PicUserBtns_6.UseVisualStyleBackColor = False
        '
        '_PicUserBtns_7
        '
        Me._PicUserBtns_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._PicUserBtns_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_7.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_7.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_7, CType(7, Short))
        Me._PicUserBtns_7.Location = New System.Drawing.Point(48, 141)
        Me._PicUserBtns_7.Name = "_PicUserBtns_7"
        Me._PicUserBtns_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_7.Size = New System.Drawing.Size(98, 36)
        Me._PicUserBtns_7.TabIndex = 24
        Me._PicUserBtns_7.Tag = "Delete"
        Me._PicUserBtns_7.UseVisualStyleBackColor = False
        '
        'chkTB
        '
        Me.chkTB.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkTB.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTB.Location = New System.Drawing.Point(67, 64)
        Me.chkTB.Name = "chkTB"
        Me.chkTB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTB.Size = New System.Drawing.Size(228, 20)
        Me.chkTB.TabIndex = 23
        Me.chkTB.Text = "Trial Balance"
        Me.chkTB.UseVisualStyleBackColor = False
        '
        'chkEntrDet
        '
        Me.chkEntrDet.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkEntrDet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEntrDet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEntrDet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEntrDet.Location = New System.Drawing.Point(67, 98)
        Me.chkEntrDet.Name = "chkEntrDet"
        Me.chkEntrDet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEntrDet.Size = New System.Drawing.Size(254, 19)
        Me.chkEntrDet.TabIndex = 22
        Me.chkEntrDet.Text = "ITR - P&&L A/c and Balance Sheet values"
        Me.chkEntrDet.UseVisualStyleBackColor = False
        '
        '_imgclose_2
        '
        Me._imgclose_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgclose.SetIndex(Me._imgclose_2, CType(2, Short))
        Me._imgclose_2.Location = New System.Drawing.Point(312, 15)
        Me._imgclose_2.Name = "_imgclose_2"
        Me._imgclose_2.Size = New System.Drawing.Size(16, 13)
        Me._imgclose_2.TabIndex = 27
        Me._imgclose_2.TabStop = False
        Me._imgclose_2.Tag = "FRADELTBCLOSE"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(48, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(83, 16)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Delete what?"
        '
        'lblgtooltip
        '
        Me.lblgtooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblgtooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblgtooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblgtooltip.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgtooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblgtooltip.Location = New System.Drawing.Point(473, 323)
        Me.lblgtooltip.Name = "lblgtooltip"
        Me.lblgtooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblgtooltip.Size = New System.Drawing.Size(133, 19)
        Me.lblgtooltip.TabIndex = 115
        Me.lblgtooltip.Text = "Enter the Source Name here"
        Me.lblgtooltip.Visible = False
        '
        'frmTB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1078, 665)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblgtooltip)
        Me.Controls.Add(Me.PicBSvideo)
        Me.Controls.Add(Me.FraTlyImport)
        Me.Controls.Add(Me.FraNarration)
        Me.Controls.Add(Me.msfgDefaultTbt)
        Me.Controls.Add(Me.MsfgParentLink)
        Me.Controls.Add(Me.frasch)
        Me.Controls.Add(Me.picB)
        Me.Controls.Add(Me.picL)
        Me.Controls.Add(Me.picT)
        Me.Controls.Add(Me.picR)
        Me.Controls.Add(Me.PicBack)
        Me.Controls.Add(Me.msfgTally)
        Me.Controls.Add(Me.MsfgMappingRes)
        Me.Controls.Add(Me.picdrag)
        Me.Controls.Add(Me.picSR)
        Me.Controls.Add(Me.picST)
        Me.Controls.Add(Me.picSL)
        Me.Controls.Add(Me.picSB)
        Me.Controls.Add(Me.MSFGUserMapping)
        Me.Controls.Add(Me.MsfgLedgers)
        Me.Controls.Add(Me.fraBS_PL)
        Me.Controls.Add(Me.frapanel)
        Me.Controls.Add(Me.frapb)
        Me.Controls.Add(Me.PicTB)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.cmd_master_outgrid)
        Me.Controls.Add(Me.cbPic)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.msfgmainsdf)
        Me.Controls.Add(Me.msfgtemp)
        Me.Controls.Add(Me.msfgMyTemp)
        Me.Controls.Add(Me.Toolbar1)
        Me.Controls.Add(Me.Toolbar2)
        Me.Controls.Add(Me.msfgroundoff)
        Me.Controls.Add(Me.msfgtrialbalsdf)
        Me.Controls.Add(Me.msfgcondn)
        Me.Controls.Add(Me.MsfgXmlRead)
        Me.Controls.Add(Me.Toolbar3)
        Me.Controls.Add(Me.MsfgCrDr)
        Me.Controls.Add(Me.MSFgTrialBal)
        Me.Controls.Add(Me.fraAdjEntry)
        Me.Controls.Add(Me.FraRepair)
        Me.Controls.Add(Me.fraDelTB)
        Me.Controls.Add(Me._imgclose_0)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTB"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        CType(Me.PicBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgclose_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.PicBSvideo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraTlyImport.ResumeLayout(False)
        Me.FraTlyImport.PerformLayout()
        Me.fracompany.ResumeLayout(False)
        Me.fracompany.PerformLayout()
        CType(Me._picTallyHelp_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picTallyHelp_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgCompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgclose_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraNarration.ResumeLayout(False)
        Me.FraNarration.PerformLayout()
        CType(Me._imgclose_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgDefaultTbt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgParentLink, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frasch.ResumeLayout(False)
        CType(Me.MsfgSch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgclose_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgTally, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgMappingRes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picdrag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGUserMapping, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraBS_PL.ResumeLayout(False)
        Me.fraBS_PL.PerformLayout()
        CType(Me.MsfgBsProfit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFgTrialBalAdj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgPL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgBS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frapanel.ResumeLayout(False)
        Me.frapanel.PerformLayout()
        Me.frapb.ResumeLayout(False)
        Me.frapb.PerformLayout()
        CType(Me.PicTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbPic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgmainsdf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgMyTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Toolbar1.ResumeLayout(False)
        Me.Toolbar1.PerformLayout()
        Me.Toolbar2.ResumeLayout(False)
        Me.Toolbar2.PerformLayout()
        CType(Me.msfgroundoff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtrialbalsdf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgcondn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgXmlRead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Toolbar3.ResumeLayout(False)
        Me.Toolbar3.PerformLayout()
        CType(Me.MsfgCrDr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFgTrialBal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraAdjEntry.ResumeLayout(False)
        Me.fraAdjEntry.PerformLayout()
        CType(Me.MsfgLedgerAmount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLedgerNotFound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgClosingEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraRepair.ResumeLayout(False)
        Me.FraRepair.PerformLayout()
        CType(Me._imgclose_5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraDelTB.ResumeLayout(False)
        Me.fraDelTB.PerformLayout()
        CType(Me._imgclose_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmdNarration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmdSchView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuTemplateOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Optnarration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgclose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblalt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuBsPlViewArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuEditBsPlArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuEditImprtFrmXl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuFileArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuFinalAccLinksArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuITRLinksArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuImprtFrmXl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuInsertGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuInsertLedger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuLevels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuTallyImportArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuTbEditArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuTbViewArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuViewBsPlScheduleArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnumiscsub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTallyHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
