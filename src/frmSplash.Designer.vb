<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		InitializeComponent()
		IsInitializing = False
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
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Lbl3 As System.Windows.Forms.Label
	Public WithEvents Lbl2 As System.Windows.Forms.Label
	Public WithEvents Lbl1 As System.Windows.Forms.Label
	Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents lblfirsttime As System.Windows.Forms.Label
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Lbl3 = New System.Windows.Forms.Label
        Me.Lbl2 = New System.Windows.Forms.Label
        Me.Lbl1 = New System.Windows.Forms.Label
        Me.lblfirsttime = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(420, 396)
        Me.ShapeContainer1.TabIndex = 4
        Me.ShapeContainer1.TabStop = False
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 0
        Me.Line1.X2 = 420
        Me.Line1.Y1 = 304
        Me.Line1.Y2 = 304
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Lbl3
        '
        Me.Lbl3.AutoSize = True
        Me.Lbl3.BackColor = System.Drawing.Color.Transparent
        Me.Lbl3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lbl3.Location = New System.Drawing.Point(16, 340)
        Me.Lbl3.Name = "Lbl3"
        Me.Lbl3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl3.Size = New System.Drawing.Size(79, 17)
        Me.Lbl3.TabIndex = 3
        Me.Lbl3.Text = "Therefore, "
        Me.Lbl3.Visible = False
        '
        'Lbl2
        '
        Me.Lbl2.AutoSize = True
        Me.Lbl2.BackColor = System.Drawing.Color.Transparent
        Me.Lbl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lbl2.Location = New System.Drawing.Point(327, 340)
        Me.Lbl2.Name = "Lbl2"
        Me.Lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl2.Size = New System.Drawing.Size(95, 17)
        Me.Lbl2.TabIndex = 2
        Me.Lbl2.Text = "Please wait..."
        Me.Lbl2.Visible = False
        '
        'Lbl1
        '
        Me.Lbl1.AutoSize = True
        Me.Lbl1.BackColor = System.Drawing.Color.Transparent
        Me.Lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lbl1.Location = New System.Drawing.Point(16, 313)
        Me.Lbl1.Name = "Lbl1"
        Me.Lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl1.Size = New System.Drawing.Size(373, 17)
        Me.Lbl1.TabIndex = 1
        Me.Lbl1.Text = "Software is being opened for the first time after updation."
        Me.Lbl1.Visible = False
        '
        'lblfirsttime
        '
        Me.lblfirsttime.BackColor = System.Drawing.Color.Transparent
        Me.lblfirsttime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfirsttime.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfirsttime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblfirsttime.Location = New System.Drawing.Point(-1, 304)
        Me.lblfirsttime.Name = "lblfirsttime"
        Me.lblfirsttime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfirsttime.Size = New System.Drawing.Size(425, 97)
        Me.lblfirsttime.TabIndex = 0
        Me.lblfirsttime.Text = "                                                                                " & _
            "                                                    Welrezo CA ERP is being op" & _
            "ened. Please wait ...."
        '
        'frmSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(420, 396)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lbl3)
        Me.Controls.Add(Me.Lbl2)
        Me.Controls.Add(Me.Lbl1)
        Me.Controls.Add(Me.lblfirsttime)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(14, 91)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplash"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
