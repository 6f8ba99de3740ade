<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmsaralnote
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
	Public WithEvents TxtCurrentnote As System.Windows.Forms.TextBox
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents cmdattach As System.Windows.Forms.Button
	Public WithEvents txtnote As System.Windows.Forms.TextBox
	Public WithEvents lblCurrentYear As System.Windows.Forms.Label
	Public WithEvents lblPermanent As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.TxtCurrentnote = New System.Windows.Forms.TextBox
		Me.txtnote = New System.Windows.Forms.TextBox
		Me.cmdcancel = New System.Windows.Forms.Button
		Me.cmdattach = New System.Windows.Forms.Button
		Me.lblCurrentYear = New System.Windows.Forms.Label
		Me.lblPermanent = New System.Windows.Forms.Label
		Me.SuspendLayout()
		TxtCurrentnote.AcceptsReturn = True
		TxtCurrentnote.BackColor = System.Drawing.SystemColors.Window
		TxtCurrentnote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		TxtCurrentnote.Cursor = System.Windows.Forms.Cursors.IBeam
		TxtCurrentnote.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		TxtCurrentnote.ForeColor = System.Drawing.SystemColors.WindowText
		TxtCurrentnote.Location = New System.Drawing.Point(8, 264)
		TxtCurrentnote.MaxLength = 0
		TxtCurrentnote.Multiline = True
		TxtCurrentnote.Name = "TxtCurrentnote"
		TxtCurrentnote.RightToLeft = System.Windows.Forms.RightToLeft.No
		TxtCurrentnote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		TxtCurrentnote.Size = New System.Drawing.Size(569, 185)
		TxtCurrentnote.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.TxtCurrentnote, "Notes: For internal reference")
		txtnote.AcceptsReturn = True
		txtnote.BackColor = System.Drawing.SystemColors.Window
		txtnote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		txtnote.Cursor = System.Windows.Forms.Cursors.IBeam
		txtnote.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtnote.ForeColor = System.Drawing.SystemColors.WindowText
		txtnote.Location = New System.Drawing.Point(8, 32)
		txtnote.MaxLength = 0
		txtnote.Multiline = True
		txtnote.Name = "txtnote"
		txtnote.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtnote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		txtnote.Size = New System.Drawing.Size(569, 185)
		txtnote.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.txtnote, "Notes: For internal reference")
		cmdcancel.BackColor = System.Drawing.SystemColors.Control
		cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
		cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
		cmdcancel.Location = New System.Drawing.Point(127, 462)
		cmdcancel.Name = "cmdcancel"
		cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdcancel.Size = New System.Drawing.Size(89, 33)
		cmdcancel.TabIndex = 3
		cmdcancel.Text = "&Cancel"
		cmdcancel.UseVisualStyleBackColor = False
		cmdattach.BackColor = System.Drawing.SystemColors.Control
		cmdattach.Cursor = System.Windows.Forms.Cursors.Default
		cmdattach.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		cmdattach.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		cmdattach.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdattach.ForeColor = System.Drawing.SystemColors.ControlText
		cmdattach.Location = New System.Drawing.Point(312, 462)
		cmdattach.Name = "cmdattach"
		cmdattach.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdattach.Size = New System.Drawing.Size(121, 33)
		cmdattach.TabIndex = 2
		cmdattach.Text = "&Save and Close"
		cmdattach.UseVisualStyleBackColor = False
		lblCurrentYear.AutoSize = True
		lblCurrentYear.BackColor = System.Drawing.Color.Transparent
		lblCurrentYear.Cursor = System.Windows.Forms.Cursors.Default
		lblCurrentYear.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblCurrentYear.ForeColor = System.Drawing.SystemColors.WindowText
		lblCurrentYear.Location = New System.Drawing.Point(8, 240)
		lblCurrentYear.Name = "lblCurrentYear"
		lblCurrentYear.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblCurrentYear.Size = New System.Drawing.Size(132, 16)
		lblCurrentYear.TabIndex = 5
		lblCurrentYear.Text = "For current year only:"
		lblPermanent.AutoSize = True
		lblPermanent.BackColor = System.Drawing.Color.Transparent
		lblPermanent.Cursor = System.Windows.Forms.Cursors.Default
		lblPermanent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		lblPermanent.ForeColor = System.Drawing.SystemColors.WindowText
		lblPermanent.Location = New System.Drawing.Point(8, 8)
		lblPermanent.Name = "lblPermanent"
		lblPermanent.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblPermanent.Size = New System.Drawing.Size(131, 16)
		lblPermanent.TabIndex = 4
		lblPermanent.Text = "To be carried forward:"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(585, 507)
		Me.Controls.Add(TxtCurrentnote)
		Me.Controls.Add(cmdcancel)
		Me.Controls.Add(cmdattach)
		Me.Controls.Add(txtnote)
		Me.Controls.Add(lblCurrentYear)
		Me.Controls.Add(lblPermanent)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmsaralnote"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Notes"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
