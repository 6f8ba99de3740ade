Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmblankforms))
        Me.LblCAmemnum.BackColor = System.Drawing.Color.Transparent
        Me.LblCAmemnum.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCAmemnum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCAmemnum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblCAmemnum.Location = New System.Drawing.Point(248, 186)
        Me.LblCAmemnum.Name = "LblCAmemnum"
        Me.LblCAmemnum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCAmemnum.Size = New System.Drawing.Size(105, 23)
        Me.LblCAmemnum.TabIndex = 93
        Me.LblCAmemnum.Text = "CA mem num"
        Me.LblCAmemnum.Visible = False
        Me.fraMISMerge.BackColor = System.Drawing.SystemColors.Control
        Me.fraMISMerge.Controls.Add(Me.CMBAUTHENTICATION)
        Me.fraMISMerge.Controls.Add(Me.TXTSQLLOGIN)
        Me.fraMISMerge.Controls.Add(Me.TXT_sqlPWD)
        Me.fraMISMerge.Controls.Add(Me.cmbdbname)
        Me.fraMISMerge.Controls.Add(Me.Opt_ACCESS)
        Me.fraMISMerge.Controls.Add(Me.opt_sql)
        Me.fraMISMerge.Controls.Add(Me.txtMISPath)
        Me.fraMISMerge.Controls.Add(Me.cmdMerge)
        Me.fraMISMerge.Controls.Add(Me.cmdMISBrws)
        Me.fraMISMerge.Controls.Add(Me.lbllogin)
        Me.fraMISMerge.Controls.Add(Me.lblPassWord)
        Me.fraMISMerge.Controls.Add(Me.lblsqldb)
        Me.fraMISMerge.Controls.Add(Me.lblauthentication)
        Me.fraMISMerge.Controls.Add(Me.lbldbtype)
        Me.fraMISMerge.Controls.Add(Me.lblACCESSPAth)
        Me.fraMISMerge.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraMISMerge.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMISMerge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraMISMerge.Location = New System.Drawing.Point(0, 22)
        Me.fraMISMerge.Name = "fraMISMerge"
        Me.fraMISMerge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMISMerge.Size = New System.Drawing.Size(617, 241)
        Me.fraMISMerge.TabIndex = 151
        Me.fraMISMerge.Visible = False
        Me.CMBAUTHENTICATION.BackColor = System.Drawing.SystemColors.Window
        Me.CMBAUTHENTICATION.Cursor = System.Windows.Forms.Cursors.Default
        Me.CMBAUTHENTICATION.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBAUTHENTICATION.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CMBAUTHENTICATION.Location = New System.Drawing.Point(184, 82)
        Me.CMBAUTHENTICATION.Name = "CMBAUTHENTICATION"
        Me.CMBAUTHENTICATION.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CMBAUTHENTICATION.Size = New System.Drawing.Size(169, 24)
        Me.CMBAUTHENTICATION.TabIndex = 209
        Me.TXTSQLLOGIN.AcceptsReturn = True
        Me.TXTSQLLOGIN.BackColor = System.Drawing.SystemColors.Window
        Me.TXTSQLLOGIN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXTSQLLOGIN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TXTSQLLOGIN.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TXTSQLLOGIN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TXTSQLLOGIN.Location = New System.Drawing.Point(184, 111)
        Me.TXTSQLLOGIN.MaxLength = 0
        Me.TXTSQLLOGIN.Name = "TXTSQLLOGIN"
        Me.TXTSQLLOGIN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TXTSQLLOGIN.Size = New System.Drawing.Size(170, 22)
        Me.TXTSQLLOGIN.TabIndex = 204
        Me.TXTSQLLOGIN.Visible = False
        Me.TXT_sqlPWD.AcceptsReturn = True
        Me.TXT_sqlPWD.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_sqlPWD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_sqlPWD.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TXT_sqlPWD.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TXT_sqlPWD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TXT_sqlPWD.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TXT_sqlPWD.Location = New System.Drawing.Point(184, 141)
        Me.TXT_sqlPWD.MaxLength = 0
        Me.TXT_sqlPWD.Name = "TXT_sqlPWD"
        Me.TXT_sqlPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TXT_sqlPWD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TXT_sqlPWD.Size = New System.Drawing.Size(170, 22)
        Me.TXT_sqlPWD.TabIndex = 203
        Me.TXT_sqlPWD.Visible = False
        Me.cmbdbname.BackColor = System.Drawing.SystemColors.Window
        Me.cmbdbname.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbdbname.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbdbname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbdbname.Location = New System.Drawing.Point(184, 184)
        Me.cmbdbname.Name = "cmbdbname"
        Me.cmbdbname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbdbname.Size = New System.Drawing.Size(169, 24)
        Me.cmbdbname.TabIndex = 201
        Me.cmbdbname.Visible = False
        Me.Opt_ACCESS.BackColor = System.Drawing.SystemColors.Control
        Me.Opt_ACCESS.CausesValidation = False
        Me.Opt_ACCESS.Cursor = System.Windows.Forms.Cursors.Default
        Me.Opt_ACCESS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_ACCESS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Opt_ACCESS.Location = New System.Drawing.Point(184, 15)
        Me.Opt_ACCESS.Name = "Opt_ACCESS"
        Me.Opt_ACCESS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Opt_ACCESS.Size = New System.Drawing.Size(97, 19)
        Me.Opt_ACCESS.TabIndex = 198
        Me.Opt_ACCESS.TabStop = True
        Me.Opt_ACCESS.Text = "ACCESS"
        Me.Opt_ACCESS.UseVisualStyleBackColor = False
        Me.opt_sql.BackColor = System.Drawing.SystemColors.Control
        Me.opt_sql.Cursor = System.Windows.Forms.Cursors.Default
        Me.opt_sql.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_sql.ForeColor = System.Drawing.SystemColors.WindowText
        Me.opt_sql.Location = New System.Drawing.Point(296, 15)
        Me.opt_sql.Name = "opt_sql"
        Me.opt_sql.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.opt_sql.Size = New System.Drawing.Size(76, 19)
        Me.opt_sql.TabIndex = 196
        Me.opt_sql.TabStop = True
        Me.opt_sql.Text = "MS SQL"
        Me.opt_sql.UseVisualStyleBackColor = False
        Me.txtMISPath.AcceptsReturn = True
        Me.txtMISPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtMISPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMISPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMISPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMISPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMISPath.Location = New System.Drawing.Point(184, 47)
        Me.txtMISPath.MaxLength = 0
        Me.txtMISPath.Name = "txtMISPath"
        Me.txtMISPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMISPath.Size = New System.Drawing.Size(337, 22)
        Me.txtMISPath.TabIndex = 154
        Me.cmdMerge.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMerge.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMerge.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdMerge.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMerge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMerge.Location = New System.Drawing.Point(296, 198)
        Me.cmdMerge.Name = "cmdMerge"
        Me.cmdMerge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMerge.Size = New System.Drawing.Size(105, 24)
        Me.cmdMerge.TabIndex = 153
        Me.cmdMerge.Text = "Merge"
        Me.cmdMerge.UseVisualStyleBackColor = False
        Me.cmdMISBrws.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMISBrws.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMISBrws.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdMISBrws.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMISBrws.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMISBrws.Location = New System.Drawing.Point(528, 47)
        Me.cmdMISBrws.Name = "cmdMISBrws"
        Me.cmdMISBrws.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMISBrws.Size = New System.Drawing.Size(81, 23)
        Me.cmdMISBrws.TabIndex = 152
        Me.cmdMISBrws.Text = "Browse"
        Me.cmdMISBrws.UseVisualStyleBackColor = False
        Me.lbllogin.BackColor = System.Drawing.Color.Transparent
        Me.lbllogin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllogin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllogin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbllogin.Location = New System.Drawing.Point(16, 111)
        Me.lbllogin.Name = "lbllogin"
        Me.lbllogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllogin.Size = New System.Drawing.Size(97, 16)
        Me.lbllogin.TabIndex = 208
        Me.lbllogin.Text = "Username"
        Me.lbllogin.Visible = False
        Me.lblPassWord.BackColor = System.Drawing.Color.Transparent
        Me.lblPassWord.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassWord.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassWord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPassWord.Location = New System.Drawing.Point(16, 141)
        Me.lblPassWord.Name = "lblPassWord"
        Me.lblPassWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassWord.Size = New System.Drawing.Size(129, 23)
        Me.lblPassWord.TabIndex = 206
        Me.lblPassWord.Text = "Password"
        Me.lblPassWord.Visible = False
        Me.lblsqldb.BackColor = System.Drawing.Color.Transparent
        Me.lblsqldb.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblsqldb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsqldb.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblsqldb.Location = New System.Drawing.Point(16, 171)
        Me.lblsqldb.Name = "lblsqldb"
        Me.lblsqldb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblsqldb.Size = New System.Drawing.Size(102, 16)
        Me.lblsqldb.TabIndex = 205
        Me.lblsqldb.Text = "Database Name"
        Me.lblsqldb.Visible = False
        Me.lblauthentication.BackColor = System.Drawing.Color.Transparent
        Me.lblauthentication.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblauthentication.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblauthentication.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblauthentication.Location = New System.Drawing.Point(16, 82)
        Me.lblauthentication.Name = "lblauthentication"
        Me.lblauthentication.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblauthentication.Size = New System.Drawing.Size(137, 23)
        Me.lblauthentication.TabIndex = 200
        Me.lblauthentication.Text = "Authentication"
        Me.lblauthentication.Visible = False
        Me.lbldbtype.BackColor = System.Drawing.Color.Transparent
        Me.lbldbtype.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldbtype.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldbtype.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbldbtype.Location = New System.Drawing.Point(16, 15)
        Me.lbldbtype.Name = "lbldbtype"
        Me.lbldbtype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldbtype.Size = New System.Drawing.Size(148, 16)
        Me.lbldbtype.TabIndex = 199
        Me.lbldbtype.Text = "Database Type"
        Me.lblACCESSPAth.BackColor = System.Drawing.Color.Transparent
        Me.lblACCESSPAth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblACCESSPAth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblACCESSPAth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblACCESSPAth.Location = New System.Drawing.Point(16, 49)
        Me.lblACCESSPAth.Name = "lblACCESSPAth"
        Me.lblACCESSPAth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblACCESSPAth.Size = New System.Drawing.Size(185, 16)
        Me.lblACCESSPAth.TabIndex = 155
        Me.lblACCESSPAth.Text = "CommonMIS database path"
        Me.lbAY.BackColor = System.Drawing.Color.Transparent
        Me.lbAY.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbAY.Location = New System.Drawing.Point(592, 30)
        Me.lbAY.Name = "lbAY"
        Me.lbAY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbAY.Size = New System.Drawing.Size(89, 16)
        Me.lbAY.TabIndex = 106
        Me.lbAY.Text = "Import Assement Year"
        Me.lbAY.Visible = False
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblmsg.Location = New System.Drawing.Point(0, 52)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmsg.Size = New System.Drawing.Size(369, 16)
        Me.lblmsg.TabIndex = 21
        Me.lblmsg.Text = "If you remove checkmark, then the item will be shown in Not Imported list next ti" & _
            "me"
        Me.lblmsg.Visible = False
        Me.lbllist.BackColor = System.Drawing.Color.Transparent
        Me.lbllist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllist.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllist.Location = New System.Drawing.Point(8, 74)
        Me.lbllist.Name = "lbllist"
        Me.lbllist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllist.Size = New System.Drawing.Size(111, 16)
        Me.lbllist.TabIndex = 20
        Me.lbllist.Text = "(Not Imported) "
        Me.lbllist.Visible = False
        Me.lblnote1.BackColor = System.Drawing.Color.Transparent
        Me.lblnote1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblnote1.Location = New System.Drawing.Point(0, 22)
        Me.lblnote1.Name = "lblnote1"
        Me.lblnote1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote1.Size = New System.Drawing.Size(81, 31)
        Me.lblnote1.TabIndex = 139
        Me.lblnote1.Text = "Label2"
        Me.lblnote1.Visible = False
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(0, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(321, 15)
        Me.Label3.TabIndex = 140
        Me.Label3.Text = "Note: This setting will take effect from next file onwards."
        Me.Label3.Visible = False
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(72, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(221, 16)
        Me.Label1.TabIndex = 141
        Me.Label1.Text = "Welrezo CA ERP - Blank Forms"
        Me.msfgNotImport.Location = New System.Drawing.Point(280, 40)
        Me.msfgNotImport.Name = "msfgNotImport"
        Me.msfgNotImport.OcxState = CType(resources.GetObject("msfgNotImport.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgNotImport.Size = New System.Drawing.Size(17, 25)
        Me.msfgNotImport.TabIndex = 150
        Me.msfgNotImport.Visible = False
        Me.msfgDet.Location = New System.Drawing.Point(40, 256)
        Me.msfgDet.Name = "msfgDet"
        Me.msfgDet.OcxState = CType(resources.GetObject("msfgDet.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgDet.Size = New System.Drawing.Size(25, 25)
        Me.msfgDet.TabIndex = 22
        Me.msfgDet.Visible = False
        Me.msfgfiles.Location = New System.Drawing.Point(0, 24)
        Me.msfgfiles.Name = "msfgfiles"
        Me.msfgfiles.OcxState = CType(resources.GetObject("msfgfiles.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgfiles.Size = New System.Drawing.Size(25, 25)
        Me.msfgfiles.TabIndex = 86
        Me.msfgfiles.Visible = False
        Me.msfgImported.Location = New System.Drawing.Point(0, 24)
        Me.msfgImported.Name = "msfgImported"
        Me.msfgImported.OcxState = CType(resources.GetObject("msfgImported.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgImported.Size = New System.Drawing.Size(17, 25)
        Me.msfgImported.TabIndex = 156
        Me.msfgImported.Visible = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(312, 266)
        Me.Controls.Add(Me.FraUpgradeExcelVer)
        Me.Controls.Add(Me.FraGSTUsername)
        Me.Controls.Add(Me.fra_prgbar)
        Me.Controls.Add(Me.fratallyXl)
        Me.Controls.Add(Me._FraMainName_0)
        Me.Controls.Add(Me._FraMainName_1)
        Me.Controls.Add(Me.fraotpval)
        Me.Controls.Add(Me.FraShwDsktp)
        Me.Controls.Add(Me.FraGSTupload)
        Me.Controls.Add(Me.fraGSTLogin)
        Me.Controls.Add(Me.FraMassXMLdownload)
        Me.Controls.Add(Me.FraImportPassword)
        Me.Controls.Add(Me.msfgNotImport)
        Me.Controls.Add(Me.FraDSC)
        Me.Controls.Add(Me.fraSecInfo)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.FraCmp)
        Me.Controls.Add(Me.fraDataPath)
        Me.Controls.Add(Me.CmbAy)
        Me.Controls.Add(Me.FraEscalation)
        Me.Controls.Add(Me.FraImportFromXml)
        Me.Controls.Add(Me.fraXMLToTDS)
        Me.Controls.Add(Me.fraOpenSavedITRV)
        Me.Controls.Add(Me.fraDeleteEfilingPassword)
        Me.Controls.Add(Me.FraPYMassImport)
        Me.Controls.Add(Me.cmdImportAll)
        Me.Controls.Add(Me.cmdshowimport)
        Me.Controls.Add(Me.cmdhide)
        Me.Controls.Add(Me.lstnew)
        Me.Controls.Add(Me.lstrecords)
        Me.Controls.Add(Me.cmddelete)
        Me.Controls.Add(Me.lstfiles)
        Me.Controls.Add(Me.cmdblank)
        Me.Controls.Add(Me.msfgDet)
        Me.Controls.Add(Me.FraImportPdf)
        Me.Controls.Add(Me.fraCustCare)
        Me.Controls.Add(Me.msfgfiles)
        Me.Controls.Add(Me.fratipofday)
        Me.Controls.Add(Me.fraCalogin)
        Me.Controls.Add(Me.msfgImported)
        Me.Controls.Add(Me.fraMISMerge)
        Me.Controls.Add(Me.lbAY)
        Me.Controls.Add(Me.lblmsg)
        Me.Controls.Add(Me.lbllist)
        Me.Controls.Add(Me.lblnote1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmblankforms"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Blank Forms"
        CType(Me.imghelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgfiledet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._ImgPanvalid_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._ImgPanvalid_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.FraUpgradeExcelVer.ResumeLayout(False)
        Me.FraGSTUsername.ResumeLayout(False)
        Me.FraGSTUsername.PerformLayout()
        Me.fra_prgbar.ResumeLayout(False)
        Me.fratallyXl.ResumeLayout(False)
        Me.fratallyXl.PerformLayout()
        Me._FraMainName_0.ResumeLayout(False)
        Me._fraadditionaldetails_1.ResumeLayout(False)
        Me._fraadditionaldetails_1.PerformLayout()
        Me._fraadditionaldetails_0.ResumeLayout(False)
        Me._fraadditionaldetails_0.PerformLayout()
        CType(Me.ImgClickhere, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FraMainName_1.ResumeLayout(False)
        Me._FraMainName_1.PerformLayout()
        Me.fraotpval.ResumeLayout(False)
        Me.fraotpval.PerformLayout()
        Me.FraShwDsktp.ResumeLayout(False)
        Me.FraGSTupload.ResumeLayout(False)
        Me.FraGSTupload.PerformLayout()
        Me.fraGSTLogin.ResumeLayout(False)
        Me.fraGSTLogin.PerformLayout()
        Me.FraMassXMLdownload.ResumeLayout(False)
        Me.FraMassXMLdownload.PerformLayout()
        Me.FraImportPassword.ResumeLayout(False)
        Me.FraImportPassword.PerformLayout()
        Me.FraDSC.ResumeLayout(False)
        Me.FraDSC.PerformLayout()
        Me.fraSecInfo.ResumeLayout(False)
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraCmp.ResumeLayout(False)
        Me.FraCmp.PerformLayout()
        Me.fraDataPath.ResumeLayout(False)
        Me.fraDataPath.PerformLayout()
        CType(Me.picDMdatapath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_DmApp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PcOpen_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PcOpen_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PcOpen_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._PcOpen_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraEscalation.ResumeLayout(False)
        Me.FraImportFromXml.ResumeLayout(False)
        Me.FraImportFromXml.PerformLayout()
        CType(Me.PicImportHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraXMLToTDS.ResumeLayout(False)
        Me.fraXMLToTDS.PerformLayout()
        Me.fraOpenSavedITRV.ResumeLayout(False)
        Me.fraOpenSavedITRV.PerformLayout()
        Me.fraDeleteEfilingPassword.ResumeLayout(False)
        CType(Me.msfgDeletePassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraPYMassImport.ResumeLayout(False)
        Me.FraPYMassImport.PerformLayout()
        Me.FraImportPdf.ResumeLayout(False)
        Me.FraImportPdf.PerformLayout()
        CType(Me.picImpHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCustCare.ResumeLayout(False)
        Me.fraCustCare.PerformLayout()
        Me.fratipofday.ResumeLayout(False)
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCalogin.ResumeLayout(False)
        CType(Me.MSF_CADestailsFromFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraMISMerge.ResumeLayout(False)
        Me.fraMISMerge.PerformLayout()
        CType(Me.CmdMainName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmdPYImportAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmdXMLToTDS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmdXmlImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FraMainName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgPanvalid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblMainName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblUpgrdExl_msg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PcOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtMainName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdchangedatapath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraadditionaldetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDataPath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDeleteEfilingPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblStar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblfiledetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblpanname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtfiledetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtpath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgNotImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgDet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgfiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgImported, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
