<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmskinbook
	Inherits System.Windows.Forms.Form
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents flset As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents cmdapply As System.Windows.Forms.Button
	Public WithEvents _Line2_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line2_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line1_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line1_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents imgright As System.Windows.Forms.PictureBox
	Public WithEvents imgleft As System.Windows.Forms.PictureBox
	Public WithEvents _imgarr_0 As System.Windows.Forms.PictureBox
	Public WithEvents _imgarr_1 As System.Windows.Forms.PictureBox
	Public WithEvents picbook As System.Windows.Forms.Panel
	Public WithEvents Line1 As LineShapeArray
	Public WithEvents Line2 As LineShapeArray
	Public WithEvents imgarr As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmskinbook))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me._Line2_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line2_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line1_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me._Line1_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
		Me.Shape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.flset = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
		Me.cmdcancel = New System.Windows.Forms.Button
		Me.cmdapply = New System.Windows.Forms.Button
		Me.picbook = New System.Windows.Forms.Panel
		Me.imgright = New System.Windows.Forms.PictureBox
		Me.imgleft = New System.Windows.Forms.PictureBox
		Me._imgarr_0 = New System.Windows.Forms.PictureBox
		Me._imgarr_1 = New System.Windows.Forms.PictureBox
		Me.Line1 = New TelvaNix.LineShapeArray(Me.components)
		Me.Line2 = New TelvaNix.LineShapeArray(Me.components)
		Me.imgarr = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
		Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me.picbook.SuspendLayout()
		CType(Me.imgright, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imgleft, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgarr_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgarr_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Line2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imgarr, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line2_1, Me._Line2_0, Me._Line1_1, Me._Line1_0})
		Me.ShapeContainer1.Size = New System.Drawing.Size(150, 150)
		Me.ShapeContainer1.TabIndex = 0
		Me.ShapeContainer1.TabStop = False
		'
		'_Line2_1
		'
		Me._Line2_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line2_1.BorderWidth = 3
		Me.Line2.SetIndex(Me._Line2_1, CType(1, Short))
		Me._Line2_1.Name = "_Line2_1"
		Me._Line2_1.X1 = 0
		Me._Line2_1.X2 = 694
		Me._Line2_1.Y1 = 0
		Me._Line2_1.Y2 = 0
		'
		'_Line2_0
		'
		Me._Line2_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line2_0.BorderWidth = 3
		Me.Line2.SetIndex(Me._Line2_0, CType(0, Short))
		Me._Line2_0.Name = "_Line2_0"
		Me._Line2_0.X1 = 0
		Me._Line2_0.X2 = 694
		Me._Line2_0.Y1 = 414
		Me._Line2_0.Y2 = 414
		'
		'_Line1_1
		'
		Me._Line1_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_1.BorderWidth = 3
		Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
		Me._Line1_1.Name = "_Line1_1"
		Me._Line1_1.X1 = 694
		Me._Line1_1.X2 = 694
		Me._Line1_1.Y1 = 0
		Me._Line1_1.Y2 = 414
		'
		'_Line1_0
		'
		Me._Line1_0.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
		Me._Line1_0.BorderWidth = 3
		Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
		Me._Line1_0.Name = "_Line1_0"
		Me._Line1_0.X1 = 0
		Me._Line1_0.X2 = 0
		Me._Line1_0.Y1 = 0
		Me._Line1_0.Y2 = 414
		'
		'Shape1
		'
		Me.Shape1.BackColor = System.Drawing.SystemColors.Window
		Me.Shape1.BorderColor = System.Drawing.Color.Blue
		Me.Shape1.BorderWidth = 2
		Me.Shape1.FillColor = System.Drawing.Color.Black
		Me.Shape1.Location = New System.Drawing.Point(32, 32)
		Me.Shape1.Name = "Shape1"
		Me.Shape1.Size = New System.Drawing.Size(292, 354)
		'
		'flset
		'
		Me.flset.BackColor = System.Drawing.SystemColors.Window
		Me.flset.Cursor = System.Windows.Forms.Cursors.Default
		Me.flset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.flset.ForeColor = System.Drawing.SystemColors.WindowText
		Me.flset.FormattingEnabled = True
		Me.flset.Location = New System.Drawing.Point(88, 416)
		Me.flset.Name = "flset"
		Me.flset.Pattern = "*.bmp"
		Me.flset.Size = New System.Drawing.Size(121, 46)
		Me.flset.TabIndex = 3
		Me.flset.Visible = False
		'
		'cmdcancel
		'
		Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdcancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdcancel.Location = New System.Drawing.Point(488, 432)
		Me.cmdcancel.Name = "cmdcancel"
		Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdcancel.Size = New System.Drawing.Size(89, 33)
		Me.cmdcancel.TabIndex = 2
		Me.cmdcancel.Text = "&Cancel"
		Me.cmdcancel.UseVisualStyleBackColor = False
		'
		'cmdapply
		'
		Me.cmdapply.BackColor = System.Drawing.SystemColors.Control
		Me.cmdapply.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdapply.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdapply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cmdapply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdapply.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdapply.Location = New System.Drawing.Point(584, 432)
		Me.cmdapply.Name = "cmdapply"
		Me.cmdapply.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdapply.Size = New System.Drawing.Size(102, 33)
		Me.cmdapply.TabIndex = 1
		Me.cmdapply.Text = "&Apply and close"
		Me.cmdapply.UseVisualStyleBackColor = False
		'
		'picbook
		'
		Me.picbook.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.picbook.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.picbook.Controls.Add(Me.imgright)
		Me.picbook.Controls.Add(Me.imgleft)
		Me.picbook.Controls.Add(Me._imgarr_0)
		Me.picbook.Controls.Add(Me._imgarr_1)
		Me.picbook.Controls.Add(Me.ShapeContainer2)
		Me.picbook.Cursor = System.Windows.Forms.Cursors.Default
		Me.picbook.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picbook.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picbook.Location = New System.Drawing.Point(8, 8)
		Me.picbook.Name = "picbook"
		Me.picbook.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picbook.Size = New System.Drawing.Size(697, 417)
		Me.picbook.TabIndex = 0
		Me.picbook.TabStop = True
		'
		'imgright
		'
		Me.imgright.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgright.Location = New System.Drawing.Point(376, 32)
		Me.imgright.Name = "imgright"
		Me.imgright.Size = New System.Drawing.Size(292, 354)
		Me.imgright.TabIndex = 0
		Me.imgright.TabStop = False
		'
		'imgleft
		'
		Me.imgleft.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgleft.Location = New System.Drawing.Point(32, 32)
		Me.imgleft.Name = "imgleft"
		Me.imgleft.Size = New System.Drawing.Size(292, 352)
		Me.imgleft.TabIndex = 1
		Me.imgleft.TabStop = False
		'
		'_imgarr_0
		'
		Me._imgarr_0.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgarr.SetIndex(Me._imgarr_0, CType(0, Short))
		Me._imgarr_0.Location = New System.Drawing.Point(618, 4)
		Me._imgarr_0.Name = "_imgarr_0"
		Me._imgarr_0.Size = New System.Drawing.Size(30, 28)
		Me._imgarr_0.TabIndex = 2
		Me._imgarr_0.TabStop = False
		'
		'_imgarr_1
		'
		Me._imgarr_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgarr.SetIndex(Me._imgarr_1, CType(1, Short))
		Me._imgarr_1.Location = New System.Drawing.Point(648, 4)
		Me._imgarr_1.Name = "_imgarr_1"
		Me._imgarr_1.Size = New System.Drawing.Size(30, 28)
		Me._imgarr_1.TabIndex = 3
		Me._imgarr_1.TabStop = False
		'
		'ShapeContainer2
		'
		Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer2.Name = "ShapeContainer2"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1})
		Me.ShapeContainer2.Size = New System.Drawing.Size(697, 417)
		Me.ShapeContainer2.TabIndex = 4
		Me.ShapeContainer2.TabStop = False
		'
		'frmskinbook
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.ClientSize = New System.Drawing.Size(715, 474)
		Me.Controls.Add(Me.flset)
		Me.Controls.Add(Me.cmdcancel)
		Me.Controls.Add(Me.cmdapply)
		Me.Controls.Add(Me.picbook)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmskinbook"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Select Your Skins..."
		Me.picbook.ResumeLayout(False)
		CType(Me.imgright, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.imgleft, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgarr_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgarr_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Line2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.imgarr, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
End Class
