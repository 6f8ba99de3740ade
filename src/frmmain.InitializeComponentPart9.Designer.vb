Partial Class frmmain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart9()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))

		Me.pictooltip.TabIndex = 47
		Me.pictooltip.TabStop = False
		Me.pictooltip.Visible = False
		Me.lbltooltip.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbltooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltooltip.Location = New System.Drawing.Point(0, 22)
		Me.lbltooltip.Name = "lbltooltip"
		Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltooltip.Size = New System.Drawing.Size(133, 19)
		Me.lbltooltip.TabIndex = 48
		Me.lbltooltip.Text = "Enter the Source Name here"
		Me.lbltooltip.Visible = False
		Me.lstsalaryitems.BackColor = System.Drawing.Color.White
		Me.lstsalaryitems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstsalaryitems.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstsalaryitems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstsalaryitems.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstsalaryitems.Location = New System.Drawing.Point(8, 609)
		Me.lstsalaryitems.Name = "lstsalaryitems"
		Me.lstsalaryitems.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstsalaryitems.Size = New System.Drawing.Size(267, 93)
		Me.lstsalaryitems.Sorted = True
		Me.lstsalaryitems.TabIndex = 37
		Me.lstsalaryitems.Visible = False
		Me.txtinput.AcceptsReturn = True
		Me.txtinput.BackColor = System.Drawing.Color.White
		Me.txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtinput.CausesValidation = False
		Me.txtinput.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtinput.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtinput.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtinput.Location = New System.Drawing.Point(96, 535)
		Me.txtinput.MaxLength = 0
		Me.txtinput.Name = "txtinput"
		Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtinput.Size = New System.Drawing.Size(81, 13)
		Me.txtinput.TabIndex = 39
		Me.txtinput.Visible = False
		Me.msfg1.Location = New System.Drawing.Point(0, 400)
		Me.msfg1.Name = "msfg1"
		Me.msfg1.OcxState = CType(resources.GetObject("msfg1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfg1.Size = New System.Drawing.Size(800, 41)
		Me.msfg1.TabIndex = 41
		Me.msfg1.Visible = False
		Me.CommonDialog1Open.Filter = "ITX FILES(*.itx)|*.itx"
		Me.CommonDialog1Save.Filter = "ITX FILES(*.itx)|*.itx"
		Me.fradetail.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.fradetail.Controls.Add(_MsfgInter_0)
		Me.fradetail.Controls.Add(frarevised)
		Me.fradetail.Controls.Add(msfgfocus)
		Me.fradetail.Controls.Add(ProgressBar1)
		Me.fradetail.Controls.Add(frastatusdetails)
		Me.fradetail.Controls.Add(Frame3)
		Me.fradetail.Controls.Add(_picNext_0)
		Me.fradetail.Controls.Add(Frame2)
		Me.fradetail.Cursor = System.Windows.Forms.Cursors.Default
		Me.fradetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fradetail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fradetail.Location = New System.Drawing.Point(0, 38)
		Me.fradetail.Name = "fradetail"
		Me.fradetail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fradetail.Size = New System.Drawing.Size(1008, 523)
		Me.fradetail.TabIndex = 35
		MsfgInter.SetIndex(_MsfgInter_0, 0)
		Me._MsfgInter_0.Location = New System.Drawing.Point(24, 216)
		Me._MsfgInter_0.Name = "_MsfgInter_0"
		Me._MsfgInter_0.OcxState = CType(resources.GetObject("_MsfgInter_0.OcxState"), System.Windows.Forms.AxHost.State)
		Me._MsfgInter_0.Size = New System.Drawing.Size(25, 25)
		Me._MsfgInter_0.TabIndex = 179
		Me._MsfgInter_0.Visible = False
		Me.frarevised.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.frarevised.Controls.Add(_lblreg_0)
		Me.frarevised.Cursor = System.Windows.Forms.Cursors.Default
		Me.frarevised.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frarevised.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frarevised.Location = New System.Drawing.Point(120, 61)
		Me.frarevised.Name = "frarevised"
		Me.frarevised.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frarevised.Size = New System.Drawing.Size(321, 16)
		Me.frarevised.TabIndex = 130
		Me._lblreg_0.AutoSize = True
		Me._lblreg_0.BackColor = System.Drawing.Color.Transparent
		Me._lblreg_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblreg_0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblreg_0.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		lblreg.SetIndex(_lblreg_0, CType(0, Short))
		Me._lblreg_0.Location = New System.Drawing.Point(84, 0)
		Me._lblreg_0.Name = "_lblreg_0"
		Me._lblreg_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblreg_0.Size = New System.Drawing.Size(71, 19)
		Me._lblreg_0.TabIndex = 138
		Me._lblreg_0.Text = "Revised"
		Me._lblreg_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.msfgfocus.Location = New System.Drawing.Point(32, 152)
		Me.msfgfocus.Name = "msfgfocus"
		Me.msfgfocus.OcxState = CType(resources.GetObject("msfgfocus.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfgfocus.Size = New System.Drawing.Size(2, 2)
		Me.msfgfocus.TabIndex = 119
		Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(240, 240, 240)
		Me.ProgressBar1.Location = New System.Drawing.Point(224, 535)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(289, 23)
		Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
		Me.ProgressBar1.TabIndex = 118
		Me.ProgressBar1.Visible = False
		Me.frastatusdetails.BackColor = System.Drawing.SystemColors.Control
		Me.frastatusdetails.Controls.Add(_Picasstyear1_1)
		Me.frastatusdetails.Controls.Add(_Picasstyear1_0)
		Me.frastatusdetails.Controls.Add(PicDownloadUpdate)
		Me.frastatusdetails.Controls.Add(_txtname_2)
		Me.frastatusdetails.Controls.Add(_Label1_28)
		Me.frastatusdetails.Controls.Add(_Label1_20)
		Me.frastatusdetails.Controls.Add(lblxmlhelp)
		Me.frastatusdetails.Controls.Add(lbl78reg)
		Me.frastatusdetails.Controls.Add(_Label1_12)
		Me.frastatusdetails.Controls.Add(_Label1_13)
		Me.frastatusdetails.Controls.Add(lblchangestatus)
		Me.frastatusdetails.Controls.Add(_Label1_15)
		Me.frastatusdetails.Controls.Add(_Label1_11)
		Me.frastatusdetails.Controls.Add(ShapeContainer4)
		Me.frastatusdetails.Cursor = System.Windows.Forms.Cursors.Default
		Me.frastatusdetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frastatusdetails.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frastatusdetails.Location = New System.Drawing.Point(0, 0)
		Me.frastatusdetails.Name = "frastatusdetails"
		Me.frastatusdetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frastatusdetails.Size = New System.Drawing.Size(953, 38)
		Me.frastatusdetails.TabIndex = 63
		Me._txtname_2.AcceptsReturn = True
		Me._txtname_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtname_2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_2.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		txtname.SetIndex(_txtname_2, CType(2, Short))
		Me._txtname_2.Location = New System.Drawing.Point(280, 7)
		Me._txtname_2.MaxLength = 0
		Me._txtname_2.Name = "_txtname_2"
		Me._txtname_2.ReadOnly = True
		Me._txtname_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_2.Size = New System.Drawing.Size(64, 15)
		Me._txtname_2.TabIndex = 64
		Me._txtname_2.Text = "2004-2005"
		Me._Label1_28.AutoSize = True
		Me._Label1_28.BackColor = System.Drawing.Color.Transparent
		Me._Label1_28.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_28.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_28.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		Label1.SetIndex(_Label1_28, CType(28, Short))
		Me._Label1_28.Location = New System.Drawing.Point(688, 15)
		Me._Label1_28.Name = "_Label1_28"
		Me._Label1_28.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_28.Size = New System.Drawing.Size(121, 16)
		Me._Label1_28.TabIndex = 215
		Me._Label1_28.Text = "Registered Supplier"
		Me._Label1_28.Visible = False
		Me._Label1_20.AutoSize = True
		Me._Label1_20.BackColor = System.Drawing.Color.Transparent
		Me._Label1_20.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_20.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_20, CType(20, Short))
		Me._Label1_20.Location = New System.Drawing.Point(592, 15)
		Me._Label1_20.Name = "_Label1_20"
		Me._Label1_20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_20.Size = New System.Drawing.Size(101, 16)
		Me._Label1_20.TabIndex = 214
		Me._Label1_20.Text = "Tax-Payer Type:"
		Me._Label1_20.Visible = False
		Me.lblxmlhelp.AutoSize = True
		Me.lblxmlhelp.BackColor = System.Drawing.Color.Transparent
		Me.lblxmlhelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblxmlhelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblxmlhelp.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		Me.lblxmlhelp.Location = New System.Drawing.Point(-21, 15)
		Me.lblxmlhelp.Name = "lblxmlhelp"
		Me.lblxmlhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblxmlhelp.Size = New System.Drawing.Size(0, 16)
		Me.lblxmlhelp.TabIndex = 165
		Me.lblxmlhelp.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblxmlhelp.Visible = False
		Me.lbl78reg.AutoSize = True
		Me.lbl78reg.BackColor = System.Drawing.Color.Transparent
		Me.lbl78reg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lbl78reg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl78reg.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl78reg.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		Me.lbl78reg.Location = New System.Drawing.Point(606, 22)
		Me.lbl78reg.Name = "lbl78reg"
		Me.lbl78reg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl78reg.Size = New System.Drawing.Size(101, 21)
		Me.lbl78reg.TabIndex = 162
		Me.lbl78reg.Text = "Renew now"
		Me.lbl78reg.Visible = False
		Me._Label1_12.AutoSize = True
		Me._Label1_12.BackColor = System.Drawing.Color.Transparent
		Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_12.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_12, CType(12, Short))
		Me._Label1_12.Location = New System.Drawing.Point(0, 8)
		Me._Label1_12.Name = "_Label1_12"
		Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_12.Size = New System.Drawing.Size(40, 15)
		Me._Label1_12.TabIndex = 149
		Me._Label1_12.Text = "Sl.No:"
		Me._Label1_13.AutoSize = True
		Me._Label1_13.BackColor = System.Drawing.Color.Transparent
		Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_13.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_13, CType(13, Short))
		Me._Label1_13.Location = New System.Drawing.Point(50, 9)
		Me._Label1_13.Name = "_Label1_13"
		Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_13.Size = New System.Drawing.Size(0, 17)
		Me._Label1_13.TabIndex = 148
		Me.lblchangestatus.AutoSize = True
		Me.lblchangestatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblchangestatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblchangestatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblchangestatus.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
		Me.lblchangestatus.Location = New System.Drawing.Point(448, 15)
		Me.lblchangestatus.Name = "lblchangestatus"
		Me.lblchangestatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblchangestatus.Size = New System.Drawing.Size(83, 19)
		Me.lblchangestatus.TabIndex = 67
		Me.lblchangestatus.Text = "Individual"
		Me._Label1_15.AutoSize = True
		Me._Label1_15.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_15.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_15, CType(15, Short))
		Me._Label1_15.Location = New System.Drawing.Point(384, 15)
		Me._Label1_15.Name = "_Label1_15"
		Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_15.Size = New System.Drawing.Size(50, 16)
		Me._Label1_15.TabIndex = 66
		Me._Label1_15.Text = "Status:"
		Me._Label1_11.AutoSize = True
		Me._Label1_11.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_11.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_11, CType(11, Short))
		Me._Label1_11.Location = New System.Drawing.Point(160, 7)
		Me._Label1_11.Name = "_Label1_11"
		Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_11.Size = New System.Drawing.Size(115, 16)
		Me._Label1_11.TabIndex = 65
		Me._Label1_11.Text = "Assessment Year:"
		Me.Frame3.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.Frame3.Controls.Add(_PicCmb_0)
		Me.Frame3.Controls.Add(_lstPin_1)
		Me.Frame3.Controls.Add(_lstPin_0)
		Me.Frame3.Controls.Add(_PicCmb_1)
		Me.Frame3.Controls.Add(_txtname_22)
		Me.Frame3.Controls.Add(chkState)
		Me.Frame3.Controls.Add(_picSplBusinessHelp_2)
		Me.Frame3.Controls.Add(_txtname_21)
		Me.Frame3.Controls.Add(PicState)
		Me.Frame3.Controls.Add(_txtname_19)
		Me.Frame3.Controls.Add(_PicSeparateWindow_1)
		Me.Frame3.Controls.Add(_PicSeparateWindow_0)
		Me.Frame3.Controls.Add(PicPANvalidation)
		Me.Frame3.Controls.Add(_picSplBusinessHelp_1)
		Me.Frame3.Controls.Add(fraSenior)
		Me.Frame3.Controls.Add(_txtname_10)
		Me.Frame3.Controls.Add(_txtname_9)
		Me.Frame3.Controls.Add(chkfillingdate)
		Me.Frame3.Controls.Add(lstDuedate)
		Me.Frame3.Controls.Add(_txtname_8)
		Me.Frame3.Controls.Add(_txtname_3)
		Me.Frame3.Controls.Add(_txtname_4)
		Me.Frame3.Controls.Add(_txtname_1)
		Me.Frame3.Controls.Add(_txtname_0)
		Me.Frame3.Controls.Add(_txtname_5)
		Me.Frame3.Controls.Add(Fragender)
		Me.Frame3.Controls.Add(cmbResStatus)
		Me.Frame3.Controls.Add(_txtname_7)
		Me.Frame3.Controls.Add(_txtname_6)
		Me.Frame3.Controls.Add(txtfildate)
		Me.Frame3.Controls.Add(_Label1_36)
		Me.Frame3.Controls.Add(_Label1_35)
		Me.Frame3.Controls.Add(_Label1_34)
		Me.Frame3.Controls.Add(lbldemo)
		Me.Frame3.Controls.Add(_Label1_32)
		Me.Frame3.Controls.Add(_Label1_33)
		Me.Frame3.Controls.Add(_Label1_14)
		Me.Frame3.Controls.Add(lblerrlist)
		Me.Frame3.Controls.Add(_Label8_3)
		Me.Frame3.Controls.Add(_Label8_2)
		Me.Frame3.Controls.Add(_Label8_1)
		Me.Frame3.Controls.Add(_Label8_0)
		Me.Frame3.Controls.Add(_Label1_1)
		Me.Frame3.Controls.Add(_Label1_2)
		Me.Frame3.Controls.Add(_Label1_5)
		Me.Frame3.Controls.Add(_Label1_4)
		Me.Frame3.Controls.Add(_Label1_0)
		Me.Frame3.Controls.Add(_Label1_3)
		Me.Frame3.Controls.Add(_Label1_10)
		Me.Frame3.Controls.Add(_Label1_6)
		Me.Frame3.Controls.Add(_Label1_7)
		Me.Frame3.Controls.Add(_Label1_8)
		Me.Frame3.Controls.Add(_Label1_9)
		Me.Frame3.Controls.Add(ShapeContainer5)
		Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(40, 52)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(361, 447)
		Me.Frame3.TabIndex = 49
		Me._PicCmb_0.BackColor = System.Drawing.SystemColors.Window
		Me._PicCmb_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicCmb_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicCmb_0.ForeColor = System.Drawing.SystemColors.WindowText
		PicCmb.SetIndex(_PicCmb_0, CType(0, Short))
		Me._PicCmb_0.Location = New System.Drawing.Point(16, 97)
		Me._PicCmb_0.Name = "_PicCmb_0"
		Me._PicCmb_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicCmb_0.Size = New System.Drawing.Size(17, 24)
		Me._PicCmb_0.TabIndex = 251
		Me._PicCmb_0.TabStop = False
		Me._PicCmb_0.Visible = False
		Me._lstPin_1.BackColor = System.Drawing.SystemColors.Window
		Me._lstPin_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._lstPin_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lstPin_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lstPin_1.ForeColor = System.Drawing.SystemColors.WindowText
		lstPin.SetIndex(_lstPin_1, CType(1, Short))
		Me._lstPin_1.Location = New System.Drawing.Point(80, 89)
		Me._lstPin_1.Name = "_lstPin_1"
		Me._lstPin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lstPin_1.Size = New System.Drawing.Size(81, 28)
		Me._lstPin_1.TabIndex = 258
		Me._lstPin_1.Visible = False
		Me._lstPin_0.BackColor = System.Drawing.SystemColors.Window
		Me._lstPin_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._lstPin_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lstPin_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lstPin_0.ForeColor = System.Drawing.SystemColors.WindowText
		lstPin.SetIndex(_lstPin_0, CType(0, Short))
		Me._lstPin_0.Location = New System.Drawing.Point(80, 67)
		Me._lstPin_0.Name = "_lstPin_0"
		Me._lstPin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lstPin_0.Size = New System.Drawing.Size(81, 28)
		Me._lstPin_0.TabIndex = 257
		Me._lstPin_0.Visible = False
		Me._PicCmb_1.BackColor = System.Drawing.SystemColors.Window
		Me._PicCmb_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicCmb_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicCmb_1.ForeColor = System.Drawing.SystemColors.WindowText
		PicCmb.SetIndex(_PicCmb_1, CType(1, Short))
		Me._PicCmb_1.Location = New System.Drawing.Point(16, 111)
		Me._PicCmb_1.Name = "_PicCmb_1"
		Me._PicCmb_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicCmb_1.Size = New System.Drawing.Size(17, 24)
		Me._PicCmb_1.TabIndex = 252
		Me._PicCmb_1.TabStop = False
		Me._PicCmb_1.Visible = False
		Me._txtname_22.AcceptsReturn = True
		Me._txtname_22.BackColor = System.Drawing.Color.White
		Me._txtname_22.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_22.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_22.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_22.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_22, CType(22, Short))
		Me._txtname_22.Location = New System.Drawing.Point(104, 59)
		Me._txtname_22.MaxLength = 50
		Me._txtname_22.Name = "_txtname_22"
		Me._txtname_22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_22.Size = New System.Drawing.Size(185, 16)
		Me._txtname_22.TabIndex = 256
		Me.chkState.BackColor = System.Drawing.SystemColors.Control
		Me.chkState.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkState.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkState.ForeColor = System.Drawing.SystemColors.GrayText
		Me.chkState.Location = New System.Drawing.Point(72, 163)
		Me.chkState.Name = "chkState"
		Me.chkState.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkState.Size = New System.Drawing.Size(75, 15)
		Me.chkState.TabIndex = 254
		Me.chkState.Text = "Foreign address"
		Me.chkState.UseVisualStyleBackColor = False
		Me.chkState.Visible = False
		Me._txtname_21.AcceptsReturn = True
		Me._txtname_21.BackColor = System.Drawing.Color.White
		Me._txtname_21.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_21.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_21.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_21.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_21, CType(21, Short))
		Me._txtname_21.Location = New System.Drawing.Point(104, 111)
		Me._txtname_21.MaxLength = 100
		Me._txtname_21.Name = "_txtname_21"
		Me._txtname_21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_21.Size = New System.Drawing.Size(185, 16)
		Me._txtname_21.TabIndex = 250
		Me._txtname_21.Visible = False
		Me.PicState.BackColor = System.Drawing.Color.FromArgb(226, 217, 211)
		Me.PicState.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicState.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicState.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicState.Location = New System.Drawing.Point(352, 0)
		Me.PicState.Name = "PicState"
		Me.PicState.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicState.Size = New System.Drawing.Size(17, 24)
		Me.PicState.TabIndex = 241
		Me.PicState.TabStop = False
		Me.PicState.Visible = False
		Me._txtname_19.AcceptsReturn = True
		Me._txtname_19.BackColor = System.Drawing.Color.White
		Me._txtname_19.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_19.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_19.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_19.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_19, CType(19, Short))
		Me._txtname_19.Location = New System.Drawing.Point(0, 0)
		Me._txtname_19.MaxLength = 40
		Me._txtname_19.Name = "_txtname_19"
		Me._txtname_19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_19.Size = New System.Drawing.Size(185, 16)
		Me._txtname_19.TabIndex = 240
		Me._txtname_19.Visible = False
		Me.fraSenior.BackColor = System.Drawing.Color.FromArgb(204, 198, 204)
		Me.fraSenior.Controls.Add(_chkSenior_new_1)
		Me.fraSenior.Controls.Add(_chkSenior_new_0)
		Me.fraSenior.Controls.Add(chkSenior)
		Me.fraSenior.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraSenior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSenior.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraSenior.Location = New System.Drawing.Point(32, 379)
		Me.fraSenior.Name = "fraSenior"
		Me.fraSenior.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraSenior.Size = New System.Drawing.Size(105, 16)
		Me.fraSenior.TabIndex = 50
		Me._chkSenior_new_1.BackColor = System.Drawing.Color.FromArgb(226, 217, 211)
		Me._chkSenior_new_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSenior_new_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkSenior_new_1.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		chkSenior_new.SetIndex(_chkSenior_new_1, CType(1, Short))
		Me._chkSenior_new_1.Location = New System.Drawing.Point(80, 0)
		Me._chkSenior_new_1.Name = "_chkSenior_new_1"
		Me._chkSenior_new_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSenior_new_1.Size = New System.Drawing.Size(112, 15)
		Me._chkSenior_new_1.TabIndex = 15
		Me._chkSenior_new_1.Text = "Very Senior-80"
		Me._chkSenior_new_1.UseVisualStyleBackColor = False
		Me._chkSenior_new_0.BackColor = System.Drawing.Color.FromArgb(226, 217, 211)
		Me._chkSenior_new_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSenior_new_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkSenior_new_0.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		chkSenior_new.SetIndex(_chkSenior_new_0, CType(0, Short))
		Me._chkSenior_new_0.Location = New System.Drawing.Point(0, 0)
		Me._chkSenior_new_0.Name = "_chkSenior_new_0"
		Me._chkSenior_new_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSenior_new_0.Size = New System.Drawing.Size(75, 15)
		Me._chkSenior_new_0.TabIndex = 14
		Me._chkSenior_new_0.Text = "Senior-60"
		Me._chkSenior_new_0.UseVisualStyleBackColor = False
		Me.chkSenior.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.chkSenior.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSenior.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSenior.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Me.chkSenior.Location = New System.Drawing.Point(0, 0)
		Me.chkSenior.Name = "chkSenior"
		Me.chkSenior.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSenior.Size = New System.Drawing.Size(105, 23)
		Me.chkSenior.TabIndex = 13
		Me.chkSenior.Text = "Senior Citi&zen"
		Me.chkSenior.UseVisualStyleBackColor = False
		Me._txtname_10.AcceptsReturn = True
		Me._txtname_10.BackColor = System.Drawing.Color.White
		Me._txtname_10.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_10.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_10.ForeColor = System.Drawing.SystemColors.MenuText
		txtname.SetIndex(_txtname_10, CType(10, Short))
		Me._txtname_10.Location = New System.Drawing.Point(144, 572)
		Me._txtname_10.MaxLength = 0
		Me._txtname_10.Name = "_txtname_10"
		Me._txtname_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_10.Size = New System.Drawing.Size(185, 19)
		Me._txtname_10.TabIndex = 244
		Me._txtname_10.Visible = False
		Me._txtname_9.AcceptsReturn = True
		Me._txtname_9.BackColor = System.Drawing.Color.White
		Me._txtname_9.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_9.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_9.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_9, CType(9, Short))
		Me._txtname_9.Location = New System.Drawing.Point(152, 30)
		Me._txtname_9.MaxLength = 0
		Me._txtname_9.Name = "_txtname_9"
		Me._txtname_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_9.Size = New System.Drawing.Size(185, 16)
		Me._txtname_9.TabIndex = 1
		Me.chkfillingdate.BackColor = System.Drawing.SystemColors.Control
		Me.chkfillingdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkfillingdate.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkfillingdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkfillingdate.Location = New System.Drawing.Point(256, 305)
		Me.chkfillingdate.Name = "chkfillingdate"
		Me.chkfillingdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkfillingdate.Size = New System.Drawing.Size(81, 25)
		Me.chkfillingdate.TabIndex = 10
		Me.chkfillingdate.Text = "C&urrent Date"
		Me.chkfillingdate.UseVisualStyleBackColor = False
		Me.lstDuedate.BackColor = System.Drawing.Color.White
		Me.lstDuedate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstDuedate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstDuedate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstDuedate.Items.AddRange(New Object(){"31-Jul-2003", "30-Sep-2003"})
		Me.lstDuedate.Location = New System.Drawing.Point(152, 342)
		Me.lstDuedate.Name = "lstDuedate"
		Me.lstDuedate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstDuedate.Size = New System.Drawing.Size(185, 24)
		Me.lstDuedate.TabIndex = 11
		Me._txtname_8.AcceptsReturn = True
		Me._txtname_8.BackColor = System.Drawing.Color.White
		Me._txtname_8.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_8.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_8.ForeColor = System.Drawing.SystemColors.MenuText
		txtname.SetIndex(_txtname_8, CType(8, Short))
		Me._txtname_8.Location = New System.Drawing.Point(152, 178)
		Me._txtname_8.MaxLength = 7
		Me._txtname_8.Name = "_txtname_8"
		Me._txtname_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_8.Size = New System.Drawing.Size(185, 16)
		Me._txtname_8.TabIndex = 5
		Me._txtname_3.AcceptsReturn = True
		Me._txtname_3.BackColor = System.Drawing.Color.White
		Me._txtname_3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_3.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_3, CType(3, Short))
		Me._txtname_3.Location = New System.Drawing.Point(152, 208)
		Me._txtname_3.MaxLength = 40
		Me._txtname_3.Name = "_txtname_3"
		Me._txtname_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_3.Size = New System.Drawing.Size(185, 16)
		Me._txtname_3.TabIndex = 6
		Me._txtname_4.AcceptsReturn = True
		Me._txtname_4.BackColor = System.Drawing.Color.White
		Me._txtname_4.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_4.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_4.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_4, CType(4, Short))
		Me._txtname_4.Location = New System.Drawing.Point(152, 74)
		Me._txtname_4.MaxLength = 180
		Me._txtname_4.Multiline = True
		Me._txtname_4.Name = "_txtname_4"
		Me._txtname_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_4.Size = New System.Drawing.Size(185, 20)
		Me._txtname_4.TabIndex = 3
		Me._txtname_1.AcceptsReturn = True
		Me._txtname_1.BackColor = System.Drawing.Color.White
		Me._txtname_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_1.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_1, CType(1, Short))
		Me._txtname_1.Location = New System.Drawing.Point(152, 45)
		Me._txtname_1.MaxLength = 100
		Me._txtname_1.Name = "_txtname_1"
		Me._txtname_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_1.Size = New System.Drawing.Size(185, 16)
		Me._txtname_1.TabIndex = 2
		Me._txtname_0.AcceptsReturn = True
		Me._txtname_0.BackColor = System.Drawing.Color.White
		Me._txtname_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_0.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_0.ForeColor = System.Drawing.Color.Black
		txtname.SetIndex(_txtname_0, CType(0, Short))
		Me._txtname_0.Location = New System.Drawing.Point(144, 15)
		Me._txtname_0.MaxLength = 100
		Me._txtname_0.Name = "_txtname_0"
		Me._txtname_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_0.Size = New System.Drawing.Size(185, 16)
		Me._txtname_0.TabIndex = 0
		Me._txtname_5.AcceptsReturn = True
		Me._txtname_5.BackColor = System.Drawing.Color.White
		Me._txtname_5.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_5.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_5.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_5, CType(5, Short))
		Me._txtname_5.Location = New System.Drawing.Point(152, 149)
		Me._txtname_5.MaxLength = 40
		Me._txtname_5.Name = "_txtname_5"
		Me._txtname_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_5.Size = New System.Drawing.Size(185, 16)
		Me._txtname_5.TabIndex = 4
		Me.Fragender.BackColor = System.Drawing.Color.FromArgb(204, 198, 204)
		Me.Fragender.Controls.Add(optmale)
		Me.Fragender.Controls.Add(optfemale)
		Me.Fragender.Cursor = System.Windows.Forms.Cursors.Default
		Me.Fragender.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Fragender.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Fragender.Location = New System.Drawing.Point(136, 379)
		Me.Fragender.Name = "Fragender"
		Me.Fragender.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fragender.Size = New System.Drawing.Size(193, 16)
		Me.Fragender.TabIndex = 51
		Me.optmale.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.optmale.Checked = True
		Me.optmale.Cursor = System.Windows.Forms.Cursors.Default
		Me.optmale.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optmale.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Me.optmale.Location = New System.Drawing.Point(32, 0)
		Me.optmale.Name = "optmale"
		Me.optmale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optmale.Size = New System.Drawing.Size(65, 16)
		Me.optmale.TabIndex = 16
		Me.optmale.TabStop = True
		Me.optmale.Text = "Male"
		Me.optmale.UseVisualStyleBackColor = False
		Me.optfemale.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me.optfemale.Cursor = System.Windows.Forms.Cursors.Default
		Me.optfemale.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optfemale.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Me.optfemale.Location = New System.Drawing.Point(104, 0)
		Me.optfemale.Name = "optfemale"
		Me.optfemale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optfemale.Size = New System.Drawing.Size(81, 16)
		Me.optfemale.TabIndex = 17
		Me.optfemale.TabStop = True
		Me.optfemale.Text = "Fem&ale"
		Me.optfemale.UseVisualStyleBackColor = False
		Me.cmbResStatus.BackColor = System.Drawing.Color.White
		Me.cmbResStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbResStatus.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbResStatus.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbResStatus.Items.AddRange(New Object(){"01-Resident", "03-Not Ordinarily Resident"})
		Me.cmbResStatus.Location = New System.Drawing.Point(168, 416)
		Me.cmbResStatus.Name = "cmbResStatus"
		Me.cmbResStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbResStatus.Size = New System.Drawing.Size(169, 24)
		Me.cmbResStatus.TabIndex = 12
		Me._txtname_7.AcceptsReturn = True
		Me._txtname_7.BackColor = System.Drawing.Color.White
		Me._txtname_7.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_7.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_7.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_7, CType(7, Short))
		Me._txtname_7.Location = New System.Drawing.Point(152, 267)
		Me._txtname_7.MaxLength = 40
		Me._txtname_7.Name = "_txtname_7"
		Me._txtname_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_7.Size = New System.Drawing.Size(185, 16)
		Me._txtname_7.TabIndex = 8
		Me._txtname_6.AcceptsReturn = True
		Me._txtname_6.BackColor = System.Drawing.Color.White
		Me._txtname_6.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtname_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtname_6.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtname_6.ForeColor = System.Drawing.SystemColors.WindowText
		txtname.SetIndex(_txtname_6, CType(6, Short))
		Me._txtname_6.Location = New System.Drawing.Point(152, 238)
		Me._txtname_6.MaxLength = 12
		Me._txtname_6.Name = "_txtname_6"
		Me._txtname_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtname_6.Size = New System.Drawing.Size(185, 16)
		Me._txtname_6.TabIndex = 7
		Me.txtfildate.AcceptsReturn = True
		Me.txtfildate.BackColor = System.Drawing.Color.White
		Me.txtfildate.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtfildate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtfildate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtfildate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtfildate.Location = New System.Drawing.Point(152, 305)
		Me.txtfildate.MaxLength = 40
		Me.txtfildate.Name = "txtfildate"
		Me.txtfildate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtfildate.Size = New System.Drawing.Size(185, 16)
		Me.txtfildate.TabIndex = 9
		Me._Label1_36.AutoSize = True
		Me._Label1_36.BackColor = System.Drawing.Color.Transparent
		Me._Label1_36.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_36.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_36.ForeColor = System.Drawing.SystemColors.WindowText
		Label1.SetIndex(_Label1_36, CType(36, Short))
		Me._Label1_36.Location = New System.Drawing.Point(16, 59)
		Me._Label1_36.Name = "_Label1_36"
		Me._Label1_36.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_36.Size = New System.Drawing.Size(98, 16)
		Me._Label1_36.TabIndex = 255
		Me._Label1_36.Text = "Place / Locality"
		Me._Label1_36.Visible = False
		Me._Label1_35.AutoSize = True
		Me._Label1_35.BackColor = System.Drawing.Color.Transparent
		Me._Label1_35.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_35.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_35.ForeColor = System.Drawing.SystemColors.WindowText
		Label1.SetIndex(_Label1_35, CType(35, Short))
		Me._Label1_35.Location = New System.Drawing.Point(24, 171)
		Me._Label1_35.Name = "_Label1_35"
		Me._Label1_35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_35.Size = New System.Drawing.Size(72, 16)
		Me._Label1_35.TabIndex = 249
		Me._Label1_35.Text = "Post Office"
		Me._Label1_35.Visible = False
		Me._Label1_34.AutoSize = True
		Me._Label1_34.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
		Me._Label1_34.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_34.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_34.ForeColor = System.Drawing.Color.FromArgb(64, 0, 0)
		Label1.SetIndex(_Label1_34, CType(34, Short))
		Me._Label1_34.Location = New System.Drawing.Point(0, 0)
		Me._Label1_34.Name = "_Label1_34"
		Me._Label1_34.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_34.Size = New System.Drawing.Size(39, 16)
		Me._Label1_34.TabIndex = 242
		Me._Label1_34.Text = "State"
		Me.lbldemo.AutoSize = True
		Me.lbldemo.BackColor = System.Drawing.Color.Transparent
		Me.lbldemo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbldemo.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbldemo.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0)
		Me.lbldemo.Location = New System.Drawing.Point(56, 126)
		Me.lbldemo.Name = "lbldemo"
		Me.lbldemo.RightToLeft = System.Windows.Forms.RightToLeft.No
	End Sub
#End Region
End Class
