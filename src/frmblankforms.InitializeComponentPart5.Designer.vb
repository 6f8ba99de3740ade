Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmblankforms))
        '
        'fraDeleteEfilingPassword
        '
        Me.fraDeleteEfilingPassword.Controls.Add(Me.cmdclose)
        Me.fraDeleteEfilingPassword.Controls.Add(Me.cmdDeletePassword)
        Me.fraDeleteEfilingPassword.Controls.Add(Me.msfgDeletePassword)
        Me.fraDeleteEfilingPassword.Controls.Add(Me._lblDeleteEfilingPassword_0)
        Me.fraDeleteEfilingPassword.Controls.Add(Me._lblDeleteEfilingPassword_1)
        Me.fraDeleteEfilingPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraDeleteEfilingPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDeleteEfilingPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraDeleteEfilingPassword.Location = New System.Drawing.Point(248, 193)
        Me.fraDeleteEfilingPassword.Name = "fraDeleteEfilingPassword"
        Me.fraDeleteEfilingPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDeleteEfilingPassword.Size = New System.Drawing.Size(625, 569)
        Me.fraDeleteEfilingPassword.TabIndex = 30
        Me.fraDeleteEfilingPassword.Visible = False
        '
        'cmdclose
        '
        Me.cmdclose.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdclose.Location = New System.Drawing.Point(368, 496)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdclose.Size = New System.Drawing.Size(145, 38)
        Me.cmdclose.TabIndex = 32
        Me.cmdclose.Text = "Close"
        Me.cmdclose.UseVisualStyleBackColor = False
        '
        'cmdDeletePassword
        '
        Me.cmdDeletePassword.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.cmdDeletePassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeletePassword.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdDeletePassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDeletePassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeletePassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeletePassword.Location = New System.Drawing.Point(136, 496)
        Me.cmdDeletePassword.Name = "cmdDeletePassword"
        Me.cmdDeletePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeletePassword.Size = New System.Drawing.Size(145, 38)
        Me.cmdDeletePassword.TabIndex = 31
        Me.cmdDeletePassword.Text = "Delete Password"
        Me.cmdDeletePassword.UseVisualStyleBackColor = False
        '
        'msfgDeletePassword
        '
        Me.msfgDeletePassword.Location = New System.Drawing.Point(40, 56)
        Me.msfgDeletePassword.Name = "msfgDeletePassword"
        Me.msfgDeletePassword.OcxState = CType(resources.GetObject("msfgDeletePassword.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgDeletePassword.Size = New System.Drawing.Size(545, 417)
        Me.msfgDeletePassword.TabIndex = 33
        '
        '_lblDeleteEfilingPassword_0
        '
        Me._lblDeleteEfilingPassword_0.BackColor = System.Drawing.Color.Transparent
        Me._lblDeleteEfilingPassword_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDeleteEfilingPassword_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDeleteEfilingPassword_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDeleteEfilingPassword.SetIndex(Me._lblDeleteEfilingPassword_0, CType(0, Short))
        Me._lblDeleteEfilingPassword_0.Location = New System.Drawing.Point(96, 67)
        Me._lblDeleteEfilingPassword_0.Name = "_lblDeleteEfilingPassword_0"
        Me._lblDeleteEfilingPassword_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDeleteEfilingPassword_0.Size = New System.Drawing.Size(449, 83)
        Me._lblDeleteEfilingPassword_0.TabIndex = 35
        Me._lblDeleteEfilingPassword_0.Text = "Deleted"
        '
        '_lblDeleteEfilingPassword_1
        '
        Me._lblDeleteEfilingPassword_1.BackColor = System.Drawing.Color.Transparent
        Me._lblDeleteEfilingPassword_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDeleteEfilingPassword_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDeleteEfilingPassword_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDeleteEfilingPassword.SetIndex(Me._lblDeleteEfilingPassword_1, CType(1, Short))
        Me._lblDeleteEfilingPassword_1.Location = New System.Drawing.Point(40, 15)
        Me._lblDeleteEfilingPassword_1.Name = "_lblDeleteEfilingPassword_1"
        Me._lblDeleteEfilingPassword_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDeleteEfilingPassword_1.Size = New System.Drawing.Size(545, 38)
        Me._lblDeleteEfilingPassword_1.TabIndex = 34
        Me._lblDeleteEfilingPassword_1.Text = "lblDelete"
        '
        'FraPYMassImport
        '
        Me.FraPYMassImport.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.FraPYMassImport.Controls.Add(Me.TxtPYFolderPath)
        Me.FraPYMassImport.Controls.Add(Me._CmdPYImportAll_1)
        Me.FraPYMassImport.Controls.Add(Me._CmdPYImportAll_0)
        Me.FraPYMassImport.Controls.Add(Me.LblPYMIPath)
        Me.FraPYMassImport.Controls.Add(Me.cmdbrowse)
        Me.FraPYMassImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraPYMassImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraPYMassImport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraPYMassImport.Location = New System.Drawing.Point(0, 22)
        Me.FraPYMassImport.Name = "FraPYMassImport"
        Me.FraPYMassImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraPYMassImport.Size = New System.Drawing.Size(489, 149)
        Me.FraPYMassImport.TabIndex = 24
        Me.FraPYMassImport.Visible = False
        '
        'TxtPYFolderPath
        '
        Me.TxtPYFolderPath.AcceptsReturn = True
        Me.TxtPYFolderPath.BackColor = System.Drawing.SystemColors.Menu
        Me.TxtPYFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPYFolderPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPYFolderPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPYFolderPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtPYFolderPath.Location = New System.Drawing.Point(8, 52)
        Me.TxtPYFolderPath.MaxLength = 0
        Me.TxtPYFolderPath.Name = "TxtPYFolderPath"
        Me.TxtPYFolderPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtPYFolderPath.Size = New System.Drawing.Size(385, 22)
        Me.TxtPYFolderPath.TabIndex = 27
        '
        '_CmdPYImportAll_1
        '
        Me._CmdPYImportAll_1.BackColor = System.Drawing.SystemColors.Control
        Me._CmdPYImportAll_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdPYImportAll_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdPYImportAll_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdPYImportAll_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdPYImportAll_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPYImportAll.SetIndex(Me._CmdPYImportAll_1, CType(1, Short))
        Me._CmdPYImportAll_1.Location = New System.Drawing.Point(256, 104)
        Me._CmdPYImportAll_1.Name = "_CmdPYImportAll_1"
        Me._CmdPYImportAll_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdPYImportAll_1.Size = New System.Drawing.Size(89, 27)
        Me._CmdPYImportAll_1.TabIndex = 26
        Me._CmdPYImportAll_1.Text = "&Cancel"
        Me._CmdPYImportAll_1.UseVisualStyleBackColor = False
        '
        '_CmdPYImportAll_0
        '
        Me._CmdPYImportAll_0.BackColor = System.Drawing.SystemColors.Control
        Me._CmdPYImportAll_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._CmdPYImportAll_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._CmdPYImportAll_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._CmdPYImportAll_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CmdPYImportAll_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPYImportAll.SetIndex(Me._CmdPYImportAll_0, CType(0, Short))
        Me._CmdPYImportAll_0.Location = New System.Drawing.Point(112, 104)
        Me._CmdPYImportAll_0.Name = "_CmdPYImportAll_0"
        Me._CmdPYImportAll_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._CmdPYImportAll_0.Size = New System.Drawing.Size(89, 27)
        Me._CmdPYImportAll_0.TabIndex = 25
        Me._CmdPYImportAll_0.Text = "Import &All"
        Me._CmdPYImportAll_0.UseVisualStyleBackColor = False
        '
        'LblPYMIPath
        '
        Me.LblPYMIPath.AutoSize = True
        Me.LblPYMIPath.BackColor = System.Drawing.Color.Transparent
        Me.LblPYMIPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPYMIPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPYMIPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblPYMIPath.Location = New System.Drawing.Point(8, 30)
        Me.LblPYMIPath.Name = "LblPYMIPath"
        Me.LblPYMIPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPYMIPath.Size = New System.Drawing.Size(66, 16)
        Me.LblPYMIPath.TabIndex = 29
        Me.LblPYMIPath.Text = "Data Path"
        '
        'cmdImportAll
        '
        Me.cmdImportAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImportAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdImportAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdImportAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImportAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImportAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdImportAll.Location = New System.Drawing.Point(224, 230)
        Me.cmdImportAll.Name = "cmdImportAll"
        Me.cmdImportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdImportAll.Size = New System.Drawing.Size(81, 31)
        Me.cmdImportAll.TabIndex = 23
        Me.cmdImportAll.Text = "Import &All"
        Me.cmdImportAll.UseVisualStyleBackColor = False
        Me.cmdImportAll.Visible = False
        '
        'cmdshowimport
        '
        Me.cmdshowimport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdshowimport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdshowimport.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdshowimport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdshowimport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdshowimport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdshowimport.Location = New System.Drawing.Point(48, 52)
        Me.cmdshowimport.Name = "cmdshowimport"
        Me.cmdshowimport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdshowimport.Size = New System.Drawing.Size(81, 31)
        Me.cmdshowimport.TabIndex = 19
        Me.cmdshowimport.Text = "&Show Imported"
        Me.cmdshowimport.UseVisualStyleBackColor = False
        Me.cmdshowimport.Visible = False
        '
        'cmdhide
        '
        Me.cmdhide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdhide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdhide.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdhide.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdhide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdhide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdhide.Location = New System.Drawing.Point(24, 22)
        Me.cmdhide.Name = "cmdhide"
        Me.cmdhide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdhide.Size = New System.Drawing.Size(110, 31)
        Me.cmdhide.TabIndex = 18
        Me.cmdhide.Text = "Show &Not Imported"
        Me.cmdhide.UseVisualStyleBackColor = False
        Me.cmdhide.Visible = False
        '
        'lstnew
        '
        Me.lstnew.BackColor = System.Drawing.SystemColors.Window
        Me.lstnew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstnew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstnew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstnew.Location = New System.Drawing.Point(296, 37)
        Me.lstnew.Name = "lstnew"
        Me.lstnew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstnew.Size = New System.Drawing.Size(17, 43)
        Me.lstnew.TabIndex = 17
        Me.lstnew.Visible = False
        '
        'lstrecords
        '
        Me.lstrecords.BackColor = System.Drawing.SystemColors.Window
        Me.lstrecords.CheckOnClick = True
        Me.lstrecords.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstrecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstrecords.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstrecords.Location = New System.Drawing.Point(104, 22)
        Me.lstrecords.Name = "lstrecords"
        Me.lstrecords.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstrecords.Size = New System.Drawing.Size(81, 4)
        Me.lstrecords.TabIndex = 134
        Me.lstrecords.Visible = False
        '
        'cmddelete
        '
        Me.cmddelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmddelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmddelete.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmddelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmddelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmddelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmddelete.Location = New System.Drawing.Point(32, 97)
        Me.cmddelete.Name = "cmddelete"
        Me.cmddelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmddelete.Size = New System.Drawing.Size(81, 31)
        Me.cmddelete.TabIndex = 135
        Me.cmddelete.Text = "&Delete"
        Me.cmddelete.UseVisualStyleBackColor = False
        Me.cmddelete.Visible = False
        '
        'lstfiles
        '
        Me.lstfiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstfiles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstfiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstfiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstfiles.ItemHeight = 16
        Me.lstfiles.Location = New System.Drawing.Point(8, 59)
        Me.lstfiles.Name = "lstfiles"
        Me.lstfiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstfiles.Size = New System.Drawing.Size(297, 146)
        Me.lstfiles.Sorted = True
        Me.lstfiles.TabIndex = 0
        '
        'cmdblank
        '
        Me.cmdblank.BackColor = System.Drawing.SystemColors.Control
        Me.cmdblank.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdblank.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdblank.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdblank.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdblank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdblank.Location = New System.Drawing.Point(136, 230)
        Me.cmdblank.Name = "cmdblank"
        Me.cmdblank.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdblank.Size = New System.Drawing.Size(81, 31)
        Me.cmdblank.TabIndex = 136
        Me.cmdblank.Text = "&Show"
        Me.cmdblank.UseVisualStyleBackColor = False
        '
        'FraImportPdf
        '
        Me.FraImportPdf.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.FraImportPdf.Controls.Add(Me.picImpHelp)
        Me.FraImportPdf.Controls.Add(Me.TxtPdfFolderPath)
        Me.FraImportPdf.Controls.Add(Me.CmdPdfBrowse)
        Me.FraImportPdf.Controls.Add(Me.CmdPdfImportAll)
        Me.FraImportPdf.Controls.Add(Me.CmdPdfImportCancel)
        Me.FraImportPdf.Controls.Add(Me.lbl_note)
        Me.FraImportPdf.Controls.Add(Me.lblImportPdfPath)
        Me.FraImportPdf.Controls.Add(Me.LblImportPdfNote)
        Me.FraImportPdf.Cursor = System.Windows.Forms.Cursors.Default
        Me.FraImportPdf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraImportPdf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraImportPdf.Location = New System.Drawing.Point(0, 22)
        Me.FraImportPdf.Name = "FraImportPdf"
        Me.FraImportPdf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraImportPdf.Size = New System.Drawing.Size(545, 267)
        Me.FraImportPdf.TabIndex = 69
        Me.FraImportPdf.Text = " "
        Me.FraImportPdf.Visible = False
        '
        'picImpHelp
        '
        Me.picImpHelp.Location = New System.Drawing.Point(0, 0)
        Me.picImpHelp.Name = "picImpHelp"
        Me.picImpHelp.Size = New System.Drawing.Size(18, 20)
        Me.picImpHelp.TabIndex = 294
        Me.picImpHelp.TabStop = False
        '
        'TxtPdfFolderPath
        '
        Me.TxtPdfFolderPath.AcceptsReturn = True
        Me.TxtPdfFolderPath.BackColor = System.Drawing.SystemColors.Window
        Me.TxtPdfFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPdfFolderPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPdfFolderPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPdfFolderPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtPdfFolderPath.Location = New System.Drawing.Point(24, 52)
        Me.TxtPdfFolderPath.MaxLength = 0
        Me.TxtPdfFolderPath.Name = "TxtPdfFolderPath"
        Me.TxtPdfFolderPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtPdfFolderPath.Size = New System.Drawing.Size(393, 22)
        Me.TxtPdfFolderPath.TabIndex = 73
        '
        'CmdPdfBrowse
        '
        Me.CmdPdfBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPdfBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPdfBrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdPdfBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdfBrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPdfBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPdfBrowse.Location = New System.Drawing.Point(440, 52)
        Me.CmdPdfBrowse.Name = "CmdPdfBrowse"
        Me.CmdPdfBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPdfBrowse.Size = New System.Drawing.Size(81, 23)
        Me.CmdPdfBrowse.TabIndex = 72
        Me.CmdPdfBrowse.Text = "Browse"
        Me.CmdPdfBrowse.UseVisualStyleBackColor = False
        '
        'CmdPdfImportAll
        '
        Me.CmdPdfImportAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPdfImportAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPdfImportAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdPdfImportAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdfImportAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPdfImportAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPdfImportAll.Location = New System.Drawing.Point(128, 89)
        Me.CmdPdfImportAll.Name = "CmdPdfImportAll"
        Me.CmdPdfImportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPdfImportAll.Size = New System.Drawing.Size(110, 27)
        Me.CmdPdfImportAll.TabIndex = 71
        Me.CmdPdfImportAll.Text = "Import &Data"
        Me.CmdPdfImportAll.UseVisualStyleBackColor = False
        '
        'CmdPdfImportCancel
        '
        Me.CmdPdfImportCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPdfImportCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPdfImportCancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdPdfImportCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdfImportCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPdfImportCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPdfImportCancel.Location = New System.Drawing.Point(264, 89)
        Me.CmdPdfImportCancel.Name = "CmdPdfImportCancel"
        Me.CmdPdfImportCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPdfImportCancel.Size = New System.Drawing.Size(89, 27)
        Me.CmdPdfImportCancel.TabIndex = 70
        Me.CmdPdfImportCancel.Text = "&Cancel"
        Me.CmdPdfImportCancel.UseVisualStyleBackColor = False
        '
        'lbl_note
        '
        Me.lbl_note.BackColor = System.Drawing.Color.Transparent
        Me.lbl_note.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_note.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_note.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_note.Location = New System.Drawing.Point(24, 0)
        Me.lbl_note.Name = "lbl_note"
        Me.lbl_note.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_note.Size = New System.Drawing.Size(337, 32)
        Me.lbl_note.TabIndex = 293
        Me.lbl_note.Text = "Note: Use 'Download data - import to software' option to import the already uploa" & _
            "ded data."
        Me.lbl_note.Visible = False
        '
        'lblImportPdfPath
        '
        Me.lblImportPdfPath.BackColor = System.Drawing.Color.Transparent
        Me.lblImportPdfPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImportPdfPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportPdfPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblImportPdfPath.Location = New System.Drawing.Point(24, 22)
        Me.lblImportPdfPath.Name = "lblImportPdfPath"
        Me.lblImportPdfPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImportPdfPath.Size = New System.Drawing.Size(425, 23)
        Me.lblImportPdfPath.TabIndex = 75
        Me.lblImportPdfPath.Text = "Intimation Folder Path"
        '
        'LblImportPdfNote
        '
        Me.LblImportPdfNote.BackColor = System.Drawing.Color.Transparent
        Me.LblImportPdfNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblImportPdfNote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblImportPdfNote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblImportPdfNote.Location = New System.Drawing.Point(24, 141)
        Me.LblImportPdfNote.Name = "LblImportPdfNote"
        Me.LblImportPdfNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblImportPdfNote.Size = New System.Drawing.Size(513, 120)
        Me.LblImportPdfNote.TabIndex = 74
        '
        'fraCustCare
        '
        Me.fraCustCare.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.fraCustCare.Controls.Add(Me.cmdCustCareOk)
        Me.fraCustCare.Controls.Add(Me.LblSalesCaption)
        Me.fraCustCare.Controls.Add(Me.LblNoteCaption)
        Me.fraCustCare.Controls.Add(Me.LblCustCaption)
        Me.fraCustCare.Controls.Add(Me.LblAddress)
        Me.fraCustCare.Controls.Add(Me.LblCustNote)
        Me.fraCustCare.Controls.Add(Me.LblSalesEnqry)
        Me.fraCustCare.Controls.Add(Me.lblcustcare1)
        Me.fraCustCare.Controls.Add(Me.LblustCare1)
        Me.fraCustCare.Controls.Add(Me.LblCustCare)
        Me.fraCustCare.Controls.Add(Me.LblEmail)
        Me.fraCustCare.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCustCare.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCustCare.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCustCare.Location = New System.Drawing.Point(88, 126)
        Me.fraCustCare.Name = "fraCustCare"
        Me.fraCustCare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCustCare.Size = New System.Drawing.Size(434, 310)
        Me.fraCustCare.TabIndex = 44
        Me.fraCustCare.Visible = False
        '
        'cmdCustCareOk
        '
        Me.cmdCustCareOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCustCareOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCustCareOk.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdCustCareOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCustCareOk.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCustCareOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCustCareOk.Location = New System.Drawing.Point(112, 208)
        Me.cmdCustCareOk.Name = "cmdCustCareOk"
        Me.cmdCustCareOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCustCareOk.Size = New System.Drawing.Size(65, 25)
        Me.cmdCustCareOk.TabIndex = 45
        Me.cmdCustCareOk.Text = "&OK"
        Me.cmdCustCareOk.UseVisualStyleBackColor = False
        '
        'LblSalesCaption
        '
        Me.LblSalesCaption.AutoSize = True
        Me.LblSalesCaption.BackColor = System.Drawing.Color.Transparent
        Me.LblSalesCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSalesCaption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSalesCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblSalesCaption.Location = New System.Drawing.Point(23, 0)
        Me.LblSalesCaption.Name = "LblSalesCaption"
        Me.LblSalesCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSalesCaption.Size = New System.Drawing.Size(123, 16)
        Me.LblSalesCaption.TabIndex = 105
        Me.LblSalesCaption.Text = "Sales Enquiries:"
        Me.LblSalesCaption.Visible = False
        '
        'LblNoteCaption
        '
        Me.LblNoteCaption.AutoSize = True
        Me.LblNoteCaption.BackColor = System.Drawing.Color.Transparent
        Me.LblNoteCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblNoteCaption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNoteCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblNoteCaption.Location = New System.Drawing.Point(23, 0)
        Me.LblNoteCaption.Name = "LblNoteCaption"
        Me.LblNoteCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblNoteCaption.Size = New System.Drawing.Size(288, 16)
        Me.LblNoteCaption.TabIndex = 104
        Me.LblNoteCaption.Text = "If 'Query manager' is not working, call:"
        '
        'LblCustCaption
        '
        Me.LblCustCaption.AutoSize = True
        Me.LblCustCaption.BackColor = System.Drawing.Color.Transparent
        Me.LblCustCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCustCaption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCustCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblCustCaption.Location = New System.Drawing.Point(23, 0)
        Me.LblCustCaption.Name = "LblCustCaption"
        Me.LblCustCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCustCaption.Size = New System.Drawing.Size(120, 16)
        Me.LblCustCaption.TabIndex = 103
        Me.LblCustCaption.Text = "Customer care:"
        '
        'LblAddress
        '
        Me.LblAddress.AutoSize = True
        Me.LblAddress.BackColor = System.Drawing.Color.Transparent
        Me.LblAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblAddress.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblAddress.Location = New System.Drawing.Point(23, 0)
        Me.LblAddress.Name = "LblAddress"
        Me.LblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblAddress.Size = New System.Drawing.Size(0, 16)
        Me.LblAddress.TabIndex = 100
        '
        'LblCustNote
        '
        Me.LblCustNote.AutoSize = True
        Me.LblCustNote.BackColor = System.Drawing.Color.Transparent
        Me.LblCustNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCustNote.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCustNote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblCustNote.Location = New System.Drawing.Point(23, 15)
        Me.LblCustNote.Name = "LblCustNote"
        Me.LblCustNote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCustNote.Size = New System.Drawing.Size(0, 16)
        Me.LblCustNote.TabIndex = 99
        '
        'LblSalesEnqry
        '
        Me.LblSalesEnqry.AutoSize = True
        Me.LblSalesEnqry.BackColor = System.Drawing.Color.Transparent
        Me.LblSalesEnqry.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblSalesEnqry.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSalesEnqry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblSalesEnqry.Location = New System.Drawing.Point(23, 0)
        Me.LblSalesEnqry.Name = "LblSalesEnqry"
        Me.LblSalesEnqry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSalesEnqry.Size = New System.Drawing.Size(0, 16)
        Me.LblSalesEnqry.TabIndex = 77
        Me.LblSalesEnqry.Visible = False
        '
        'lblcustcare1
        '
        Me.lblcustcare1.AutoSize = True
        Me.lblcustcare1.BackColor = System.Drawing.Color.Transparent
        Me.lblcustcare1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcustcare1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcustcare1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblcustcare1.Location = New System.Drawing.Point(23, 86)
        Me.lblcustcare1.Name = "lblcustcare1"
        Me.lblcustcare1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcustcare1.Size = New System.Drawing.Size(0, 16)
        Me.lblcustcare1.TabIndex = 49
        '
        'LblustCare1
        '
        Me.LblustCare1.BackColor = System.Drawing.Color.Transparent
        Me.LblustCare1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblustCare1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblustCare1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblustCare1.Location = New System.Drawing.Point(48, 126)
        Me.LblustCare1.Name = "LblustCare1"
        Me.LblustCare1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblustCare1.Size = New System.Drawing.Size(225, 38)
        Me.LblustCare1.TabIndex = 48
        '
        'LblCustCare
        '
        Me.LblCustCare.AutoSize = True
        Me.LblCustCare.BackColor = System.Drawing.Color.Transparent
        Me.LblCustCare.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCustCare.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCustCare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblCustCare.Location = New System.Drawing.Point(23, 15)
        Me.LblCustCare.Name = "LblCustCare"
        Me.LblCustCare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCustCare.Size = New System.Drawing.Size(0, 16)
        Me.LblCustCare.TabIndex = 47
        '
        'LblEmail
        '
        Me.LblEmail.AutoSize = True
        Me.LblEmail.BackColor = System.Drawing.Color.Transparent
        Me.LblEmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblEmail.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblEmail.Location = New System.Drawing.Point(23, 126)
        Me.LblEmail.Name = "LblEmail"
        Me.LblEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblEmail.Size = New System.Drawing.Size(0, 16)
        Me.LblEmail.TabIndex = 46
        '
        'fratipofday
        '
        Me.fratipofday.BackColor = System.Drawing.SystemColors.Control
        Me.fratipofday.Controls.Add(Me.chknever)
        Me.fratipofday.Controls.Add(Me.cmdtipclose)
        Me.fratipofday.Controls.Add(Me.cmdnexttip)
        Me.fratipofday.Controls.Add(Me.lblline)
        Me.fratipofday.Controls.Add(Me.lblvertical2)
        Me.fratipofday.Controls.Add(Me.lbltips)
        Me.fratipofday.Controls.Add(Me.Image1)
        Me.fratipofday.Controls.Add(Me.lblvert)
        Me.fratipofday.Controls.Add(Me.lblhori)
        Me.fratipofday.Controls.Add(Me.lblverright)
        Me.fratipofday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fratipofday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fratipofday.Location = New System.Drawing.Point(0, 22)
        Me.fratipofday.Name = "fratipofday"
        Me.fratipofday.Padding = New System.Windows.Forms.Padding(0)
        Me.fratipofday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fratipofday.Size = New System.Drawing.Size(297, 201)
        Me.fratipofday.TabIndex = 137
        Me.fratipofday.TabStop = False
        Me.fratipofday.Text = "Tip of the Day"
        Me.fratipofday.Visible = False
        '
        'chknever
        '
        Me.chknever.BackColor = System.Drawing.SystemColors.Control
        Me.chknever.Cursor = System.Windows.Forms.Cursors.Default
        Me.chknever.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chknever.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chknever.Location = New System.Drawing.Point(16, 178)
        Me.chknever.Name = "chknever"
        Me.chknever.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chknever.Size = New System.Drawing.Size(145, 16)
        Me.chknever.TabIndex = 10
        Me.chknever.Text = "Do not show tips again"
        Me.chknever.UseVisualStyleBackColor = False
        '
        'cmdtipclose
        '
        Me.cmdtipclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdtipclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdtipclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdtipclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdtipclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdtipclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdtipclose.Location = New System.Drawing.Point(168, 156)
        Me.cmdtipclose.Name = "cmdtipclose"
        Me.cmdtipclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdtipclose.Size = New System.Drawing.Size(81, 23)
        Me.cmdtipclose.TabIndex = 9
        Me.cmdtipclose.Text = "&Close"
        Me.cmdtipclose.UseVisualStyleBackColor = False
        '
        'cmdnexttip
        '
        Me.cmdnexttip.BackColor = System.Drawing.SystemColors.Control
        Me.cmdnexttip.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdnexttip.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdnexttip.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdnexttip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdnexttip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdnexttip.Location = New System.Drawing.Point(88, 156)
        Me.cmdnexttip.Name = "cmdnexttip"
        Me.cmdnexttip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdnexttip.Size = New System.Drawing.Size(81, 23)
        Me.cmdnexttip.TabIndex = 138
        Me.cmdnexttip.Text = "&Next Tip"
        Me.cmdnexttip.UseVisualStyleBackColor = False
        '
        'lblline
        '
        Me.lblline.BackColor = System.Drawing.SystemColors.Control
        Me.lblline.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblline.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblline.Location = New System.Drawing.Point(24, 126)
        Me.lblline.Name = "lblline"
        Me.lblline.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblline.Size = New System.Drawing.Size(33, 16)
        Me.lblline.TabIndex = 12
        Me.lblline.Text = "line"
        '
        'lblvertical2
        '
        Me.lblvertical2.BackColor = System.Drawing.SystemColors.Window
        Me.lblvertical2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblvertical2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvertical2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblvertical2.Location = New System.Drawing.Point(16, 15)
        Me.lblvertical2.Name = "lblvertical2"
        Me.lblvertical2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblvertical2.Size = New System.Drawing.Size(17, 23)
        Me.lblvertical2.TabIndex = 16
        '
        'lbltips
        '
        Me.lbltips.BackColor = System.Drawing.SystemColors.Control
        Me.lbltips.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltips.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltips.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbltips.Location = New System.Drawing.Point(168, 52)
        Me.lbltips.Name = "lbltips"
        Me.lbltips.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltips.Size = New System.Drawing.Size(73, 23)
        Me.lbltips.TabIndex = 15
        Me.lbltips.Text = "tips"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Location = New System.Drawing.Point(208, 15)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(41, 23)
        Me.Image1.TabIndex = 139
        Me.Image1.TabStop = False
        '
        'lblvert
        '
        Me.lblvert.BackColor = System.Drawing.SystemColors.Control
        Me.lblvert.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblvert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblvert.Location = New System.Drawing.Point(32, 67)
        Me.lblvert.Name = "lblvert"
        Me.lblvert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblvert.Size = New System.Drawing.Size(33, 16)
        Me.lblvert.TabIndex = 14
        Me.lblvert.Text = "vertical"
        '
        'lblhori
        '
        Me.lblhori.BackColor = System.Drawing.SystemColors.Control
        Me.lblhori.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblhori.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhori.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblhori.Location = New System.Drawing.Point(24, 104)
        Me.lblhori.Name = "lblhori"
        Me.lblhori.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblhori.Size = New System.Drawing.Size(57, 16)
        Me.lblhori.TabIndex = 13
        Me.lblhori.Text = "horizantal"
        '
        'lblverright
        '
        Me.lblverright.BackColor = System.Drawing.SystemColors.Window
        Me.lblverright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblverright.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblverright.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblverright.Location = New System.Drawing.Point(48, 15)
        Me.lblverright.Name = "lblverright"
        Me.lblverright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblverright.Size = New System.Drawing.Size(17, 23)
        Me.lblverright.TabIndex = 11
        '
        'fraCalogin
        '
        Me.fraCalogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.fraCalogin.Controls.Add(Me.CmdCALogin)
        Me.fraCalogin.Controls.Add(Me.cmbCAName)
        Me.fraCalogin.Controls.Add(Me.optexistCA)
        Me.fraCalogin.Controls.Add(Me.optdiffCA)
        Me.fraCalogin.Controls.Add(Me.MSF_CADestailsFromFile)
        Me.fraCalogin.Controls.Add(Me.lblCA)
        Me.fraCalogin.Controls.Add(Me.Label4)
        Me.fraCalogin.Controls.Add(Me.lblmemno)
        Me.fraCalogin.Controls.Add(Me.Lbllogintxt)
        Me.fraCalogin.Controls.Add(Me.lblCaName)
        Me.fraCalogin.Controls.Add(Me.LblCAmemnum)
        Me.fraCalogin.Controls.Add(Me.ShapeContainer4)
        Me.fraCalogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCalogin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCalogin.Location = New System.Drawing.Point(0, 22)
        Me.fraCalogin.Name = "fraCalogin"
        Me.fraCalogin.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCalogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCalogin.Size = New System.Drawing.Size(574, 496)
        Me.fraCalogin.TabIndex = 87
        Me.fraCalogin.TabStop = False
        Me.fraCalogin.Visible = False
        '
        'CmdCALogin
        '
        Me.CmdCALogin.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCALogin.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCALogin.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdCALogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdCALogin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCALogin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCALogin.Location = New System.Drawing.Point(216, 342)
        Me.CmdCALogin.Name = "CmdCALogin"
        Me.CmdCALogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCALogin.Size = New System.Drawing.Size(89, 38)
        Me.CmdCALogin.TabIndex = 91
        Me.CmdCALogin.Text = "Continue"
        Me.CmdCALogin.UseVisualStyleBackColor = False
        '
        'cmbCAName
        '
        Me.cmbCAName.BackColor = System.Drawing.Color.White
        Me.cmbCAName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCAName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCAName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCAName.Location = New System.Drawing.Point(185, 141)
        Me.cmbCAName.Name = "cmbCAName"
        Me.cmbCAName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCAName.Size = New System.Drawing.Size(193, 24)
        Me.cmbCAName.TabIndex = 90
        Me.cmbCAName.Text = "Select CA Name"
        Me.cmbCAName.Visible = False
        '
        'optexistCA
        '
        Me.optexistCA.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.optexistCA.Cursor = System.Windows.Forms.Cursors.Default
        Me.optexistCA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optexistCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optexistCA.Location = New System.Drawing.Point(288, 245)
        Me.optexistCA.Name = "optexistCA"
        Me.optexistCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optexistCA.Size = New System.Drawing.Size(97, 23)
        Me.optexistCA.TabIndex = 89
        Me.optexistCA.Text = "Above CA"
        Me.optexistCA.UseVisualStyleBackColor = False
        '
        'optdiffCA
        '
        Me.optdiffCA.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.optdiffCA.Cursor = System.Windows.Forms.Cursors.Default
        Me.optdiffCA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optdiffCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optdiffCA.Location = New System.Drawing.Point(287, 275)
        Me.optdiffCA.Name = "optdiffCA"
        Me.optdiffCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optdiffCA.Size = New System.Drawing.Size(105, 23)
        Me.optdiffCA.TabIndex = 88
        Me.optdiffCA.TabStop = True
        Me.optdiffCA.Text = "Different CA"
        Me.optdiffCA.UseVisualStyleBackColor = False
        '
        'MSF_CADestailsFromFile
        '
        Me.MSF_CADestailsFromFile.Location = New System.Drawing.Point(24, 480)
        Me.MSF_CADestailsFromFile.Name = "MSF_CADestailsFromFile"
        Me.MSF_CADestailsFromFile.OcxState = CType(resources.GetObject("MSF_CADestailsFromFile.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSF_CADestailsFromFile.Size = New System.Drawing.Size(25, 25)
        Me.MSF_CADestailsFromFile.TabIndex = 92
        Me.MSF_CADestailsFromFile.Visible = False
        '
        'lblCA
        '
        Me.lblCA.BackColor = System.Drawing.Color.Transparent
        Me.lblCA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCA.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCA.Location = New System.Drawing.Point(184, 141)
        Me.lblCA.Name = "lblCA"
        Me.lblCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCA.Size = New System.Drawing.Size(217, 23)
        Me.lblCA.TabIndex = 98
        Me.lblCA.Text = "CA Name"
        Me.lblCA.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(104, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(353, 38)
        Me.Label4.TabIndex = 97
        Me.Label4.Text = "Logging Income Tax e-Filing website"
        '
        'lblmemno
        '
        Me.lblmemno.BackColor = System.Drawing.Color.Transparent
        Me.lblmemno.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmemno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmemno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblmemno.Location = New System.Drawing.Point(104, 186)
        Me.lblmemno.Name = "lblmemno"
        Me.lblmemno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmemno.Size = New System.Drawing.Size(137, 23)
        Me.lblmemno.TabIndex = 96
        Me.lblmemno.Text = "Membership Number :"
        Me.lblmemno.Visible = False
        '
        'Lbllogintxt
        '
        Me.Lbllogintxt.BackColor = System.Drawing.Color.Transparent
        Me.Lbllogintxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbllogintxt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbllogintxt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lbllogintxt.Location = New System.Drawing.Point(96, 245)
        Me.Lbllogintxt.Name = "Lbllogintxt"
        Me.Lbllogintxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbllogintxt.Size = New System.Drawing.Size(249, 23)
        Me.Lbllogintxt.TabIndex = 95
        Me.Lbllogintxt.Text = "Do you want to login for "
        '
        'lblCaName
        '
        Me.lblCaName.BackColor = System.Drawing.Color.Transparent
        Me.lblCaName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCaName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCaName.Location = New System.Drawing.Point(104, 141)
        Me.lblCaName.Name = "lblCaName"
        Me.lblCaName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCaName.Size = New System.Drawing.Size(81, 23)
        Me.lblCaName.TabIndex = 94
        Me.lblCaName.Text = "CA Name :"
        Me.lblCaName.Visible = False
    End Sub

#End Region 'Windows Form Designer generated code 

End Class
