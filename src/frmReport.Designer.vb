<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmReport
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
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
	Public WithEvents PicEcomp As System.Windows.Forms.PictureBox
	Public WithEvents _pbar_frm1_1 As System.Windows.Forms.ProgressBar
	Public WithEvents _pbar_frm1_0 As System.Windows.Forms.ProgressBar
	Public WithEvents _pbar_frm1_2 As System.Windows.Forms.ProgressBar
	Public WithEvents lblecomp As System.Windows.Forms.Label
	Public WithEvents lblpercent As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents _Label2_3 As System.Windows.Forms.Label
	Public WithEvents _Lines_6 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Lines_11 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Lines_5 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Lines_10 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents fraform1 As System.Windows.Forms.Panel
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Line4 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line3 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line2 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Label2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Lines As LineShapeArray
	Public WithEvents pbar_frm1 As Microsoft.VisualBasic.Compatibility.VB6.ProgressBarArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me._Lines_6 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me._Lines_11 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me._Lines_5 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me._Lines_10 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.fraform1 = New System.Windows.Forms.Panel()
        Me.PicEcomp = New System.Windows.Forms.PictureBox()
        Me._pbar_frm1_1 = New System.Windows.Forms.ProgressBar()
        Me._pbar_frm1_0 = New System.Windows.Forms.ProgressBar()
        Me._pbar_frm1_2 = New System.Windows.Forms.ProgressBar()
        Me.lblecomp = New System.Windows.Forms.Label()
        Me.lblpercent = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._Label2_3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Lines = New LineShapeArray(Me.components)
        Me.pbar_frm1 = New Microsoft.VisualBasic.Compatibility.VB6.ProgressBarArray(Me.components)
        Me.fraform1.SuspendLayout()
        CType(Me.PicEcomp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbar_frm1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Lines_6, Me._Lines_11, Me._Lines_5, Me._Lines_10})
        Me.ShapeContainer2.Size = New System.Drawing.Size(474, 200)
        Me.ShapeContainer2.TabIndex = 11
        Me.ShapeContainer2.TabStop = False
        '
        '_Lines_6
        '
        Me._Lines_6.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Lines.SetIndex(Me._Lines_6, CType(6, Short))
        Me._Lines_6.Name = "_Lines_6"
        Me._Lines_6.X1 = 472
        Me._Lines_6.X2 = 472
        Me._Lines_6.Y1 = 0
        Me._Lines_6.Y2 = 200
        '
        '_Lines_11
        '
        Me._Lines_11.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Lines.SetIndex(Me._Lines_11, CType(11, Short))
        Me._Lines_11.Name = "_Lines_11"
        Me._Lines_11.X1 = 0
        Me._Lines_11.X2 = 474
        Me._Lines_11.Y1 = 199
        Me._Lines_11.Y2 = 199
        '
        '_Lines_5
        '
        Me._Lines_5.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Lines.SetIndex(Me._Lines_5, CType(5, Short))
        Me._Lines_5.Name = "_Lines_5"
        Me._Lines_5.X1 = 0
        Me._Lines_5.X2 = 0
        Me._Lines_5.Y1 = 0
        Me._Lines_5.Y2 = 200
        '
        '_Lines_10
        '
        Me._Lines_10.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Lines.SetIndex(Me._Lines_10, CType(10, Short))
        Me._Lines_10.Name = "_Lines_10"
        Me._Lines_10.X1 = 0
        Me._Lines_10.X2 = 474
        Me._Lines_10.Y1 = 0
        Me._Lines_10.Y2 = 0
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line4, Me.Line3, Me.Line2, Me.Line1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(474, 200)
        Me.ShapeContainer1.TabIndex = 2
        Me.ShapeContainer1.TabStop = False
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 0
        Me.Line4.X2 = 264
        Me.Line4.Y1 = 40
        Me.Line4.Y2 = 40
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Line3.Name = "Line3"
        Me.Line3.X1 = 264
        Me.Line3.X2 = 264
        Me.Line3.Y1 = 0
        Me.Line3.Y2 = 40
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Line2.Name = "Line2"
        Me.Line2.X1 = 264
        Me.Line2.X2 = 0
        Me.Line2.Y1 = 0
        Me.Line2.Y2 = 0
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 0
        Me.Line1.X2 = 0
        Me.Line1.Y1 = 0
        Me.Line1.Y2 = 40
        '
        'fraform1
        '
        Me.fraform1.BackColor = System.Drawing.SystemColors.Window
        Me.fraform1.Controls.Add(Me.PicEcomp)
        Me.fraform1.Controls.Add(Me._pbar_frm1_1)
        Me.fraform1.Controls.Add(Me._pbar_frm1_0)
        Me.fraform1.Controls.Add(Me._pbar_frm1_2)
        Me.fraform1.Controls.Add(Me.lblecomp)
        Me.fraform1.Controls.Add(Me.lblpercent)
        Me.fraform1.Controls.Add(Me.Label6)
        Me.fraform1.Controls.Add(Me._Label2_3)
        Me.fraform1.Controls.Add(Me.Label7)
        Me.fraform1.Controls.Add(Me.ShapeContainer2)
        Me.fraform1.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraform1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraform1.ForeColor = System.Drawing.SystemColors.Window
        Me.fraform1.Location = New System.Drawing.Point(0, 0)
        Me.fraform1.Name = "fraform1"
        Me.fraform1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraform1.Size = New System.Drawing.Size(474, 200)
        Me.fraform1.TabIndex = 1
        Me.fraform1.Visible = False
        '
        'PicEcomp
        '
        Me.PicEcomp.BackColor = System.Drawing.SystemColors.Window
        Me.PicEcomp.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicEcomp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicEcomp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicEcomp.Location = New System.Drawing.Point(34, 157)
        Me.PicEcomp.Name = "PicEcomp"
        Me.PicEcomp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicEcomp.Size = New System.Drawing.Size(17, 16)
        Me.PicEcomp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicEcomp.TabIndex = 9
        Me.PicEcomp.TabStop = False
        Me.PicEcomp.Visible = False
        '
        '_pbar_frm1_1
        '
        Me._pbar_frm1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._pbar_frm1_1.BackColor = System.Drawing.SystemColors.Control
        Me.pbar_frm1.SetIndex(Me._pbar_frm1_1, CType(1, Short))
        Me._pbar_frm1_1.Location = New System.Drawing.Point(10, 128)
        Me._pbar_frm1_1.Name = "_pbar_frm1_1"
        Me._pbar_frm1_1.Size = New System.Drawing.Size(457, 17)
        Me._pbar_frm1_1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me._pbar_frm1_1.TabIndex = 2
        '
        '_pbar_frm1_0
        '
        Me._pbar_frm1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._pbar_frm1_0.BackColor = System.Drawing.SystemColors.Control
        Me.pbar_frm1.SetIndex(Me._pbar_frm1_0, CType(0, Short))
        Me._pbar_frm1_0.Location = New System.Drawing.Point(10, 56)
        Me._pbar_frm1_0.Name = "_pbar_frm1_0"
        Me._pbar_frm1_0.Size = New System.Drawing.Size(457, 34)
        Me._pbar_frm1_0.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me._pbar_frm1_0.TabIndex = 3
        '
        '_pbar_frm1_2
        '
        Me._pbar_frm1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pbar_frm1.SetIndex(Me._pbar_frm1_2, CType(2, Short))
        Me._pbar_frm1_2.Location = New System.Drawing.Point(8, 168)
        Me._pbar_frm1_2.Name = "_pbar_frm1_2"
        Me._pbar_frm1_2.Size = New System.Drawing.Size(457, 25)
        Me._pbar_frm1_2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me._pbar_frm1_2.TabIndex = 4
        Me._pbar_frm1_2.Visible = False
        '
        'lblecomp
        '
        Me.lblecomp.AutoSize = True
        Me.lblecomp.BackColor = System.Drawing.Color.Transparent
        Me.lblecomp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblecomp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblecomp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblecomp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblecomp.Location = New System.Drawing.Point(67, 157)
        Me.lblecomp.Name = "lblecomp"
        Me.lblecomp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblecomp.Size = New System.Drawing.Size(383, 17)
        Me.lblecomp.TabIndex = 10
        Me.lblecomp.Text = "Paper return cannot be filed. e-Return is mandatory ( See Rule 12)."
        Me.lblecomp.Visible = False
        '
        'lblpercent
        '
        Me.lblpercent.BackColor = System.Drawing.Color.Transparent
        Me.lblpercent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblpercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpercent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblpercent.Location = New System.Drawing.Point(433, 34)
        Me.lblpercent.Name = "lblpercent"
        Me.lblpercent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblpercent.Size = New System.Drawing.Size(39, 20)
        Me.lblpercent.TabIndex = 8
        Me.lblpercent.Text = "0%"
        Me.lblpercent.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(245, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Please Wait Form1 generating process going on...."
        '
        '_Label2_3
        '
        Me._Label2_3.AutoSize = True
        Me._Label2_3.BackColor = System.Drawing.Color.Transparent
        Me._Label2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.SetIndex(Me._Label2_3, CType(3, Short))
        Me._Label2_3.Location = New System.Drawing.Point(168, 33)
        Me._Label2_3.Name = "_Label2_3"
        Me._Label2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_3.Size = New System.Drawing.Size(147, 13)
        Me._Label2_3.TabIndex = 6
        Me._Label2_3.Text = "Press Esc to stop the process"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(10, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(128, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "It may take 1 to 2 minutes"
        Me.Label7.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 8)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(249, 25)
        Me.ProgressBar1.TabIndex = 0
        '
        'frmReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(474, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraform1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(7, -12)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Statement of Income"
        Me.fraform1.ResumeLayout(False)
        Me.fraform1.PerformLayout()
        CType(Me.PicEcomp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbar_frm1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
