<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		If Avoidformloadforvarref = 0 Then form_load_manual()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Lstlog As WinListBox
	Public WithEvents cmdRepToWeb As System.Windows.Forms.Button
	Public WithEvents cmdUserclose As System.Windows.Forms.Button
	Public WithEvents cmdCopy As System.Windows.Forms.Button
	Public WithEvents txtUserdata As System.Windows.Forms.TextBox
	Public WithEvents fraUserdata As System.Windows.Forms.Panel
	Public WithEvents cmdok As System.Windows.Forms.Button
	Public WithEvents msfgrereg As AxwingridCAERPV1.Axwingrid
	Public WithEvents MSFCAdetails2web As AxwingridCAERPV1.Axwingrid
	Public WithEvents lbllicense_users As System.Windows.Forms.Label
	Public WithEvents lbllicense As System.Windows.Forms.Label
	Public WithEvents lblmail As System.Windows.Forms.Label
	Public WithEvents lblfilecount As System.Windows.Forms.Label
	Public WithEvents lblexeversion As System.Windows.Forms.Label
	Public WithEvents lblckey As System.Windows.Forms.Label
	Public WithEvents lblckeyhead As System.Windows.Forms.Label
	Public WithEvents lblbatchno As System.Windows.Forms.Label
	Public WithEvents lbldemo As System.Windows.Forms.Label
	Public WithEvents lblreg As System.Windows.Forms.Label
    Public WithEvents imgicon As System.Windows.Forms.PictureBox
	Public WithEvents lblDescription As System.Windows.Forms.Label
	Public WithEvents lblTitle As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Lstlog = New TelvaNix.WinListBox()
        Me.fraUserdata = New System.Windows.Forms.Panel()
        Me.cmdRepToWeb = New System.Windows.Forms.Button()
        Me.cmdUserclose = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.txtUserdata = New System.Windows.Forms.TextBox()
        Me.cmdok = New System.Windows.Forms.Button()
        Me.msfgrereg = New AxwingridCAERPV1.Axwingrid()
        Me.MSFCAdetails2web = New AxwingridCAERPV1.Axwingrid()
        Me.lbllicense_users = New System.Windows.Forms.Label()
        Me.lbllicense = New System.Windows.Forms.Label()
        Me.lblmail = New System.Windows.Forms.Label()
        Me.lblfilecount = New System.Windows.Forms.Label()
        Me.lblexeversion = New System.Windows.Forms.Label()
        Me.lblckey = New System.Windows.Forms.Label()
        Me.lblckeyhead = New System.Windows.Forms.Label()
        Me.lblbatchno = New System.Windows.Forms.Label()
        Me.lbldemo = New System.Windows.Forms.Label()
        Me.lblreg = New System.Windows.Forms.Label()
        Me.imgicon = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.fraUserdata.SuspendLayout()
        CType(Me.msfgrereg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFCAdetails2web, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgicon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lstlog
        '
        Me.Lstlog.BackColor = System.Drawing.SystemColors.Window
        Me.Lstlog.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lstlog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lstlog.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lstlog.Location = New System.Drawing.Point(0, 267)
        Me.Lstlog.Name = "Lstlog"
        Me.Lstlog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lstlog.Size = New System.Drawing.Size(25, 30)
        Me.Lstlog.TabIndex = 16
        Me.Lstlog.Visible = False
        '
        'fraUserdata
        '
        Me.fraUserdata.BackColor = System.Drawing.SystemColors.Control
        Me.fraUserdata.Controls.Add(Me.cmdRepToWeb)
        Me.fraUserdata.Controls.Add(Me.cmdUserclose)
        Me.fraUserdata.Controls.Add(Me.cmdCopy)
        Me.fraUserdata.Controls.Add(Me.txtUserdata)
        Me.fraUserdata.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraUserdata.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUserdata.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUserdata.Location = New System.Drawing.Point(-456, 67)
        Me.fraUserdata.Name = "fraUserdata"
        Me.fraUserdata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraUserdata.Size = New System.Drawing.Size(505, 246)
        Me.fraUserdata.TabIndex = 11
        Me.fraUserdata.Visible = False
        '
        'cmdRepToWeb
        '
        Me.cmdRepToWeb.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRepToWeb.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRepToWeb.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdRepToWeb.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRepToWeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRepToWeb.Location = New System.Drawing.Point(96, 193)
        Me.cmdRepToWeb.Name = "cmdRepToWeb"
        Me.cmdRepToWeb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRepToWeb.Size = New System.Drawing.Size(102, 31)
        Me.cmdRepToWeb.TabIndex = 15
        Me.cmdRepToWeb.Text = "Report to &Web"
        Me.cmdRepToWeb.UseVisualStyleBackColor = False
        '
        'cmdUserclose
        '
        Me.cmdUserclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUserclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUserclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdUserclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUserclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUserclose.Location = New System.Drawing.Point(307, 193)
        Me.cmdUserclose.Name = "cmdUserclose"
        Me.cmdUserclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUserclose.Size = New System.Drawing.Size(97, 31)
        Me.cmdUserclose.TabIndex = 14
        Me.cmdUserclose.Text = "&Back"
        Me.cmdUserclose.UseVisualStyleBackColor = False
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(201, 193)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(97, 31)
        Me.cmdCopy.TabIndex = 13
        Me.cmdCopy.Text = "&Save"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'txtUserdata
        '
        Me.txtUserdata.AcceptsReturn = True
        Me.txtUserdata.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserdata.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserdata.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserdata.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserdata.Location = New System.Drawing.Point(15, 7)
        Me.txtUserdata.MaxLength = 0
        Me.txtUserdata.Multiline = True
        Me.txtUserdata.Name = "txtUserdata"
        Me.txtUserdata.ReadOnly = True
        Me.txtUserdata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserdata.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtUserdata.Size = New System.Drawing.Size(473, 179)
        Me.txtUserdata.TabIndex = 12
        Me.txtUserdata.TabStop = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(413, 225)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(61, 29)
        Me.cmdok.TabIndex = 0
        Me.cmdok.Text = "OK"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'msfgrereg
        '
        Me.msfgrereg.Location = New System.Drawing.Point(56, 248)
        Me.msfgrereg.Name = "msfgrereg"
        Me.msfgrereg.OcxState = CType(resources.GetObject("msfgrereg.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgrereg.Size = New System.Drawing.Size(25, 25)
        Me.msfgrereg.TabIndex = 17
        Me.msfgrereg.Visible = False
        '
        'MSFCAdetails2web
        '
        Me.MSFCAdetails2web.Location = New System.Drawing.Point(80, 248)
        Me.MSFCAdetails2web.Name = "MSFCAdetails2web"
        Me.MSFCAdetails2web.OcxState = CType(resources.GetObject("MSFCAdetails2web.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFCAdetails2web.Size = New System.Drawing.Size(17, 17)
        Me.MSFCAdetails2web.TabIndex = 18
        Me.MSFCAdetails2web.Visible = False
        '
        'lbllicense_users
        '
        Me.lbllicense_users.AutoSize = True
        Me.lbllicense_users.BackColor = System.Drawing.Color.Transparent
        Me.lbllicense_users.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllicense_users.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllicense_users.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllicense_users.Location = New System.Drawing.Point(267, 97)
        Me.lbllicense_users.Name = "lbllicense_users"
        Me.lbllicense_users.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllicense_users.Size = New System.Drawing.Size(117, 16)
        Me.lbllicense_users.TabIndex = 20
        Me.lbllicense_users.Text = "Licensed Users: "
        '
        'lbllicense
        '
        Me.lbllicense.AutoSize = True
        Me.lbllicense.BackColor = System.Drawing.Color.Transparent
        Me.lbllicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllicense.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllicense.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllicense.Location = New System.Drawing.Point(72, 119)
        Me.lbllicense.Name = "lbllicense"
        Me.lbllicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllicense.Size = New System.Drawing.Size(105, 16)
        Me.lbllicense.TabIndex = 19
        Me.lbllicense.Text = "License Type: "
        '
        'lblmail
        '
        Me.lblmail.BackColor = System.Drawing.Color.Transparent
        Me.lblmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmail.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblmail.Location = New System.Drawing.Point(112, 134)
        Me.lblmail.Name = "lblmail"
        Me.lblmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmail.Size = New System.Drawing.Size(145, 53)
        Me.lblmail.TabIndex = 10
        '
        'lblfilecount
        '
        Me.lblfilecount.BackColor = System.Drawing.Color.Transparent
        Me.lblfilecount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfilecount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfilecount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblfilecount.Location = New System.Drawing.Point(376, 74)
        Me.lblfilecount.Name = "lblfilecount"
        Me.lblfilecount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfilecount.Size = New System.Drawing.Size(49, 23)
        Me.lblfilecount.TabIndex = 9
        Me.lblfilecount.Text = "Label1"
        '
        'lblexeversion
        '
        Me.lblexeversion.AutoSize = True
        Me.lblexeversion.BackColor = System.Drawing.Color.Transparent
        Me.lblexeversion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblexeversion.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblexeversion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblexeversion.Location = New System.Drawing.Point(267, 74)
        Me.lblexeversion.Name = "lblexeversion"
        Me.lblexeversion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblexeversion.Size = New System.Drawing.Size(94, 16)
        Me.lblexeversion.TabIndex = 8
        Me.lblexeversion.Text = "Exe Version: "
        '
        'lblckey
        '
        Me.lblckey.AutoSize = True
        Me.lblckey.BackColor = System.Drawing.Color.Transparent
        Me.lblckey.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblckey.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblckey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblckey.Location = New System.Drawing.Point(176, 93)
        Me.lblckey.Name = "lblckey"
        Me.lblckey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblckey.Size = New System.Drawing.Size(15, 16)
        Me.lblckey.TabIndex = 7
        Me.lblckey.Text = "-"
        '
        'lblckeyhead
        '
        Me.lblckeyhead.AutoSize = True
        Me.lblckeyhead.BackColor = System.Drawing.Color.Transparent
        Me.lblckeyhead.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblckeyhead.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblckeyhead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblckeyhead.Location = New System.Drawing.Point(72, 93)
        Me.lblckeyhead.Name = "lblckeyhead"
        Me.lblckeyhead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblckeyhead.Size = New System.Drawing.Size(105, 16)
        Me.lblckeyhead.TabIndex = 6
        Me.lblckeyhead.Text = "Computer key:"
        '
        'lblbatchno
        '
        Me.lblbatchno.AutoSize = True
        Me.lblbatchno.BackColor = System.Drawing.Color.Transparent
        Me.lblbatchno.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblbatchno.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbatchno.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblbatchno.Location = New System.Drawing.Point(72, 74)
        Me.lblbatchno.Name = "lblbatchno"
        Me.lblbatchno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblbatchno.Size = New System.Drawing.Size(79, 16)
        Me.lblbatchno.TabIndex = 5
        Me.lblbatchno.Text = "Batch No: "
        '
        'lbldemo
        '
        Me.lbldemo.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lbldemo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldemo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbldemo.Location = New System.Drawing.Point(0, 261)
        Me.lbldemo.Name = "lbldemo"
        Me.lbldemo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldemo.Size = New System.Drawing.Size(505, 23)
        Me.lbldemo.TabIndex = 4
        Me.lbldemo.Text = "10 Computation remaining...! Register quickly."
        Me.lbldemo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblreg
        '
        Me.lblreg.AutoSize = True
        Me.lblreg.BackColor = System.Drawing.Color.Transparent
        Me.lblreg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblreg.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblreg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblreg.Location = New System.Drawing.Point(70, 56)
        Me.lblreg.Name = "lblreg"
        Me.lblreg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblreg.Size = New System.Drawing.Size(35, 16)
        Me.lblreg.TabIndex = 3
        Me.lblreg.Text = "test"
        '
        'imgicon
        '
        Me.imgicon.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgicon.Location = New System.Drawing.Point(8, 3)
        Me.imgicon.Name = "imgicon"
        Me.imgicon.Size = New System.Drawing.Size(48, 49)
        Me.imgicon.TabIndex = 21
        Me.imgicon.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Location = New System.Drawing.Point(240, 111)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(221, 81)
        Me.lblDescription.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(70, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(291, 37)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "Welrezo CA-ERP"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.cmdok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdok
        Me.ClientSize = New System.Drawing.Size(502, 279)
        Me.Controls.Add(Me.Lstlog)
        Me.Controls.Add(Me.fraUserdata)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.msfgrereg)
        Me.Controls.Add(Me.MSFCAdetails2web)
        Me.Controls.Add(Me.lbllicense_users)
        Me.Controls.Add(Me.lbllicense)
        Me.Controls.Add(Me.lblmail)
        Me.Controls.Add(Me.lblfilecount)
        Me.Controls.Add(Me.lblexeversion)
        Me.Controls.Add(Me.lblckey)
        Me.Controls.Add(Me.lblckeyhead)
        Me.Controls.Add(Me.lblbatchno)
        Me.Controls.Add(Me.lbldemo)
        Me.Controls.Add(Me.lblreg)
        Me.Controls.Add(Me.imgicon)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblTitle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(156, 129)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About MyApp"
        Me.fraUserdata.ResumeLayout(False)
        Me.fraUserdata.PerformLayout()
        CType(Me.msfgrereg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFCAdetails2web, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgicon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
