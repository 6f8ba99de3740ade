<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserlist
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
	Public WithEvents txtedit As System.Windows.Forms.TextBox
	Public WithEvents cmdclose As System.Windows.Forms.Button
	Public WithEvents _Line2_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents imgcancel As System.Windows.Forms.PictureBox
	Public WithEvents Line4 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line3 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents imgsave As System.Windows.Forms.PictureBox
	Public WithEvents fraedit As System.Windows.Forms.Panel
	Public WithEvents cmdok As System.Windows.Forms.Button
	Public WithEvents cmdedit As System.Windows.Forms.Button
	Public WithEvents cmddelete As System.Windows.Forms.Button
	Public WithEvents msfglist As AxwingridCAERPV1.Axwingrid
	Public WithEvents Line2 As LineShapeArray
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserlist))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Line2_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.fraedit = New System.Windows.Forms.Panel
        Me.txtedit = New System.Windows.Forms.TextBox
        Me.cmdclose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.imgcancel = New System.Windows.Forms.PictureBox
        Me.imgsave = New System.Windows.Forms.PictureBox
        Me.cmdok = New System.Windows.Forms.Button
        Me.cmdedit = New System.Windows.Forms.Button
        Me.cmddelete = New System.Windows.Forms.Button
        Me.msfglist = New AxwingridCAERPV1.Axwingrid
        Me.Line2 = New LineShapeArray(Me.components)
        Me.fraedit.SuspendLayout()
        CType(Me.imgcancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgsave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfglist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line2_1, Me.Line4, Me.Line3, Me.Line1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(577, 83)
        Me.ShapeContainer1.TabIndex = 10
        Me.ShapeContainer1.TabStop = False
        '
        '_Line2_1
        '
        Me._Line2_1.BorderColor = System.Drawing.SystemColors.Window
        Me.Line2.SetIndex(Me._Line2_1, CType(1, Short))
        Me._Line2_1.Name = "_Line2_1"
        Me._Line2_1.X1 = 576
        Me._Line2_1.X2 = 0
        Me._Line2_1.Y1 = 0
        Me._Line2_1.Y2 = 0
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 576
        Me.Line4.X2 = 576
        Me.Line4.Y1 = 0
        Me.Line4.Y2 = 88
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.Line3.Name = "Line3"
        Me.Line3.X1 = 576
        Me.Line3.X2 = 0
        Me.Line3.Y1 = 88
        Me.Line3.Y2 = 88
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.Window
        Me.Line1.BorderWidth = 3
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 0
        Me.Line1.X2 = 0
        Me.Line1.Y1 = 0
        Me.Line1.Y2 = 88
        '
        'fraedit
        '
        Me.fraedit.BackColor = System.Drawing.SystemColors.Control
        Me.fraedit.Controls.Add(Me.txtedit)
        Me.fraedit.Controls.Add(Me.cmdclose)
        Me.fraedit.Controls.Add(Me.Label1)
        Me.fraedit.Controls.Add(Me.imgcancel)
        Me.fraedit.Controls.Add(Me.imgsave)
        Me.fraedit.Controls.Add(Me.ShapeContainer1)
        Me.fraedit.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraedit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraedit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraedit.Location = New System.Drawing.Point(8, 52)
        Me.fraedit.Name = "fraedit"
        Me.fraedit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraedit.Size = New System.Drawing.Size(577, 83)
        Me.fraedit.TabIndex = 4
        Me.fraedit.Visible = False
        '
        'txtedit
        '
        Me.txtedit.AcceptsReturn = True
        Me.txtedit.BackColor = System.Drawing.SystemColors.Window
        Me.txtedit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtedit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtedit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtedit.Location = New System.Drawing.Point(8, 22)
        Me.txtedit.MaxLength = 249
        Me.txtedit.Name = "txtedit"
        Me.txtedit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtedit.Size = New System.Drawing.Size(561, 26)
        Me.txtedit.TabIndex = 5
        '
        'cmdclose
        '
        Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdclose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdclose.Location = New System.Drawing.Point(557, 2)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdclose.Size = New System.Drawing.Size(17, 15)
        Me.cmdclose.TabIndex = 7
        Me.cmdclose.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(1, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(574, 16)
        Me.Label1.TabIndex = 6
        '
        'imgcancel
        '
        Me.imgcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgcancel.Location = New System.Drawing.Point(328, 41)
        Me.imgcancel.Name = "imgcancel"
        Me.imgcancel.Size = New System.Drawing.Size(48, 45)
        Me.imgcancel.TabIndex = 8
        Me.imgcancel.TabStop = False
        '
        'imgsave
        '
        Me.imgsave.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgsave.Location = New System.Drawing.Point(240, 41)
        Me.imgsave.Name = "imgsave"
        Me.imgsave.Size = New System.Drawing.Size(48, 45)
        Me.imgsave.TabIndex = 9
        Me.imgsave.TabStop = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(368, 304)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(81, 23)
        Me.cmdok.TabIndex = 3
        Me.cmdok.Text = "&OK"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'cmdedit
        '
        Me.cmdedit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdedit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdedit.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdedit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdedit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdedit.Location = New System.Drawing.Point(264, 304)
        Me.cmdedit.Name = "cmdedit"
        Me.cmdedit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdedit.Size = New System.Drawing.Size(81, 23)
        Me.cmdedit.TabIndex = 2
        Me.cmdedit.Text = "&Edit"
        Me.cmdedit.UseVisualStyleBackColor = False
        '
        'cmddelete
        '
        Me.cmddelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmddelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmddelete.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmddelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmddelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmddelete.Location = New System.Drawing.Point(152, 304)
        Me.cmddelete.Name = "cmddelete"
        Me.cmddelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmddelete.Size = New System.Drawing.Size(89, 23)
        Me.cmddelete.TabIndex = 1
        Me.cmddelete.Text = "&Delete"
        Me.cmddelete.UseVisualStyleBackColor = False
        '
        'msfglist
        '
        Me.msfglist.Location = New System.Drawing.Point(0, 0)
        Me.msfglist.Name = "msfglist"
        Me.msfglist.OcxState = CType(resources.GetObject("msfglist.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfglist.Size = New System.Drawing.Size(633, 297)
        Me.msfglist.TabIndex = 0
        '
        'frmUserlist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(634, 342)
        Me.Controls.Add(Me.fraedit)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.cmdedit)
        Me.Controls.Add(Me.cmddelete)
        Me.Controls.Add(Me.msfglist)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserlist"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Generated List"
        Me.fraedit.ResumeLayout(False)
        Me.fraedit.PerformLayout()
        CType(Me.imgcancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgsave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfglist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
