<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmmisrestore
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
	Public WithEvents chkdelete As System.Windows.Forms.CheckBox
	Public WithEvents cmbRecreateAY As System.Windows.Forms.ComboBox
	Public WithEvents cmdclose As System.Windows.Forms.Button
	Public WithEvents cmdrestore As System.Windows.Forms.Button
	Public WithEvents pb1 As System.Windows.Forms.ProgressBar
	Public WithEvents lblfilename As System.Windows.Forms.Label
	Public WithEvents lbltime As System.Windows.Forms.Label
	Public WithEvents fraprogress As System.Windows.Forms.Panel
	Public WithEvents msfg_files As AxwingridCAERPV1.Axwingrid
	Public WithEvents Msfg_mis As AxwingridCAERPV1.Axwingrid
	Public WithEvents msfg_frm1 As AxwingridCAERPV1.Axwingrid
	Public WithEvents msfgFormula As AxwingridCAERPV1.Axwingrid
	Public WithEvents MSFG_dele_Rows As AxwingridCAERPV1.Axwingrid
	Public WithEvents lblRecreateAY As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmisrestore))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkdelete = New System.Windows.Forms.CheckBox
		Me.cmbRecreateAY = New System.Windows.Forms.ComboBox
		Me.cmdclose = New System.Windows.Forms.Button
		Me.cmdrestore = New System.Windows.Forms.Button
		Me.fraprogress = New System.Windows.Forms.Panel
		Me.pb1 = New System.Windows.Forms.ProgressBar
		Me.lblfilename = New System.Windows.Forms.Label
		Me.lbltime = New System.Windows.Forms.Label
		Me.msfg_files = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_mis = New AxwingridCAERPV1.Axwingrid
		Me.msfg_frm1 = New AxwingridCAERPV1.Axwingrid
		Me.msfgFormula = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_dele_Rows = New AxwingridCAERPV1.Axwingrid
		Me.lblRecreateAY = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lbl_note_mis = New System.Windows.Forms.Label
		Me.fraprogress.SuspendLayout()
		CType(Me.msfg_files, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_mis, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_frm1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgFormula, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_dele_Rows, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'chkdelete
		'
		Me.chkdelete.BackColor = System.Drawing.SystemColors.Control
		Me.chkdelete.Checked = True
		Me.chkdelete.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkdelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkdelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.chkdelete.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkdelete.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkdelete.Location = New System.Drawing.Point(312, 112)
		Me.chkdelete.Name = "chkdelete"
		Me.chkdelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkdelete.Size = New System.Drawing.Size(145, 25)
		Me.chkdelete.TabIndex = 15
		Me.chkdelete.Text = "Delete Existing Data"
		Me.chkdelete.UseVisualStyleBackColor = False
		'
		'cmbRecreateAY
		'
		Me.cmbRecreateAY.BackColor = System.Drawing.SystemColors.Window
		Me.cmbRecreateAY.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbRecreateAY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbRecreateAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbRecreateAY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbRecreateAY.Location = New System.Drawing.Point(136, 112)
		Me.cmbRecreateAY.Name = "cmbRecreateAY"
		Me.cmbRecreateAY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbRecreateAY.Size = New System.Drawing.Size(137, 24)
		Me.cmbRecreateAY.TabIndex = 2
		'
		'cmdclose
		'
		Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdclose.Location = New System.Drawing.Point(320, 152)
		Me.cmdclose.Name = "cmdclose"
		Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdclose.Size = New System.Drawing.Size(89, 33)
		Me.cmdclose.TabIndex = 1
		Me.cmdclose.Text = "&Cancel"
		Me.cmdclose.UseVisualStyleBackColor = False
		'
		'cmdrestore
		'
		Me.cmdrestore.BackColor = System.Drawing.SystemColors.Control
		Me.cmdrestore.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdrestore.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdrestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdrestore.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdrestore.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdrestore.Location = New System.Drawing.Point(240, 152)
		Me.cmdrestore.Name = "cmdrestore"
		Me.cmdrestore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdrestore.Size = New System.Drawing.Size(81, 33)
		Me.cmdrestore.TabIndex = 0
		Me.cmdrestore.Text = "&Recreate"
		Me.cmdrestore.UseVisualStyleBackColor = False
		'
		'fraprogress
		'
		Me.fraprogress.BackColor = System.Drawing.SystemColors.Control
		Me.fraprogress.Controls.Add(Me.pb1)
		Me.fraprogress.Controls.Add(Me.lblfilename)
		Me.fraprogress.Controls.Add(Me.lbltime)
		Me.fraprogress.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraprogress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraprogress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.fraprogress.Location = New System.Drawing.Point(30, 24)
		Me.fraprogress.Name = "fraprogress"
		Me.fraprogress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraprogress.Size = New System.Drawing.Size(536, 86)
		Me.fraprogress.TabIndex = 5
		Me.fraprogress.Visible = False
		'
		'pb1
		'
		Me.pb1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.pb1.Location = New System.Drawing.Point(16, 32)
		Me.pb1.Name = "pb1"
		Me.pb1.Size = New System.Drawing.Size(489, 25)
		Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
		Me.pb1.TabIndex = 8
		'
		'lblfilename
		'
		Me.lblfilename.BackColor = System.Drawing.Color.Transparent
		Me.lblfilename.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblfilename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblfilename.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblfilename.Location = New System.Drawing.Point(16, 8)
		Me.lblfilename.Name = "lblfilename"
		Me.lblfilename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblfilename.Size = New System.Drawing.Size(337, 25)
		Me.lblfilename.TabIndex = 12
		Me.lblfilename.Visible = False
		'
		'lbltime
		'
		Me.lbltime.AutoSize = True
		Me.lbltime.BackColor = System.Drawing.Color.Transparent
		Me.lbltime.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbltime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltime.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltime.Location = New System.Drawing.Point(376, 67)
		Me.lbltime.Name = "lbltime"
		Me.lbltime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltime.Size = New System.Drawing.Size(0, 14)
		Me.lbltime.TabIndex = 7
		'
		'msfg_files
		'
		Me.msfg_files.Location = New System.Drawing.Point(2, 169)
		Me.msfg_files.Name = "msfg_files"
		Me.msfg_files.OcxState = CType(resources.GetObject("msfg_files.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfg_files.Size = New System.Drawing.Size(144, 47)
		Me.msfg_files.TabIndex = 4
		Me.msfg_files.Visible = False
		'
		'Msfg_mis
		'
		Me.Msfg_mis.Location = New System.Drawing.Point(184, 192)
		Me.Msfg_mis.Name = "Msfg_mis"
		Me.Msfg_mis.OcxState = CType(resources.GetObject("Msfg_mis.OcxState"), System.Windows.Forms.AxHost.State)
		Me.Msfg_mis.Size = New System.Drawing.Size(201, 49)
		Me.Msfg_mis.TabIndex = 6
		Me.Msfg_mis.Visible = False
		'
		'msfg_frm1
		'
		Me.msfg_frm1.Location = New System.Drawing.Point(0, 0)
		Me.msfg_frm1.Name = "msfg_frm1"
		Me.msfg_frm1.OcxState = CType(resources.GetObject("msfg_frm1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfg_frm1.Size = New System.Drawing.Size(59, 51)
		Me.msfg_frm1.TabIndex = 11
		Me.msfg_frm1.Visible = False
		'
		'msfgFormula
		'
		Me.msfgFormula.Location = New System.Drawing.Point(184, 168)
		Me.msfgFormula.Name = "msfgFormula"
		Me.msfgFormula.OcxState = CType(resources.GetObject("msfgFormula.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfgFormula.Size = New System.Drawing.Size(17, 17)
		Me.msfgFormula.TabIndex = 13
		Me.msfgFormula.Visible = False
		'
		'MSFG_dele_Rows
		'
		Me.MSFG_dele_Rows.Location = New System.Drawing.Point(0, 0)
		Me.MSFG_dele_Rows.Name = "MSFG_dele_Rows"
		Me.MSFG_dele_Rows.OcxState = CType(resources.GetObject("MSFG_dele_Rows.OcxState"), System.Windows.Forms.AxHost.State)
		Me.MSFG_dele_Rows.Size = New System.Drawing.Size(17, 17)
		Me.MSFG_dele_Rows.TabIndex = 14
		Me.MSFG_dele_Rows.Visible = False
		'
		'lblRecreateAY
		'
		Me.lblRecreateAY.BackColor = System.Drawing.Color.Transparent
		Me.lblRecreateAY.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRecreateAY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRecreateAY.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblRecreateAY.Location = New System.Drawing.Point(16, 112)
		Me.lblRecreateAY.Name = "lblRecreateAY"
		Me.lblRecreateAY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRecreateAY.Size = New System.Drawing.Size(113, 33)
		Me.lblRecreateAY.TabIndex = 10
		Me.lblRecreateAY.Text = "Assessment Year"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label2.Location = New System.Drawing.Point(15, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(561, 90)
		Me.Label2.TabIndex = 9
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 200)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(169, 33)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Select a Folder :"
		Me.Label1.Visible = False
		'
		'lbl_note_mis
		'
		Me.lbl_note_mis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_note_mis.Location = New System.Drawing.Point(0, 0)
		Me.lbl_note_mis.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lbl_note_mis.Name = "lbl_note_mis"
		Me.lbl_note_mis.Size = New System.Drawing.Size(0, 16)
		Me.lbl_note_mis.TabIndex = 16
		Me.lbl_note_mis.Visible = False
		'
		'frmmisrestore
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(602, 193)
		Me.Controls.Add(Me.lbl_note_mis)
		Me.Controls.Add(Me.chkdelete)
		Me.Controls.Add(Me.cmbRecreateAY)
		Me.Controls.Add(Me.cmdclose)
		Me.Controls.Add(Me.cmdrestore)
		Me.Controls.Add(Me.fraprogress)
		Me.Controls.Add(Me.msfg_files)
		Me.Controls.Add(Me.Msfg_mis)
		Me.Controls.Add(Me.msfg_frm1)
		Me.Controls.Add(Me.msfgFormula)
		Me.Controls.Add(Me.MSFG_dele_Rows)
		Me.Controls.Add(Me.lblRecreateAY)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmmisrestore"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "MIS data recreation"
		Me.fraprogress.ResumeLayout(False)
		Me.fraprogress.PerformLayout()
		CType(Me.msfg_files, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Msfg_mis, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.msfg_frm1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.msfgFormula, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.MSFG_dele_Rows, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lbl_note_mis As System.Windows.Forms.Label
#End Region 
End Class
