<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdatesettings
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
	Public WithEvents cmdcurupdate As System.Windows.Forms.Button
	Public WithEvents lststatus As WinCheckedListbox
	Public WithEvents lstoption As WinListBox
	Public WithEvents cmddefault As System.Windows.Forms.Button
	Public WithEvents txtinput As System.Windows.Forms.TextBox
	Public WithEvents cmdupdate As System.Windows.Forms.Button
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents msfg1 As AxwingridCAERPV1.Axwingrid
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmdatesettings))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdcurupdate = New System.Windows.Forms.Button
        Me.lststatus = New TelvaNix.WinCheckedListbox
        Me.lstoption = New TelvaNix.WinListBox
        Me.cmddefault = New System.Windows.Forms.Button
        Me.txtinput = New System.Windows.Forms.TextBox
        Me.cmdupdate = New System.Windows.Forms.Button
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.msfg1 = New AxwingridCAERPV1.Axwingrid
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdcurupdate
        '
        Me.cmdcurupdate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcurupdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcurupdate.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcurupdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcurupdate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcurupdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcurupdate.Location = New System.Drawing.Point(344, 275)
        Me.cmdcurupdate.Name = "cmdcurupdate"
        Me.cmdcurupdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcurupdate.Size = New System.Drawing.Size(113, 42)
        Me.cmdcurupdate.TabIndex = 2
        Me.cmdcurupdate.Text = "U&pdate to Current File only"
        Me.cmdcurupdate.UseVisualStyleBackColor = False
        Me.cmdcurupdate.Visible = False
        '
        'lststatus
        '
        Me.lststatus.BackColor = System.Drawing.SystemColors.Window
        Me.lststatus.CheckOnClick = True
        Me.lststatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lststatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lststatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lststatus.Location = New System.Drawing.Point(192, 156)
        Me.lststatus.Name = "lststatus"
        Me.lststatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lststatus.Size = New System.Drawing.Size(81, 4)
        Me.lststatus.TabIndex = 7
        Me.lststatus.Visible = False
        '
        'lstoption
        '
        Me.lstoption.BackColor = System.Drawing.SystemColors.Window
        Me.lstoption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstoption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstoption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstoption.Location = New System.Drawing.Point(192, 178)
        Me.lstoption.Name = "lstoption"
        Me.lstoption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstoption.Size = New System.Drawing.Size(81, 17)
        Me.lstoption.TabIndex = 6
        Me.lstoption.Visible = False
        '
        'cmddefault
        '
        Me.cmddefault.BackColor = System.Drawing.SystemColors.Control
        Me.cmddefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmddefault.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmddefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmddefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmddefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmddefault.Location = New System.Drawing.Point(64, 282)
        Me.cmddefault.Name = "cmddefault"
        Me.cmddefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmddefault.Size = New System.Drawing.Size(81, 31)
        Me.cmddefault.TabIndex = 5
        Me.cmddefault.Text = "&Restore Defaults"
        Me.cmddefault.UseVisualStyleBackColor = False
        Me.cmddefault.Visible = False
        '
        'txtinput
        '
        Me.txtinput.AcceptsReturn = True
        Me.txtinput.BackColor = System.Drawing.SystemColors.Window
        Me.txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtinput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtinput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtinput.Location = New System.Drawing.Point(104, 119)
        Me.txtinput.MaxLength = 0
        Me.txtinput.Name = "txtinput"
        Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinput.Size = New System.Drawing.Size(81, 15)
        Me.txtinput.TabIndex = 4
        Me.txtinput.Visible = False
        '
        'cmdupdate
        '
        Me.cmdupdate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdupdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdupdate.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdupdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdupdate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdupdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdupdate.Location = New System.Drawing.Point(176, 282)
        Me.cmdupdate.Name = "cmdupdate"
        Me.cmdupdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdupdate.Size = New System.Drawing.Size(81, 42)
        Me.cmdupdate.TabIndex = 1
        Me.cmdupdate.Text = "&Update to All Files"
        Me.cmdupdate.UseVisualStyleBackColor = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(288, 282)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(81, 40)
        Me.cmdcancel.TabIndex = 3
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'msfg1
        '
        Me.msfg1.Location = New System.Drawing.Point(24, 32)
        Me.msfg1.Name = "msfg1"
        Me.msfg1.OcxState = CType(resources.GetObject("msfg1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg1.Size = New System.Drawing.Size(401, 249)
        Me.msfg1.TabIndex = 0
        '
        'frmdatesettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(450, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdcurupdate)
        Me.Controls.Add(Me.lststatus)
        Me.Controls.Add(Me.lstoption)
        Me.Controls.Add(Me.cmddefault)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.cmdupdate)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.msfg1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmdatesettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form1"
        CType(Me.msfg1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
