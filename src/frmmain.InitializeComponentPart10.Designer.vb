Partial Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart10()
        Me.lbldemo.Size = New System.Drawing.Size(49, 18)
        Me.lbldemo.TabIndex = 237
        Me.lbldemo.Text = "Demo"
        Me.lbldemo.Visible = False
        Me._Label1_33.BackColor = System.Drawing.Color.Transparent
        Me._Label1_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_33.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_33.ForeColor = System.Drawing.Color.Black
        Me.Label1.SetIndex(_Label1_33, CType(33, Short))
        Me._Label1_33.Location = New System.Drawing.Point(8, 7)
        Me._Label1_33.Name = "_Label1_33"
        Me._Label1_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_33.Size = New System.Drawing.Size(44, 15)
        Me._Label1_33.TabIndex = 231
        Me._Label1_33.Text = "File No.:"
        Me._Label1_14.AutoSize = True
        Me._Label1_14.BackColor = System.Drawing.Color.Transparent
        Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_14, CType(14, Short))
        Me._Label1_14.Location = New System.Drawing.Point(24, 37)
        Me._Label1_14.Name = "_Label1_14"
        Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_14.Size = New System.Drawing.Size(70, 16)
        Me._Label1_14.TabIndex = 175
        Me._Label1_14.Text = "Mobile No."
        Me._Label8_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label8_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label8_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.SetIndex(_Label8_3, CType(3, Short))
        Me._Label8_3.Location = New System.Drawing.Point(33, 122)
        Me._Label8_3.Name = "_Label8_3"
        Me._Label8_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_3.Size = New System.Drawing.Size(39, 13)
        Me._Label8_3.TabIndex = 145
        Me._Label8_3.Text = "Area"
        Me._Label8_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label8_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label8_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label8_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.SetIndex(_Label8_2, CType(2, Short))
        Me._Label8_2.Location = New System.Drawing.Point(35, 111)
        Me._Label8_2.Name = "_Label8_2"
        Me._Label8_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_2.Size = New System.Drawing.Size(39, 13)
        Me._Label8_2.TabIndex = 144
        Me._Label8_2.Text = "Road"
        Me._Label8_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label8_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label8_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label8_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.SetIndex(_Label8_1, CType(1, Short))
        Me._Label8_1.Location = New System.Drawing.Point(47, 100)
        Me._Label8_1.Name = "_Label8_1"
        Me._Label8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_1.Size = New System.Drawing.Size(39, 13)
        Me._Label8_1.TabIndex = 143
        Me._Label8_1.Text = "Building"
        Me._Label8_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label8_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label8_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label8_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.SetIndex(_Label8_0, CType(0, Short))
        Me._Label8_0.Location = New System.Drawing.Point(49, 90)
        Me._Label8_0.Name = "_Label8_0"
        Me._Label8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_0.Size = New System.Drawing.Size(39, 13)
        Me._Label8_0.TabIndex = 142
        Me._Label8_0.Text = "Door No."
        Me._Label8_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._Label1_1.AutoSize = True
        Me._Label1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(23, 49)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(92, 16)
        Me._Label1_1.TabIndex = 62
        Me._Label1_1.Text = "Father's Name"
        Me._Label1_2.AutoSize = True
        Me._Label1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(23, 74)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(56, 16)
        Me._Label1_2.TabIndex = 61
        Me._Label1_2.Text = "Address"
        Me._Label1_5.AutoSize = True
        Me._Label1_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(23, 213)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(80, 16)
        Me._Label1_5.TabIndex = 60
        Me._Label1_5.Text = "Date of Birth"
        Me._Label1_4.AutoSize = True
        Me._Label1_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_4, CType(4, Short))
        Me._Label1_4.Location = New System.Drawing.Point(23, 185)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(61, 16)
        Me._Label1_4.TabIndex = 59
        Me._Label1_4.Text = "Pin Code"
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(23, 19)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(42, 16)
        Me._Label1_0.TabIndex = 58
        Me._Label1_0.Text = "Name"
        Me._Label1_3.AutoSize = True
        Me._Label1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_3, CType(3, Short))
        Me._Label1_3.Location = New System.Drawing.Point(24, 156)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(76, 16)
        Me._Label1_3.TabIndex = 57
        Me._Label1_3.Text = "City / Place"
        Me._Label1_10.AutoSize = True
        Me._Label1_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_10, CType(10, Short))
        Me._Label1_10.Location = New System.Drawing.Point(43, 416)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(114, 16)
        Me._Label1_10.TabIndex = 56
        Me._Label1_10.Text = "Residential Status"
        Me._Label1_10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._Label1_6.AutoSize = True
        Me._Label1_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_6, CType(6, Short))
        Me._Label1_6.Location = New System.Drawing.Point(23, 253)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(54, 16)
        Me._Label1_6.TabIndex = 55
        Me._Label1_6.Text = "PAN     "
        Me._Label1_7.AutoSize = True
        Me._Label1_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_7, CType(7, Short))
        Me._Label1_7.Location = New System.Drawing.Point(23, 282)
        Me._Label1_7.Name = "_Label1_7"
        Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_7.Size = New System.Drawing.Size(84, 16)
        Me._Label1_7.TabIndex = 54
        Me._Label1_7.Text = "Ward / Circle"
        Me._Label1_8.AutoSize = True
        Me._Label1_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_8, CType(8, Short))
        Me._Label1_8.Location = New System.Drawing.Point(16, 312)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(126, 16)
        Me._Label1_8.TabIndex = 53
        Me._Label1_8.Text = "Date of Filing Return"
        Me._Label1_9.AutoSize = True
        Me._Label1_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.SetIndex(_Label1_9, CType(9, Short))
        Me._Label1_9.Location = New System.Drawing.Point(24, 342)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(66, 16)
        Me._Label1_9.TabIndex = 52
        Me._Label1_9.Text = "Due Date "
        Me.Frame2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Frame2.Controls.Add(_cmbArray_6)
        Me.Frame2.Controls.Add(_picSplBusinessHelp_0)
        Me.Frame2.Controls.Add(_cmbArray_3)
        Me.Frame2.Controls.Add(_cmbArray_2)
        Me.Frame2.Controls.Add(_cmbArray_1)
        Me.Frame2.Controls.Add(_ChkArray_3)
        Me.Frame2.Controls.Add(_ChkArray_5)
        Me.Frame2.Controls.Add(_ChkArray_4)
        Me.Frame2.Controls.Add(_ChkArray_2)
        Me.Frame2.Controls.Add(_ChkArray_1)
        Me.Frame2.Controls.Add(_cmbArray_5)
        Me.Frame2.Controls.Add(_cmbArray_4)
        Me.Frame2.Controls.Add(_cmbArray_0)
        Me.Frame2.Controls.Add(_ChkArray_0)
        Me.Frame2.Controls.Add(_ChkArray_8)
        Me.Frame2.Controls.Add(_ChkArray_7)
        Me.Frame2.Controls.Add(_ChkArray_6)
        Me.Frame2.Controls.Add(_lblreg_1)
        Me.Frame2.Controls.Add(_lblHeading_5)
        Me.Frame2.Controls.Add(_lblHeading_2)
        Me.Frame2.Controls.Add(_lblHeading_4)
        Me.Frame2.Controls.Add(_lblHeading_3)
        Me.Frame2.Controls.Add(_lblHeading_0)
        Me.Frame2.Controls.Add(_lblHeading_1)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(432, 45)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(353, 439)
        Me.Frame2.TabIndex = 36
        Me._cmbArray_6.BackColor = System.Drawing.Color.White
        Me._cmbArray_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_6.Enabled = False
        Me._cmbArray_6.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_6, CType(6, Short))
        Me._cmbArray_6.Items.AddRange(New Object() {"1", "2"})
        Me._cmbArray_6.Location = New System.Drawing.Point(288, 126)
        Me._cmbArray_6.Name = "_cmbArray_6"
        Me._cmbArray_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_6.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_6.TabIndex = 28
        Me._cmbArray_6.Tag = "CMBSELFOCCUPIED"
        Me._cmbArray_6.Text = "1"
        Me._cmbArray_3.BackColor = System.Drawing.Color.White
        Me._cmbArray_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_3.Enabled = False
        Me._cmbArray_3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_3, CType(3, Short))
        Me._cmbArray_3.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me._cmbArray_3.Location = New System.Drawing.Point(288, 267)
        Me._cmbArray_3.Name = "_cmbArray_3"
        Me._cmbArray_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_3.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_3.TabIndex = 31
        Me._cmbArray_3.Tag = "CMBPROFESSION"
        Me._cmbArray_3.Text = "1"
        Me._cmbArray_2.BackColor = System.Drawing.Color.White
        Me._cmbArray_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_2.Enabled = False
        Me._cmbArray_2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_2, CType(2, Short))
        Me._cmbArray_2.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me._cmbArray_2.Location = New System.Drawing.Point(288, 238)
        Me._cmbArray_2.Name = "_cmbArray_2"
        Me._cmbArray_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_2.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_2.TabIndex = 30
        Me._cmbArray_2.Tag = "CMBBUSINESS"
        Me._cmbArray_2.Text = "1"
        Me._cmbArray_1.BackColor = System.Drawing.Color.White
        Me._cmbArray_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_1.Enabled = False
        Me._cmbArray_1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_1, CType(1, Short))
        Me._cmbArray_1.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59", "60", "61", "62", "63", "64", "65", "66", "67", "68", "69", "70", "71", "72", "73", "74", "75"})
        Me._cmbArray_1.Location = New System.Drawing.Point(288, 149)
        Me._cmbArray_1.Name = "_cmbArray_1"
        Me._cmbArray_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_1.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_1.TabIndex = 29
        Me._cmbArray_1.Tag = "CMBLETOUT"
        Me._cmbArray_1.Text = "1"
        Me._ChkArray_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_3, CType(3, Short))
        Me._ChkArray_3.Location = New System.Drawing.Point(104, 215)
        Me._ChkArray_3.Name = "_ChkArray_3"
        Me._ChkArray_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_3.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_3.TabIndex = 21
        Me._ChkArray_3.Tag = "CHKSPECIALBUSINESS"
        Me._ChkArray_3.Text = "Specia&l Business - 44AD/AE etc."
        Me._ChkArray_3.UseVisualStyleBackColor = False
        Me._ChkArray_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_5, CType(5, Short))
        Me._ChkArray_5.Location = New System.Drawing.Point(104, 275)
        Me._ChkArray_5.Name = "_ChkArray_5"
        Me._ChkArray_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_5.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_5.TabIndex = 23
        Me._ChkArray_5.Tag = "CHKPROFESSION"
        Me._ChkArray_5.Text = "&Profession"
        Me._ChkArray_5.UseVisualStyleBackColor = False
        Me._ChkArray_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_4, CType(4, Short))
        Me._ChkArray_4.Location = New System.Drawing.Point(104, 245)
        Me._ChkArray_4.Name = "_ChkArray_4"
        Me._ChkArray_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_4.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_4.TabIndex = 22
        Me._ChkArray_4.Tag = "CHKBUSINESS"
        Me._ChkArray_4.Text = "&Business"
        Me._ChkArray_4.UseVisualStyleBackColor = False
        Me._ChkArray_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_2, CType(2, Short))
        Me._ChkArray_2.Location = New System.Drawing.Point(104, 156)
        Me._ChkArray_2.Name = "_ChkArray_2"
        Me._ChkArray_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_2.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_2.TabIndex = 20
        Me._ChkArray_2.Tag = "CHKLETOUT"
        Me._ChkArray_2.Text = "Letout &House Property"
        Me._ChkArray_2.UseVisualStyleBackColor = False
        Me._ChkArray_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_1, CType(1, Short))
        Me._ChkArray_1.Location = New System.Drawing.Point(104, 126)
        Me._ChkArray_1.Name = "_ChkArray_1"
        Me._ChkArray_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_1.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_1.TabIndex = 19
        Me._ChkArray_1.Tag = "CHKSELFOCCUPIED"
        Me._ChkArray_1.Text = "Self Occupie&d property"
        Me._ChkArray_1.UseVisualStyleBackColor = False
        Me._cmbArray_5.BackColor = System.Drawing.Color.White
        Me._cmbArray_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_5.Enabled = False
        Me._cmbArray_5.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_5, CType(5, Short))
        Me._cmbArray_5.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59", "60", "61", "62", "63", "64", "65", "66", "67", "68", "69", "70", "71", "72", "73", "74", "75"})
        Me._cmbArray_5.Location = New System.Drawing.Point(288, 357)
        Me._cmbArray_5.Name = "_cmbArray_5"
        Me._cmbArray_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_5.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_5.TabIndex = 33
        Me._cmbArray_5.Tag = "CMBSHORTTERM"
        Me._cmbArray_5.Text = "1 "
        Me._cmbArray_4.BackColor = System.Drawing.Color.White
        Me._cmbArray_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_4.Enabled = False
        Me._cmbArray_4.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_4, CType(4, Short))
        Me._cmbArray_4.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59", "60", "61", "62", "63", "64", "65", "66", "67", "68", "69", "70", "71", "72", "73", "74", "75"})
        Me._cmbArray_4.Location = New System.Drawing.Point(288, 327)
        Me._cmbArray_4.Name = "_cmbArray_4"
        Me._cmbArray_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_4.Size = New System.Drawing.Size(49, 24)
        Me._cmbArray_4.TabIndex = 32
        Me._cmbArray_4.Tag = "CMBLONGTERM"
        Me._cmbArray_4.Text = "1"
        Me._cmbArray_0.BackColor = System.Drawing.Color.White
        Me._cmbArray_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbArray_0.Enabled = False
        Me._cmbArray_0.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbArray_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmbArray.SetIndex(_cmbArray_0, CType(0, Short))
        Me._cmbArray_0.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me._cmbArray_0.Location = New System.Drawing.Point(288, 67)
        Me._cmbArray_0.Name = "_cmbArray_0"
        Me._cmbArray_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbArray_0.Size = New System.Drawing.Size(44, 24)
        Me._cmbArray_0.TabIndex = 27
        Me._cmbArray_0.Tag = "CMBSALARY"
        Me._cmbArray_0.Text = "1"
        Me._ChkArray_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_0, CType(0, Short))
        Me._ChkArray_0.Location = New System.Drawing.Point(104, 74)
        Me._ChkArray_0.Name = "_ChkArray_0"
        Me._ChkArray_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_0.Size = New System.Drawing.Size(169, 19)
        Me._ChkArray_0.TabIndex = 18
        Me._ChkArray_0.Tag = "CHKSALARY"
        Me._ChkArray_0.Text = "Number of Employer&s"
        Me._ChkArray_0.UseVisualStyleBackColor = False
        Me._ChkArray_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_8.Checked = True
        Me._ChkArray_8.CheckState = System.Windows.Forms.CheckState.Checked
        Me._ChkArray_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_8, CType(8, Short))
        Me._ChkArray_8.Location = New System.Drawing.Point(16, 394)
        Me._ChkArray_8.Name = "_ChkArray_8"
        Me._ChkArray_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_8.Size = New System.Drawing.Size(241, 22)
        Me._ChkArray_8.TabIndex = 26
        Me._ChkArray_8.Tag = "CHKOTHERSOURCE"
        Me._ChkArray_8.Text = " Income from &Other sources"
        Me._ChkArray_8.UseVisualStyleBackColor = False
        Me._ChkArray_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_7, CType(7, Short))
        Me._ChkArray_7.Location = New System.Drawing.Point(104, 364)
        Me._ChkArray_7.Name = "_ChkArray_7"
        Me._ChkArray_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_7.Size = New System.Drawing.Size(169, 15)
        Me._ChkArray_7.TabIndex = 25
        Me._ChkArray_7.Tag = "CHKSHORTTERM"
        Me._ChkArray_7.Text = "Short term Capital &Gains"
        Me._ChkArray_7.UseVisualStyleBackColor = False
        Me._ChkArray_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ChkArray_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._ChkArray_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ChkArray_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkArray.SetIndex(_ChkArray_6, CType(6, Short))
        Me._ChkArray_6.Location = New System.Drawing.Point(104, 336)
        Me._ChkArray_6.Name = "_ChkArray_6"
        Me._ChkArray_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ChkArray_6.Size = New System.Drawing.Size(169, 16)
        Me._ChkArray_6.TabIndex = 24
        Me._ChkArray_6.Tag = "CHKLONGTERM"
        Me._ChkArray_6.Text = "Long term &Capital Gains"
        Me._ChkArray_6.UseVisualStyleBackColor = False
        Me._lblreg_1.AutoSize = True
        Me._lblreg_1.BackColor = System.Drawing.Color.Transparent
        Me._lblreg_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblreg_1.Font = New System.Drawing.Font("Arial Black", 11.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblreg_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblreg.SetIndex(_lblreg_1, CType(1, Short))
        Me._lblreg_1.Location = New System.Drawing.Point(96, 22)
        Me._lblreg_1.Name = "_lblreg_1"
        Me._lblreg_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblreg_1.Size = New System.Drawing.Size(164, 22)
        Me._lblreg_1.TabIndex = 150
        Me._lblreg_1.Text = "Unregistered Copy"
        Me._lblHeading_5.AutoSize = True
        Me._lblHeading_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_5, CType(5, Short))
        Me._lblHeading_5.Location = New System.Drawing.Point(16, 312)
        Me._lblHeading_5.Name = "_lblHeading_5"
        Me._lblHeading_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_5.Size = New System.Drawing.Size(151, 16)
        Me._lblHeading_5.TabIndex = 46
        Me._lblHeading_5.Text = "Income from Capital gain"
        Me._lblHeading_2.AutoSize = True
        Me._lblHeading_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_2, CType(2, Short))
        Me._lblHeading_2.Location = New System.Drawing.Point(16, 52)
        Me._lblHeading_2.Name = "_lblHeading_2"
        Me._lblHeading_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_2.Size = New System.Drawing.Size(120, 16)
        Me._lblHeading_2.TabIndex = 45
        Me._lblHeading_2.Text = "Income from Salary"
        Me._lblHeading_4.AutoSize = True
        Me._lblHeading_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_4, CType(4, Short))
        Me._lblHeading_4.Location = New System.Drawing.Point(16, 193)
        Me._lblHeading_4.Name = "_lblHeading_4"
        Me._lblHeading_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_4.Size = New System.Drawing.Size(177, 16)
        Me._lblHeading_4.TabIndex = 44
        Me._lblHeading_4.Text = "Profits and gains of Business"
        Me._lblHeading_3.AutoSize = True
        Me._lblHeading_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_3, CType(3, Short))
        Me._lblHeading_3.Location = New System.Drawing.Point(16, 104)
        Me._lblHeading_3.Name = "_lblHeading_3"
        Me._lblHeading_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_3.Size = New System.Drawing.Size(171, 16)
        Me._lblHeading_3.TabIndex = 43
        Me._lblHeading_3.Text = "Income from House property"
        Me._lblHeading_0.AutoSize = True
        Me._lblHeading_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_0, CType(0, Short))
        Me._lblHeading_0.Location = New System.Drawing.Point(21, 7)
        Me._lblHeading_0.Name = "_lblHeading_0"
        Me._lblHeading_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_0.Size = New System.Drawing.Size(137, 19)
        Me._lblHeading_0.TabIndex = 42
        Me._lblHeading_0.Text = "Heads of Income"
        Me._lblHeading_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._lblHeading_1.AutoSize = True
        Me._lblHeading_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._lblHeading_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHeading_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblHeading_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblHeading.SetIndex(_lblHeading_1, CType(1, Short))
        Me._lblHeading_1.Location = New System.Drawing.Point(227, 7)
        Me._lblHeading_1.Name = "_lblHeading_1"
        Me._lblHeading_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHeading_1.Size = New System.Drawing.Size(120, 19)
        Me._lblHeading_1.TabIndex = 40
        Me._lblHeading_1.Text = "No. of sources"
        Me._lblHeading_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Timer1.Interval = 1000
        Me.txtdummy.AcceptsReturn = True
        Me.txtdummy.BackColor = System.Drawing.SystemColors.Window
        Me.txtdummy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdummy.Enabled = False
        Me.txtdummy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdummy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdummy.Location = New System.Drawing.Point(0, 371)
        Me.txtdummy.MaxLength = 0
        Me.txtdummy.Name = "txtdummy"
        Me.txtdummy.ReadOnly = True
        Me.txtdummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdummy.Size = New System.Drawing.Size(57, 20)
        Me.txtdummy.TabIndex = 38
        Me.txtdummy.Text = "Text1"
        Me.txtdummy.Visible = False
        Me._Toolbar_3.AutoSize = False
        Me._Toolbar_3.BackColor = System.Drawing.Color.Transparent
        Me._Toolbar_3.CanOverflow = False
        Me._Toolbar_3.Dock = System.Windows.Forms.DockStyle.None
        Me._Toolbar_3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.SetIndex(_Toolbar_3, CType(3, Short))
        Me._Toolbar_3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.__Toolbar_3_Button1})
        Me._Toolbar_3.Location = New System.Drawing.Point(0, 46)
        Me._Toolbar_3.Name = "_Toolbar_3"
        Me._Toolbar_3.Size = New System.Drawing.Size(969, 23)
        Me._Toolbar_3.TabIndex = 120
        Me.__Toolbar_3_Button1.AutoSize = False
        Me.__Toolbar_3_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_3_Button1.Name = "__Toolbar_3_Button1"
        Me.__Toolbar_3_Button1.Size = New System.Drawing.Size(50, 22)
        Me.__Toolbar_3_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_3_Button1.ToolTipText = "Compute [F5] "
        Me._Toolbar_4.AutoSize = False
        Me._Toolbar_4.BackColor = System.Drawing.Color.Transparent
        Me._Toolbar_4.CanOverflow = False
        Me._Toolbar_4.Dock = System.Windows.Forms.DockStyle.None
        Me._Toolbar_4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.SetIndex(_Toolbar_4, CType(4, Short))
        Me._Toolbar_4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.__Toolbar_4_Button1, Me.__Toolbar_4_Button2, Me.__Toolbar_4_Button3, Me.__Toolbar_4_Button4, Me.__Toolbar_4_Button5, Me.__Toolbar_4_Button6, Me.__Toolbar_4_Button7, Me.__Toolbar_4_Button8, Me.__Toolbar_4_Button9, Me.__Toolbar_4_Button10})
        Me._Toolbar_4.Location = New System.Drawing.Point(0, 0)
        Me._Toolbar_4.Name = "_Toolbar_4"
        Me._Toolbar_4.Size = New System.Drawing.Size(969, 23)
        Me._Toolbar_4.TabIndex = 163
        Me.__Toolbar_4_Button1.AutoSize = False
        Me.__Toolbar_4_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button1.Name = "__Toolbar_4_Button1"
        Me.__Toolbar_4_Button1.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button1.Tag = "IT"
        Me.__Toolbar_4_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button1.ToolTipText = "[Ctrl+T]"
        Me.__Toolbar_4_Button2.AutoSize = False
        Me.__Toolbar_4_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button2.Name = "__Toolbar_4_Button2"
        Me.__Toolbar_4_Button2.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button2.Tag = "ITR"
        Me.__Toolbar_4_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button2.ToolTipText = "[Ctrl+I]"
        Me.__Toolbar_4_Button3.AutoSize = False
        Me.__Toolbar_4_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button3.Name = "__Toolbar_4_Button3"
        Me.__Toolbar_4_Button3.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button3.Tag = "3CD"
        Me.__Toolbar_4_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button3.ToolTipText = "[Ctrl+D]"
        Me.__Toolbar_4_Button4.AutoSize = False
        Me.__Toolbar_4_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button4.Name = "__Toolbar_4_Button4"
        Me.__Toolbar_4_Button4.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button4.Tag = "TB"
        Me.__Toolbar_4_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button4.ToolTipText = "[Ctrl+B]"
        Me.__Toolbar_4_Button5.AutoSize = False
        Me.__Toolbar_4_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button5.Name = "__Toolbar_4_Button5"
        Me.__Toolbar_4_Button5.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button5.Tag = "PL"
        Me.__Toolbar_4_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button5.ToolTipText = "[Ctrl+L]"
        Me.__Toolbar_4_Button6.AutoSize = False
        Me.__Toolbar_4_Button6.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button6.Name = "__Toolbar_4_Button6"
        Me.__Toolbar_4_Button6.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button6.Tag = "BS"
        Me.__Toolbar_4_Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button6.ToolTipText = "[Ctrl+/]"
        Me.__Toolbar_4_Button7.AutoSize = False
        Me.__Toolbar_4_Button7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button7.Name = "__Toolbar_4_Button7"
        Me.__Toolbar_4_Button7.Size = New System.Drawing.Size(52, 22)
        Me.__Toolbar_4_Button7.Tag = "GST"
        Me.__Toolbar_4_Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.__Toolbar_4_Button7.ToolTipText = "[Ctrl+G]"
        Me.__Toolbar_4_Button8.AutoSize = False
        Me.__Toolbar_4_Button8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.__Toolbar_4_Button8.Name = "__Toolbar_4_Button8"
        Me.__Toolbar_4_Button8.Size = New System.Drawing.Size(52, 22)
    End Sub
#End Region
End Class
