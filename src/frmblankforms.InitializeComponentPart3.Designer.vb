Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
		Me.cmdGSTCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGSTCancel.Location = New System.Drawing.Point(0, 0)
		Me.cmdGSTCancel.Name = "cmdGSTCancel"
		Me.cmdGSTCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGSTCancel.Size = New System.Drawing.Size(73, 27)
		Me.cmdGSTCancel.TabIndex = 229
		Me.cmdGSTCancel.Text = "Cancel"
		Me.cmdGSTCancel.UseVisualStyleBackColor = False
		Me.cmdGSTCancel.Visible = False
		Me.prgbar_GST.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.prgbar_GST.Location = New System.Drawing.Point(24, 7)
		Me.prgbar_GST.Name = "prgbar_GST"
		Me.prgbar_GST.Size = New System.Drawing.Size(321, 13)
		Me.prgbar_GST.TabIndex = 218
		Me.lblGSTuploadStatus.BackColor = System.Drawing.Color.Transparent
		Me.lblGSTuploadStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGSTuploadStatus.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGSTuploadStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblGSTuploadStatus.Location = New System.Drawing.Point(24, 30)
		Me.lblGSTuploadStatus.Name = "lblGSTuploadStatus"
		Me.lblGSTuploadStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGSTuploadStatus.Size = New System.Drawing.Size(397, 82)
		Me.lblGSTuploadStatus.TabIndex = 219
		Me.lblGSTuploadStatus.Text = "GST Upload Status"
		Me.fraGSTLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.fraGSTLogin.Controls.Add(_PicUserBtns_10)
		Me.fraGSTLogin.Controls.Add(txtPANnum)
		Me.fraGSTLogin.Controls.Add(optexistAssessee)
		Me.fraGSTLogin.Controls.Add(optdiffAssessee)
		Me.fraGSTLogin.Controls.Add(txtassesseename)
		Me.fraGSTLogin.Controls.Add(lblGST)
		Me.fraGSTLogin.Controls.Add(lbl_PANcompulsory)
		Me.fraGSTLogin.Controls.Add(lbl_AssesseeName)
		Me.fraGSTLogin.Controls.Add(lblpannumber)
		Me.fraGSTLogin.Controls.Add(LblGSTlogintxt)
		Me.fraGSTLogin.Controls.Add(lblGSTAssesseeName)
		Me.fraGSTLogin.Controls.Add(LblGSTPANnum)
		Me.fraGSTLogin.Controls.Add(ShapeContainer3)
		Me.fraGSTLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraGSTLogin.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraGSTLogin.Location = New System.Drawing.Point(0, 22)
		Me.fraGSTLogin.Name = "fraGSTLogin"
		Me.fraGSTLogin.Padding = New System.Windows.Forms.Padding(0)
		Me.fraGSTLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraGSTLogin.Size = New System.Drawing.Size(574, 533)
		Me.fraGSTLogin.TabIndex = 183
		Me.fraGSTLogin.TabStop = False
		Me.fraGSTLogin.Visible = False
		Me._PicUserBtns_10.BackColor = System.Drawing.SystemColors.Control
		Me._PicUserBtns_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_10.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_10, CType(10, Short))
		Me._PicUserBtns_10.Location = New System.Drawing.Point(220, 333)
		Me._PicUserBtns_10.Name = "_PicUserBtns_10"
		Me._PicUserBtns_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_10.Size = New System.Drawing.Size(100, 44)
		Me._PicUserBtns_10.TabIndex = 195
		Me._PicUserBtns_10.Tag = "Continue"
		Me._PicUserBtns_10.UseVisualStyleBackColor = False
		Me.txtPANnum.AcceptsReturn = True
		Me.txtPANnum.BackColor = System.Drawing.SystemColors.Window
		Me.txtPANnum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtPANnum.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPANnum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPANnum.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPANnum.Location = New System.Drawing.Point(234, 200)
		Me.txtPANnum.MaxLength = 0
		Me.txtPANnum.Name = "txtPANnum"
		Me.txtPANnum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPANnum.Size = New System.Drawing.Size(193, 20)
		Me.txtPANnum.TabIndex = 187
		Me.txtPANnum.Visible = False
		Me.optexistAssessee.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.optexistAssessee.Cursor = System.Windows.Forms.Cursors.Default
		Me.optexistAssessee.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optexistAssessee.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optexistAssessee.Location = New System.Drawing.Point(280, 256)
		Me.optexistAssessee.Name = "optexistAssessee"
		Me.optexistAssessee.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optexistAssessee.Size = New System.Drawing.Size(134, 23)
		Me.optexistAssessee.TabIndex = 185
		Me.optexistAssessee.Text = "Above Assessee"
		Me.optexistAssessee.UseVisualStyleBackColor = False
		Me.optdiffAssessee.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.optdiffAssessee.Cursor = System.Windows.Forms.Cursors.Default
		Me.optdiffAssessee.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optdiffAssessee.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optdiffAssessee.Location = New System.Drawing.Point(280, 288)
		Me.optdiffAssessee.Name = "optdiffAssessee"
		Me.optdiffAssessee.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optdiffAssessee.Size = New System.Drawing.Size(134, 23)
		Me.optdiffAssessee.TabIndex = 184
		Me.optdiffAssessee.TabStop = True
		Me.optdiffAssessee.Text = "Different Assessee"
		Me.optdiffAssessee.UseVisualStyleBackColor = False
		Me.txtassesseename.AcceptsReturn = True
		Me.txtassesseename.BackColor = System.Drawing.SystemColors.Window
		Me.txtassesseename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtassesseename.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtassesseename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtassesseename.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtassesseename.Location = New System.Drawing.Point(234, 152)
		Me.txtassesseename.MaxLength = 0
		Me.txtassesseename.Name = "txtassesseename"
		Me.txtassesseename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtassesseename.Size = New System.Drawing.Size(193, 22)
		Me.txtassesseename.TabIndex = 186
		Me.txtassesseename.Visible = False
		Me.lblGST.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.lblGST.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGST.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGST.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblGST.Location = New System.Drawing.Point(167, 45)
		Me.lblGST.Name = "lblGST"
		Me.lblGST.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGST.Size = New System.Drawing.Size(208, 38)
		Me.lblGST.TabIndex = 192
		Me.lblGST.Text = "Login to GST website"
		Me.lbl_PANcompulsory.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
		Me.lbl_PANcompulsory.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl_PANcompulsory.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_PANcompulsory.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lbl_PANcompulsory.Location = New System.Drawing.Point(432, 200)
		Me.lbl_PANcompulsory.Name = "lbl_PANcompulsory"
		Me.lbl_PANcompulsory.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl_PANcompulsory.Size = New System.Drawing.Size(17, 22)
		Me.lbl_PANcompulsory.TabIndex = 194
		Me.lbl_PANcompulsory.Text = "*"
		Me.lbl_PANcompulsory.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lbl_AssesseeName.BackColor = System.Drawing.Color.Transparent
		Me.lbl_AssesseeName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl_AssesseeName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_AssesseeName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl_AssesseeName.Location = New System.Drawing.Point(234, 152)
		Me.lbl_AssesseeName.Name = "lbl_AssesseeName"
		Me.lbl_AssesseeName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl_AssesseeName.Size = New System.Drawing.Size(193, 18)
		Me.lbl_AssesseeName.TabIndex = 193
		Me.lbl_AssesseeName.Visible = False
		Me.lblpannumber.BackColor = System.Drawing.Color.Transparent
		Me.lblpannumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblpannumber.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblpannumber.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblpannumber.Location = New System.Drawing.Point(104, 200)
		Me.lblpannumber.Name = "lblpannumber"
		Me.lblpannumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblpannumber.Size = New System.Drawing.Size(134, 23)
		Me.lblpannumber.TabIndex = 191
		Me.lblpannumber.Text = "PAN"
		Me.LblGSTlogintxt.BackColor = System.Drawing.Color.Transparent
		Me.LblGSTlogintxt.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblGSTlogintxt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblGSTlogintxt.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblGSTlogintxt.Location = New System.Drawing.Point(104, 256)
		Me.LblGSTlogintxt.Name = "LblGSTlogintxt"
		Me.LblGSTlogintxt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblGSTlogintxt.Size = New System.Drawing.Size(167, 23)
		Me.LblGSTlogintxt.TabIndex = 190
		Me.LblGSTlogintxt.Text = "Login for"
		Me.lblGSTAssesseeName.BackColor = System.Drawing.Color.Transparent
		Me.lblGSTAssesseeName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGSTAssesseeName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGSTAssesseeName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblGSTAssesseeName.Location = New System.Drawing.Point(104, 152)
		Me.lblGSTAssesseeName.Name = "lblGSTAssesseeName"
		Me.lblGSTAssesseeName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGSTAssesseeName.Size = New System.Drawing.Size(134, 23)
		Me.lblGSTAssesseeName.TabIndex = 189
		Me.lblGSTAssesseeName.Text = "Assessee Name"
		Me.LblGSTPANnum.BackColor = System.Drawing.Color.Transparent
		Me.LblGSTPANnum.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblGSTPANnum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblGSTPANnum.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LblGSTPANnum.Location = New System.Drawing.Point(240, 200)
		Me.LblGSTPANnum.Name = "LblGSTPANnum"
		Me.LblGSTPANnum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblGSTPANnum.Size = New System.Drawing.Size(185, 23)
		Me.LblGSTPANnum.TabIndex = 188
		Me.LblGSTPANnum.Text = "Assessee PAN"
		Me.LblGSTPANnum.Visible = False
		Me.FraMassXMLdownload.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.FraMassXMLdownload.Controls.Add(_PicUserBtns_2)
		Me.FraMassXMLdownload.Controls.Add(_PicUserBtns_3)
		Me.FraMassXMLdownload.Controls.Add(_PicUserBtns_5)
		Me.FraMassXMLdownload.Controls.Add(_PicUserBtns_4)
		Me.FraMassXMLdownload.Controls.Add(txtLoginDetails)
		Me.FraMassXMLdownload.Controls.Add(cmbXMLay)
		Me.FraMassXMLdownload.Controls.Add(cmbImportAY)
		Me.FraMassXMLdownload.Controls.Add(lblXMLay)
		Me.FraMassXMLdownload.Controls.Add(lblExcelFile)
		Me.FraMassXMLdownload.Controls.Add(lblExcelTemplate)
		Me.FraMassXMLdownload.Controls.Add(lblEXLdownld)
		Me.FraMassXMLdownload.Controls.Add(lblSteps)
		Me.FraMassXMLdownload.Controls.Add(lblFillLoginDetails)
		Me.FraMassXMLdownload.Controls.Add(lblImportAY)
		Me.FraMassXMLdownload.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraMassXMLdownload.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraMassXMLdownload.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraMassXMLdownload.Location = New System.Drawing.Point(0, 22)
		Me.FraMassXMLdownload.Name = "FraMassXMLdownload"
		Me.FraMassXMLdownload.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraMassXMLdownload.Size = New System.Drawing.Size(641, 383)
		Me.FraMassXMLdownload.TabIndex = 168
		Me.FraMassXMLdownload.Visible = False
		Me._PicUserBtns_2.BackColor = System.Drawing.SystemColors.ControlLight
		Me._PicUserBtns_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_2.FlatAppearance.BorderSize = 2
		Me._PicUserBtns_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_2.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_2, CType(2, Short))
		Me._PicUserBtns_2.Location = New System.Drawing.Point(261, 297)
		Me._PicUserBtns_2.Name = "_PicUserBtns_2"
		Me._PicUserBtns_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_2.Size = New System.Drawing.Size(144, 27)
		Me._PicUserBtns_2.TabIndex = 175
		Me._PicUserBtns_2.Tag = "Download & Import"
		Me._PicUserBtns_2.UseVisualStyleBackColor = False
		Me._PicUserBtns_2.Visible = False
		Me._PicUserBtns_3.BackColor = System.Drawing.Color.Transparent
		Me._PicUserBtns_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_3.FlatAppearance.BorderSize = 2
		Me._PicUserBtns_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_3, CType(3, Short))
		Me._PicUserBtns_3.Location = New System.Drawing.Point(417, 186)
		Me._PicUserBtns_3.Name = "_PicUserBtns_3"
		Me._PicUserBtns_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_3.Size = New System.Drawing.Size(36, 25)
		Me._PicUserBtns_3.TabIndex = 174
		Me._PicUserBtns_3.Tag = " ..."
		Me._PicUserBtns_3.Text = " ..."
		Me._PicUserBtns_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._PicUserBtns_3.UseVisualStyleBackColor = False
		Me._PicUserBtns_3.Visible = False
		Me._PicUserBtns_5.BackColor = System.Drawing.SystemColors.ControlLight
		Me._PicUserBtns_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_5.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_5.FlatAppearance.BorderSize = 2
		Me._PicUserBtns_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_5.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_5, CType(5, Short))
		Me._PicUserBtns_5.Location = New System.Drawing.Point(261, 89)
		Me._PicUserBtns_5.Name = "_PicUserBtns_5"
		Me._PicUserBtns_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_5.Size = New System.Drawing.Size(140, 26)
		Me._PicUserBtns_5.TabIndex = 173
		Me._PicUserBtns_5.Tag = "Export Format"
		Me._PicUserBtns_5.UseVisualStyleBackColor = False
		Me._PicUserBtns_5.Visible = False
		Me._PicUserBtns_4.BackColor = System.Drawing.SystemColors.ControlLight
		Me._PicUserBtns_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_4.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_4.FlatAppearance.BorderSize = 2
		Me._PicUserBtns_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_4.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_4, CType(4, Short))
		Me._PicUserBtns_4.Location = New System.Drawing.Point(432, 297)
		Me._PicUserBtns_4.Name = "_PicUserBtns_4"
		Me._PicUserBtns_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_4.Size = New System.Drawing.Size(144, 27)
		Me._PicUserBtns_4.TabIndex = 172
		Me._PicUserBtns_4.Tag = "Cancel"
		Me._PicUserBtns_4.UseVisualStyleBackColor = False
		Me._PicUserBtns_4.Visible = False
		Me.txtLoginDetails.AcceptsReturn = True
		Me.txtLoginDetails.BackColor = System.Drawing.SystemColors.Window
		Me.txtLoginDetails.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtLoginDetails.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLoginDetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLoginDetails.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLoginDetails.Location = New System.Drawing.Point(40, 186)
		Me.txtLoginDetails.MaxLength = 0
		Me.txtLoginDetails.Name = "txtLoginDetails"
		Me.txtLoginDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLoginDetails.Size = New System.Drawing.Size(361, 15)
		Me.txtLoginDetails.TabIndex = 171
		Me.txtLoginDetails.Visible = False
		Me.cmbXMLay.BackColor = System.Drawing.SystemColors.Window
		Me.cmbXMLay.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbXMLay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbXMLay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbXMLay.Location = New System.Drawing.Point(261, 223)
		Me.cmbXMLay.Name = "cmbXMLay"
		Me.cmbXMLay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbXMLay.Size = New System.Drawing.Size(140, 24)
		Me.cmbXMLay.TabIndex = 170
		Me.cmbXMLay.Visible = False
		Me.cmbImportAY.BackColor = System.Drawing.SystemColors.Window
		Me.cmbImportAY.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbImportAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbImportAY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbImportAY.Location = New System.Drawing.Point(261, 253)
		Me.cmbImportAY.Name = "cmbImportAY"
		Me.cmbImportAY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbImportAY.Size = New System.Drawing.Size(140, 24)
		Me.cmbImportAY.TabIndex = 169
		Me.cmbImportAY.Visible = False
		Me.lblXMLay.BackColor = System.Drawing.Color.Transparent
		Me.lblXMLay.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblXMLay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblXMLay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblXMLay.Location = New System.Drawing.Point(24, 223)
		Me.lblXMLay.Name = "lblXMLay"
		Me.lblXMLay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblXMLay.Size = New System.Drawing.Size(225, 31)
		Me.lblXMLay.TabIndex = 182
		Me.lblXMLay.Text = "Select AY  of XML file to download"
		Me.lblXMLay.Visible = False
		Me.lblExcelFile.BackColor = System.Drawing.Color.Transparent
		Me.lblExcelFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExcelFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExcelFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExcelFile.Location = New System.Drawing.Point(24, 156)
		Me.lblExcelFile.Name = "lblExcelFile"
		Me.lblExcelFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExcelFile.Size = New System.Drawing.Size(177, 16)
		Me.lblExcelFile.TabIndex = 181
		Me.lblExcelFile.Text = " Browse filled excel"
		Me.lblExcelFile.Visible = False
		Me.lblExcelTemplate.BackColor = System.Drawing.Color.Transparent
		Me.lblExcelTemplate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExcelTemplate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExcelTemplate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExcelTemplate.Location = New System.Drawing.Point(24, 15)
		Me.lblExcelTemplate.Name = "lblExcelTemplate"
		Me.lblExcelTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExcelTemplate.Size = New System.Drawing.Size(601, 45)
		Me.lblExcelTemplate.TabIndex = 180
		Me.lblExcelTemplate.Text = " To download XML of all assesses"
		Me.lblExcelTemplate.Visible = False
		Me.lblEXLdownld.BackColor = System.Drawing.Color.Transparent
		Me.lblEXLdownld.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEXLdownld.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEXLdownld.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEXLdownld.Location = New System.Drawing.Point(24, 97)
		Me.lblEXLdownld.Name = "lblEXLdownld"
		Me.lblEXLdownld.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEXLdownld.Size = New System.Drawing.Size(193, 31)
		Me.lblEXLdownld.TabIndex = 179
		Me.lblEXLdownld.Text = "To download excel template click "
		Me.lblEXLdownld.Visible = False
		Me.lblSteps.BackColor = System.Drawing.Color.Transparent
		Me.lblSteps.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSteps.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSteps.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSteps.Location = New System.Drawing.Point(24, 74)
		Me.lblSteps.Name = "lblSteps"
		Me.lblSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSteps.Size = New System.Drawing.Size(201, 16)
		Me.lblSteps.TabIndex = 178
		Me.lblSteps.Text = "Steps: "
		Me.lblSteps.Visible = False
		Me.lblFillLoginDetails.BackColor = System.Drawing.Color.Transparent
		Me.lblFillLoginDetails.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFillLoginDetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFillLoginDetails.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFillLoginDetails.Location = New System.Drawing.Point(24, 126)
		Me.lblFillLoginDetails.Name = "lblFillLoginDetails"
		Me.lblFillLoginDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFillLoginDetails.Size = New System.Drawing.Size(593, 16)
		Me.lblFillLoginDetails.TabIndex = 177
		Me.lblFillLoginDetails.Text = " filled excel"
		Me.lblFillLoginDetails.Visible = False
		Me.lblImportAY.BackColor = System.Drawing.Color.Transparent
		Me.lblImportAY.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblImportAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblImportAY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblImportAY.Location = New System.Drawing.Point(24, 253)
		Me.lblImportAY.Name = "lblImportAY"
		Me.lblImportAY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblImportAY.Size = New System.Drawing.Size(121, 23)
		Me.lblImportAY.TabIndex = 176
		Me.lblImportAY.Text = "Import to A.Y"
		Me.lblImportAY.Visible = False
		Me.FraImportPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.FraImportPassword.Controls.Add(txtPWdetails)
		Me.FraImportPassword.Controls.Add(_PicUserBtns_6)
		Me.FraImportPassword.Controls.Add(_PicUserBtns_7)
		Me.FraImportPassword.Controls.Add(_PicUserBtns_8)
		Me.FraImportPassword.Controls.Add(_PicUserBtns_9)
		Me.FraImportPassword.Controls.Add(lblPWtemplate)
		Me.FraImportPassword.Controls.Add(lblPWdetails)
		Me.FraImportPassword.Controls.Add(lblPWexcl)
		Me.FraImportPassword.Controls.Add(lblstepsPW)
		Me.FraImportPassword.Controls.Add(lblTofillExcelPW)
		Me.FraImportPassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraImportPassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraImportPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraImportPassword.Location = New System.Drawing.Point(0, 22)
		Me.FraImportPassword.Name = "FraImportPassword"
		Me.FraImportPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraImportPassword.Size = New System.Drawing.Size(642, 307)
		Me.FraImportPassword.TabIndex = 157
		Me.FraImportPassword.Visible = False
		Me.txtPWdetails.AcceptsReturn = True
		Me.txtPWdetails.BackColor = System.Drawing.SystemColors.Window
		Me.txtPWdetails.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtPWdetails.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPWdetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPWdetails.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPWdetails.Location = New System.Drawing.Point(40, 200)
		Me.txtPWdetails.MaxLength = 0
		Me.txtPWdetails.Name = "txtPWdetails"
		Me.txtPWdetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPWdetails.Size = New System.Drawing.Size(385, 15)
		Me.txtPWdetails.TabIndex = 162
		Me.txtPWdetails.Visible = False
		Me._PicUserBtns_6.BackColor = System.Drawing.SystemColors.Control
		Me._PicUserBtns_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_6.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_6.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_6, CType(6, Short))
		Me._PicUserBtns_6.Location = New System.Drawing.Point(288, 232)
		Me._PicUserBtns_6.Name = "_PicUserBtns_6"
		Me._PicUserBtns_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_6.Size = New System.Drawing.Size(106, 28)
		Me._PicUserBtns_6.TabIndex = 161
		Me._PicUserBtns_6.Tag = "Cancel"
		Me._PicUserBtns_6.UseVisualStyleBackColor = False
		Me._PicUserBtns_6.Visible = False
		Me._PicUserBtns_7.AutoSize = True
		Me._PicUserBtns_7.BackColor = System.Drawing.SystemColors.Control
		Me._PicUserBtns_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_7.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_7.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_7, CType(7, Short))
		Me._PicUserBtns_7.Location = New System.Drawing.Point(192, 88)
		Me._PicUserBtns_7.Name = "_PicUserBtns_7"
		Me._PicUserBtns_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_7.Size = New System.Drawing.Size(129, 23)
		Me._PicUserBtns_7.TabIndex = 160
		Me._PicUserBtns_7.Tag = "Export Format"
		Me._PicUserBtns_7.UseVisualStyleBackColor = False
		Me._PicUserBtns_7.Visible = False
		Me._PicUserBtns_8.BackColor = System.Drawing.SystemColors.Control
		Me._PicUserBtns_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_8.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_8, CType(8, Short))
		Me._PicUserBtns_8.Location = New System.Drawing.Point(432, 200)
		Me._PicUserBtns_8.Name = "_PicUserBtns_8"
		Me._PicUserBtns_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_8.Size = New System.Drawing.Size(27, 22)
		Me._PicUserBtns_8.TabIndex = 159
		Me._PicUserBtns_8.Tag = "..."
		Me._PicUserBtns_8.UseVisualStyleBackColor = False
		Me._PicUserBtns_8.Visible = False
		Me._PicUserBtns_9.BackColor = System.Drawing.SystemColors.Control
		Me._PicUserBtns_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._PicUserBtns_9.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me._PicUserBtns_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me._PicUserBtns_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._PicUserBtns_9.ForeColor = System.Drawing.Color.Black
		Me.PicUserBtns.SetIndex(Me._PicUserBtns_9, CType(9, Short))
		Me._PicUserBtns_9.Location = New System.Drawing.Point(128, 232)
		Me._PicUserBtns_9.Name = "_PicUserBtns_9"
		Me._PicUserBtns_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._PicUserBtns_9.Size = New System.Drawing.Size(106, 28)
		Me._PicUserBtns_9.TabIndex = 158
		Me._PicUserBtns_9.Tag = "Import"
		Me._PicUserBtns_9.UseVisualStyleBackColor = False
		Me._PicUserBtns_9.Visible = False
		Me.lblPWtemplate.BackColor = System.Drawing.Color.Transparent
		Me.lblPWtemplate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPWtemplate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPWtemplate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPWtemplate.Location = New System.Drawing.Point(24, 96)
		Me.lblPWtemplate.Name = "lblPWtemplate"
		Me.lblPWtemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPWtemplate.Size = New System.Drawing.Size(169, 16)
		Me.lblPWtemplate.TabIndex = 167
		Me.lblPWtemplate.Text = "To download excel template click "
		Me.lblPWtemplate.Visible = False
		Me.lblPWdetails.BackColor = System.Drawing.Color.Transparent
		Me.lblPWdetails.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPWdetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPWdetails.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPWdetails.Location = New System.Drawing.Point(24, 15)
		Me.lblPWdetails.Name = "lblPWdetails"
		Me.lblPWdetails.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPWdetails.Size = New System.Drawing.Size(609, 60)
		Me.lblPWdetails.TabIndex = 166
		Me.lblPWdetails.Text = "Mention all assesses IT login details in excel."
		Me.lblPWdetails.Visible = False
		Me.lblPWexcl.BackColor = System.Drawing.Color.Transparent
		Me.lblPWexcl.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPWexcl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPWexcl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPWexcl.Location = New System.Drawing.Point(24, 168)
		Me.lblPWexcl.Name = "lblPWexcl"
		Me.lblPWexcl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPWexcl.Size = New System.Drawing.Size(179, 16)
		Me.lblPWexcl.TabIndex = 165
		Me.lblPWexcl.Text = " Browse filled excel"
		Me.lblPWexcl.Visible = False
		Me.lblstepsPW.BackColor = System.Drawing.Color.Transparent
		Me.lblstepsPW.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblstepsPW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblstepsPW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblstepsPW.Location = New System.Drawing.Point(24, 72)
		Me.lblstepsPW.Name = "lblstepsPW"
		Me.lblstepsPW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblstepsPW.Size = New System.Drawing.Size(97, 16)
		Me.lblstepsPW.TabIndex = 164
		Me.lblstepsPW.Text = "Steps:"
		Me.lblstepsPW.Visible = False
		Me.lblTofillExcelPW.BackColor = System.Drawing.Color.Transparent
		Me.lblTofillExcelPW.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTofillExcelPW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTofillExcelPW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTofillExcelPW.Location = New System.Drawing.Point(24, 136)
		Me.lblTofillExcelPW.Name = "lblTofillExcelPW"
		Me.lblTofillExcelPW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTofillExcelPW.Size = New System.Drawing.Size(585, 16)
		Me.lblTofillExcelPW.TabIndex = 163
		Me.lblTofillExcelPW.Text = "To download excel template click "
		Me.lblTofillExcelPW.Visible = False
		Me.FraDSC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.FraDSC.Controls.Add(cmdRefresh)
		Me.FraDSC.Controls.Add(txtpw)
		Me.FraDSC.Controls.Add(cmbDSC)
		Me.FraDSC.Controls.Add(cmdcanceldsc)
		Me.FraDSC.Controls.Add(cmdsign)
		Me.FraDSC.Controls.Add(cmdbrow)
		Me.FraDSC.Controls.Add(txtpfx)
		Me.FraDSC.Controls.Add(rdUSB)
		Me.FraDSC.Controls.Add(rdPfx)
		Me.FraDSC.Controls.Add(lblnamevalue)
		Me.FraDSC.Controls.Add(lblxmlvalue)
		Me.FraDSC.Controls.Add(lblPW)
		Me.FraDSC.Controls.Add(lblassesseename)
		Me.FraDSC.Controls.Add(Label10)
		Me.FraDSC.Controls.Add(lblxmlfile)
		Me.FraDSC.Cursor = System.Windows.Forms.Cursors.Default
		Me.FraDSC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraDSC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FraDSC.Location = New System.Drawing.Point(0, 22)
		Me.FraDSC.Name = "FraDSC"
		Me.FraDSC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraDSC.Size = New System.Drawing.Size(577, 346)
		Me.FraDSC.TabIndex = 142
		Me.FraDSC.Visible = False
		Me.cmdRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdRefresh.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRefresh.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdRefresh.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRefresh.Location = New System.Drawing.Point(472, 126)
		Me.cmdRefresh.Name = "cmdRefresh"
		Me.cmdRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRefresh.Size = New System.Drawing.Size(81, 23)
		Me.cmdRefresh.TabIndex = 149
		Me.cmdRefresh.Text = "Refresh"
		Me.cmdRefresh.UseVisualStyleBackColor = False
		Me.txtpw.AcceptsReturn = True
		Me.txtpw.BackColor = System.Drawing.SystemColors.Window
		Me.txtpw.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtpw.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtpw.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtpw.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtpw.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtpw.Location = New System.Drawing.Point(168, 230)
		Me.txtpw.MaxLength = 0
		Me.txtpw.Name = "txtpw"
		Me.txtpw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtpw.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtpw.Size = New System.Drawing.Size(201, 22)
		Me.txtpw.TabIndex = 6
		Me.cmbDSC.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDSC.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDSC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbDSC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDSC.Location = New System.Drawing.Point(152, 126)
		Me.cmbDSC.Name = "cmbDSC"
		Me.cmbDSC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDSC.Size = New System.Drawing.Size(313, 24)
		Me.cmbDSC.TabIndex = 2
		Me.cmdcanceldsc.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdcanceldsc.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdcanceldsc.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdcanceldsc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdcanceldsc.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdcanceldsc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdcanceldsc.Location = New System.Drawing.Point(296, 275)
		Me.cmdcanceldsc.Name = "cmdcanceldsc"
		Me.cmdcanceldsc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdcanceldsc.Size = New System.Drawing.Size(81, 31)
		Me.cmdcanceldsc.TabIndex = 8
		Me.cmdcanceldsc.Text = "Cancel"
		Me.cmdcanceldsc.UseVisualStyleBackColor = False
		Me.cmdsign.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdsign.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdsign.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdsign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdsign.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdsign.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdsign.Location = New System.Drawing.Point(200, 275)
		Me.cmdsign.Name = "cmdsign"
		Me.cmdsign.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdsign.Size = New System.Drawing.Size(81, 31)
		Me.cmdsign.TabIndex = 7
		Me.cmdsign.Text = "Sign Now"
		Me.cmdsign.UseVisualStyleBackColor = False
		Me.cmdbrow.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.cmdbrow.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdbrow.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdbrow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdbrow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdbrow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdbrow.Location = New System.Drawing.Point(472, 193)
		Me.cmdbrow.Name = "cmdbrow"
		Me.cmdbrow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdbrow.Size = New System.Drawing.Size(81, 23)
		Me.cmdbrow.TabIndex = 5
		Me.cmdbrow.Text = "Browse"
		Me.cmdbrow.UseVisualStyleBackColor = False
		Me.txtpfx.AcceptsReturn = True
		Me.txtpfx.BackColor = System.Drawing.SystemColors.Window
		Me.txtpfx.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtpfx.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtpfx.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtpfx.ForeColor = System.Drawing.SystemColors.GrayText
		Me.txtpfx.Location = New System.Drawing.Point(72, 193)
		Me.txtpfx.MaxLength = 0
		Me.txtpfx.Name = "txtpfx"
		Me.txtpfx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtpfx.Size = New System.Drawing.Size(393, 15)
		Me.txtpfx.TabIndex = 4
		Me.txtpfx.Text = "Select certificate file (.PFX/P12)"
		Me.rdUSB.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.rdUSB.Cursor = System.Windows.Forms.Cursors.Default
		Me.rdUSB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rdUSB.ForeColor = System.Drawing.SystemColors.WindowText
		Me.rdUSB.Location = New System.Drawing.Point(24, 119)
		Me.rdUSB.Name = "rdUSB"
		Me.rdUSB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.rdUSB.Size = New System.Drawing.Size(129, 31)
		Me.rdUSB.TabIndex = 1
		Me.rdUSB.TabStop = True
		Me.rdUSB.Text = "Use USB token"
		Me.rdUSB.UseVisualStyleBackColor = False
		Me.rdPfx.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.rdPfx.Cursor = System.Windows.Forms.Cursors.Default
		Me.rdPfx.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rdPfx.ForeColor = System.Drawing.SystemColors.WindowText
		Me.rdPfx.Location = New System.Drawing.Point(24, 156)
		Me.rdPfx.Name = "rdPfx"
		Me.rdPfx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.rdPfx.Size = New System.Drawing.Size(105, 31)
		Me.rdPfx.TabIndex = 3
		Me.rdPfx.TabStop = True
		Me.rdPfx.Text = "Use .pfx file"
		Me.rdPfx.UseVisualStyleBackColor = False
		Me.lblnamevalue.BackColor = System.Drawing.Color.Transparent
		Me.lblnamevalue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblnamevalue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblnamevalue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblnamevalue.Location = New System.Drawing.Point(136, 52)
		Me.lblnamevalue.Name = "lblnamevalue"
		Me.lblnamevalue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblnamevalue.Size = New System.Drawing.Size(417, 23)
		Me.lblnamevalue.TabIndex = 148
		Me.lblxmlvalue.BackColor = System.Drawing.Color.Transparent
		Me.lblxmlvalue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblxmlvalue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblxmlvalue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblxmlvalue.Location = New System.Drawing.Point(136, 15)
		Me.lblxmlvalue.Name = "lblxmlvalue"
		Me.lblxmlvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblxmlvalue.Size = New System.Drawing.Size(409, 23)
		Me.lblxmlvalue.TabIndex = 147
		Me.lblPW.BackColor = System.Drawing.Color.Transparent
		Me.lblPW.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPW.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblPW.Location = New System.Drawing.Point(96, 230)
		Me.lblPW.Name = "lblPW"
		Me.lblPW.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPW.Size = New System.Drawing.Size(73, 23)
		Me.lblPW.TabIndex = 146
		Me.lblPW.Text = "Password"
		Me.lblassesseename.BackColor = System.Drawing.Color.Transparent
		Me.lblassesseename.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblassesseename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblassesseename.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblassesseename.Location = New System.Drawing.Point(24, 52)
		Me.lblassesseename.Name = "lblassesseename"
		Me.lblassesseename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblassesseename.Size = New System.Drawing.Size(105, 23)
		Me.lblassesseename.TabIndex = 145
		Me.lblassesseename.Text = "Assessee Name:"
		Me.Label10.BackColor = System.Drawing.Color.Transparent
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label10.Location = New System.Drawing.Point(24, 89)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(273, 23)
		Me.Label10.TabIndex = 144
		Me.Label10.Text = "Select the type of Digital Signature Certificate"
		Me.lblxmlfile.BackColor = System.Drawing.Color.Transparent
		Me.lblxmlfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblxmlfile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblxmlfile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblxmlfile.Location = New System.Drawing.Point(24, 15)
		Me.lblxmlfile.Name = "lblxmlfile"
		Me.lblxmlfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblxmlfile.Size = New System.Drawing.Size(97, 23)
		Me.lblxmlfile.TabIndex = 143
		Me.lblxmlfile.Text = "Xml File Name:"
		Me.fraSecInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me.fraSecInfo.Controls.Add(cmdCancl)
		Me.fraSecInfo.Controls.Add(cmdok)
		Me.fraSecInfo.Controls.Add(chkSecinfo)
		Me.fraSecInfo.Controls.Add(cmbEmailid)
		Me.fraSecInfo.Controls.Add(lblMobileValue)
		Me.fraSecInfo.Controls.Add(lblMobNo)
		Me.fraSecInfo.Controls.Add(lblNoteSec)
		Me.fraSecInfo.Controls.Add(lblSecEmail)
		Me.fraSecInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraSecInfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSecInfo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraSecInfo.Location = New System.Drawing.Point(0, 22)
		Me.fraSecInfo.Name = "fraSecInfo"
		Me.fraSecInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraSecInfo.Size = New System.Drawing.Size(465, 313)
		Me.fraSecInfo.TabIndex = 125
		Me.fraSecInfo.Visible = False
		Me.cmdCancl.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(232, Byte), Integer))
		Me.cmdCancl.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancl.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdCancl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
	End Sub
#End Region 
End Class
