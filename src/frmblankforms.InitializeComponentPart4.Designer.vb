Partial Class frmblankforms
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Me.cmdCancl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancl.Location = New System.Drawing.Point(264, 230)
        Me.cmdCancl.Name = "cmdCancl"
        Me.cmdCancl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancl.Size = New System.Drawing.Size(73, 31)
        Me.cmdCancl.TabIndex = 130
        Me.cmdCancl.Text = "Cancel"
        Me.cmdCancl.UseVisualStyleBackColor = False
        Me.cmdok.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(176, 230)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(73, 31)
        Me.cmdok.TabIndex = 129
        Me.cmdok.Text = "Ok"
        Me.cmdok.UseVisualStyleBackColor = False
        Me.chkSecinfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.chkSecinfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSecinfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSecinfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSecinfo.Location = New System.Drawing.Point(24, 163)
        Me.chkSecinfo.Name = "chkSecinfo"
        Me.chkSecinfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSecinfo.Size = New System.Drawing.Size(385, 53)
        Me.chkSecinfo.TabIndex = 128
        Me.chkSecinfo.UseVisualStyleBackColor = False
        Me.cmbEmailid.BackColor = System.Drawing.SystemColors.Window
        Me.cmbEmailid.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbEmailid.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEmailid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbEmailid.Location = New System.Drawing.Point(112, 97)
        Me.cmbEmailid.Name = "cmbEmailid"
        Me.cmbEmailid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbEmailid.Size = New System.Drawing.Size(273, 24)
        Me.cmbEmailid.TabIndex = 126
        Me.cmbEmailid.Text = "cmbEmailid"
        Me.lblMobileValue.BackColor = System.Drawing.Color.Transparent
        Me.lblMobileValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMobileValue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMobileValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMobileValue.Location = New System.Drawing.Point(96, 134)
        Me.lblMobileValue.Name = "lblMobileValue"
        Me.lblMobileValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMobileValue.Size = New System.Drawing.Size(257, 23)
        Me.lblMobileValue.TabIndex = 133
        Me.lblMobileValue.Visible = False
        Me.lblMobNo.BackColor = System.Drawing.Color.Transparent
        Me.lblMobNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMobNo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMobNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMobNo.Location = New System.Drawing.Point(24, 134)
        Me.lblMobNo.Name = "lblMobNo"
        Me.lblMobNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMobNo.Size = New System.Drawing.Size(73, 23)
        Me.lblMobNo.TabIndex = 132
        Me.lblMobNo.Text = "Mobile No:"
        Me.lblMobNo.Visible = False
        Me.lblNoteSec.BackColor = System.Drawing.Color.Transparent
        Me.lblNoteSec.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoteSec.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoteSec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblNoteSec.Location = New System.Drawing.Point(24, 15)
        Me.lblNoteSec.Name = "lblNoteSec"
        Me.lblNoteSec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoteSec.Size = New System.Drawing.Size(65, 75)
        Me.lblNoteSec.TabIndex = 131
        Me.lblNoteSec.Text = "Note:"
        Me.lblSecEmail.BackColor = System.Drawing.Color.Transparent
        Me.lblSecEmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSecEmail.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSecEmail.Location = New System.Drawing.Point(24, 97)
        Me.lblSecEmail.Name = "lblSecEmail"
        Me.lblSecEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSecEmail.Size = New System.Drawing.Size(81, 23)
        Me.lblSecEmail.TabIndex = 127
        Me.lblSecEmail.Text = "Email"
        Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictooltip.Location = New System.Drawing.Point(0, 22)
        Me.pictooltip.Name = "pictooltip"
        Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictooltip.Size = New System.Drawing.Size(134, 19)
        Me.pictooltip.TabIndex = 123
        Me.pictooltip.TabStop = False
        Me.pictooltip.Visible = False
        Me.lbltooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltooltip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbltooltip.Location = New System.Drawing.Point(0, 22)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(133, 19)
        Me.lbltooltip.TabIndex = 124
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.Visible = False
        Me.FraCmp.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.FraCmp.Controls.Add(Me._PicUserBtns_1)
        Me.FraCmp.Controls.Add(Me._PicUserBtns_0)
        Me.FraCmp.Controls.Add(Me.Lstcmp)
        Me.FraCmp.Controls.Add(Me.Lblimport)
        Me.FraCmp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraCmp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraCmp.Location = New System.Drawing.Point(0, 22)
        Me.FraCmp.Name = "FraCmp"
        Me.FraCmp.Padding = New System.Windows.Forms.Padding(0)
        Me.FraCmp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraCmp.Size = New System.Drawing.Size(411, 285)
        Me.FraCmp.TabIndex = 118
        Me.FraCmp.TabStop = False
        Me.FraCmp.Visible = False
        Me._PicUserBtns_1.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_1.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_1, CType(1, Short))
        Me._PicUserBtns_1.Location = New System.Drawing.Point(200, 238)
        Me._PicUserBtns_1.Name = "_PicUserBtns_1"
        Me._PicUserBtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_1.Size = New System.Drawing.Size(106, 29)
        Me._PicUserBtns_1.TabIndex = 122
        Me._PicUserBtns_1.Tag = "Cancel"
        Me._PicUserBtns_1.UseVisualStyleBackColor = False
        Me._PicUserBtns_0.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_0.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_0, CType(0, Short))
        Me._PicUserBtns_0.Location = New System.Drawing.Point(48, 238)
        Me._PicUserBtns_0.Name = "_PicUserBtns_0"
        Me._PicUserBtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_0.Size = New System.Drawing.Size(106, 29)
        Me._PicUserBtns_0.TabIndex = 121
        Me._PicUserBtns_0.Tag = "Import"
        Me._PicUserBtns_0.UseVisualStyleBackColor = False
        Me.Lstcmp.BackColor = System.Drawing.SystemColors.Window
        Me.Lstcmp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lstcmp.CheckOnClick = True
        Me.Lstcmp.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lstcmp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstcmp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lstcmp.Location = New System.Drawing.Point(16, 74)
        Me.Lstcmp.Name = "Lstcmp"
        Me.Lstcmp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstcmp.Size = New System.Drawing.Size(329, 137)
        Me.Lstcmp.TabIndex = 119
        Me.Lblimport.AutoSize = True
        Me.Lblimport.BackColor = System.Drawing.Color.Transparent
        Me.Lblimport.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblimport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblimport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lblimport.Location = New System.Drawing.Point(16, 27)
        Me.Lblimport.Name = "Lblimport"
        Me.Lblimport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblimport.Size = New System.Drawing.Size(621, 16)
        Me.Lblimport.TabIndex = 120
        Me.Lblimport.Text = "The list of companies kept open in 'Tally' program, is given below. Select the re" & _
            "levant Companies to import."
        Me.timeruserbtns.Interval = 10
        Me.fraDataPath.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.fraDataPath.Controls.Add(Me.picDMdatapath)
        Me.fraDataPath.Controls.Add(Me.lblDM_Datapath)
        Me.fraDataPath.Controls.Add(Me.txtdmDatapath)
        Me.fraDataPath.Controls.Add(Me.pic_DmApp)
        Me.fraDataPath.Controls.Add(Me.txtDMpath)
        Me.fraDataPath.Controls.Add(Me.lblDMpath)
        Me.fraDataPath.Controls.Add(Me._PcOpen_3)
        Me.fraDataPath.Controls.Add(Me._txtpath_3)
        Me.fraDataPath.Controls.Add(Me._cmdchangedatapath_1)
        Me.fraDataPath.Controls.Add(Me._cmdchangedatapath_0)
        Me.fraDataPath.Controls.Add(Me._PcOpen_2)
        Me.fraDataPath.Controls.Add(Me._PcOpen_1)
        Me.fraDataPath.Controls.Add(Me._PcOpen_0)
        Me.fraDataPath.Controls.Add(Me._txtpath_1)
        Me.fraDataPath.Controls.Add(Me._txtpath_2)
        Me.fraDataPath.Controls.Add(Me._txtpath_0)
        Me.fraDataPath.Controls.Add(Me._lblDataPath_4)
        Me.fraDataPath.Controls.Add(Me._lblDataPath_3)
        Me.fraDataPath.Controls.Add(Me._lblDataPath_2)
        Me.fraDataPath.Controls.Add(Me._lblDataPath_1)
        Me.fraDataPath.Controls.Add(Me._lblDataPath_0)
        Me.fraDataPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDataPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraDataPath.Location = New System.Drawing.Point(32, 45)
        Me.fraDataPath.Name = "fraDataPath"
        Me.fraDataPath.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDataPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDataPath.Size = New System.Drawing.Size(512, 371)
        Me.fraDataPath.TabIndex = 108
        Me.fraDataPath.TabStop = False
        Me.fraDataPath.Visible = False
        Me.picDMdatapath.Location = New System.Drawing.Point(0, 15)
        Me.picDMdatapath.Name = "picDMdatapath"
        Me.picDMdatapath.Size = New System.Drawing.Size(100, 50)
        Me.picDMdatapath.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDMdatapath.TabIndex = 289
        Me.picDMdatapath.TabStop = False
        Me.picDMdatapath.Visible = False
        Me.lblDM_Datapath.BackColor = System.Drawing.Color.Transparent
        Me.lblDM_Datapath.Location = New System.Drawing.Point(8, 23)
        Me.lblDM_Datapath.Name = "lblDM_Datapath"
        Me.lblDM_Datapath.Size = New System.Drawing.Size(169, 15)
        Me.lblDM_Datapath.TabIndex = 288
        Me.lblDM_Datapath.Text = "e-Proceedings Data path"
        Me.lblDM_Datapath.Visible = False
        Me.txtdmDatapath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdmDatapath.Location = New System.Drawing.Point(0, 15)
        Me.txtdmDatapath.Multiline = True
        Me.txtdmDatapath.Name = "txtdmDatapath"
        Me.txtdmDatapath.ReadOnly = True
        Me.txtdmDatapath.Size = New System.Drawing.Size(100, 22)
        Me.txtdmDatapath.TabIndex = 287
        Me.txtdmDatapath.Visible = False
        Me.pic_DmApp.Location = New System.Drawing.Point(0, 15)
        Me.pic_DmApp.Name = "pic_DmApp"
        Me.pic_DmApp.Size = New System.Drawing.Size(100, 50)
        Me.pic_DmApp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_DmApp.TabIndex = 286
        Me.pic_DmApp.TabStop = False
        Me.pic_DmApp.Visible = False
        Me.txtDMpath.AcceptsReturn = True
        Me.txtDMpath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDMpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDMpath.Location = New System.Drawing.Point(8, 23)
        Me.txtDMpath.Multiline = True
        Me.txtDMpath.Name = "txtDMpath"
        Me.txtDMpath.ReadOnly = True
        Me.txtDMpath.Size = New System.Drawing.Size(129, 23)
        Me.txtDMpath.TabIndex = 285
        Me.txtDMpath.Visible = False
        Me.lblDMpath.BackColor = System.Drawing.Color.Transparent
        Me.lblDMpath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDMpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDMpath.Location = New System.Drawing.Point(0, 0)
        Me.lblDMpath.Name = "lblDMpath"
        Me.lblDMpath.Size = New System.Drawing.Size(169, 15)
        Me.lblDMpath.TabIndex = 284
        Me.lblDMpath.Text = "DM Application Path "
        Me.lblDMpath.Visible = False
        Me._PcOpen_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._PcOpen_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._PcOpen_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PcOpen_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PcOpen.SetIndex(Me._PcOpen_3, CType(3, Short))
        Me._PcOpen_3.Location = New System.Drawing.Point(0, 0)
        Me._PcOpen_3.Name = "_PcOpen_3"
        Me._PcOpen_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PcOpen_3.Size = New System.Drawing.Size(16, 15)
        Me._PcOpen_3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PcOpen_3.TabIndex = 282
        Me._PcOpen_3.TabStop = False
        Me._txtpath_3.AcceptsReturn = True
        Me._txtpath_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtpath_3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtpath_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtpath_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtpath_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpath.SetIndex(Me._txtpath_3, CType(3, Short))
        Me._txtpath_3.Location = New System.Drawing.Point(0, 0)
        Me._txtpath_3.MaxLength = 0
        Me._txtpath_3.Multiline = True
        Me._txtpath_3.Name = "_txtpath_3"
        Me._txtpath_3.ReadOnly = True
        Me._txtpath_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtpath_3.Size = New System.Drawing.Size(129, 23)
        Me._txtpath_3.TabIndex = 281
        Me._cmdchangedatapath_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdchangedatapath_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdchangedatapath_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._cmdchangedatapath_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._cmdchangedatapath_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdchangedatapath_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdchangedatapath.SetIndex(Me._cmdchangedatapath_1, CType(1, Short))
        Me._cmdchangedatapath_1.Location = New System.Drawing.Point(0, 0)
        Me._cmdchangedatapath_1.Name = "_cmdchangedatapath_1"
        Me._cmdchangedatapath_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdchangedatapath_1.Size = New System.Drawing.Size(87, 27)
        Me._cmdchangedatapath_1.TabIndex = 279
        Me._cmdchangedatapath_1.Text = "Change path"
        Me._cmdchangedatapath_1.UseVisualStyleBackColor = False
        Me._cmdchangedatapath_1.Visible = False
        Me._cmdchangedatapath_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdchangedatapath_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdchangedatapath_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._cmdchangedatapath_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._cmdchangedatapath_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdchangedatapath_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdchangedatapath.SetIndex(Me._cmdchangedatapath_0, CType(0, Short))
        Me._cmdchangedatapath_0.Location = New System.Drawing.Point(16, 45)
        Me._cmdchangedatapath_0.Name = "_cmdchangedatapath_0"
        Me._cmdchangedatapath_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdchangedatapath_0.Size = New System.Drawing.Size(87, 27)
        Me._cmdchangedatapath_0.TabIndex = 266
        Me._cmdchangedatapath_0.Text = "Change path"
        Me._cmdchangedatapath_0.UseVisualStyleBackColor = False
        Me._cmdchangedatapath_0.Visible = False
        Me._PcOpen_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._PcOpen_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._PcOpen_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PcOpen_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PcOpen.SetIndex(Me._PcOpen_2, CType(2, Short))
        Me._PcOpen_2.Location = New System.Drawing.Point(480, 146)
        Me._PcOpen_2.Name = "_PcOpen_2"
        Me._PcOpen_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PcOpen_2.Size = New System.Drawing.Size(16, 15)
        Me._PcOpen_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PcOpen_2.TabIndex = 117
        Me._PcOpen_2.TabStop = False
        Me._PcOpen_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._PcOpen_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PcOpen_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PcOpen_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PcOpen.SetIndex(Me._PcOpen_1, CType(1, Short))
        Me._PcOpen_1.Location = New System.Drawing.Point(480, 86)
        Me._PcOpen_1.Name = "_PcOpen_1"
        Me._PcOpen_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PcOpen_1.Size = New System.Drawing.Size(16, 15)
        Me._PcOpen_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PcOpen_1.TabIndex = 116
        Me._PcOpen_1.TabStop = False
        Me._PcOpen_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._PcOpen_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PcOpen_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PcOpen_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PcOpen.SetIndex(Me._PcOpen_0, CType(0, Short))
        Me._PcOpen_0.Location = New System.Drawing.Point(480, 27)
        Me._PcOpen_0.Name = "_PcOpen_0"
        Me._PcOpen_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PcOpen_0.Size = New System.Drawing.Size(16, 15)
        Me._PcOpen_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PcOpen_0.TabIndex = 115
        Me._PcOpen_0.TabStop = False
        Me._txtpath_1.AcceptsReturn = True
        Me._txtpath_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtpath_1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtpath_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtpath_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtpath_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpath.SetIndex(Me._txtpath_1, CType(1, Short))
        Me._txtpath_1.Location = New System.Drawing.Point(280, 82)
        Me._txtpath_1.MaxLength = 0
        Me._txtpath_1.Multiline = True
        Me._txtpath_1.Name = "_txtpath_1"
        Me._txtpath_1.ReadOnly = True
        Me._txtpath_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtpath_1.Size = New System.Drawing.Size(129, 23)
        Me._txtpath_1.TabIndex = 114
        Me._txtpath_2.AcceptsReturn = True
        Me._txtpath_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtpath_2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtpath_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtpath_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtpath_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpath.SetIndex(Me._txtpath_2, CType(2, Short))
        Me._txtpath_2.Location = New System.Drawing.Point(280, 141)
        Me._txtpath_2.MaxLength = 0
        Me._txtpath_2.Multiline = True
        Me._txtpath_2.Name = "_txtpath_2"
        Me._txtpath_2.ReadOnly = True
        Me._txtpath_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtpath_2.Size = New System.Drawing.Size(129, 23)
        Me._txtpath_2.TabIndex = 113
        Me._txtpath_2.Tag = "Text1"
        Me._txtpath_0.AcceptsReturn = True
        Me._txtpath_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._txtpath_0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtpath_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtpath_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtpath_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpath.SetIndex(Me._txtpath_0, CType(0, Short))
        Me._txtpath_0.Location = New System.Drawing.Point(280, 22)
        Me._txtpath_0.MaxLength = 0
        Me._txtpath_0.Multiline = True
        Me._txtpath_0.Name = "_txtpath_0"
        Me._txtpath_0.ReadOnly = True
        Me._txtpath_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtpath_0.Size = New System.Drawing.Size(129, 23)
        Me._txtpath_0.TabIndex = 112
        Me._lblDataPath_4.BackColor = System.Drawing.Color.Transparent
        Me._lblDataPath_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataPath_4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataPath_4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblDataPath.SetIndex(Me._lblDataPath_4, CType(4, Short))
        Me._lblDataPath_4.Location = New System.Drawing.Point(0, 0)
        Me._lblDataPath_4.Name = "_lblDataPath_4"
        Me._lblDataPath_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataPath_4.Size = New System.Drawing.Size(169, 13)
        Me._lblDataPath_4.TabIndex = 283
        Me._lblDataPath_4.Text = "(Tax Files, ITR-V, XML, Intimations)"
        Me._lblDataPath_3.BackColor = System.Drawing.Color.Transparent
        Me._lblDataPath_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataPath_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataPath_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDataPath.SetIndex(Me._lblDataPath_3, CType(3, Short))
        Me._lblDataPath_3.Location = New System.Drawing.Point(0, 0)
        Me._lblDataPath_3.Name = "_lblDataPath_3"
        Me._lblDataPath_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataPath_3.Size = New System.Drawing.Size(169, 15)
        Me._lblDataPath_3.TabIndex = 280
        Me._lblDataPath_3.Text = "Application path"
        Me._lblDataPath_2.BackColor = System.Drawing.Color.Transparent
        Me._lblDataPath_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataPath_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataPath_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDataPath.SetIndex(Me._lblDataPath_2, CType(2, Short))
        Me._lblDataPath_2.Location = New System.Drawing.Point(16, 141)
        Me._lblDataPath_2.Name = "_lblDataPath_2"
        Me._lblDataPath_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataPath_2.Size = New System.Drawing.Size(169, 15)
        Me._lblDataPath_2.TabIndex = 111
        Me._lblDataPath_2.Text = "ServiceTax Data-path"
        Me._lblDataPath_1.BackColor = System.Drawing.Color.Transparent
        Me._lblDataPath_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataPath_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataPath_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDataPath.SetIndex(Me._lblDataPath_1, CType(1, Short))
        Me._lblDataPath_1.Location = New System.Drawing.Point(16, 82)
        Me._lblDataPath_1.Name = "_lblDataPath_1"
        Me._lblDataPath_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataPath_1.Size = New System.Drawing.Size(169, 15)
        Me._lblDataPath_1.TabIndex = 110
        Me._lblDataPath_1.Text = "Backup Path"
        Me._lblDataPath_0.BackColor = System.Drawing.Color.Transparent
        Me._lblDataPath_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataPath_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataPath_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDataPath.SetIndex(Me._lblDataPath_0, CType(0, Short))
        Me._lblDataPath_0.Location = New System.Drawing.Point(16, 22)
        Me._lblDataPath_0.Name = "_lblDataPath_0"
        Me._lblDataPath_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataPath_0.Size = New System.Drawing.Size(169, 15)
        Me._lblDataPath_0.TabIndex = 109
        Me._lblDataPath_0.Text = "Data-path"
        Me.CmbAy.BackColor = System.Drawing.SystemColors.Window
        Me.CmbAy.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbAy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAy.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbAy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbAy.Location = New System.Drawing.Point(720, 30)
        Me.CmbAy.Name = "CmbAy"
        Me.CmbAy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbAy.Size = New System.Drawing.Size(57, 24)
        Me.CmbAy.TabIndex = 107
        Me.CmbAy.Visible = False
        Me.FraEscalation.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.FraEscalation.Controls.Add(Me.WbEscalation)
        Me.FraEscalation.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraEscalation.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraEscalation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraEscalation.Location = New System.Drawing.Point(576, 59)
        Me.FraEscalation.Name = "FraEscalation"
        Me.FraEscalation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraEscalation.Size = New System.Drawing.Size(145, 127)
        Me.FraEscalation.TabIndex = 101
        Me.FraEscalation.Visible = False
        Me.WbEscalation.Location = New System.Drawing.Point(0, 0)
        Me.WbEscalation.Name = "WbEscalation"
        Me.WbEscalation.Size = New System.Drawing.Size(600, 371)
        Me.WbEscalation.TabIndex = 102
        Me.FraImportFromXml.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.FraImportFromXml.Controls.Add(Me.PicImportHelp)
        Me.FraImportFromXml.Controls.Add(Me.txtXmlImportPath)
        Me.FraImportFromXml.Controls.Add(Me.cmdxmlimportBrowse)
        Me.FraImportFromXml.Controls.Add(Me._CmdXmlImport_0)
        Me.FraImportFromXml.Controls.Add(Me._CmdXmlImport_1)
        Me.FraImportFromXml.Controls.Add(Me.lblXmlimport)
        Me.FraImportFromXml.Controls.Add(Me.lblxmlImportNote)
        Me.FraImportFromXml.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraImportFromXml.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraImportFromXml.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraImportFromXml.Location = New System.Drawing.Point(0, 22)
        Me.FraImportFromXml.Name = "FraImportFromXml"
        Me.FraImportFromXml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraImportFromXml.Size = New System.Drawing.Size(545, 238)
        Me.FraImportFromXml.TabIndex = 78
        Me.FraImportFromXml.Text = " "
        Me.FraImportFromXml.Visible = False
        Me.PicImportHelp.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.PicImportHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicImportHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicImportHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicImportHelp.Location = New System.Drawing.Point(472, 22)
        Me.PicImportHelp.Name = "PicImportHelp"
        Me.PicImportHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicImportHelp.Size = New System.Drawing.Size(18, 20)
        Me.PicImportHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicImportHelp.TabIndex = 85
        Me.PicImportHelp.TabStop = False
        Me.txtXmlImportPath.AcceptsReturn = True
        Me.txtXmlImportPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtXmlImportPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtXmlImportPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtXmlImportPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXmlImportPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtXmlImportPath.Location = New System.Drawing.Point(24, 52)
        Me.txtXmlImportPath.MaxLength = 0
        Me.txtXmlImportPath.Name = "txtXmlImportPath"
        Me.txtXmlImportPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtXmlImportPath.Size = New System.Drawing.Size(393, 22)
        Me.txtXmlImportPath.TabIndex = 84
        Me.cmdxmlimportBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdxmlimportBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdxmlimportBrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdxmlimportBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdxmlimportBrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdxmlimportBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdxmlimportBrowse.Location = New System.Drawing.Point(440, 52)
        Me.cmdxmlimportBrowse.Name = "cmdxmlimportBrowse"
        Me.cmdxmlimportBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdxmlimportBrowse.Size = New System.Drawing.Size(81, 23)
        Me.cmdxmlimportBrowse.TabIndex = 79
        Me.cmdxmlimportBrowse.Text = "Browse"
        Me.cmdxmlimportBrowse.UseVisualStyleBackColor = False
        Me._CmdXmlImport_0.BackColor = System.Drawing.SystemColors.Control
        Me._CmdXmlImport_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdXmlImport_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdXmlImport_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdXmlImport_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdXmlImport_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdXmlImport.SetIndex(Me._CmdXmlImport_0, CType(0, Short))
        Me._CmdXmlImport_0.Location = New System.Drawing.Point(128, 89)
        Me._CmdXmlImport_0.Name = "_CmdXmlImport_0"
        Me._CmdXmlImport_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdXmlImport_0.Size = New System.Drawing.Size(89, 27)
        Me._CmdXmlImport_0.TabIndex = 80
        Me._CmdXmlImport_0.Text = "&Import"
        Me._CmdXmlImport_0.UseVisualStyleBackColor = False
        Me._CmdXmlImport_1.BackColor = System.Drawing.SystemColors.Control
        Me._CmdXmlImport_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdXmlImport_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdXmlImport_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdXmlImport_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdXmlImport_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdXmlImport.SetIndex(Me._CmdXmlImport_1, CType(1, Short))
        Me._CmdXmlImport_1.Location = New System.Drawing.Point(240, 89)
        Me._CmdXmlImport_1.Name = "_CmdXmlImport_1"
        Me._CmdXmlImport_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdXmlImport_1.Size = New System.Drawing.Size(89, 27)
        Me._CmdXmlImport_1.TabIndex = 82
        Me._CmdXmlImport_1.Text = "&Cancel"
        Me._CmdXmlImport_1.UseVisualStyleBackColor = False
        Me.lblXmlimport.BackColor = System.Drawing.Color.Transparent
        Me.lblXmlimport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXmlimport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXmlimport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblXmlimport.Location = New System.Drawing.Point(24, 22)
        Me.lblXmlimport.Name = "lblXmlimport"
        Me.lblXmlimport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXmlimport.Size = New System.Drawing.Size(425, 23)
        Me.lblXmlimport.TabIndex = 83
        Me.lblXmlimport.Text = "Intimation Folder Path"
        Me.lblxmlImportNote.BackColor = System.Drawing.Color.Transparent
        Me.lblxmlImportNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblxmlImportNote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblxmlImportNote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblxmlImportNote.Location = New System.Drawing.Point(32, 134)
        Me.lblxmlImportNote.Name = "lblxmlImportNote"
        Me.lblxmlImportNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblxmlImportNote.Size = New System.Drawing.Size(497, 90)
        Me.lblxmlImportNote.TabIndex = 81
        Me.lblxmlImportNote.Text = "Note : Data from each xml file will be imported to new Welrezo CA ERP tax file, if" & _
            " file with same pan already exist then it will be imported to existing file and " & _
            "old values will be overwritten."
        Me.fraXMLToTDS.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.fraXMLToTDS.Controls.Add(Me._CmdXMLToTDS_0)
        Me.fraXMLToTDS.Controls.Add(Me._CmdXMLToTDS_1)
        Me.fraXMLToTDS.Controls.Add(Me.txtPathXMLToTDS)
        Me.fraXMLToTDS.Controls.Add(Me.lblnote)
        Me.fraXMLToTDS.Controls.Add(Me.cmdbrowse_XMLToTDS)
        Me.fraXMLToTDS.Controls.Add(Me.lblXMLToTDS)
        Me.fraXMLToTDS.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraXMLToTDS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraXMLToTDS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraXMLToTDS.Location = New System.Drawing.Point(16, 260)
        Me.fraXMLToTDS.Name = "fraXMLToTDS"
        Me.fraXMLToTDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraXMLToTDS.Size = New System.Drawing.Size(513, 305)
        Me.fraXMLToTDS.TabIndex = 50
        Me.fraXMLToTDS.Visible = False
        Me._CmdXMLToTDS_0.BackColor = System.Drawing.SystemColors.Control
        Me._CmdXMLToTDS_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdXMLToTDS_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdXMLToTDS_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdXMLToTDS_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdXMLToTDS_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdXMLToTDS.SetIndex(Me._CmdXMLToTDS_0, CType(0, Short))
        Me._CmdXMLToTDS_0.Location = New System.Drawing.Point(104, 97)
        Me._CmdXMLToTDS_0.Name = "_CmdXMLToTDS_0"
        Me._CmdXMLToTDS_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdXMLToTDS_0.Size = New System.Drawing.Size(89, 27)
        Me._CmdXMLToTDS_0.TabIndex = 53
        Me._CmdXMLToTDS_0.Text = "&Export"
        Me._CmdXMLToTDS_0.UseVisualStyleBackColor = False
        Me._CmdXMLToTDS_1.BackColor = System.Drawing.SystemColors.Control
        Me._CmdXMLToTDS_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdXMLToTDS_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdXMLToTDS_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdXMLToTDS_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdXMLToTDS_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdXMLToTDS.SetIndex(Me._CmdXMLToTDS_1, CType(1, Short))
        Me._CmdXMLToTDS_1.Location = New System.Drawing.Point(240, 97)
        Me._CmdXMLToTDS_1.Name = "_CmdXMLToTDS_1"
        Me._CmdXMLToTDS_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdXMLToTDS_1.Size = New System.Drawing.Size(89, 27)
        Me._CmdXMLToTDS_1.TabIndex = 52
        Me._CmdXMLToTDS_1.Text = "&Cancel"
        Me._CmdXMLToTDS_1.UseVisualStyleBackColor = False
        Me.txtPathXMLToTDS.AcceptsReturn = True
        Me.txtPathXMLToTDS.BackColor = System.Drawing.SystemColors.Menu
        Me.txtPathXMLToTDS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPathXMLToTDS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPathXMLToTDS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPathXMLToTDS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPathXMLToTDS.Location = New System.Drawing.Point(8, 52)
        Me.txtPathXMLToTDS.MaxLength = 0
        Me.txtPathXMLToTDS.Name = "txtPathXMLToTDS"
        Me.txtPathXMLToTDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPathXMLToTDS.Size = New System.Drawing.Size(385, 22)
        Me.txtPathXMLToTDS.TabIndex = 51
        Me.lblnote.BackColor = System.Drawing.Color.Transparent
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblnote.Location = New System.Drawing.Point(16, 149)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(488, 123)
        Me.lblnote.TabIndex = 56
        Me.lblXMLToTDS.AutoSize = True
        Me.lblXMLToTDS.BackColor = System.Drawing.Color.Transparent
        Me.lblXMLToTDS.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXMLToTDS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXMLToTDS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblXMLToTDS.Location = New System.Drawing.Point(8, 30)
        Me.lblXMLToTDS.Name = "lblXMLToTDS"
        Me.lblXMLToTDS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXMLToTDS.Size = New System.Drawing.Size(84, 16)
        Me.lblXMLToTDS.TabIndex = 54
        Me.lblXMLToTDS.Text = "Tax File Path"
        Me.fraOpenSavedITRV.BackColor = System.Drawing.SystemColors.Control
        Me.fraOpenSavedITRV.Controls.Add(Me.txtpan)
        Me.fraOpenSavedITRV.Controls.Add(Me.txtDOB)
        Me.fraOpenSavedITRV.Controls.Add(Me.cmdITRVOpen)
        Me.fraOpenSavedITRV.Controls.Add(Me.cmdITRVCancel)
        Me.fraOpenSavedITRV.Controls.Add(Me.Label2)
        Me.fraOpenSavedITRV.Controls.Add(Me.Label5)
        Me.fraOpenSavedITRV.Controls.Add(Me.Label6)
        Me.fraOpenSavedITRV.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraOpenSavedITRV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOpenSavedITRV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOpenSavedITRV.Location = New System.Drawing.Point(320, 282)
        Me.fraOpenSavedITRV.Name = "fraOpenSavedITRV"
        Me.fraOpenSavedITRV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOpenSavedITRV.Size = New System.Drawing.Size(449, 209)
        Me.fraOpenSavedITRV.TabIndex = 36
        Me.fraOpenSavedITRV.Visible = False
        Me.txtpan.AcceptsReturn = True
        Me.txtpan.BackColor = System.Drawing.SystemColors.Window
        Me.txtpan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpan.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtpan.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpan.Location = New System.Drawing.Point(168, 82)
        Me.txtpan.MaxLength = 0
        Me.txtpan.Name = "txtpan"
        Me.txtpan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtpan.Size = New System.Drawing.Size(209, 22)
        Me.txtpan.TabIndex = 37
        Me.txtDOB.AcceptsReturn = True
        Me.txtDOB.BackColor = System.Drawing.SystemColors.Window
        Me.txtDOB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDOB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDOB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDOB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtDOB.Location = New System.Drawing.Point(168, 126)
        Me.txtDOB.MaxLength = 0
        Me.txtDOB.Name = "txtDOB"
        Me.txtDOB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDOB.Size = New System.Drawing.Size(209, 22)
        Me.txtDOB.TabIndex = 38
        Me.txtDOB.Tag = "dd-mmm-yyyy"
        Me.txtDOB.Text = "dd-mmm-yyyy"
        Me.cmdITRVOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdITRVOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdITRVOpen.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdITRVOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdITRVOpen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdITRVOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdITRVOpen.Location = New System.Drawing.Point(128, 171)
        Me.cmdITRVOpen.Name = "cmdITRVOpen"
        Me.cmdITRVOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdITRVOpen.Size = New System.Drawing.Size(81, 23)
        Me.cmdITRVOpen.TabIndex = 39
        Me.cmdITRVOpen.Text = "&Open"
        Me.cmdITRVOpen.UseVisualStyleBackColor = False
        Me.cmdITRVCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdITRVCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdITRVCancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdITRVCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdITRVCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdITRVCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdITRVCancel.Location = New System.Drawing.Point(256, 171)
        Me.cmdITRVCancel.Name = "cmdITRVCancel"
        Me.cmdITRVCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdITRVCancel.Size = New System.Drawing.Size(81, 23)
        Me.cmdITRVCancel.TabIndex = 40
        Me.cmdITRVCancel.Text = "&Cancel"
        Me.cmdITRVCancel.UseVisualStyleBackColor = False
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(401, 53)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Password for opening ITR V files will be a combination of PAN and DOB. Please ent" & _
            "er the data herein below for auto-filling the password."
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(32, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(73, 16)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "PAN"
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(32, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(113, 31)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "Date of Birth/Incorporation"
        Me.fraDeleteEfilingPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
    End Sub
#End Region
End Class
