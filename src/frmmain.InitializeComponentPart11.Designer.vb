Partial Class frmmain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponentPart11()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))
		Me.__Toolbar_4_Button8.Tag = "MISC"
		Me.__Toolbar_4_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_4_Button8.ToolTipText = "[Ctrl+M]"
		Me.__Toolbar_4_Button9.AutoSize = False
		Me.__Toolbar_4_Button9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_4_Button9.Name = "__Toolbar_4_Button9"
		Me.__Toolbar_4_Button9.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_4_Button9.Tag = "FBT"
		Me.__Toolbar_4_Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_4_Button9.ToolTipText = "FBT"
		Me.__Toolbar_4_Button9.Visible = False
		Me.__Toolbar_4_Button10.AutoSize = False
		Me.__Toolbar_4_Button10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_4_Button10.Name = "__Toolbar_4_Button10"
		Me.__Toolbar_4_Button10.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_4_Button10.Tag = "ANNUALRETURN"
		Me.__Toolbar_4_Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_4_Button10.ToolTipText = " [Alt+9] "
		Me.__Toolbar_4_Button10.Visible = False
		Me.FraMassImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
		Me.FraMassImport.Controls.Add(CmdCancelMI)
		Me.FraMassImport.Controls.Add(_PbarMassImport_0)
		Me.FraMassImport.Controls.Add(_PbarMassImport_1)
		Me.FraMassImport.Controls.Add(lblResumeRecreateMIS)
		Me.FraMassImport.Controls.Add(_Label2_5)
		Me.FraMassImport.Controls.Add(_Label2_3)
		Me.FraMassImport.Controls.Add(LblMassImport)
		Me.FraMassImport.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraMassImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraMassImport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FraMassImport.Location = New System.Drawing.Point(0, 22)
		Me.FraMassImport.Name = "FraMassImport"
		Me.FraMassImport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraMassImport.Size = New System.Drawing.Size(7408, 6879)
		Me.FraMassImport.TabIndex = 167
		Me.FraMassImport.Visible = False
		Me.CmdCancelMI.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancelMI.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancelMI.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.CmdCancelMI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.CmdCancelMI.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCancelMI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancelMI.Location = New System.Drawing.Point(352, 253)
		Me.CmdCancelMI.Name = "CmdCancelMI"
		Me.CmdCancelMI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancelMI.Size = New System.Drawing.Size(153, 34)
		Me.CmdCancelMI.TabIndex = 168
		Me.CmdCancelMI.Text = "Cancel Import"
		Me.CmdCancelMI.UseVisualStyleBackColor = False
		Me._PbarMassImport_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.PbarMassImport.SetIndex(_PbarMassImport_0, CType(0, Short))
		Me._PbarMassImport_0.Location = New System.Drawing.Point(192, 163)
		Me._PbarMassImport_0.Name = "_PbarMassImport_0"
		Me._PbarMassImport_0.Size = New System.Drawing.Size(505, 38)
		Me._PbarMassImport_0.TabIndex = 169
		Me._PbarMassImport_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.PbarMassImport.SetIndex(_PbarMassImport_1, CType(1, Short))
		Me._PbarMassImport_1.Location = New System.Drawing.Point(192, 215)
		Me._PbarMassImport_1.Name = "_PbarMassImport_1"
		Me._PbarMassImport_1.Size = New System.Drawing.Size(505, 23)
		Me._PbarMassImport_1.TabIndex = 172
		Me.lblResumeRecreateMIS.AutoSize = True
		Me.lblResumeRecreateMIS.BackColor = System.Drawing.Color.Transparent
		Me.lblResumeRecreateMIS.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblResumeRecreateMIS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblResumeRecreateMIS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblResumeRecreateMIS.Location = New System.Drawing.Point(200, 111)
		Me.lblResumeRecreateMIS.Name = "lblResumeRecreateMIS"
		Me.lblResumeRecreateMIS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblResumeRecreateMIS.Size = New System.Drawing.Size(144, 16)
		Me.lblResumeRecreateMIS.TabIndex = 192
		Me.lblResumeRecreateMIS.Text = "lblResumeRecreateMIS"
		Me.lblResumeRecreateMIS.Visible = False
		Me._Label2_5.AutoSize = True
		Me._Label2_5.BackColor = System.Drawing.Color.Transparent
		Me._Label2_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Label2.SetIndex(_Label2_5, CType(5, Short))
		Me._Label2_5.Location = New System.Drawing.Point(192, 305)
		Me._Label2_5.Name = "_Label2_5"
		Me._Label2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_5.Size = New System.Drawing.Size(46, 16)
		Me._Label2_5.TabIndex = 174
		Me._Label2_5.Text = "Label6"
		Me._Label2_5.Visible = False
		Me._Label2_3.AutoSize = True
		Me._Label2_3.BackColor = System.Drawing.Color.Transparent
		Me._Label2_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label2.SetIndex(_Label2_3, CType(3, Short))
		Me._Label2_3.Location = New System.Drawing.Point(80, 37)
		Me._Label2_3.Name = "_Label2_3"
		Me._Label2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_3.Size = New System.Drawing.Size(60, 19)
		Me._Label2_3.TabIndex = 173
		Me._Label2_3.Text = "Label6"
		Me._Label2_3.Visible = False
		Me.LblMassImport.AutoSize = True
		Me.LblMassImport.BackColor = System.Drawing.Color.Transparent
		Me.LblMassImport.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblMassImport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblMassImport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblMassImport.Location = New System.Drawing.Point(200, 134)
		Me.LblMassImport.Name = "LblMassImport"
		Me.LblMassImport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblMassImport.Size = New System.Drawing.Size(504, 16)
		Me.LblMassImport.TabIndex = 171
		Me.LblMassImport.Text = "Data of all the Assessees is being imported.  It may take few minutes. Please wai" & _
		"t....."
		Me._Toolbar_5.AutoSize = False
		Me._Toolbar_5.BackColor = System.Drawing.Color.Transparent
		Me._Toolbar_5.CanOverflow = False
		Me._Toolbar_5.Dock = System.Windows.Forms.DockStyle.None
		Me._Toolbar_5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar.SetIndex(_Toolbar_5, CType(5, Short))
		Me._Toolbar_5.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.__Toolbar_5_Button1})
		Me._Toolbar_5.Location = New System.Drawing.Point(0, 0)
		Me._Toolbar_5.Name = "_Toolbar_5"
		Me._Toolbar_5.Size = New System.Drawing.Size(969, 23)
		Me._Toolbar_5.TabIndex = 183
		Me.__Toolbar_5_Button1.AutoSize = False
		Me.__Toolbar_5_Button1.Name = "__Toolbar_5_Button1"
		Me.__Toolbar_5_Button1.Size = New System.Drawing.Size(25, 22)
		Me.__Toolbar_5_Button1.Tag = "CALLMANAGER"
		Me.__Toolbar_5_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_5_Button1.ToolTipText = "Query manager"
		Me.MSHFlexInter.SetIndex(_MSHFlexInter_0, CType(0, Short))
		Me._MSHFlexInter_0.Location = New System.Drawing.Point(0, 24)
		Me._MSHFlexInter_0.Name = "_MSHFlexInter_0"
		Me._MSHFlexInter_0.OcxState = CType(resources.GetObject("_MSHFlexInter_0.OcxState"), System.Windows.Forms.AxHost.State)
		Me._MSHFlexInter_0.Size = New System.Drawing.Size(781, 440)
		Me._MSHFlexInter_0.TabIndex = 222
		Me._MSHFlexInter_0.Visible = False
		Me.fraGSTdetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.fraGSTdetail.Controls.Add(_txtname_23)
		Me.fraGSTdetail.Controls.Add(_txtname_20)
		Me.fraGSTdetail.Controls.Add(lst_qrmp)
		Me.fraGSTdetail.Controls.Add(_ChkArray_10)
		Me.fraGSTdetail.Controls.Add(pbdemohelp)
		Me.fraGSTdetail.Controls.Add(_txtname_18)
		Me.fraGSTdetail.Controls.Add(_Picasstyear1_2)
		Me.fraGSTdetail.Controls.Add(picQuarterHelp)
		Me.fraGSTdetail.Controls.Add(_ChkArray_9)
		Me.fraGSTdetail.Controls.Add(_Command1_3)
		Me.fraGSTdetail.Controls.Add(_Command1_2)
		Me.fraGSTdetail.Controls.Add(_txtname_16)
		Me.fraGSTdetail.Controls.Add(_txtname_13)
		Me.fraGSTdetail.Controls.Add(_picNext_1)
		Me.fraGSTdetail.Controls.Add(_Command1_0)
		Me.fraGSTdetail.Controls.Add(_txtname_17)
		Me.fraGSTdetail.Controls.Add(_txtname_15)
		Me.fraGSTdetail.Controls.Add(_txtname_14)
		Me.fraGSTdetail.Controls.Add(_txtname_12)
		Me.fraGSTdetail.Controls.Add(_txtname_11)
		Me.fraGSTdetail.Controls.Add(_Command1_1)
		Me.fraGSTdetail.Controls.Add(lblunregcopy)
		Me.fraGSTdetail.Controls.Add(lblgstdemocount)
		Me.fraGSTdetail.Controls.Add(_Label1_31)
		Me.fraGSTdetail.Controls.Add(_Label1_30)
		Me.fraGSTdetail.Controls.Add(_Label1_29)
		Me.fraGSTdetail.Controls.Add(_Label1_27)
		Me.fraGSTdetail.Controls.Add(_Label1_23)
		Me.fraGSTdetail.Controls.Add(_Label1_18)
		Me.fraGSTdetail.Controls.Add(_Label1_26)
		Me.fraGSTdetail.Controls.Add(_Label1_25)
		Me.fraGSTdetail.Controls.Add(_Label1_24)
		Me.fraGSTdetail.Controls.Add(_Label1_22)
		Me.fraGSTdetail.Controls.Add(_Label1_21)
		Me.fraGSTdetail.Controls.Add(_Label1_19)
		Me.fraGSTdetail.Controls.Add(_Label1_16)
		Me.fraGSTdetail.Controls.Add(_Label1_17)
		Me.fraGSTdetail.Controls.Add(ShapeContainer7)
		Me.fraGSTdetail.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraGSTdetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraGSTdetail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraGSTdetail.Location = New System.Drawing.Point(0, 22)
		Me.fraGSTdetail.Name = "fraGSTdetail"
		Me.fraGSTdetail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraGSTdetail.Size = New System.Drawing.Size(744, 500)
		Me.fraGSTdetail.TabIndex = 193
		Me.fraGSTdetail.Text = "Reverse Charge"
		Me.fraGSTdetail.Visible = False
		Me._txtname_23.AcceptsReturn = True
		Me._txtname_23.BackColor = System.Drawing.SystemColors.Window
		Me._txtname_23.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_23.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_23.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_23.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_23, CType(23, Short))
		Me._txtname_23.Location = New System.Drawing.Point(536, 89)
		Me._txtname_23.MaxLength = 40
		Me._txtname_23.Name = "_txtname_23"
		Me._txtname_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_23.Size = New System.Drawing.Size(185, 16)
		Me._txtname_23.TabIndex = 262
		Me._txtname_20.AcceptsReturn = True
		Me._txtname_20.BackColor = System.Drawing.Color.White
		Me._txtname_20.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_20.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_20.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_20, CType(20, Short))
		Me._txtname_20.Location = New System.Drawing.Point(0, 0)
		Me._txtname_20.MaxLength = 40
		Me._txtname_20.Name = "_txtname_20"
		Me._txtname_20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_20.Size = New System.Drawing.Size(185, 15)
		Me._txtname_20.TabIndex = 248
		Me._txtname_20.Visible = False
		Me.lst_qrmp.BackColor = System.Drawing.SystemColors.Window
		Me.lst_qrmp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lst_qrmp.CheckOnClick = True
		Me.lst_qrmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lst_qrmp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lst_qrmp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lst_qrmp.Location = New System.Drawing.Point(0, 0)
		Me.lst_qrmp.Name = "lst_qrmp"
		Me.lst_qrmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lst_qrmp.Size = New System.Drawing.Size(134, 36)
		Me.lst_qrmp.TabIndex = 247
		Me.lst_qrmp.Visible = False
		Me._ChkArray_10.BackColor = System.Drawing.SystemColors.Window
		Me._ChkArray_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._ChkArray_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._ChkArray_10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._ChkArray_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.ChkArray.SetIndex(_ChkArray_10, CType(10, Short))
		Me._ChkArray_10.Location = New System.Drawing.Point(176, 162)
		Me._ChkArray_10.Name = "_ChkArray_10"
		Me._ChkArray_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._ChkArray_10.Size = New System.Drawing.Size(241, 32)
		Me._ChkArray_10.TabIndex = 246
		Me._ChkArray_10.Tag = "CHKGST_QUARTER"
		Me._ChkArray_10.Text = "GSTR-1, 3B - Quarterly Return && Monthly Payment (from Jan-2021)"
		Me._ChkArray_10.UseVisualStyleBackColor = False
		Me._ChkArray_10.Visible = False
		Me.pbdemohelp.BackColor = System.Drawing.SystemColors.Control
		Me.pbdemohelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pbdemohelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.pbdemohelp.Location = New System.Drawing.Point(552, 461)
		Me.pbdemohelp.Name = "pbdemohelp"
		Me.pbdemohelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.pbdemohelp.Size = New System.Drawing.Size(18, 20)
		Me.pbdemohelp.TabIndex = 235
		Me.pbdemohelp.TabStop = False
		Me.pbdemohelp.Visible = False
		Me._txtname_18.AcceptsReturn = True
		Me._txtname_18.BackColor = System.Drawing.SystemColors.Window
		Me._txtname_18.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_18.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_18.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_18, CType(18, Short))
		Me._txtname_18.Location = New System.Drawing.Point(0, 0)
		Me._txtname_18.MaxLength = 0
		Me._txtname_18.Name = "_txtname_18"
		Me._txtname_18.ReadOnly = True
		Me._txtname_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_18.Size = New System.Drawing.Size(81, 15)
		Me._txtname_18.TabIndex = 228
		Me._txtname_18.Visible = False
		Me._Picasstyear1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Picasstyear1_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._Picasstyear1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Picasstyear1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Picasstyear1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picasstyear1.SetIndex(_Picasstyear1_2, CType(2, Short))
		Me._Picasstyear1_2.Location = New System.Drawing.Point(0, 15)
		Me._Picasstyear1_2.Name = "_Picasstyear1_2"
		Me._Picasstyear1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Picasstyear1_2.Size = New System.Drawing.Size(17, 17)
		Me._Picasstyear1_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me._Picasstyear1_2.TabIndex = 226
		Me._Picasstyear1_2.TabStop = False
		Me._Picasstyear1_2.Visible = False
		Me._ChkArray_9.BackColor = System.Drawing.SystemColors.Window
		Me._ChkArray_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._ChkArray_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._ChkArray_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._ChkArray_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.ChkArray.SetIndex(_ChkArray_9, CType(9, Short))
		Me._ChkArray_9.Location = New System.Drawing.Point(176, 135)
		Me._ChkArray_9.Name = "_ChkArray_9"
		Me._ChkArray_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._ChkArray_9.Size = New System.Drawing.Size(241, 22)
		Me._ChkArray_9.TabIndex = 229
		Me._ChkArray_9.Tag = "CHKGST_QUARTER"
		Me._ChkArray_9.Text = "GSTR-1 Quarterly Return filing"
		Me._ChkArray_9.UseVisualStyleBackColor = False
		Me._ChkArray_9.Visible = False
		Me._Command1_3.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._Command1_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._Command1_3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Command1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.SetIndex(_Command1_3, CType(3, Short))
		Me._Command1_3.Location = New System.Drawing.Point(536, 241)
		Me._Command1_3.Name = "_Command1_3"
		Me._Command1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_3.Size = New System.Drawing.Size(185, 31)
		Me._Command1_3.TabIndex = 204
		Me._Command1_3.Tag = "GST_SUPPLIERINFO"
		Me._Command1_3.Text = "..."
		Me._Command1_3.UseVisualStyleBackColor = False
		Me._Command1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._Command1_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._Command1_2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Command1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.SetIndex(_Command1_2, CType(2, Short))
		Me._Command1_2.Location = New System.Drawing.Point(536, 201)
		Me._Command1_2.Name = "_Command1_2"
		Me._Command1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_2.Size = New System.Drawing.Size(185, 31)
		Me._Command1_2.TabIndex = 205
		Me._Command1_2.Tag = "GST_OTHERINFO"
		Me._Command1_2.Text = "..."
		Me._Command1_2.UseVisualStyleBackColor = False
		Me._txtname_16.AcceptsReturn = True
		Me._txtname_16.BackColor = System.Drawing.Color.White
		Me._txtname_16.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_16.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_16.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_16.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_16, CType(16, Short))
		Me._txtname_16.Location = New System.Drawing.Point(536, 59)
		Me._txtname_16.MaxLength = 40
		Me._txtname_16.Name = "_txtname_16"
		Me._txtname_16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_16.Size = New System.Drawing.Size(185, 16)
		Me._txtname_16.TabIndex = 199
		Me._txtname_16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._txtname_13.AcceptsReturn = True
		Me._txtname_13.BackColor = System.Drawing.Color.White
		Me._txtname_13.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_13.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_13.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_13, CType(13, Short))
		Me._txtname_13.Location = New System.Drawing.Point(176, 89)
		Me._txtname_13.MaxLength = 40
		Me._txtname_13.Name = "_txtname_13"
		Me._txtname_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_13.Size = New System.Drawing.Size(185, 16)
		Me._txtname_13.TabIndex = 196
		Me._txtname_13.Visible = False
		Me._picNext_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
		Me._picNext_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._picNext_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._picNext_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picNext.SetIndex(_picNext_1, CType(1, Short))
		Me._picNext_1.Location = New System.Drawing.Point(632, 446)
		Me._picNext_1.Name = "_picNext_1"
		Me._picNext_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._picNext_1.Size = New System.Drawing.Size(79, 22)
		Me._picNext_1.TabIndex = 206
		Me._picNext_1.TabStop = True
		Me._Command1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._Command1_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._Command1_0.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.SetIndex(_Command1_0, CType(0, Short))
		Me._Command1_0.Location = New System.Drawing.Point(536, 126)
		Me._Command1_0.Name = "_Command1_0"
		Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_0.Size = New System.Drawing.Size(185, 31)
		Me._Command1_0.TabIndex = 201
		Me._Command1_0.Tag = "GST_HSN"
		Me._Command1_0.Text = "..."
		Me._Command1_0.UseVisualStyleBackColor = False
		Me._txtname_17.AcceptsReturn = True
		Me._txtname_17.BackColor = System.Drawing.Color.White
		Me._txtname_17.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_17.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_17.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_17.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_17, CType(17, Short))
		Me._txtname_17.Location = New System.Drawing.Point(536, 89)
		Me._txtname_17.MaxLength = 40
		Me._txtname_17.Name = "_txtname_17"
		Me._txtname_17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_17.Size = New System.Drawing.Size(185, 16)
		Me._txtname_17.TabIndex = 200
		Me._txtname_17.Visible = False
		Me._txtname_15.AcceptsReturn = True
		Me._txtname_15.BackColor = System.Drawing.Color.White
		Me._txtname_15.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_15.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_15.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_15.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_15, CType(15, Short))
		Me._txtname_15.Location = New System.Drawing.Point(536, 30)
		Me._txtname_15.MaxLength = 40
		Me._txtname_15.Name = "_txtname_15"
		Me._txtname_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_15.Size = New System.Drawing.Size(185, 16)
		Me._txtname_15.TabIndex = 198
		Me._txtname_15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._txtname_14.AcceptsReturn = True
		Me._txtname_14.BackColor = System.Drawing.Color.White
		Me._txtname_14.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_14.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_14.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_14.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_14, CType(14, Short))
		Me._txtname_14.Location = New System.Drawing.Point(176, 119)
		Me._txtname_14.MaxLength = 40
		Me._txtname_14.Name = "_txtname_14"
		Me._txtname_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_14.Size = New System.Drawing.Size(185, 16)
		Me._txtname_14.TabIndex = 197
		Me._txtname_12.AcceptsReturn = True
		Me._txtname_12.BackColor = System.Drawing.Color.White
		Me._txtname_12.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_12.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_12.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_12, CType(12, Short))
		Me._txtname_12.Location = New System.Drawing.Point(177, 59)
		Me._txtname_12.MaxLength = 100
		Me._txtname_12.Name = "_txtname_12"
		Me._txtname_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_12.Size = New System.Drawing.Size(185, 16)
		Me._txtname_12.TabIndex = 195
		Me._txtname_11.AcceptsReturn = True
		Me._txtname_11.BackColor = System.Drawing.Color.White
		Me._txtname_11.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_11.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_11.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.SetIndex(_txtname_11, CType(11, Short))
		Me._txtname_11.Location = New System.Drawing.Point(177, 30)
		Me._txtname_11.MaxLength = 17
		Me._txtname_11.Name = "_txtname_11"
		Me._txtname_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_11.Size = New System.Drawing.Size(185, 16)
		Me._txtname_11.TabIndex = 194
		Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Command1_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._Command1_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._Command1_1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.SetIndex(_Command1_1, CType(1, Short))
		Me._Command1_1.Location = New System.Drawing.Point(536, 163)
		Me._Command1_1.Name = "_Command1_1"
		Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Command1_1.Size = New System.Drawing.Size(185, 31)
		Me._Command1_1.TabIndex = 203
		Me._Command1_1.Tag = "GST_CLIENTINFO"
		Me._Command1_1.Text = "..."
		Me._Command1_1.UseVisualStyleBackColor = False
		Me.lblunregcopy.AutoSize = True
		Me.lblunregcopy.BackColor = System.Drawing.Color.Transparent
		Me.lblunregcopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblunregcopy.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblunregcopy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblunregcopy.Location = New System.Drawing.Point(568, 7)
		Me.lblunregcopy.Name = "lblunregcopy"
		Me.lblunregcopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblunregcopy.Size = New System.Drawing.Size(142, 18)
		Me.lblunregcopy.TabIndex = 236
		Me.lblunregcopy.Text = "Unregistered Copy"
		Me.lblunregcopy.Visible = False
		Me.lblgstdemocount.BackColor = System.Drawing.Color.Transparent
		Me.lblgstdemocount.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblgstdemocount.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblgstdemocount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblgstdemocount.Location = New System.Drawing.Point(216, 468)
		Me.lblgstdemocount.Name = "lblgstdemocount"
		Me.lblgstdemocount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblgstdemocount.Size = New System.Drawing.Size(457, 23)
		Me.lblgstdemocount.TabIndex = 234
		Me.lblgstdemocount.Text = "Your trial period has expired. Please register"
		Me.lblgstdemocount.Visible = False
		Me._Label1_31.BackColor = System.Drawing.Color.Transparent
		Me._Label1_31.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_31.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_31.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(_Label1_31, CType(31, Short))
		Me._Label1_31.Location = New System.Drawing.Point(0, 0)
		Me._Label1_31.Name = "_Label1_31"
		Me._Label1_31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_31.Size = New System.Drawing.Size(87, 12)
		Me._Label1_31.TabIndex = 227
		Me._Label1_31.Text = "Starting Quarter"
		Me._Label1_31.Visible = False
		Me._Label1_30.AutoSize = True
		Me._Label1_30.BackColor = System.Drawing.Color.Transparent
		Me._Label1_30.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_30.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_30, CType(30, Short))
		Me._Label1_30.Location = New System.Drawing.Point(460, 241)
		Me._Label1_30.Name = "_Label1_30"
		Me._Label1_30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_30.Size = New System.Drawing.Size(80, 16)
		Me._Label1_30.TabIndex = 221
		Me._Label1_30.Text = "Supplier List"
		Me._Label1_29.AutoSize = True
		Me._Label1_29.BackColor = System.Drawing.Color.Transparent
		Me._Label1_29.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_29, CType(29, Short))
		Me._Label1_29.Location = New System.Drawing.Point(368, 30)
		Me._Label1_29.Name = "_Label1_29"
		Me._Label1_29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_29.Size = New System.Drawing.Size(64, 16)
		Me._Label1_29.TabIndex = 219
		Me._Label1_29.Text = "Turnover"
		Me._Label1_27.AutoSize = True
		Me._Label1_27.BackColor = System.Drawing.Color.Transparent
		Me._Label1_27.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_27, CType(27, Short))
		Me._Label1_27.Location = New System.Drawing.Point(472, 201)
		Me._Label1_27.Name = "_Label1_27"
		Me._Label1_27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_27.Size = New System.Drawing.Size(64, 16)
		Me._Label1_27.TabIndex = 218
		Me._Label1_27.Text = "Other info"
		Me._Label1_23.AutoSize = True
		Me._Label1_23.BackColor = System.Drawing.Color.Transparent
		Me._Label1_23.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_23.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_23, CType(23, Short))
		Me._Label1_23.Location = New System.Drawing.Point(440, 59)
		Me._Label1_23.Name = "_Label1_23"
		Me._Label1_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_23.Size = New System.Drawing.Size(98, 16)
		Me._Label1_23.TabIndex = 217
		Me._Label1_23.Text = "April to June-17"
		Me._Label1_18.AutoSize = True
		Me._Label1_18.BackColor = System.Drawing.Color.Transparent
		Me._Label1_18.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_18, CType(18, Short))
		Me._Label1_18.Location = New System.Drawing.Point(56, 89)
		Me._Label1_18.Name = "_Label1_18"
		Me._Label1_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_18.Size = New System.Drawing.Size(115, 16)
		Me._Label1_18.TabIndex = 216
		Me._Label1_18.Text = "Trade name, if any"
		Me._Label1_18.Visible = False
		Me._Label1_26.AutoSize = True
		Me._Label1_26.BackColor = System.Drawing.Color.Transparent
		Me._Label1_26.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_26, CType(26, Short))
		Me._Label1_26.Location = New System.Drawing.Point(448, 163)
		Me._Label1_26.Name = "_Label1_26"
		Me._Label1_26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_26.Size = New System.Drawing.Size(89, 16)
		Me._Label1_26.TabIndex = 213
		Me._Label1_26.Text = "Customer List"
		Me._Label1_25.AutoSize = True
		Me._Label1_25.BackColor = System.Drawing.Color.Transparent
		Me._Label1_25.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_25, CType(25, Short))
		Me._Label1_25.Location = New System.Drawing.Point(414, 134)
		Me._Label1_25.Name = "_Label1_25"
		Me._Label1_25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_25.Size = New System.Drawing.Size(124, 16)
		Me._Label1_25.TabIndex = 212
		Me._Label1_25.Text = "Goods/Services List"
		Me._Label1_24.AutoSize = True
		Me._Label1_24.BackColor = System.Drawing.Color.Transparent
		Me._Label1_24.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_24, CType(24, Short))
		Me._Label1_24.Location = New System.Drawing.Point(496, 89)
		Me._Label1_24.Name = "_Label1_24"
		Me._Label1_24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_24.Size = New System.Drawing.Size(45, 16)
		Me._Label1_24.TabIndex = 211
		Me._Label1_24.Text = "Forms"
		Me._Label1_22.AutoSize = True
		Me._Label1_22.BackColor = System.Drawing.Color.Transparent
		Me._Label1_22.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_22, CType(22, Short))
		Me._Label1_22.Location = New System.Drawing.Point(448, 30)
		Me._Label1_22.Name = "_Label1_22"
		Me._Label1_22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_22.Size = New System.Drawing.Size(89, 16)
		Me._Label1_22.TabIndex = 210
		Me._Label1_22.Text = "Last Fin. Year"
		Me._Label1_21.AutoSize = True
		Me._Label1_21.BackColor = System.Drawing.Color.Transparent
		Me._Label1_21.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_21, CType(21, Short))
		Me._Label1_21.Location = New System.Drawing.Point(112, 119)
		Me._Label1_21.Name = "_Label1_21"
		Me._Label1_21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_21.Size = New System.Drawing.Size(70, 16)
		Me._Label1_21.TabIndex = 209
		Me._Label1_21.Text = "Mobile No."
		Me._Label1_19.AutoSize = True
		Me._Label1_19.BackColor = System.Drawing.Color.Transparent
		Me._Label1_19.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_19.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_19, CType(19, Short))
		Me._Label1_19.Location = New System.Drawing.Point(16, 119)
		Me._Label1_19.Name = "_Label1_19"
		Me._Label1_19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_19.Size = New System.Drawing.Size(0, 16)
		Me._Label1_19.TabIndex = 208
		Me._Label1_19.Visible = False
		Me._Label1_16.AutoSize = True
		Me._Label1_16.BackColor = System.Drawing.Color.Transparent
		Me._Label1_16.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_16, CType(16, Short))
		Me._Label1_16.Location = New System.Drawing.Point(128, 37)
		Me._Label1_16.Name = "_Label1_16"
		Me._Label1_16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_16.Size = New System.Drawing.Size(46, 16)
		Me._Label1_16.TabIndex = 207
		Me._Label1_16.Text = "GSTIN"
		Me._Label1_17.AutoSize = True
		Me._Label1_17.BackColor = System.Drawing.Color.Transparent
		Me._Label1_17.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.SetIndex(_Label1_17, CType(17, Short))
		Me._Label1_17.Location = New System.Drawing.Point(104, 59)
		Me._Label1_17.Name = "_Label1_17"
		Me._Label1_17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_17.Size = New System.Drawing.Size(75, 16)
		Me._Label1_17.TabIndex = 202
		Me._Label1_17.Text = "Legal name"
		Me.lbldummy.BackColor = System.Drawing.SystemColors.Control
		Me.lbldummy.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbldummy.Enabled = False
		Me.lbldummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbldummy.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbldummy.Location = New System.Drawing.Point(110, 32)
		Me.lbldummy.Name = "lbldummy"
		Me.lbldummy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbldummy.Size = New System.Drawing.Size(6, 1)
		Me.lbldummy.TabIndex = 141
		Me.lbldummy.Visible = False
		Me.lblgtooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.lblgtooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblgtooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblgtooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblgtooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblgtooltip.Location = New System.Drawing.Point(684, 269)
		Me.lblgtooltip.Name = "lblgtooltip"
		Me.lblgtooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblgtooltip.Size = New System.Drawing.Size(133, 19)
		Me.lblgtooltip.TabIndex = 263
		Me.lblgtooltip.Text = "Enter the Source Name here"
		Me.lblgtooltip.Visible = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
	End Sub
#End Region 
End Class
