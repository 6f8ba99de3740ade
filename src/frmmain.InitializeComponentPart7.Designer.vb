Partial Class frmmain
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitializeComponentPart7()
		Dim resources As System.ComponentModel.ComponentResourceManager
		resources = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))
		_mnusubGSTErtrn_15.Tag = "GSTRCMP4"
		_mnusubGSTErtrn_15.Text = "                            - Quarter4"
		_mnusubGSTErtrn_15.Visible = False
		Me.mnusubGSTErtrn.SetIndex(_mnusubGSTErtrn_16, CType(16, Short))
		_mnusubGSTErtrn_16.Name = "_mnusubGSTErtrn_16"
		_mnusubGSTErtrn_16.Size = New System.Drawing.Size(212, 22)
		_mnusubGSTErtrn_16.Tag = "GSTR4ANNUAL"
		_mnusubGSTErtrn_16.Text = "GSTR-4 Annual"
		Me.mnuGstr9ExcelExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem(){Me._mnusubGstr9exp_0, Me._mnusubGstr9exp_1})
		Me.mnuGstr9ExcelExport.Name = "mnuGstr9ExcelExport"
		Me.mnuGstr9ExcelExport.Size = New System.Drawing.Size(157, 18)
		Me.mnuGstr9ExcelExport.Tag = "GSTR9EXCELEXPORT"
		Me.mnuGstr9ExcelExport.Text = "annual return excel export"
		Me.mnuGstr9ExcelExport.Visible = False
		Me.mnusubGstr9exp.SetIndex(Me._mnusubGstr9exp_0, CType(0, Short))
		Me._mnusubGstr9exp_0.Name = "_mnusubGstr9exp_0"
		Me._mnusubGstr9exp_0.Size = New System.Drawing.Size(285, 22)
		Me._mnusubGstr9exp_0.Tag = "GSTR9EXCSUMRET"
		Me._mnusubGstr9exp_0.Text = "Generate - Annual summary "
		Me.mnusubGstr9exp.SetIndex(Me._mnusubGstr9exp_1, CType(1, Short))
		Me._mnusubGstr9exp_1.Name = "_mnusubGstr9exp_1"
		Me._mnusubGstr9exp_1.Size = New System.Drawing.Size(285, 22)
		Me._mnusubGstr9exp_1.Tag = "GSTR9EXCALLDATA"
		Me._mnusubGstr9exp_1.Text = "                - All months consolidated data"
		Me.fraonlinefeature.BackColor = System.Drawing.SystemColors.Control
		Me.fraonlinefeature.Controls.Add(Me.lblNote)
		Me.fraonlinefeature.Controls.Add(Me.cmd_onlinefeaturecancel)
		Me.fraonlinefeature.Controls.Add(Me.lbl_onlinefeature)
		Me.fraonlinefeature.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraonlinefeature.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraonlinefeature.Location = New System.Drawing.Point(0, 30)
		Me.fraonlinefeature.Name = "fraonlinefeature"
		Me.fraonlinefeature.Padding = New System.Windows.Forms.Padding(0)
		Me.fraonlinefeature.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraonlinefeature.Size = New System.Drawing.Size(489, 224)
		Me.fraonlinefeature.TabIndex = 259
		Me.fraonlinefeature.TabStop = False
		Me.fraonlinefeature.Visible = False
		Me.lblNote.AutoSize = True
		Me.lblNote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNote.Location = New System.Drawing.Point(0, 13)
		Me.lblNote.Name = "lblNote"
		Me.lblNote.Size = New System.Drawing.Size(0, 16)
		Me.lblNote.TabIndex = 262
		Me.lblNote.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblNote.Visible = False
		Me.cmd_onlinefeaturecancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmd_onlinefeaturecancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmd_onlinefeaturecancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmd_onlinefeaturecancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmd_onlinefeaturecancel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmd_onlinefeaturecancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmd_onlinefeaturecancel.Location = New System.Drawing.Point(192, 104)
		Me.cmd_onlinefeaturecancel.Name = "cmd_onlinefeaturecancel"
		Me.cmd_onlinefeaturecancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmd_onlinefeaturecancel.Size = New System.Drawing.Size(81, 31)
		Me.cmd_onlinefeaturecancel.TabIndex = 260
		Me.cmd_onlinefeaturecancel.Text = "Cancel"
		Me.cmd_onlinefeaturecancel.UseVisualStyleBackColor = False
		Me.lbl_onlinefeature.AutoSize = True
		Me.lbl_onlinefeature.BackColor = System.Drawing.Color.Transparent
		Me.lbl_onlinefeature.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl_onlinefeature.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_onlinefeature.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbl_onlinefeature.Location = New System.Drawing.Point(80, 74)
		Me.lbl_onlinefeature.Name = "lbl_onlinefeature"
		Me.lbl_onlinefeature.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl_onlinefeature.Size = New System.Drawing.Size(292, 18)
		Me.lbl_onlinefeature.TabIndex = 261
		Me.lbl_onlinefeature.Text = "Online feature is going on. Please wait..."
		Me.lbl_onlinefeature.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.FraTraining.BackColor = System.Drawing.SystemColors.Window
		Me.FraTraining.Controls.Add(Me.PicTraining)
		Me.FraTraining.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraTraining.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraTraining.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraTraining.Location = New System.Drawing.Point(0, 22)
		Me.FraTraining.Name = "FraTraining"
		Me.FraTraining.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraTraining.Size = New System.Drawing.Size(81, 31)
		Me.FraTraining.TabIndex = 238
		Me.FraTraining.Visible = False
		Me.PicTraining.BackColor = System.Drawing.SystemColors.Window
		Me.PicTraining.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicTraining.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicTraining.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicTraining.Location = New System.Drawing.Point(0, 0)
		Me.PicTraining.Name = "PicTraining"
		Me.PicTraining.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicTraining.Size = New System.Drawing.Size(49, 17)
		Me.PicTraining.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PicTraining.TabIndex = 239
		Me.PicTraining.TabStop = False
		Me.frabetaedit.BackColor = System.Drawing.SystemColors.Control
		Me.frabetaedit.Controls.Add(Me.lblbetaedit)
		Me.frabetaedit.Cursor = System.Windows.Forms.Cursors.Default
		Me.frabetaedit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frabetaedit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frabetaedit.Location = New System.Drawing.Point(448, 275)
		Me.frabetaedit.Name = "frabetaedit"
		Me.frabetaedit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frabetaedit.Size = New System.Drawing.Size(81, 31)
		Me.frabetaedit.TabIndex = 137
		Me.frabetaedit.Visible = False
		Me.lblbetaedit.BackColor = System.Drawing.SystemColors.Control
		Me.lblbetaedit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblbetaedit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblbetaedit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblbetaedit.Location = New System.Drawing.Point(0, 0)
		Me.lblbetaedit.Name = "lblbetaedit"
		Me.lblbetaedit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblbetaedit.Size = New System.Drawing.Size(4, 15)
		Me.lblbetaedit.TabIndex = 139
		Me.lblbetaedit.Text = "Edited in beta version"
		Me.Fraoffer.BackColor = System.Drawing.SystemColors.Window
		Me.Fraoffer.Controls.Add(Me.PicfreeOffer)
		Me.Fraoffer.Cursor = System.Windows.Forms.Cursors.Default
		Me.Fraoffer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Fraoffer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Fraoffer.Location = New System.Drawing.Point(0, 22)
		Me.Fraoffer.Name = "Fraoffer"
		Me.Fraoffer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fraoffer.Size = New System.Drawing.Size(81, 31)
		Me.Fraoffer.TabIndex = 223
		Me.Fraoffer.Visible = False
		Me.PicfreeOffer.BackColor = System.Drawing.SystemColors.Window
		Me.PicfreeOffer.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicfreeOffer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicfreeOffer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicfreeOffer.Location = New System.Drawing.Point(0, 0)
		Me.PicfreeOffer.Name = "PicfreeOffer"
		Me.PicfreeOffer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicfreeOffer.Size = New System.Drawing.Size(49, 17)
		Me.PicfreeOffer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PicfreeOffer.TabIndex = 224
		Me.PicfreeOffer.TabStop = False
		Me.lstGrids.BackColor = System.Drawing.SystemColors.Window
		Me.lstGrids.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstGrids.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstGrids.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstGrids.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstGrids.ItemHeight = 16
		Me.lstGrids.Location = New System.Drawing.Point(152, 93)
		Me.lstGrids.Name = "lstGrids"
		Me.lstGrids.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstGrids.Size = New System.Drawing.Size(200, 114)
		Me.lstGrids.TabIndex = 220
		Me.lstGrids.Visible = False
		Me._Toolbar_0.AutoSize = False
		Me._Toolbar_0.BackColor = System.Drawing.Color.Transparent
		Me._Toolbar_0.CanOverflow = False
		Me._Toolbar_0.Dock = System.Windows.Forms.DockStyle.None
		Me._Toolbar_0.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar.SetIndex(Me._Toolbar_0, CType(0, Short))
		Me._Toolbar_0.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.__Toolbar_0_Button1, Me.__Toolbar_0_Button2, Me.__Toolbar_0_Button3})
		Me._Toolbar_0.Location = New System.Drawing.Point(0, 116)
		Me._Toolbar_0.Name = "_Toolbar_0"
		Me._Toolbar_0.Size = New System.Drawing.Size(969, 23)
		Me._Toolbar_0.TabIndex = 190
		Me.__Toolbar_0_Button1.AutoSize = False
		Me.__Toolbar_0_Button1.Name = "__Toolbar_0_Button1"
		Me.__Toolbar_0_Button1.Size = New System.Drawing.Size(24, 22)
		Me.__Toolbar_0_Button1.Tag = "ERETUPLOAD"
		Me.__Toolbar_0_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_0_Button2.AutoSize = False
		Me.__Toolbar_0_Button2.Name = "__Toolbar_0_Button2"
		Me.__Toolbar_0_Button2.Size = New System.Drawing.Size(24, 22)
		Me.__Toolbar_0_Button2.Tag = "RETURNRECHECK"
		Me.__Toolbar_0_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_0_Button3.AutoSize = False
		Me.__Toolbar_0_Button3.Name = "__Toolbar_0_Button3"
		Me.__Toolbar_0_Button3.Size = New System.Drawing.Size(24, 22)
		Me.__Toolbar_0_Button3.Tag = "ITRVERFPEND"
		Me.__Toolbar_0_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.timerLinkWindow.Interval = 10
		Me.txtLink.AcceptsReturn = True
		Me.txtLink.BackColor = System.Drawing.SystemColors.Window
		Me.txtLink.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLink.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLink.Location = New System.Drawing.Point(0, 37)
		Me.txtLink.MaxLength = 0
		Me.txtLink.Name = "txtLink"
		Me.txtLink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLink.Size = New System.Drawing.Size(49, 20)
		Me.txtLink.TabIndex = 129
		Me.txtLink.Text = "For DDE"
		Me.txtLink.Visible = False
		Me.FrmXML.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me.FrmXML.Controls.Add(Me._chkShowAll_2)
		Me.FrmXML.Controls.Add(Me.TxtTooltip)
		Me.FrmXML.Controls.Add(Me._chkShowAll_1)
		Me.FrmXML.Controls.Add(Me.cmdXmlExcel)
		Me.FrmXML.Controls.Add(Me.txtXmlInput)
		Me.FrmXML.Controls.Add(Me.cmdProc)
		Me.FrmXML.Controls.Add(Me.cmdclose)
		Me.FrmXML.Controls.Add(Me._chkShowAll_0)
		Me.FrmXML.Controls.Add(Me.cmdChange)
		Me.FrmXML.Controls.Add(Me.msfgWarning)
		Me.FrmXML.Controls.Add(Me.msfgxml)
		Me.FrmXML.Controls.Add(Me._lblErrWarningButton_2)
		Me.FrmXML.Controls.Add(Me._lblErrWarningButton_3)
		Me.FrmXML.Controls.Add(Me._lblErrWarningButton_1)
		Me.FrmXML.Controls.Add(Me._lblErrWarningButton_0)
		Me.FrmXML.Controls.Add(Me.lblerrlinkhelp)
		Me.FrmXML.Controls.Add(Me.lblPages)
		Me.FrmXML.Cursor = System.Windows.Forms.Cursors.Default
		Me.FrmXML.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrmXML.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrmXML.Location = New System.Drawing.Point(0, 526)
		Me.FrmXML.Name = "FrmXML"
		Me.FrmXML.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrmXML.Size = New System.Drawing.Size(789, 512)
		Me.FrmXML.TabIndex = 131
		Me.FrmXML.Visible = False
		Me._chkShowAll_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me._chkShowAll_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkShowAll_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkShowAll_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowAll.SetIndex(Me._chkShowAll_2, CType(2, Short))
		Me._chkShowAll_2.Location = New System.Drawing.Point(32, 461)
		Me._chkShowAll_2.Name = "_chkShowAll_2"
		Me._chkShowAll_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkShowAll_2.Size = New System.Drawing.Size(148, 37)
		Me._chkShowAll_2.TabIndex = 191
		Me._chkShowAll_2.TabStop = False
		Me._chkShowAll_2.Text = "Show All"
		Me._chkShowAll_2.UseVisualStyleBackColor = False
		Me.TxtTooltip.AcceptsReturn = True
		Me.TxtTooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
		Me.TxtTooltip.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TxtTooltip.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtTooltip.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtTooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtTooltip.Location = New System.Drawing.Point(0, 0)
		Me.TxtTooltip.MaxLength = 0
		Me.TxtTooltip.Multiline = True
		Me.TxtTooltip.Name = "TxtTooltip"
		Me.TxtTooltip.ReadOnly = True
		Me.TxtTooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtTooltip.Size = New System.Drawing.Size(129, 23)
		Me.TxtTooltip.TabIndex = 181
		Me.TxtTooltip.Visible = False
		Me._chkShowAll_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me._chkShowAll_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkShowAll_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkShowAll_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowAll.SetIndex(Me._chkShowAll_1, CType(1, Short))
		Me._chkShowAll_1.Location = New System.Drawing.Point(32, 461)
		Me._chkShowAll_1.Name = "_chkShowAll_1"
		Me._chkShowAll_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkShowAll_1.Size = New System.Drawing.Size(148, 37)
		Me._chkShowAll_1.TabIndex = 178
		Me._chkShowAll_1.TabStop = False
		Me._chkShowAll_1.Text = "Do not show warnings for this file again"
		Me._chkShowAll_1.UseVisualStyleBackColor = False
		Me.cmdXmlExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me.cmdXmlExcel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdXmlExcel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdXmlExcel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdXmlExcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdXmlExcel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdXmlExcel.Location = New System.Drawing.Point(201, 460)
		Me.cmdXmlExcel.Name = "cmdXmlExcel"
		Me.cmdXmlExcel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdXmlExcel.Size = New System.Drawing.Size(92, 33)
		Me.cmdXmlExcel.TabIndex = 136
		Me.cmdXmlExcel.Text = "Export to Excel"
		Me.cmdXmlExcel.UseVisualStyleBackColor = False
		Me.txtXmlInput.AcceptsReturn = True
		Me.txtXmlInput.BackColor = System.Drawing.SystemColors.Window
		Me.txtXmlInput.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtXmlInput.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtXmlInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXmlInput.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtXmlInput.Location = New System.Drawing.Point(571, 55)
		Me.txtXmlInput.MaxLength = 0
		Me.txtXmlInput.Name = "txtXmlInput"
		Me.txtXmlInput.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXmlInput.Size = New System.Drawing.Size(140, 13)
		Me.txtXmlInput.TabIndex = 135
		Me.txtXmlInput.Visible = False
		Me.cmdProc.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me.cmdProc.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdProc.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdProc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdProc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdProc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdProc.Location = New System.Drawing.Point(292, 460)
		Me.cmdProc.Name = "cmdProc"
		Me.cmdProc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdProc.Size = New System.Drawing.Size(108, 33)
		Me.cmdProc.TabIndex = 134
		Me.cmdProc.Text = "Generate e-Return"
		Me.cmdProc.UseVisualStyleBackColor = False
		Me.cmdclose.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdclose.Location = New System.Drawing.Point(399, 460)
		Me.cmdclose.Name = "cmdclose"
		Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdclose.Size = New System.Drawing.Size(92, 33)
		Me.cmdclose.TabIndex = 133
		Me.cmdclose.Text = "Close"
		Me.cmdclose.UseVisualStyleBackColor = False
		Me._chkShowAll_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me._chkShowAll_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkShowAll_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkShowAll_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowAll.SetIndex(Me._chkShowAll_0, CType(0, Short))
		Me._chkShowAll_0.Location = New System.Drawing.Point(38, 469)
		Me._chkShowAll_0.Name = "_chkShowAll_0"
		Me._chkShowAll_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkShowAll_0.Size = New System.Drawing.Size(148, 37)
		Me._chkShowAll_0.TabIndex = 132
		Me._chkShowAll_0.TabStop = False
		Me._chkShowAll_0.Text = "Show All"
		Me._chkShowAll_0.UseVisualStyleBackColor = False
		Me.cmdChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(217,Byte),Integer), CType(CType(211,Byte),Integer))
		Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdChange.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdChange.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChange.Location = New System.Drawing.Point(579, 460)
		Me.cmdChange.Name = "cmdChange"
		Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdChange.Size = New System.Drawing.Size(92, 33)
		Me.cmdChange.TabIndex = 151
		Me.cmdChange.Text = "Change Values"
		Me.cmdChange.UseVisualStyleBackColor = False
		Me.msfgWarning.Location = New System.Drawing.Point(8, 32)
		Me.msfgWarning.Name = "msfgWarning"
		Me.msfgWarning.OcxState = CType(resources.GetObject("msfgWarning.OcxState"),System.Windows.Forms.AxHost.State)
		Me.msfgWarning.Size = New System.Drawing.Size(781, 448)
		Me.msfgWarning.TabIndex = 180
		Me.msfgxml.Location = New System.Drawing.Point(5, 26)
		Me.msfgxml.Name = "msfgxml"
		Me.msfgxml.OcxState = CType(resources.GetObject("msfgxml.OcxState"),System.Windows.Forms.AxHost.State)
		Me.msfgxml.Size = New System.Drawing.Size(781, 440)
		Me.msfgxml.TabIndex = 140
		Me.lblerrlinkhelp.AutoSize = True
		Me.lblerrlinkhelp.BackColor = System.Drawing.Color.Transparent
		Me.lblerrlinkhelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblerrlinkhelp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblerrlinkhelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.lblerrlinkhelp.Location = New System.Drawing.Point(0, 193)
		Me.lblerrlinkhelp.Name = "lblerrlinkhelp"
		Me.lblerrlinkhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblerrlinkhelp.Size = New System.Drawing.Size(392, 15)
		Me.lblerrlinkhelp.TabIndex = 161
		Me.lblerrlinkhelp.Text = "To go to the 'Error' or 'Warning' cell, double click on the concerned Row."
		Me.lblPages.AutoSize = True
		Me.lblPages.BackColor = System.Drawing.Color.Transparent
		Me.lblPages.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPages.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.lblPages.Location = New System.Drawing.Point(682, 11)
		Me.lblPages.Name = "lblPages"
		Me.lblPages.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPages.Size = New System.Drawing.Size(67, 13)
		Me.lblPages.TabIndex = 155
		Me.lblPages.Text = "Records 0/0"
		Me.lblPages.Visible = False
		Me.LstPreChange.BackColor = System.Drawing.SystemColors.Window
		Me.LstPreChange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LstPreChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstPreChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstPreChange.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstPreChange.Items.AddRange(New Object(){"LstPreChange"})
		Me.LstPreChange.Location = New System.Drawing.Point(0, 22)
		Me.LstPreChange.Name = "LstPreChange"
		Me.LstPreChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstPreChange.Size = New System.Drawing.Size(49, 15)
		Me.LstPreChange.TabIndex = 166
		Me.LstPreChange.Visible = False
		Me.picdummy.BackColor = System.Drawing.SystemColors.Control
		Me.picdummy.Cursor = System.Windows.Forms.Cursors.Default
		Me.picdummy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picdummy.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picdummy.Location = New System.Drawing.Point(0, 22)
		Me.picdummy.Name = "picdummy"
		Me.picdummy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picdummy.Size = New System.Drawing.Size(215, 31)
		Me.picdummy.TabIndex = 164
		Me.picdummy.TabStop = False
		Me.Fraerr.BackColor = System.Drawing.SystemColors.Control
		Me.Fraerr.Controls.Add(Me._cmdErrorWindow_4)
		Me.Fraerr.Controls.Add(Me._cmdErrorWindow_2)
		Me.Fraerr.Controls.Add(Me._cmdErrorWindow_1)
		Me.Fraerr.Controls.Add(Me._cmdErrorWindow_0)
		Me.Fraerr.Controls.Add(Me._cmdErrorWindow_3)
		Me.Fraerr.Controls.Add(Me.msfgxmlerr)
		Me.Fraerr.Controls.Add(Me.Lblerr)
		Me.Fraerr.Controls.Add(Me.ShapeContainer9)
		Me.Fraerr.Cursor = System.Windows.Forms.Cursors.Default
		Me.Fraerr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Fraerr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Fraerr.Location = New System.Drawing.Point(72, 282)
		Me.Fraerr.Name = "Fraerr"
		Me.Fraerr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fraerr.Size = New System.Drawing.Size(593, 187)
		Me.Fraerr.TabIndex = 153
		Me.Fraerr.Visible = False
		Me._cmdErrorWindow_4.BackColor = System.Drawing.SystemColors.Control
		Me._cmdErrorWindow_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdErrorWindow_4.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._cmdErrorWindow_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._cmdErrorWindow_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdErrorWindow_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdErrorWindow.SetIndex(Me._cmdErrorWindow_4, CType(4, Short))
		Me._cmdErrorWindow_4.Location = New System.Drawing.Point(216, 149)
		Me._cmdErrorWindow_4.Name = "_cmdErrorWindow_4"
		Me._cmdErrorWindow_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdErrorWindow_4.Size = New System.Drawing.Size(105, 23)
		Me._cmdErrorWindow_4.TabIndex = 182
		Me._cmdErrorWindow_4.Text = "&Minimise"
		Me._cmdErrorWindow_4.UseVisualStyleBackColor = False
		Me._cmdErrorWindow_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdErrorWindow_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdErrorWindow_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._cmdErrorWindow_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._cmdErrorWindow_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdErrorWindow_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdErrorWindow.SetIndex(Me._cmdErrorWindow_2, CType(2, Short))
		Me._cmdErrorWindow_2.Location = New System.Drawing.Point(496, 162)
		Me._cmdErrorWindow_2.Name = "_cmdErrorWindow_2"
		Me._cmdErrorWindow_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdErrorWindow_2.Size = New System.Drawing.Size(89, 23)
		Me._cmdErrorWindow_2.TabIndex = 158
		Me._cmdErrorWindow_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._cmdErrorWindow_2.UseVisualStyleBackColor = False
		Me._cmdErrorWindow_3.BackColor = System.Drawing.SystemColors.Control
		Me._cmdErrorWindow_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdErrorWindow_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._cmdErrorWindow_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._cmdErrorWindow_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdErrorWindow_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdErrorWindow.SetIndex(Me._cmdErrorWindow_3, CType(3, Short))
		Me._cmdErrorWindow_3.Location = New System.Drawing.Point(338, 152)
		Me._cmdErrorWindow_3.Name = "_cmdErrorWindow_3"
		Me._cmdErrorWindow_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdErrorWindow_3.Size = New System.Drawing.Size(105, 23)
		Me._cmdErrorWindow_3.TabIndex = 154
		Me._cmdErrorWindow_3.Text = "&Error recheck"
		Me._cmdErrorWindow_3.UseVisualStyleBackColor = False
		Me.msfgxmlerr.Location = New System.Drawing.Point(7, 21)
		Me.msfgxmlerr.Name = "msfgxmlerr"
		Me.msfgxmlerr.OcxState = CType(resources.GetObject("msfgxmlerr.OcxState"),System.Windows.Forms.AxHost.State)
		Me.msfgxmlerr.Size = New System.Drawing.Size(577, 140)
		Me.msfgxmlerr.TabIndex = 159
		Me.Lblerr.AutoSize = True
		Me.Lblerr.BackColor = System.Drawing.SystemColors.Control
		Me.Lblerr.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lblerr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Lblerr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Lblerr.Location = New System.Drawing.Point(195, 0)
		Me.Lblerr.Name = "Lblerr"
		Me.Lblerr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lblerr.Size = New System.Drawing.Size(185, 19)
		Me.Lblerr.TabIndex = 160
		Me.Lblerr.Text = "Errors in Assessee Info"
		Me.Lblerr.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.ShapeContainer9.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer9.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer9.Name = "ShapeContainer9"
		Me.ShapeContainer9.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape(){Me._Shape_3})
		Me.ShapeContainer9.Size = New System.Drawing.Size(593, 187)
		Me.ShapeContainer9.TabIndex = 183
		Me.ShapeContainer9.TabStop = False
		Me._Shape_3.BackColor = System.Drawing.SystemColors.Window
		Me._Shape_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
		Me._Shape_3.BorderWidth = 3
		Me._Shape_3.FillColor = System.Drawing.Color.Black
		Me._Shape_3.Location = New System.Drawing.Point(0, 0)
		Me._Shape_3.Name = "_Shape_3"
		Me._Shape_3.Size = New System.Drawing.Size(553, 187)
		Me.MSFGsw.SetIndex(Me._MSFGsw_0, CType(0, Short))
		Me._MSFGsw_0.Location = New System.Drawing.Point(3, 355)
		Me._MSFGsw_0.Name = "_MSFGsw_0"
		Me._MSFGsw_0.OcxState = CType(resources.GetObject("_MSFGsw_0.OcxState"),System.Windows.Forms.AxHost.State)
		Me._MSFGsw_0.Size = New System.Drawing.Size(46, 39)
		Me._MSFGsw_0.TabIndex = 152
		Me._MSFGsw_0.Visible = False
		Me.fraprogress.BackColor = System.Drawing.SystemColors.Control
		Me.fraprogress.Controls.Add(Me.ProgressBar2)
		Me.fraprogress.Controls.Add(Me.lblwaitfew)
		Me.fraprogress.Controls.Add(Me.lblform)
		Me.fraprogress.Controls.Add(Me._Label2_2)
		Me.fraprogress.Controls.Add(Me.Label4)
		Me.fraprogress.Controls.Add(Me.ShapeContainer2)
		Me.fraprogress.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraprogress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraprogress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraprogress.Location = New System.Drawing.Point(280, 245)
		Me.fraprogress.Name = "fraprogress"
		Me.fraprogress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraprogress.Size = New System.Drawing.Size(311, 60)
		Me.fraprogress.TabIndex = 125
		Me.fraprogress.Visible = False
		Me.ProgressBar2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer))
		Me.ProgressBar2.Location = New System.Drawing.Point(8, 18)
		Me.ProgressBar2.Name = "ProgressBar2"
		Me.ProgressBar2.Size = New System.Drawing.Size(289, 23)
		Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
		Me.ProgressBar2.TabIndex = 126
		Me.lblwaitfew.AutoSize = True
		Me.lblwaitfew.BackColor = System.Drawing.Color.Transparent
		Me.lblwaitfew.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblwaitfew.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblwaitfew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.lblwaitfew.Location = New System.Drawing.Point(10, 18)
		Me.lblwaitfew.Name = "lblwaitfew"
		Me.lblwaitfew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblwaitfew.Size = New System.Drawing.Size(263, 22)
		Me.lblwaitfew.TabIndex = 147
		Me.lblwaitfew.Text = "Please wait for a few seconds..."
		Me.lblwaitfew.Visible = False
		Me.lblform.AutoSize = True
		Me.lblform.BackColor = System.Drawing.SystemColors.Control
		Me.lblform.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblform.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblform.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblform.Location = New System.Drawing.Point(9, 4)
		Me.lblform.Name = "lblform"
		Me.lblform.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblform.Size = New System.Drawing.Size(129, 13)
		Me.lblform.TabIndex = 146
		Me.lblform.Text = "Form is being generated..."
		Me.lblform.Visible = False
		Me._Label2_2.AutoSize = True
		Me._Label2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label2_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_2, CType(2, Short))
		Me._Label2_2.Location = New System.Drawing.Point(152, 41)
		Me._Label2_2.Name = "_Label2_2"
		Me._Label2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_2.Size = New System.Drawing.Size(147, 13)
		Me._Label2_2.TabIndex = 128
		Me._Label2_2.Text = "Press Esc to stop the process"
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 4)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(264, 13)
		Me.Label4.TabIndex = 127
		Me.Label4.Text = "Please wait. Periodic auto backup process going on...."
		Me.frapanel.BackColor = System.Drawing.Color.White
		Me.frapanel.Controls.Add(Me._framovepannel_2)
		Me.frapanel.Controls.Add(Me._framovepannel_1)
		Me.frapanel.Controls.Add(Me._framovepannel_0)
		Me.frapanel.Controls.Add(Me._picleft_0)
		Me.frapanel.Controls.Add(Me._picleft_1)
		Me.frapanel.Controls.Add(Me.ShapeContainer3)
		Me.frapanel.Cursor = System.Windows.Forms.Cursors.Default
		Me.frapanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frapanel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frapanel.Location = New System.Drawing.Point(8, 535)
		Me.frapanel.Name = "frapanel"
		Me.frapanel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frapanel.Size = New System.Drawing.Size(769, 19)
		Me.frapanel.TabIndex = 70
		Me.frapanel.Visible = False
		Me._framovepannel_2.BackColor = System.Drawing.Color.White
		Me._framovepannel_2.Controls.Add(Me._Label3_1)
		Me._framovepannel_2.Controls.Add(Me._Label2_45)
		Me._framovepannel_2.Controls.Add(Me._Label2_44)
		Me._framovepannel_2.Controls.Add(Me._Label2_43)
		Me._framovepannel_2.Controls.Add(Me._Label2_42)
		Me._framovepannel_2.Controls.Add(Me._Label2_41)
		Me._framovepannel_2.Controls.Add(Me._Label2_40)
		Me._framovepannel_2.Controls.Add(Me._lblalt_0)
		Me._framovepannel_2.Controls.Add(Me._lblalt_1)
		Me._framovepannel_2.Controls.Add(Me._lblalt_2)
		Me._framovepannel_2.Controls.Add(Me._lblalt_3)
		Me._framovepannel_2.Controls.Add(Me._lblalt_4)
		Me._framovepannel_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._framovepannel_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._framovepannel_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.framovepannel.SetIndex(Me._framovepannel_2, CType(2, Short))
		Me._framovepannel_2.Location = New System.Drawing.Point(32, 2)
		Me._framovepannel_2.Name = "_framovepannel_2"
		Me._framovepannel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._framovepannel_2.Size = New System.Drawing.Size(697, 16)
		Me._framovepannel_2.TabIndex = 105
		Me._framovepannel_2.Visible = False
		Me._Label3_1.BackColor = System.Drawing.Color.Transparent
		Me._Label3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label3_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(64,Byte),Integer))
		Me.Label3.SetIndex(Me._Label3_1, CType(1, Short))
		Me._Label3_1.Location = New System.Drawing.Point(47, 2)
		Me._Label3_1.Name = "_Label3_1"
		Me._Label3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_1.Size = New System.Drawing.Size(9, 16)
		Me._Label3_1.TabIndex = 117
		Me._Label3_1.Text = ":"
		Me._Label2_45.AutoSize = True
		Me._Label2_45.BackColor = System.Drawing.Color.Transparent
		Me._Label2_45.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_45.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_45, CType(45, Short))
		Me._Label2_45.Location = New System.Drawing.Point(527, 2)
		Me._Label2_45.Name = "_Label2_45"
		Me._Label2_45.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_45.Size = New System.Drawing.Size(16, 15)
		Me._Label2_45.TabIndex = 116
		Me._Label2_45.Text = "O"
		Me._Label2_44.AutoSize = True
		Me._Label2_44.BackColor = System.Drawing.Color.Transparent
		Me._Label2_44.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_44.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_44, CType(44, Short))
		Me._Label2_44.Location = New System.Drawing.Point(400, 2)
		Me._Label2_44.Name = "_Label2_44"
		Me._Label2_44.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_44.Size = New System.Drawing.Size(16, 15)
		Me._Label2_44.TabIndex = 115
		Me._Label2_44.Text = "C"
		Me._Label2_43.AutoSize = True
		Me._Label2_43.BackColor = System.Drawing.Color.Transparent
		Me._Label2_43.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_43.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_43, CType(43, Short))
		Me._Label2_43.Location = New System.Drawing.Point(288, 2)
		Me._Label2_43.Name = "_Label2_43"
		Me._Label2_43.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_43.Size = New System.Drawing.Size(15, 15)
		Me._Label2_43.TabIndex = 114
		Me._Label2_43.Text = "B"
		Me._Label2_42.AutoSize = True
		Me._Label2_42.BackColor = System.Drawing.Color.Transparent
		Me._Label2_42.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_42.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_42, CType(42, Short))
		Me._Label2_42.Location = New System.Drawing.Point(152, 2)
		Me._Label2_42.Name = "_Label2_42"
		Me._Label2_42.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_42.Size = New System.Drawing.Size(16, 15)
		Me._Label2_42.TabIndex = 113
		Me._Label2_42.Text = "H"
		Me._Label2_41.AutoSize = True
		Me._Label2_41.BackColor = System.Drawing.Color.Transparent
		Me._Label2_41.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_41.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_41, CType(41, Short))
		Me._Label2_41.Location = New System.Drawing.Point(61, 2)
		Me._Label2_41.Name = "_Label2_41"
		Me._Label2_41.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_41.Size = New System.Drawing.Size(15, 15)
		Me._Label2_41.TabIndex = 112
		Me._Label2_41.Text = "S"
		Me._Label2_40.AutoSize = True
		Me._Label2_40.BackColor = System.Drawing.Color.Transparent
		Me._Label2_40.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_40.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer))
		Me.Label2.SetIndex(Me._Label2_40, CType(40, Short))
		Me._Label2_40.Location = New System.Drawing.Point(8, 2)
		Me._Label2_40.Name = "_Label2_40"
		Me._Label2_40.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_40.Size = New System.Drawing.Size(40, 16)
		Me._Label2_40.TabIndex = 111
		Me._Label2_40.Text = "Alt + "
		Me._lblalt_0.AutoSize = True
		Me._lblalt_0.BackColor = System.Drawing.Color.Transparent
		Me._lblalt_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblalt_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblalt_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
		Me.lblalt.SetIndex(Me._lblalt_0, CType(0, Short))
		Me._lblalt_0.Location = New System.Drawing.Point(68, 3)
		Me._lblalt_0.Name = "_lblalt_0"
		Me._lblalt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblalt_0.Size = New System.Drawing.Size(45, 13)
		Me._lblalt_0.TabIndex = 110
		Me._lblalt_0.Text = " - Salary"
		Me._lblalt_1.AutoSize = True
		Me._lblalt_1.BackColor = System.Drawing.Color.Transparent
		Me._lblalt_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblalt_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblalt_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
		Me.lblalt.SetIndex(Me._lblalt_1, CType(1, Short))
	End Sub
End Class
