Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
		Me.lbltally2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltally2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltally2.Location = New System.Drawing.Point(24, 52)
		Me.lbltally2.Name = "lbltally2"
		Me.lbltally2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltally2.Size = New System.Drawing.Size(99, 16)
		Me.lbltally2.TabIndex = 276
		Me.lbltally2.Text = "Import to Month"
		Me.lbltally4.AutoSize = True
		Me.lbltally4.BackColor = System.Drawing.Color.Transparent
		Me.lbltally4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbltally4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltally4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltally4.Location = New System.Drawing.Point(24, 141)
		Me.lbltally4.Name = "lbltally4"
		Me.lbltally4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltally4.Size = New System.Drawing.Size(217, 16)
		Me.lbltally4.TabIndex = 269
		Me.lbltally4.Text = "Row showing ledger names in Excel"
		Me.lbltally3.AutoSize = True
		Me.lbltally3.BackColor = System.Drawing.Color.Transparent
		Me.lbltally3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbltally3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltally3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltally3.Location = New System.Drawing.Point(24, 97)
		Me.lbltally3.Name = "lbltally3"
		Me.lbltally3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltally3.Size = New System.Drawing.Size(158, 16)
		Me.lbltally3.TabIndex = 268
		Me.lbltally3.Text = "Sales Register (Excel file)"
		Me._FraMainName_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._FraMainName_0.Controls.Add(Me.lstsearch)
		Me._FraMainName_0.Controls.Add(Me._fraadditionaldetails_1)
		Me._FraMainName_0.Controls.Add(Me._fraadditionaldetails_0)
		Me._FraMainName_0.Controls.Add(Me._CmdMainName_4)
		Me._FraMainName_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._FraMainName_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._FraMainName_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraMainName.SetIndex(Me._FraMainName_0, CType(0, Short))
		Me._FraMainName_0.Location = New System.Drawing.Point(440, 22)
		Me._FraMainName_0.Name = "_FraMainName_0"
		Me._FraMainName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._FraMainName_0.Size = New System.Drawing.Size(486, 510)
		Me._FraMainName_0.TabIndex = 240
		Me._FraMainName_0.Visible = False
		Me.lstsearch.BackColor = System.Drawing.SystemColors.Window
		Me.lstsearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstsearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstsearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstsearch.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstsearch.ItemHeight = 16
		Me.lstsearch.Location = New System.Drawing.Point(0, 0)
		Me.lstsearch.Name = "lstsearch"
		Me.lstsearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstsearch.Size = New System.Drawing.Size(167, 34)
		Me.lstsearch.TabIndex = 265
		Me.lstsearch.Visible = False
		Me._fraadditionaldetails_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._fraadditionaldetails_1.Controls.Add(Me._txtfiledetails_0)
		Me._fraadditionaldetails_1.Controls.Add(Me._txtfiledetails_1)
		Me._fraadditionaldetails_1.Controls.Add(Me._txtfiledetails_2)
		Me._fraadditionaldetails_1.Controls.Add(Me._lblfiledetails_0)
		Me._fraadditionaldetails_1.Controls.Add(Me._lblfiledetails_1)
		Me._fraadditionaldetails_1.Controls.Add(Me._lblfiledetails_2)
		Me._fraadditionaldetails_1.Controls.Add(Me._lblfiledetails_3)
		Me._fraadditionaldetails_1.Controls.Add(Me.imgfiledet)
		Me._fraadditionaldetails_1.Controls.Add(Me.ShapeContainer1)
		Me._fraadditionaldetails_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraadditionaldetails_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraadditionaldetails_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraadditionaldetails.SetIndex(Me._fraadditionaldetails_1, CType(1, Short))
		Me._fraadditionaldetails_1.Location = New System.Drawing.Point(8, 275)
		Me._fraadditionaldetails_1.Name = "_fraadditionaldetails_1"
		Me._fraadditionaldetails_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraadditionaldetails_1.Size = New System.Drawing.Size(465, 167)
		Me._fraadditionaldetails_1.TabIndex = 255
		Me._txtfiledetails_0.AcceptsReturn = True
		Me._txtfiledetails_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtfiledetails_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtfiledetails_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtfiledetails_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtfiledetails_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtfiledetails.SetIndex(Me._txtfiledetails_0, CType(0, Short))
		Me._txtfiledetails_0.Location = New System.Drawing.Point(200, 52)
		Me._txtfiledetails_0.MaxLength = 0
		Me._txtfiledetails_0.Name = "_txtfiledetails_0"
		Me._txtfiledetails_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtfiledetails_0.Size = New System.Drawing.Size(167, 15)
		Me._txtfiledetails_0.TabIndex = 258
		Me._txtfiledetails_1.AcceptsReturn = True
		Me._txtfiledetails_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtfiledetails_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtfiledetails_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtfiledetails_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtfiledetails_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtfiledetails.SetIndex(Me._txtfiledetails_1, CType(1, Short))
		Me._txtfiledetails_1.Location = New System.Drawing.Point(200, 89)
		Me._txtfiledetails_1.MaxLength = 0
		Me._txtfiledetails_1.Name = "_txtfiledetails_1"
		Me._txtfiledetails_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtfiledetails_1.Size = New System.Drawing.Size(167, 15)
		Me._txtfiledetails_1.TabIndex = 257
		Me._txtfiledetails_2.AcceptsReturn = True
		Me._txtfiledetails_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtfiledetails_2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._txtfiledetails_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtfiledetails_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtfiledetails_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtfiledetails.SetIndex(Me._txtfiledetails_2, CType(2, Short))
		Me._txtfiledetails_2.Location = New System.Drawing.Point(200, 126)
		Me._txtfiledetails_2.MaxLength = 0
		Me._txtfiledetails_2.Name = "_txtfiledetails_2"
		Me._txtfiledetails_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtfiledetails_2.Size = New System.Drawing.Size(167, 15)
		Me._txtfiledetails_2.TabIndex = 256
		Me._lblfiledetails_0.AutoSize = True
		Me._lblfiledetails_0.BackColor = System.Drawing.Color.Transparent
		Me._lblfiledetails_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblfiledetails_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblfiledetails_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblfiledetails.SetIndex(Me._lblfiledetails_0, CType(0, Short))
		Me._lblfiledetails_0.Location = New System.Drawing.Point(3, 22)
		Me._lblfiledetails_0.Name = "_lblfiledetails_0"
		Me._lblfiledetails_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblfiledetails_0.Size = New System.Drawing.Size(83, 16)
		Me._lblfiledetails_0.TabIndex = 262
		Me._lblfiledetails_0.Text = "File Details:"
		Me._lblfiledetails_1.BackColor = System.Drawing.Color.Transparent
		Me._lblfiledetails_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblfiledetails_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblfiledetails_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblfiledetails.SetIndex(Me._lblfiledetails_1, CType(1, Short))
		Me._lblfiledetails_1.Location = New System.Drawing.Point(104, 52)
		Me._lblfiledetails_1.Name = "_lblfiledetails_1"
		Me._lblfiledetails_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblfiledetails_1.Size = New System.Drawing.Size(81, 23)
		Me._lblfiledetails_1.TabIndex = 261
		Me._lblfiledetails_1.Text = "File No."
		Me._lblfiledetails_2.BackColor = System.Drawing.Color.Transparent
		Me._lblfiledetails_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblfiledetails_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblfiledetails_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblfiledetails.SetIndex(Me._lblfiledetails_2, CType(2, Short))
		Me._lblfiledetails_2.Location = New System.Drawing.Point(104, 89)
		Me._lblfiledetails_2.Name = "_lblfiledetails_2"
		Me._lblfiledetails_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblfiledetails_2.Size = New System.Drawing.Size(81, 23)
		Me._lblfiledetails_2.TabIndex = 260
		Me._lblfiledetails_2.Text = "Group"
		Me._lblfiledetails_3.BackColor = System.Drawing.Color.Transparent
		Me._lblfiledetails_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblfiledetails_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblfiledetails_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblfiledetails.SetIndex(Me._lblfiledetails_3, CType(3, Short))
		Me._lblfiledetails_3.Location = New System.Drawing.Point(104, 126)
		Me._lblfiledetails_3.Name = "_lblfiledetails_3"
		Me._lblfiledetails_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblfiledetails_3.Size = New System.Drawing.Size(81, 23)
		Me._lblfiledetails_3.TabIndex = 259
		Me._lblfiledetails_3.Text = "Sub-group"
		Me._fraadditionaldetails_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._fraadditionaldetails_0.Controls.Add(Me._CmdMainName_0)
		Me._fraadditionaldetails_0.Controls.Add(Me._TxtMainName_0)
		Me._fraadditionaldetails_0.Controls.Add(Me._TxtMainName_1)
		Me._fraadditionaldetails_0.Controls.Add(Me._TxtMainName_2)
		Me._fraadditionaldetails_0.Controls.Add(Me._CmdMainName_2)
		Me._fraadditionaldetails_0.Controls.Add(Me._CmdMainName_3)
		Me._fraadditionaldetails_0.Controls.Add(Me.ImgClickhere)
		Me._fraadditionaldetails_0.Controls.Add(Me.lblNamePanDb)
		Me._fraadditionaldetails_0.Controls.Add(Me._lblpanname_1)
		Me._fraadditionaldetails_0.Controls.Add(Me._lblpanname_0)
		Me._fraadditionaldetails_0.Controls.Add(Me._lblpanname_2)
		Me._fraadditionaldetails_0.Controls.Add(Me._lblpanname_3)
		Me._fraadditionaldetails_0.Controls.Add(Me._LblMainName_1)
		Me._fraadditionaldetails_0.Controls.Add(Me._LblMainName_2)
		Me._fraadditionaldetails_0.Controls.Add(Me.LbLHelpPan)
		Me._fraadditionaldetails_0.Controls.Add(Me._ImgPanvalid_1)
		Me._fraadditionaldetails_0.Controls.Add(Me._ImgPanvalid_0)
		Me._fraadditionaldetails_0.Controls.Add(Me._LblMainName_0)
		Me._fraadditionaldetails_0.Controls.Add(Me.ShapeContainer2)
		Me._fraadditionaldetails_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraadditionaldetails_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraadditionaldetails_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraadditionaldetails.SetIndex(Me._fraadditionaldetails_0, CType(0, Short))
		Me._fraadditionaldetails_0.Location = New System.Drawing.Point(8, 7)
		Me._fraadditionaldetails_0.Name = "_fraadditionaldetails_0"
		Me._fraadditionaldetails_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraadditionaldetails_0.Size = New System.Drawing.Size(465, 261)
		Me._fraadditionaldetails_0.TabIndex = 242
		Me._CmdMainName_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._CmdMainName_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._CmdMainName_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._CmdMainName_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._CmdMainName_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._CmdMainName_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMainName.SetIndex(Me._CmdMainName_0, CType(0, Short))
		Me._CmdMainName_0.Location = New System.Drawing.Point(208, 208)
		Me._CmdMainName_0.Name = "_CmdMainName_0"
		Me._CmdMainName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._CmdMainName_0.Size = New System.Drawing.Size(83, 38)
		Me._CmdMainName_0.TabIndex = 248
		Me._CmdMainName_0.Tag = "NAME"
		Me._CmdMainName_0.Text = "OK"
		Me._CmdMainName_0.UseVisualStyleBackColor = False
		Me._TxtMainName_0.AcceptsReturn = True
		Me._TxtMainName_0.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._TxtMainName_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_0, CType(0, Short))
		Me._TxtMainName_0.Location = New System.Drawing.Point(120, 45)
		Me._TxtMainName_0.MaxLength = 0
		Me._TxtMainName_0.Name = "_TxtMainName_0"
		Me._TxtMainName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_0.Size = New System.Drawing.Size(334, 15)
		Me._TxtMainName_0.TabIndex = 247
		Me._TxtMainName_1.AcceptsReturn = True
		Me._TxtMainName_1.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._TxtMainName_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_1, CType(1, Short))
		Me._TxtMainName_1.Location = New System.Drawing.Point(120, 82)
		Me._TxtMainName_1.MaxLength = 0
		Me._TxtMainName_1.Name = "_TxtMainName_1"
		Me._TxtMainName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_1.Size = New System.Drawing.Size(334, 15)
		Me._TxtMainName_1.TabIndex = 246
		Me._TxtMainName_2.AcceptsReturn = True
		Me._TxtMainName_2.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._TxtMainName_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_2, CType(2, Short))
		Me._TxtMainName_2.Location = New System.Drawing.Point(120, 119)
		Me._TxtMainName_2.MaxLength = 0
		Me._TxtMainName_2.Name = "_TxtMainName_2"
		Me._TxtMainName_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_2.Size = New System.Drawing.Size(334, 15)
		Me._TxtMainName_2.TabIndex = 245
		Me._CmdMainName_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._CmdMainName_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._CmdMainName_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._CmdMainName_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._CmdMainName_2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._CmdMainName_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMainName.SetIndex(Me._CmdMainName_2, CType(2, Short))
		Me._CmdMainName_2.Location = New System.Drawing.Point(73, 208)
		Me._CmdMainName_2.Name = "_CmdMainName_2"
		Me._CmdMainName_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._CmdMainName_2.Size = New System.Drawing.Size(115, 38)
		Me._CmdMainName_2.TabIndex = 244
		Me._CmdMainName_2.Tag = "VALIDATE_ALL_PAN"
		Me._CmdMainName_2.Text = "Validate All PANs"
		Me._CmdMainName_2.UseVisualStyleBackColor = False
		Me._CmdMainName_2.Visible = False
		Me._CmdMainName_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._CmdMainName_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._CmdMainName_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._CmdMainName_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._CmdMainName_3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._CmdMainName_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMainName.SetIndex(Me._CmdMainName_3, CType(3, Short))
		Me._CmdMainName_3.Location = New System.Drawing.Point(313, 208)
		Me._CmdMainName_3.Name = "_CmdMainName_3"
		Me._CmdMainName_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._CmdMainName_3.Size = New System.Drawing.Size(115, 38)
		Me._CmdMainName_3.TabIndex = 243
		Me._CmdMainName_3.Tag = "COPYNAME"
		Me._CmdMainName_3.Text = "Copy PAN Name"
		Me._CmdMainName_3.UseVisualStyleBackColor = False
		Me._CmdMainName_3.Visible = False
		Me.ImgClickhere.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgClickhere.Location = New System.Drawing.Point(432, 15)
		Me.ImgClickhere.Name = "ImgClickhere"
		Me.ImgClickhere.Size = New System.Drawing.Size(17, 16)
		Me.ImgClickhere.TabIndex = 249
		Me.ImgClickhere.TabStop = False
		Me.ImgClickhere.Visible = False
		Me.lblNamePanDb.AutoSize = True
		Me.lblNamePanDb.BackColor = System.Drawing.Color.Transparent
		Me.lblNamePanDb.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNamePanDb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNamePanDb.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblNamePanDb.Location = New System.Drawing.Point(227, 13)
		Me.lblNamePanDb.Name = "lblNamePanDb"
		Me.lblNamePanDb.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNamePanDb.Size = New System.Drawing.Size(209, 16)
		Me.lblNamePanDb.TabIndex = 286
		Me.lblNamePanDb.Text = "Import Name as per PAN database"
		Me._lblpanname_1.AutoSize = True
		Me._lblpanname_1.BackColor = System.Drawing.Color.Transparent
		Me._lblpanname_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblpanname_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblpanname_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblpanname.SetIndex(Me._lblpanname_1, CType(1, Short))
		Me._lblpanname_1.Location = New System.Drawing.Point(24, 149)
		Me._lblpanname_1.Name = "_lblpanname_1"
		Me._lblpanname_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblpanname_1.Size = New System.Drawing.Size(0, 16)
		Me._lblpanname_1.TabIndex = 263
		Me._lblpanname_0.AutoSize = True
		Me._lblpanname_0.BackColor = System.Drawing.Color.Transparent
		Me._lblpanname_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblpanname_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblpanname_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblpanname.SetIndex(Me._lblpanname_0, CType(0, Short))
		Me._lblpanname_0.Location = New System.Drawing.Point(24, 7)
		Me._lblpanname_0.Name = "_lblpanname_0"
		Me._lblpanname_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblpanname_0.Size = New System.Drawing.Size(0, 16)
		Me._lblpanname_0.TabIndex = 264
		Me._lblpanname_2.AutoSize = True
		Me._lblpanname_2.BackColor = System.Drawing.Color.Transparent
		Me._lblpanname_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblpanname_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblpanname_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblpanname.SetIndex(Me._lblpanname_2, CType(2, Short))
		Me._lblpanname_2.Location = New System.Drawing.Point(24, 156)
		Me._lblpanname_2.Name = "_lblpanname_2"
		Me._lblpanname_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblpanname_2.Size = New System.Drawing.Size(0, 16)
		Me._lblpanname_2.TabIndex = 254
		Me._lblpanname_3.AutoSize = True
		Me._lblpanname_3.BackColor = System.Drawing.Color.Transparent
		Me._lblpanname_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblpanname_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblpanname_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblpanname.SetIndex(Me._lblpanname_3, CType(3, Short))
		Me._lblpanname_3.Location = New System.Drawing.Point(27, 7)
		Me._lblpanname_3.Name = "_lblpanname_3"
		Me._lblpanname_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblpanname_3.Size = New System.Drawing.Size(0, 16)
		Me._lblpanname_3.TabIndex = 253
		Me._LblMainName_1.AutoSize = True
		Me._LblMainName_1.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_1, CType(1, Short))
		Me._LblMainName_1.Location = New System.Drawing.Point(24, 82)
		Me._LblMainName_1.Name = "_LblMainName_1"
		Me._LblMainName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_1.Size = New System.Drawing.Size(84, 16)
		Me._LblMainName_1.TabIndex = 252
		Me._LblMainName_1.Text = "Middle Name"
		Me._LblMainName_2.AutoSize = True
		Me._LblMainName_2.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_2, CType(2, Short))
		Me._LblMainName_2.Location = New System.Drawing.Point(24, 119)
		Me._LblMainName_2.Name = "_LblMainName_2"
		Me._LblMainName_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_2.Size = New System.Drawing.Size(80, 16)
		Me._LblMainName_2.TabIndex = 251
		Me._LblMainName_2.Text = "Last Name *"
		Me.LbLHelpPan.AutoSize = True
		Me.LbLHelpPan.BackColor = System.Drawing.Color.Transparent
		Me.LbLHelpPan.Cursor = System.Windows.Forms.Cursors.Default
		Me.LbLHelpPan.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LbLHelpPan.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LbLHelpPan.Location = New System.Drawing.Point(24, 178)
		Me.LbLHelpPan.Name = "LbLHelpPan"
		Me.LbLHelpPan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LbLHelpPan.Size = New System.Drawing.Size(275, 16)
		Me.LbLHelpPan.TabIndex = 250
		Me.LbLHelpPan.Text = "To know more about PAN validation click on '?'"
		Me._LblMainName_0.AutoSize = True
		Me._LblMainName_0.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_0, CType(0, Short))
		Me._LblMainName_0.Location = New System.Drawing.Point(24, 45)
		Me._LblMainName_0.Name = "_LblMainName_0"
		Me._LblMainName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_0.Size = New System.Drawing.Size(72, 16)
		Me._LblMainName_0.TabIndex = 249
		Me._LblMainName_0.Text = "First Name"
		Me._CmdMainName_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._CmdMainName_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._CmdMainName_4.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._CmdMainName_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._CmdMainName_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._CmdMainName_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMainName.SetIndex(Me._CmdMainName_4, CType(4, Short))
		Me._CmdMainName_4.Location = New System.Drawing.Point(200, 453)
		Me._CmdMainName_4.Name = "_CmdMainName_4"
		Me._CmdMainName_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._CmdMainName_4.Size = New System.Drawing.Size(83, 38)
		Me._CmdMainName_4.TabIndex = 241
		Me._CmdMainName_4.Tag = "NAME"
		Me._CmdMainName_4.Text = "OK"
		Me._CmdMainName_4.UseVisualStyleBackColor = False
		Me._FraMainName_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._FraMainName_1.Controls.Add(Me._TxtMainName_3)
		Me._FraMainName_1.Controls.Add(Me._TxtMainName_4)
		Me._FraMainName_1.Controls.Add(Me._TxtMainName_5)
		Me._FraMainName_1.Controls.Add(Me._CmdMainName_1)
		Me._FraMainName_1.Controls.Add(Me._TxtMainName_6)
		Me._FraMainName_1.Controls.Add(Me._LblMainName_3)
		Me._FraMainName_1.Controls.Add(Me._LblMainName_4)
		Me._FraMainName_1.Controls.Add(Me._LblMainName_5)
		Me._FraMainName_1.Controls.Add(Me._LblMainName_6)
		Me._FraMainName_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._FraMainName_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._FraMainName_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraMainName.SetIndex(Me._FraMainName_1, CType(1, Short))
		Me._FraMainName_1.Location = New System.Drawing.Point(400, 74)
		Me._FraMainName_1.Name = "_FraMainName_1"
		Me._FraMainName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._FraMainName_1.Size = New System.Drawing.Size(507, 217)
		Me._FraMainName_1.TabIndex = 230
		Me._FraMainName_1.Visible = False
		Me._TxtMainName_3.AcceptsReturn = True
		Me._TxtMainName_3.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._TxtMainName_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_3, CType(3, Short))
		Me._TxtMainName_3.Location = New System.Drawing.Point(96, 22)
		Me._TxtMainName_3.MaxLength = 0
		Me._TxtMainName_3.Name = "_TxtMainName_3"
		Me._TxtMainName_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_3.Size = New System.Drawing.Size(387, 22)
		Me._TxtMainName_3.TabIndex = 235
		Me._TxtMainName_4.AcceptsReturn = True
		Me._TxtMainName_4.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._TxtMainName_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_4, CType(4, Short))
		Me._TxtMainName_4.Location = New System.Drawing.Point(96, 59)
		Me._TxtMainName_4.MaxLength = 0
		Me._TxtMainName_4.Name = "_TxtMainName_4"
		Me._TxtMainName_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_4.Size = New System.Drawing.Size(387, 22)
		Me._TxtMainName_4.TabIndex = 234
		Me._TxtMainName_5.AcceptsReturn = True
		Me._TxtMainName_5.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._TxtMainName_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_5, CType(5, Short))
		Me._TxtMainName_5.Location = New System.Drawing.Point(96, 97)
		Me._TxtMainName_5.MaxLength = 0
		Me._TxtMainName_5.Name = "_TxtMainName_5"
		Me._TxtMainName_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_5.Size = New System.Drawing.Size(387, 22)
		Me._TxtMainName_5.TabIndex = 233
		Me._CmdMainName_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me._CmdMainName_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._CmdMainName_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._CmdMainName_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._CmdMainName_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._CmdMainName_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMainName.SetIndex(Me._CmdMainName_1, CType(1, Short))
		Me._CmdMainName_1.Location = New System.Drawing.Point(256, 174)
		Me._CmdMainName_1.Name = "_CmdMainName_1"
		Me._CmdMainName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._CmdMainName_1.Size = New System.Drawing.Size(67, 23)
		Me._CmdMainName_1.TabIndex = 232
		Me._CmdMainName_1.Tag = "ADDRESS"
		Me._CmdMainName_1.Text = "OK"
		Me._CmdMainName_1.UseVisualStyleBackColor = False
		Me._TxtMainName_6.AcceptsReturn = True
		Me._TxtMainName_6.BackColor = System.Drawing.SystemColors.Window
		Me._TxtMainName_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._TxtMainName_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._TxtMainName_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._TxtMainName_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtMainName.SetIndex(Me._TxtMainName_6, CType(6, Short))
		Me._TxtMainName_6.Location = New System.Drawing.Point(96, 134)
		Me._TxtMainName_6.MaxLength = 0
		Me._TxtMainName_6.Name = "_TxtMainName_6"
		Me._TxtMainName_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._TxtMainName_6.Size = New System.Drawing.Size(387, 22)
		Me._TxtMainName_6.TabIndex = 231
		Me._LblMainName_3.AutoSize = True
		Me._LblMainName_3.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_3, CType(3, Short))
		Me._LblMainName_3.Location = New System.Drawing.Point(27, 97)
		Me._LblMainName_3.Name = "_LblMainName_3"
		Me._LblMainName_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_3.Size = New System.Drawing.Size(38, 16)
		Me._LblMainName_3.TabIndex = 239
		Me._LblMainName_3.Text = "Road"
		Me._LblMainName_4.AutoSize = True
		Me._LblMainName_4.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_4, CType(4, Short))
		Me._LblMainName_4.Location = New System.Drawing.Point(27, 59)
		Me._LblMainName_4.Name = "_LblMainName_4"
		Me._LblMainName_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_4.Size = New System.Drawing.Size(54, 16)
		Me._LblMainName_4.TabIndex = 238
		Me._LblMainName_4.Text = "Building"
		Me._LblMainName_5.AutoSize = True
		Me._LblMainName_5.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_5, CType(5, Short))
		Me._LblMainName_5.Location = New System.Drawing.Point(27, 22)
		Me._LblMainName_5.Name = "_LblMainName_5"
		Me._LblMainName_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_5.Size = New System.Drawing.Size(68, 16)
		Me._LblMainName_5.TabIndex = 237
		Me._LblMainName_5.Text = "Door No. *"
		Me._LblMainName_6.AutoSize = True
		Me._LblMainName_6.BackColor = System.Drawing.Color.Transparent
		Me._LblMainName_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._LblMainName_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._LblMainName_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblMainName.SetIndex(Me._LblMainName_6, CType(6, Short))
		Me._LblMainName_6.Location = New System.Drawing.Point(27, 134)
		Me._LblMainName_6.Name = "_LblMainName_6"
		Me._LblMainName_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._LblMainName_6.Size = New System.Drawing.Size(35, 16)
		Me._LblMainName_6.TabIndex = 236
		Me._LblMainName_6.Text = "Area"
		Me.fraotpval.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.fraotpval.Controls.Add(Me.txtenterotp)
		Me.fraotpval.Controls.Add(Me.txtentermno)
		Me.fraotpval.Controls.Add(Me.cmdvalotp)
		Me.fraotpval.Controls.Add(Me.cmdgenotp)
		Me.fraotpval.Controls.Add(Me.lblCapOtp)
		Me.fraotpval.Controls.Add(Me.lblenterotp)
		Me.fraotpval.Controls.Add(Me.lblentermno)
		Me.fraotpval.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraotpval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraotpval.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraotpval.Location = New System.Drawing.Point(0, 22)
		Me.fraotpval.Name = "fraotpval"
		Me.fraotpval.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraotpval.Size = New System.Drawing.Size(500, 248)
		Me.fraotpval.TabIndex = 225
		Me.fraotpval.Visible = False
		Me.txtenterotp.AcceptsReturn = True
		Me.txtenterotp.BackColor = System.Drawing.SystemColors.Window
		Me.txtenterotp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtenterotp.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtenterotp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtenterotp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtenterotp.Location = New System.Drawing.Point(50, 143)
		Me.txtenterotp.MaxLength = 0
		Me.txtenterotp.Name = "txtenterotp"
		Me.txtenterotp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtenterotp.Size = New System.Drawing.Size(134, 26)
		Me.txtenterotp.TabIndex = 207
		Me.txtentermno.AcceptsReturn = True
		Me.txtentermno.BackColor = System.Drawing.SystemColors.Window
		Me.txtentermno.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtentermno.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtentermno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtentermno.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtentermno.Location = New System.Drawing.Point(50, 74)
		Me.txtentermno.MaxLength = 0
		Me.txtentermno.Name = "txtentermno"
		Me.txtentermno.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtentermno.Size = New System.Drawing.Size(134, 26)
		Me.txtentermno.TabIndex = 197
		Me.cmdvalotp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdvalotp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdvalotp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdvalotp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdvalotp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdvalotp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdvalotp.Location = New System.Drawing.Point(334, 118)
		Me.cmdvalotp.Name = "cmdvalotp"
		Me.cmdvalotp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdvalotp.Size = New System.Drawing.Size(120, 24)
		Me.cmdvalotp.TabIndex = 217
		Me.cmdvalotp.Text = "Command2"
		Me.cmdvalotp.UseVisualStyleBackColor = False
		Me.cmdgenotp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdgenotp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdgenotp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdgenotp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdgenotp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdgenotp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdgenotp.Location = New System.Drawing.Point(334, 62)
		Me.cmdgenotp.Name = "cmdgenotp"
		Me.cmdgenotp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdgenotp.Size = New System.Drawing.Size(120, 24)
		Me.cmdgenotp.TabIndex = 202
		Me.cmdgenotp.Text = "Command1"
		Me.cmdgenotp.UseVisualStyleBackColor = False
		Me.lblCapOtp.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.lblCapOtp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCapOtp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCapOtp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblCapOtp.Location = New System.Drawing.Point(17, 7)
		Me.lblCapOtp.Name = "lblCapOtp"
		Me.lblCapOtp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapOtp.Size = New System.Drawing.Size(500, 22)
		Me.lblCapOtp.TabIndex = 228
		Me.lblenterotp.BackColor = System.Drawing.Color.Transparent
		Me.lblenterotp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblenterotp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblenterotp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblenterotp.Location = New System.Drawing.Point(50, 124)
		Me.lblenterotp.Name = "lblenterotp"
		Me.lblenterotp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblenterotp.Size = New System.Drawing.Size(167, 19)
		Me.lblenterotp.TabIndex = 227
		Me.lblentermno.BackColor = System.Drawing.Color.Transparent
		Me.lblentermno.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblentermno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblentermno.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblentermno.Location = New System.Drawing.Point(50, 56)
		Me.lblentermno.Name = "lblentermno"
		Me.lblentermno.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblentermno.Size = New System.Drawing.Size(167, 19)
		Me.lblentermno.TabIndex = 226
		Me.FraShwDsktp.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.FraShwDsktp.Controls.Add(Me.lstShwDsktp)
		Me.FraShwDsktp.Controls.Add(Me.cmdshwOK)
		Me.FraShwDsktp.Controls.Add(Me.lblshwdsk)
		Me.FraShwDsktp.Controls.Add(Me.lblShwdesktp)
		Me.FraShwDsktp.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraShwDsktp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraShwDsktp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraShwDsktp.Location = New System.Drawing.Point(0, 22)
		Me.FraShwDsktp.Name = "FraShwDsktp"
		Me.FraShwDsktp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraShwDsktp.Size = New System.Drawing.Size(334, 310)
		Me.FraShwDsktp.TabIndex = 220
		Me.FraShwDsktp.Text = "Frame1"
		Me.FraShwDsktp.Visible = False
		Me.lstShwDsktp.BackColor = System.Drawing.SystemColors.Window
		Me.lstShwDsktp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstShwDsktp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstShwDsktp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstShwDsktp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstShwDsktp.ItemHeight = 16
		Me.lstShwDsktp.Location = New System.Drawing.Point(128, 104)
		Me.lstShwDsktp.Name = "lstShwDsktp"
		Me.lstShwDsktp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstShwDsktp.Size = New System.Drawing.Size(67, 18)
		Me.lstShwDsktp.TabIndex = 224
		Me.cmdshwOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdshwOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdshwOK.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdshwOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdshwOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdshwOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdshwOK.Location = New System.Drawing.Point(134, 174)
		Me.cmdshwOK.Name = "cmdshwOK"
		Me.cmdshwOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdshwOK.Size = New System.Drawing.Size(54, 19)
		Me.cmdshwOK.TabIndex = 221
		Me.cmdshwOK.Text = "OK"
		Me.cmdshwOK.UseVisualStyleBackColor = False
		Me.lblshwdsk.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.lblshwdsk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblshwdsk.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblshwdsk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblshwdsk.Location = New System.Drawing.Point(44, 82)
		Me.lblshwdsk.Name = "lblshwdsk"
		Me.lblshwdsk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblshwdsk.Size = New System.Drawing.Size(194, 19)
		Me.lblshwdsk.TabIndex = 223
		Me.lblshwdsk.Text = "Show Desktop to Welrezo :"
		Me.lblShwdesktp.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.lblShwdesktp.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblShwdesktp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblShwdesktp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblShwdesktp.Location = New System.Drawing.Point(43, 37)
		Me.lblShwdesktp.Name = "lblShwdesktp"
		Me.lblShwdesktp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblShwdesktp.Size = New System.Drawing.Size(269, 30)
		Me.lblShwdesktp.TabIndex = 222
		Me.FraGSTupload.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.FraGSTupload.Controls.Add(Me.txt_response)
		Me.FraGSTupload.Controls.Add(Me.cmdGSTnext)
		Me.FraGSTupload.Controls.Add(Me.cmdGSTCancel)
		Me.FraGSTupload.Controls.Add(Me.prgbar_GST)
		Me.FraGSTupload.Controls.Add(Me.lblGSTuploadStatus)
		Me.FraGSTupload.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraGSTupload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraGSTupload.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraGSTupload.Location = New System.Drawing.Point(0, 22)
		Me.FraGSTupload.Name = "FraGSTupload"
		Me.FraGSTupload.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraGSTupload.Size = New System.Drawing.Size(489, 120)
		Me.FraGSTupload.TabIndex = 215
		Me.FraGSTupload.Visible = False
		Me.txt_response.AcceptsReturn = True
		Me.txt_response.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.txt_response.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txt_response.CausesValidation = False
		Me.txt_response.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txt_response.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txt_response.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txt_response.Location = New System.Drawing.Point(0, 0)
		Me.txt_response.MaxLength = 0
		Me.txt_response.Multiline = True
		Me.txt_response.Name = "txt_response"
		Me.txt_response.ReadOnly = True
		Me.txt_response.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txt_response.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txt_response.Size = New System.Drawing.Size(377, 38)
		Me.txt_response.TabIndex = 287
		Me.txt_response.TabStop = False
		Me.txt_response.Visible = False
		Me.cmdGSTnext.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.cmdGSTnext.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdGSTnext.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdGSTnext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdGSTnext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGSTnext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGSTnext.Location = New System.Drawing.Point(352, 89)
		Me.cmdGSTnext.Name = "cmdGSTnext"
		Me.cmdGSTnext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGSTnext.Size = New System.Drawing.Size(73, 27)
		Me.cmdGSTnext.TabIndex = 216
		Me.cmdGSTnext.Text = "Next"
		Me.cmdGSTnext.UseVisualStyleBackColor = False
		Me.cmdGSTnext.Visible = False
		Me.cmdGSTCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.cmdGSTCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdGSTCancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdGSTCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdGSTCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	End Sub
#End Region
End Class
