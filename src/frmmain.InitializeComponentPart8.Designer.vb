Partial Class frmmain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart8()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))
		Me._lblalt_1.Location = New System.Drawing.Point(160, 3)
		Me._lblalt_1.Name = "_lblalt_1"
		Me._lblalt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblalt_1.Size = New System.Drawing.Size(89, 13)
		Me._lblalt_1.TabIndex = 109
		Me._lblalt_1.Text = " - House Property"
		Me._lblalt_2.AutoSize = True
		Me._lblalt_2.BackColor = System.Drawing.Color.Transparent
		Me._lblalt_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblalt_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblalt_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblalt.SetIndex(Me._lblalt_2, CType(2, Short))
		Me._lblalt_2.Location = New System.Drawing.Point(296, 3)
		Me._lblalt_2.Name = "_lblalt_2"
		Me._lblalt_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblalt_2.Size = New System.Drawing.Size(58, 13)
		Me._lblalt_2.TabIndex = 108
		Me._lblalt_2.Text = " - Business"
		Me._lblalt_3.AutoSize = True
		Me._lblalt_3.BackColor = System.Drawing.Color.Transparent
		Me._lblalt_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblalt_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblalt_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblalt.SetIndex(Me._lblalt_3, CType(3, Short))
		Me._lblalt_3.Location = New System.Drawing.Point(408, 3)
		Me._lblalt_3.Name = "_lblalt_3"
		Me._lblalt_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblalt_3.Size = New System.Drawing.Size(76, 13)
		Me._lblalt_3.TabIndex = 107
		Me._lblalt_3.Text = " - Capital gains"
		Me._lblalt_4.AutoSize = True
		Me._lblalt_4.BackColor = System.Drawing.Color.Transparent
		Me._lblalt_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblalt_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblalt_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblalt.SetIndex(Me._lblalt_4, CType(4, Short))
		Me._lblalt_4.Location = New System.Drawing.Point(538, 3)
		Me._lblalt_4.Name = "_lblalt_4"
		Me._lblalt_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblalt_4.Size = New System.Drawing.Size(84, 13)
		Me._lblalt_4.TabIndex = 106
		Me._lblalt_4.Text = " - Other Sources"
		Me._framovepannel_1.BackColor = System.Drawing.Color.White
		Me._framovepannel_1.Controls.Add(Me._Label2_22)
		Me._framovepannel_1.Controls.Add(Me._lblhot_6)
		Me._framovepannel_1.Controls.Add(Me._Label2_0)
		Me._framovepannel_1.Controls.Add(Me._lblhot_2)
		Me._framovepannel_1.Controls.Add(Me._Label2_18)
		Me._framovepannel_1.Controls.Add(Me._lblhot_0)
		Me._framovepannel_1.Controls.Add(Me._lblhot_8)
		Me._framovepannel_1.Controls.Add(Me._lblhot_7)
		Me._framovepannel_1.Controls.Add(Me._lblhot_5)
		Me._framovepannel_1.Controls.Add(Me._lblhot_4)
		Me._framovepannel_1.Controls.Add(Me._lblhot_3)
		Me._framovepannel_1.Controls.Add(Me._lblhot_1)
		Me._framovepannel_1.Controls.Add(Me._Label2_1)
		Me._framovepannel_1.Controls.Add(Me._Label2_17)
		Me._framovepannel_1.Controls.Add(Me._Label2_19)
		Me._framovepannel_1.Controls.Add(Me._Label2_21)
		Me._framovepannel_1.Controls.Add(Me._Label2_23)
		Me._framovepannel_1.Controls.Add(Me._Label2_24)
		Me._framovepannel_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._framovepannel_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._framovepannel_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.framovepannel.SetIndex(Me._framovepannel_1, CType(1, Short))
		Me._framovepannel_1.Location = New System.Drawing.Point(32, 2)
		Me._framovepannel_1.Name = "_framovepannel_1"
		Me._framovepannel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._framovepannel_1.Size = New System.Drawing.Size(713, 16)
		Me._framovepannel_1.TabIndex = 90
		Me._framovepannel_1.Visible = False
		Me._Label2_22.AutoSize = True
		Me._Label2_22.BackColor = System.Drawing.Color.Transparent
		Me._Label2_22.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_22.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_22, CType(22, Short))
		Me._Label2_22.Location = New System.Drawing.Point(368, 3)
		Me._Label2_22.Name = "_Label2_22"
		Me._Label2_22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_22.Size = New System.Drawing.Size(21, 15)
		Me._Label2_22.TabIndex = 124
		Me._Label2_22.Text = "F5"
		Me._lblhot_6.AutoSize = True
		Me._lblhot_6.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_6, CType(6, Short))
		Me._lblhot_6.Location = New System.Drawing.Point(384, 3)
		Me._lblhot_6.Name = "_lblhot_6"
		Me._lblhot_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_6.Size = New System.Drawing.Size(49, 13)
		Me._lblhot_6.TabIndex = 123
		Me._lblhot_6.Text = "Compute"
		Me._Label2_0.AutoSize = True
		Me._Label2_0.BackColor = System.Drawing.Color.Transparent
		Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_0, CType(0, Short))
		Me._Label2_0.Location = New System.Drawing.Point(120, 3)
		Me._Label2_0.Name = "_Label2_0"
		Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_0.Size = New System.Drawing.Size(21, 15)
		Me._Label2_0.TabIndex = 122
		Me._Label2_0.Text = "F3"
		Me._lblhot_2.AutoSize = True
		Me._lblhot_2.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_2, CType(2, Short))
		Me._lblhot_2.Location = New System.Drawing.Point(137, 3)
		Me._lblhot_2.Name = "_lblhot_2"
		Me._lblhot_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_2.Size = New System.Drawing.Size(57, 13)
		Me._lblhot_2.TabIndex = 121
		Me._lblhot_2.Text = "Add to List"
		Me._Label2_18.AutoSize = True
		Me._Label2_18.BackColor = System.Drawing.Color.Transparent
		Me._Label2_18.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_18, CType(18, Short))
		Me._Label2_18.Location = New System.Drawing.Point(9, 2)
		Me._Label2_18.Name = "_Label2_18"
		Me._Label2_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_18.Size = New System.Drawing.Size(21, 15)
		Me._Label2_18.TabIndex = 104
		Me._Label2_18.Text = "F1"
		Me._lblhot_0.AutoSize = True
		Me._lblhot_0.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_0, CType(0, Short))
		Me._lblhot_0.Location = New System.Drawing.Point(24, 3)
		Me._lblhot_0.Name = "_lblhot_0"
		Me._lblhot_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_0.Size = New System.Drawing.Size(28, 13)
		Me._lblhot_0.TabIndex = 103
		Me._lblhot_0.Text = "FAQ"
		Me._lblhot_8.AutoSize = True
		Me._lblhot_8.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_8, CType(8, Short))
		Me._lblhot_8.Location = New System.Drawing.Point(631, 3)
		Me._lblhot_8.Name = "_lblhot_8"
		Me._lblhot_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_8.Size = New System.Drawing.Size(79, 13)
		Me._lblhot_8.TabIndex = 102
		Me._lblhot_8.Text = "Close sub table"
		Me._lblhot_7.AutoSize = True
		Me._lblhot_7.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_7, CType(7, Short))
		Me._lblhot_7.Location = New System.Drawing.Point(531, 3)
		Me._lblhot_7.Name = "_lblhot_7"
		Me._lblhot_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_7.Size = New System.Drawing.Size(79, 13)
		Me._lblhot_7.TabIndex = 101
		Me._lblhot_7.Text = "Open sub table"
		Me._lblhot_5.AutoSize = True
		Me._lblhot_5.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_5, CType(5, Short))
		Me._lblhot_5.Location = New System.Drawing.Point(449, 3)
		Me._lblhot_5.Name = "_lblhot_5"
		Me._lblhot_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_5.Size = New System.Drawing.Size(48, 13)
		Me._lblhot_5.TabIndex = 100
		Me._lblhot_5.Text = "e-Return"
		Me._lblhot_4.AutoSize = True
		Me._lblhot_4.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_4, CType(4, Short))
		Me._lblhot_4.Location = New System.Drawing.Point(265, 3)
		Me._lblhot_4.Name = "_lblhot_4"
		Me._lblhot_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_4.Size = New System.Drawing.Size(94, 13)
		Me._lblhot_4.TabIndex = 99
		Me._lblhot_4.Text = "Asst Year && Status"
		Me._lblhot_3.AutoSize = True
		Me._lblhot_3.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_3, CType(3, Short))
		Me._lblhot_3.Location = New System.Drawing.Point(216, 3)
		Me._lblhot_3.Name = "_lblhot_3"
		Me._lblhot_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_3.Size = New System.Drawing.Size(23, 13)
		Me._lblhot_3.TabIndex = 98
		Me._lblhot_3.Text = "List"
		Me._lblhot_1.AutoSize = True
		Me._lblhot_1.BackColor = System.Drawing.Color.Transparent
		Me._lblhot_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblhot_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblhot_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblhot.SetIndex(Me._lblhot_1, CType(1, Short))
		Me._lblhot_1.Location = New System.Drawing.Point(84, 3)
		Me._lblhot_1.Name = "_lblhot_1"
		Me._lblhot_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblhot_1.Size = New System.Drawing.Size(25, 13)
		Me._lblhot_1.TabIndex = 97
		Me._lblhot_1.Text = "Edit"
		Me._Label2_1.AutoSize = True
		Me._Label2_1.BackColor = System.Drawing.Color.Transparent
		Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_1, CType(1, Short))
		Me._Label2_1.Location = New System.Drawing.Point(67, 2)
		Me._Label2_1.Name = "_Label2_1"
		Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_1.Size = New System.Drawing.Size(21, 15)
		Me._Label2_1.TabIndex = 96
		Me._Label2_1.Text = "F2"
		Me._Label2_17.AutoSize = True
		Me._Label2_17.BackColor = System.Drawing.Color.Transparent
		Me._Label2_17.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_17, CType(17, Short))
		Me._Label2_17.Location = New System.Drawing.Point(200, 2)
		Me._Label2_17.Name = "_Label2_17"
		Me._Label2_17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_17.Size = New System.Drawing.Size(21, 15)
		Me._Label2_17.TabIndex = 95
		Me._Label2_17.Text = "F4"
		Me._Label2_19.AutoSize = True
		Me._Label2_19.BackColor = System.Drawing.Color.Transparent
		Me._Label2_19.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_19, CType(19, Short))
		Me._Label2_19.Location = New System.Drawing.Point(249, 2)
		Me._Label2_19.Name = "_Label2_19"
		Me._Label2_19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_19.Size = New System.Drawing.Size(21, 15)
		Me._Label2_19.TabIndex = 94
		Me._Label2_19.Text = "F6"
		Me._Label2_21.AutoSize = True
		Me._Label2_21.BackColor = System.Drawing.Color.Transparent
		Me._Label2_21.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_21.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_21, CType(21, Short))
		Me._Label2_21.Location = New System.Drawing.Point(433, 3)
		Me._Label2_21.Name = "_Label2_21"
		Me._Label2_21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_21.Size = New System.Drawing.Size(21, 15)
		Me._Label2_21.TabIndex = 93
		Me._Label2_21.Text = "F9"
		Me._Label2_23.AutoSize = True
		Me._Label2_23.BackColor = System.Drawing.Color.Transparent
		Me._Label2_23.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_23.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_23, CType(23, Short))
		Me._Label2_23.Location = New System.Drawing.Point(508, 2)
		Me._Label2_23.Name = "_Label2_23"
		Me._Label2_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_23.Size = New System.Drawing.Size(27, 15)
		Me._Label2_23.TabIndex = 92
		Me._Label2_23.Text = "F11"
		Me._Label2_24.AutoSize = True
		Me._Label2_24.BackColor = System.Drawing.Color.Transparent
		Me._Label2_24.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_24.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_24, CType(24, Short))
		Me._Label2_24.Location = New System.Drawing.Point(608, 2)
		Me._Label2_24.Name = "_Label2_24"
		Me._Label2_24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_24.Size = New System.Drawing.Size(28, 15)
		Me._Label2_24.TabIndex = 91
		Me._Label2_24.Text = "F12"
		Me._framovepannel_0.BackColor = System.Drawing.Color.White
		Me._framovepannel_0.Controls.Add(Me._Label3_0)
		Me._framovepannel_0.Controls.Add(Me._lblct_6)
		Me._framovepannel_0.Controls.Add(Me._lblct_5)
		Me._framovepannel_0.Controls.Add(Me._lblct_4)
		Me._framovepannel_0.Controls.Add(Me._lblct_3)
		Me._framovepannel_0.Controls.Add(Me._lblct_2)
		Me._framovepannel_0.Controls.Add(Me._lblct_1)
		Me._framovepannel_0.Controls.Add(Me._lblct_0)
		Me._framovepannel_0.Controls.Add(Me._Label2_25)
		Me._framovepannel_0.Controls.Add(Me._Label2_26)
		Me._framovepannel_0.Controls.Add(Me._Label2_27)
		Me._framovepannel_0.Controls.Add(Me._Label2_28)
		Me._framovepannel_0.Controls.Add(Me._Label2_29)
		Me._framovepannel_0.Controls.Add(Me._Label2_30)
		Me._framovepannel_0.Controls.Add(Me._Label2_31)
		Me._framovepannel_0.Controls.Add(Me._Label2_32)
		Me._framovepannel_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._framovepannel_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._framovepannel_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.framovepannel.SetIndex(Me._framovepannel_0, CType(0, Short))
		Me._framovepannel_0.Location = New System.Drawing.Point(32, 2)
		Me._framovepannel_0.Name = "_framovepannel_0"
		Me._framovepannel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._framovepannel_0.Size = New System.Drawing.Size(705, 16)
		Me._framovepannel_0.TabIndex = 73
		Me._framovepannel_0.Visible = False
		Me._Label3_0.BackColor = System.Drawing.Color.Transparent
		Me._Label3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label3_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label3_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.SetIndex(Me._Label3_0, CType(0, Short))
		Me._Label3_0.Location = New System.Drawing.Point(48, 2)
		Me._Label3_0.Name = "_Label3_0"
		Me._Label3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label3_0.Size = New System.Drawing.Size(9, 16)
		Me._Label3_0.TabIndex = 89
		Me._Label3_0.Text = ":"
		Me._lblct_6.AutoSize = True
		Me._lblct_6.BackColor = System.Drawing.Color.Transparent
		Me._lblct_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_6, CType(6, Short))
		Me._lblct_6.Location = New System.Drawing.Point(637, 3)
		Me._lblct_6.Name = "_lblct_6"
		Me._lblct_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_6.Size = New System.Drawing.Size(49, 13)
		Me._lblct_6.TabIndex = 88
		Me._lblct_6.Text = " - Bottom"
		Me._lblct_5.AutoSize = True
		Me._lblct_5.BackColor = System.Drawing.Color.Transparent
		Me._lblct_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_5, CType(5, Short))
		Me._lblct_5.Location = New System.Drawing.Point(546, 3)
		Me._lblct_5.Name = "_lblct_5"
		Me._lblct_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_5.Size = New System.Drawing.Size(35, 13)
		Me._lblct_5.TabIndex = 87
		Me._lblct_5.Text = " - Top"
		Me._lblct_4.AutoSize = True
		Me._lblct_4.BackColor = System.Drawing.Color.Transparent
		Me._lblct_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_4, CType(4, Short))
		Me._lblct_4.Location = New System.Drawing.Point(443, 3)
		Me._lblct_4.Name = "_lblct_4"
		Me._lblct_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_4.Size = New System.Drawing.Size(33, 13)
		Me._lblct_4.TabIndex = 86
		Me._lblct_4.Text = " - Exit"
		Me._lblct_3.AutoSize = True
		Me._lblct_3.BackColor = System.Drawing.Color.Transparent
		Me._lblct_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_3, CType(3, Short))
		Me._lblct_3.Location = New System.Drawing.Point(320, 3)
		Me._lblct_3.Name = "_lblct_3"
		Me._lblct_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_3.Size = New System.Drawing.Size(78, 13)
		Me._lblct_3.TabIndex = 85
		Me._lblct_3.Text = " - Print Preview"
		Me._lblct_2.AutoSize = True
		Me._lblct_2.BackColor = System.Drawing.Color.Transparent
		Me._lblct_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_2, CType(2, Short))
		Me._lblct_2.Location = New System.Drawing.Point(232, 3)
		Me._lblct_2.Name = "_lblct_2"
		Me._lblct_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_2.Size = New System.Drawing.Size(41, 13)
		Me._lblct_2.TabIndex = 84
		Me._lblct_2.Text = " - Save"
		Me._lblct_1.AutoSize = True
		Me._lblct_1.BackColor = System.Drawing.Color.Transparent
		Me._lblct_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_1, CType(1, Short))
		Me._lblct_1.Location = New System.Drawing.Point(152, 3)
		Me._lblct_1.Name = "_lblct_1"
		Me._lblct_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_1.Size = New System.Drawing.Size(45, 13)
		Me._lblct_1.TabIndex = 83
		Me._lblct_1.Text = " - Open "
		Me._lblct_0.AutoSize = True
		Me._lblct_0.BackColor = System.Drawing.Color.Transparent
		Me._lblct_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblct_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblct_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblct.SetIndex(Me._lblct_0, CType(0, Short))
		Me._lblct_0.Location = New System.Drawing.Point(76, 3)
		Me._lblct_0.Name = "_lblct_0"
		Me._lblct_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblct_0.Size = New System.Drawing.Size(41, 13)
		Me._lblct_0.TabIndex = 82
		Me._lblct_0.Text = " - New "
		Me._Label2_25.AutoSize = True
		Me._Label2_25.BackColor = System.Drawing.Color.Transparent
		Me._Label2_25.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_25, CType(25, Short))
		Me._Label2_25.Location = New System.Drawing.Point(8, 1)
		Me._Label2_25.Name = "_Label2_25"
		Me._Label2_25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_25.Size = New System.Drawing.Size(40, 16)
		Me._Label2_25.TabIndex = 81
		Me._Label2_25.Text = "Ctrl +"
		Me._Label2_26.AutoSize = True
		Me._Label2_26.BackColor = System.Drawing.Color.Transparent
		Me._Label2_26.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_26, CType(26, Short))
		Me._Label2_26.Location = New System.Drawing.Point(67, 2)
		Me._Label2_26.Name = "_Label2_26"
		Me._Label2_26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_26.Size = New System.Drawing.Size(16, 15)
		Me._Label2_26.TabIndex = 80
		Me._Label2_26.Text = "N"
		Me._Label2_27.AutoSize = True
		Me._Label2_27.BackColor = System.Drawing.Color.Transparent
		Me._Label2_27.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_27.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_27, CType(27, Short))
		Me._Label2_27.Location = New System.Drawing.Point(144, 2)
		Me._Label2_27.Name = "_Label2_27"
		Me._Label2_27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_27.Size = New System.Drawing.Size(16, 15)
		Me._Label2_27.TabIndex = 79
		Me._Label2_27.Text = "O"
		Me._Label2_28.AutoSize = True
		Me._Label2_28.BackColor = System.Drawing.Color.Transparent
		Me._Label2_28.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_28.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_28, CType(28, Short))
		Me._Label2_28.Location = New System.Drawing.Point(224, 2)
		Me._Label2_28.Name = "_Label2_28"
		Me._Label2_28.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_28.Size = New System.Drawing.Size(15, 15)
		Me._Label2_28.TabIndex = 78
		Me._Label2_28.Text = "S"
		Me._Label2_29.AutoSize = True
		Me._Label2_29.BackColor = System.Drawing.Color.Transparent
		Me._Label2_29.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_29.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_29, CType(29, Short))
		Me._Label2_29.Location = New System.Drawing.Point(312, 2)
		Me._Label2_29.Name = "_Label2_29"
		Me._Label2_29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_29.Size = New System.Drawing.Size(15, 15)
		Me._Label2_29.TabIndex = 77
		Me._Label2_29.Text = "P"
		Me._Label2_30.AutoSize = True
		Me._Label2_30.BackColor = System.Drawing.Color.Transparent
		Me._Label2_30.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_30.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_30, CType(30, Short))
		Me._Label2_30.Location = New System.Drawing.Point(428, 2)
		Me._Label2_30.Name = "_Label2_30"
		Me._Label2_30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_30.Size = New System.Drawing.Size(21, 15)
		Me._Label2_30.TabIndex = 76
		Me._Label2_30.Text = " W"
		Me._Label2_31.AutoSize = True
		Me._Label2_31.BackColor = System.Drawing.Color.Transparent
		Me._Label2_31.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_31.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_31, CType(31, Short))
		Me._Label2_31.Location = New System.Drawing.Point(512, 2)
		Me._Label2_31.Name = "_Label2_31"
		Me._Label2_31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_31.Size = New System.Drawing.Size(41, 15)
		Me._Label2_31.TabIndex = 75
		Me._Label2_31.Text = "Home"
		Me._Label2_32.AutoSize = True
		Me._Label2_32.BackColor = System.Drawing.Color.Transparent
		Me._Label2_32.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_32.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label2_32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label2.SetIndex(Me._Label2_32, CType(32, Short))
		Me._Label2_32.Location = New System.Drawing.Point(616, 2)
		Me._Label2_32.Name = "_Label2_32"
		Me._Label2_32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_32.Size = New System.Drawing.Size(29, 15)
		Me._Label2_32.TabIndex = 74
		Me._Label2_32.Text = "End"
		Me._picleft_0.BackColor = System.Drawing.SystemColors.Window
		Me._picleft_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._picleft_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._picleft_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._picleft_0.Image = CType(resources.GetObject("_picleft_0.Image"), System.Drawing.Image)
		Me.picleft.SetIndex(Me._picleft_0, CType(0, Short))
		Me._picleft_0.Location = New System.Drawing.Point(2, 3)
		Me._picleft_0.Name = "_picleft_0"
		Me._picleft_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._picleft_0.Size = New System.Drawing.Size(32, 32)
		Me._picleft_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me._picleft_0.TabIndex = 72
		Me._picleft_0.TabStop = False
		Me._picleft_0.Tag = "PIC_LEFT"
		Me._picleft_1.BackColor = System.Drawing.SystemColors.Window
		Me._picleft_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._picleft_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._picleft_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picleft.SetIndex(Me._picleft_1, CType(1, Short))
		Me._picleft_1.Location = New System.Drawing.Point(16, 3)
		Me._picleft_1.Name = "_picleft_1"
		Me._picleft_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._picleft_1.Size = New System.Drawing.Size(12, 13)
		Me._picleft_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me._picleft_1.TabIndex = 71
		Me._picleft_1.TabStop = False
		Me._picleft_1.Tag = "PIC_RIGHT"
		Me._Toolbar_1.AutoSize = False
		Me._Toolbar_1.BackColor = System.Drawing.Color.Transparent
		Me._Toolbar_1.CanOverflow = False
		Me._Toolbar_1.Dock = System.Windows.Forms.DockStyle.None
		Me._Toolbar_1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar.SetIndex(Me._Toolbar_1, CType(1, Short))
		Me._Toolbar_1.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.__Toolbar_1_Button1, Me.__Toolbar_1_Button2, Me.__Toolbar_1_Button3, Me.__Toolbar_1_Button4, Me.__Toolbar_1_Button5, Me.__Toolbar_1_Button6, Me.__Toolbar_1_Button7, Me.__Toolbar_1_Button8, Me.__Toolbar_1_Button9, Me.__Toolbar_1_Button10, Me.__Toolbar_1_Button11, Me.__Toolbar_1_Button12, Me.__Toolbar_1_Button13, Me.__Toolbar_1_Button14, Me.__Toolbar_1_Button15, Me.__Toolbar_1_Button16, Me.__Toolbar_1_Button17, Me.__Toolbar_1_Button18})
		Me._Toolbar_1.Location = New System.Drawing.Point(0, 93)
		Me._Toolbar_1.Name = "_Toolbar_1"
		Me._Toolbar_1.Size = New System.Drawing.Size(969, 23)
		Me._Toolbar_1.TabIndex = 69
		Me.__Toolbar_1_Button1.AutoSize = False
		Me.__Toolbar_1_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button1.Name = "__Toolbar_1_Button1"
		Me.__Toolbar_1_Button1.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button1.Tag = "NEW"
		Me.__Toolbar_1_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button1.ToolTipText = "New [Ctrl+N]  "
		Me.__Toolbar_1_Button2.AutoSize = False
		Me.__Toolbar_1_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button2.Name = "__Toolbar_1_Button2"
		Me.__Toolbar_1_Button2.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button2.Tag = "OPEN"
		Me.__Toolbar_1_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button2.ToolTipText = "Search & Open [Ctrl+F]"
		Me.__Toolbar_1_Button3.AutoSize = False
		Me.__Toolbar_1_Button3.Name = "__Toolbar_1_Button3"
		Me.__Toolbar_1_Button3.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button3.Tag = "SAVE"
		Me.__Toolbar_1_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button3.ToolTipText = "Save [Ctrl+S] "
		Me.__Toolbar_1_Button4.AutoSize = False
		Me.__Toolbar_1_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button4.Name = "__Toolbar_1_Button4"
		Me.__Toolbar_1_Button4.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button4.Tag = "PRINTPREV"
		Me.__Toolbar_1_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button4.ToolTipText = "Preview and Print [Ctrl+P] "
		Me.__Toolbar_1_Button5.AutoSize = False
		Me.__Toolbar_1_Button5.Name = "__Toolbar_1_Button5"
		Me.__Toolbar_1_Button5.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button5.Tag = "HOME"
		Me.__Toolbar_1_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button5.ToolTipText = "Home Page"
		Me.__Toolbar_1_Button6.AutoSize = False
		Me.__Toolbar_1_Button6.Name = "__Toolbar_1_Button6"
		Me.__Toolbar_1_Button6.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button6.Tag = "EXCELEXPORT"
		Me.__Toolbar_1_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button6.ToolTipText = "Export to Excel"
		Me.__Toolbar_1_Button7.AutoSize = False
		Me.__Toolbar_1_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button7.Name = "__Toolbar_1_Button7"
		Me.__Toolbar_1_Button7.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button7.Tag = "LOCK"
		Me.__Toolbar_1_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button7.ToolTipText = "Locking"
		Me.__Toolbar_1_Button8.AutoSize = False
		Me.__Toolbar_1_Button8.Enabled = False
		Me.__Toolbar_1_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button8.Name = "__Toolbar_1_Button8"
		Me.__Toolbar_1_Button8.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button8.Tag = "PYIMPORT"
		Me.__Toolbar_1_Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button8.ToolTipText = "Import from Previous Year"
		Me.__Toolbar_1_Button8.Visible = False
		Me.__Toolbar_1_Button9.AutoSize = False
		Me.__Toolbar_1_Button9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button9.Name = "__Toolbar_1_Button9"
		Me.__Toolbar_1_Button9.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button9.Tag = "ERETURN"
		Me.__Toolbar_1_Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button9.ToolTipText = "Form1 - e-Return"
		Me.__Toolbar_1_Button10.AutoSize = False
		Me.__Toolbar_1_Button10.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button10.Name = "__Toolbar_1_Button10"
		Me.__Toolbar_1_Button10.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button10.Tag = "PAPERRETURN"
		Me.__Toolbar_1_Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button10.ToolTipText = "Form1 - Paper return"
		Me.__Toolbar_1_Button11.AutoSize = False
		Me.__Toolbar_1_Button11.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button11.Name = "__Toolbar_1_Button11"
		Me.__Toolbar_1_Button11.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button11.Tag = "ITRV"
		Me.__Toolbar_1_Button11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button11.ToolTipText = "ITR V Download"
		Me.__Toolbar_1_Button12.AutoSize = False
		Me.__Toolbar_1_Button12.Name = "__Toolbar_1_Button12"
		Me.__Toolbar_1_Button12.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button12.Tag = "26AS"
		Me.__Toolbar_1_Button12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button12.ToolTipText = "Form 26AS"
		Me.__Toolbar_1_Button13.AutoSize = False
		Me.__Toolbar_1_Button13.Name = "__Toolbar_1_Button13"
		Me.__Toolbar_1_Button13.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button13.Tag = "COMPAREPY"
		Me.__Toolbar_1_Button13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button13.ToolTipText = "Compare to PY "
		Me.__Toolbar_1_Button14.AutoSize = False
		Me.__Toolbar_1_Button14.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button14.Name = "__Toolbar_1_Button14"
		Me.__Toolbar_1_Button14.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button14.Tag = "UNDO"
		Me.__Toolbar_1_Button14.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button15.AutoSize = False
		Me.__Toolbar_1_Button15.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button15.Name = "__Toolbar_1_Button15"
		Me.__Toolbar_1_Button15.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button15.Tag = "REDO"
		Me.__Toolbar_1_Button15.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button16.AutoSize = False
		Me.__Toolbar_1_Button16.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_1_Button16.Name = "__Toolbar_1_Button16"
		Me.__Toolbar_1_Button16.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button16.Tag = "HELPFAQ"
		Me.__Toolbar_1_Button16.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button16.ToolTipText = "Help [F1]"
		Me.__Toolbar_1_Button17.AutoSize = False
		Me.__Toolbar_1_Button17.Name = "__Toolbar_1_Button17"
		Me.__Toolbar_1_Button17.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button17.Tag = "TRAININGVIDEO"
		Me.__Toolbar_1_Button17.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button17.ToolTipText = "Training Videos"
		Me.__Toolbar_1_Button18.AutoSize = False
		Me.__Toolbar_1_Button18.Name = "__Toolbar_1_Button18"
		Me.__Toolbar_1_Button18.Size = New System.Drawing.Size(23, 22)
		Me.__Toolbar_1_Button18.Tag = "NOTIFICATION"
		Me.__Toolbar_1_Button18.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_1_Button18.Visible = False
		Me._Toolbar_2.AutoSize = False
		Me._Toolbar_2.BackColor = System.Drawing.Color.Transparent
		Me._Toolbar_2.CanOverflow = False
		Me._Toolbar_2.Dock = System.Windows.Forms.DockStyle.None
		Me._Toolbar_2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar.SetIndex(Me._Toolbar_2, CType(2, Short))
		Me._Toolbar_2.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.__Toolbar_2_Button1, Me.__Toolbar_2_Button2, Me.__Toolbar_2_Button3, Me.__Toolbar_2_Button4, Me.__Toolbar_2_Button5, Me.__Toolbar_2_Button6, Me.__Toolbar_2_Button7})
		Me._Toolbar_2.Location = New System.Drawing.Point(0, 0)
		Me._Toolbar_2.Name = "_Toolbar_2"
		Me._Toolbar_2.Size = New System.Drawing.Size(969, 23)
		Me._Toolbar_2.TabIndex = 68
		Me.__Toolbar_2_Button1.AutoSize = False
		Me.__Toolbar_2_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button1.Name = "__Toolbar_2_Button1"
		Me.__Toolbar_2_Button1.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button1.ToolTipText = " [Alt+F] "
		Me.__Toolbar_2_Button2.AutoSize = False
		Me.__Toolbar_2_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button2.Name = "__Toolbar_2_Button2"
		Me.__Toolbar_2_Button2.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button2.ToolTipText = " [Alt+V] "
		Me.__Toolbar_2_Button3.AutoSize = False
		Me.__Toolbar_2_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button3.Name = "__Toolbar_2_Button3"
		Me.__Toolbar_2_Button3.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button3.ToolTipText = " [Alt+T] "
		Me.__Toolbar_2_Button4.AutoSize = False
		Me.__Toolbar_2_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button4.Name = "__Toolbar_2_Button4"
		Me.__Toolbar_2_Button4.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button4.ToolTipText = " [Alt+R] "
		Me.__Toolbar_2_Button5.AutoSize = False
		Me.__Toolbar_2_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button5.Name = "__Toolbar_2_Button5"
		Me.__Toolbar_2_Button5.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button5.ToolTipText = " [Alt+N]"
		Me.__Toolbar_2_Button6.AutoSize = False
		Me.__Toolbar_2_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button6.Name = "__Toolbar_2_Button6"
		Me.__Toolbar_2_Button6.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button6.ToolTipText = " [Alt+E] "
		Me.__Toolbar_2_Button7.AutoSize = False
		Me.__Toolbar_2_Button7.Enabled = False
		Me.__Toolbar_2_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.__Toolbar_2_Button7.Name = "__Toolbar_2_Button7"
		Me.__Toolbar_2_Button7.Size = New System.Drawing.Size(52, 22)
		Me.__Toolbar_2_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.__Toolbar_2_Button7.ToolTipText = " [Alt+W] "
		Me.__Toolbar_2_Button7.Visible = False
		Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.pictooltip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.pictooltip.Location = New System.Drawing.Point(56, 223)
		Me.pictooltip.Name = "pictooltip"
		Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.pictooltip.Size = New System.Drawing.Size(134, 19)
	End Sub
#End Region 
End Class
