<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTip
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
	Public WithEvents cmdsample As System.Windows.Forms.Button
    Public WithEvents cmduserguide As System.Windows.Forms.Button
    Public WithEvents Lblsample As System.Windows.Forms.Label
    Public WithEvents lblname As System.Windows.Forms.Label
    Public WithEvents Lblbasic As System.Windows.Forms.Label
    Public WithEvents lbluser As System.Windows.Forms.Label
    Public WithEvents frabase As System.Windows.Forms.GroupBox
    Public WithEvents chkLoadTipsAtStartup As System.Windows.Forms.CheckBox
    Public WithEvents cmdok As System.Windows.Forms.Button
    Public WithEvents _Line2_3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line2_2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line2_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line2_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents Line2 As LineShapeArray
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me._Line2_3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line2_2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line2_1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._Line2_0 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.frabase = New System.Windows.Forms.GroupBox
        Me.cmdsample = New System.Windows.Forms.Button
        Me.cmduserguide = New System.Windows.Forms.Button
        Me.Lblsample = New System.Windows.Forms.Label
        Me.lblname = New System.Windows.Forms.Label
        Me.Lblbasic = New System.Windows.Forms.Label
        Me.lbluser = New System.Windows.Forms.Label
        Me.chkLoadTipsAtStartup = New System.Windows.Forms.CheckBox
        Me.cmdok = New System.Windows.Forms.Button
        Me.Line2 = New LineShapeArray(components)
        Me.frabase.SuspendLayout()
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line2_3, Me._Line2_2, Me._Line2_1, Me._Line2_0})
        Me.ShapeContainer1.Size = New System.Drawing.Size(634, 490)
        Me.ShapeContainer1.TabIndex = 3
        Me.ShapeContainer1.TabStop = False
        '
        '_Line2_3
        '
        Me._Line2_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line2_3.BorderWidth = 2
        Me.Line2.SetIndex(Me._Line2_3, CType(3, Short))
        Me._Line2_3.Name = "_Line2_3"
        Me._Line2_3.X1 = 632
        Me._Line2_3.X2 = 632
        Me._Line2_3.Y1 = 0
        Me._Line2_3.Y2 = 488
        '
        '_Line2_2
        '
        Me._Line2_2.BorderColor = System.Drawing.Color.White
        Me._Line2_2.BorderWidth = 2
        Me.Line2.SetIndex(Me._Line2_2, CType(2, Short))
        Me._Line2_2.Name = "_Line2_2"
        Me._Line2_2.X1 = 0
        Me._Line2_2.X2 = 0
        Me._Line2_2.Y1 = 0
        Me._Line2_2.Y2 = 488
        '
        '_Line2_1
        '
        Me._Line2_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._Line2_1.BorderWidth = 2
        Me.Line2.SetIndex(Me._Line2_1, CType(1, Short))
        Me._Line2_1.Name = "_Line2_1"
        Me._Line2_1.X1 = 0
        Me._Line2_1.X2 = 632
        Me._Line2_1.Y1 = 488
        Me._Line2_1.Y2 = 488
        '
        '_Line2_0
        '
        Me._Line2_0.BorderColor = System.Drawing.Color.White
        Me._Line2_0.BorderWidth = 2
        Me.Line2.SetIndex(Me._Line2_0, CType(0, Short))
        Me._Line2_0.Name = "_Line2_0"
        Me._Line2_0.X1 = 0
        Me._Line2_0.X2 = 632
        Me._Line2_0.Y1 = 0
        Me._Line2_0.Y2 = 0
        '
        'frabase
        '
        Me.frabase.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.frabase.Controls.Add(Me.cmdsample)
        Me.frabase.Controls.Add(Me.cmduserguide)
        Me.frabase.Controls.Add(Me.Lblsample)
        Me.frabase.Controls.Add(Me.lblname)
        Me.frabase.Controls.Add(Me.Lblbasic)
        Me.frabase.Controls.Add(Me.lbluser)
        Me.frabase.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frabase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.frabase.Location = New System.Drawing.Point(16, 8)
        Me.frabase.Name = "frabase"
        Me.frabase.Padding = New System.Windows.Forms.Padding(0)
        Me.frabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frabase.Size = New System.Drawing.Size(601, 425)
        Me.frabase.TabIndex = 2
        Me.frabase.TabStop = False
        '
        'cmdsample
        '
        Me.cmdsample.BackColor = System.Drawing.SystemColors.Control
        Me.cmdsample.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdsample.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdsample.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdsample.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdsample.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdsample.Location = New System.Drawing.Point(488, 208)
        Me.cmdsample.Name = "cmdsample"
        Me.cmdsample.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdsample.Size = New System.Drawing.Size(81, 33)
        Me.cmdsample.TabIndex = 8
        Me.cmdsample.Text = "&Samples"
        Me.cmdsample.UseVisualStyleBackColor = False
        '
        'cmduserguide
        '
        Me.cmduserguide.BackColor = System.Drawing.SystemColors.Control
        Me.cmduserguide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmduserguide.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmduserguide.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmduserguide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmduserguide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmduserguide.Location = New System.Drawing.Point(488, 144)
        Me.cmduserguide.Name = "cmduserguide"
        Me.cmduserguide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmduserguide.Size = New System.Drawing.Size(81, 33)
        Me.cmduserguide.TabIndex = 4
        Me.cmduserguide.Text = "&User Guide"
        Me.cmduserguide.UseVisualStyleBackColor = False
        '
        'Lblsample
        '
        Me.Lblsample.BackColor = System.Drawing.SystemColors.Control
        Me.Lblsample.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblsample.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Lblsample.Location = New System.Drawing.Point(32, 208)
        Me.Lblsample.Name = "Lblsample"
        Me.Lblsample.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblsample.Size = New System.Drawing.Size(441, 57)
        Me.Lblsample.TabIndex = 7
        Me.Lblsample.Text = "To see sample computations, go to  HELP -> 'Other Help Items' menu and click  'S" & _
            "ample Data'  or click here."
        '
        'lblname
        '
        Me.lblname.BackColor = System.Drawing.SystemColors.Control
        Me.lblname.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblname.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblname.Location = New System.Drawing.Point(176, 16)
        Me.lblname.Name = "lblname"
        Me.lblname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblname.Size = New System.Drawing.Size(249, 33)
        Me.lblname.TabIndex = 6
        Me.lblname.Text = "Welrezo CA-ERP"
        '
        'Lblbasic
        '
        Me.Lblbasic.BackColor = System.Drawing.SystemColors.Control
        Me.Lblbasic.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblbasic.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblbasic.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Lblbasic.Location = New System.Drawing.Point(24, 64)
        Me.Lblbasic.Name = "Lblbasic"
        Me.Lblbasic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblbasic.Size = New System.Drawing.Size(553, 73)
        Me.Lblbasic.TabIndex = 5
        Me.Lblbasic.Text = "Welrezo CA-ERP is an easy,  quick and flexible tax computation program.  The prog" & _
            "ram calculates Tax and generates computation statement and filled return forms."
        '
        'lbluser
        '
        Me.lbluser.BackColor = System.Drawing.SystemColors.Control
        Me.lbluser.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbluser.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbluser.Location = New System.Drawing.Point(32, 136)
        Me.lbluser.Name = "lbluser"
        Me.lbluser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbluser.Size = New System.Drawing.Size(425, 65)
        Me.lbluser.TabIndex = 3
        Me.lbluser.Text = "To know how to use 'Welrezo CA-ERP' you can see  User Guide by clicking  USER GUID" & _
            "E  in  HELP  menu or clicking here."
        '
        'chkLoadTipsAtStartup
        '
        Me.chkLoadTipsAtStartup.BackColor = System.Drawing.SystemColors.Control
        Me.chkLoadTipsAtStartup.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLoadTipsAtStartup.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoadTipsAtStartup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLoadTipsAtStartup.Location = New System.Drawing.Point(24, 448)
        Me.chkLoadTipsAtStartup.Name = "chkLoadTipsAtStartup"
        Me.chkLoadTipsAtStartup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLoadTipsAtStartup.Size = New System.Drawing.Size(193, 21)
        Me.chkLoadTipsAtStartup.TabIndex = 1
        Me.chkLoadTipsAtStartup.Text = "&Don't show this page  again"
        Me.chkLoadTipsAtStartup.UseVisualStyleBackColor = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(512, 440)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(81, 33)
        Me.cmdok.TabIndex = 0
        Me.cmdok.Text = "OK"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'frmTip
        '
        Me.AcceptButton = Me.cmdok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.CancelButton = Me.cmdok
        Me.ClientSize = New System.Drawing.Size(634, 490)
        Me.Controls.Add(Me.frabase)
        Me.Controls.Add(Me.chkLoadTipsAtStartup)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.Highlight
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HelpButton = True
        Me.Location = New System.Drawing.Point(154, 137)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTip"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "&H80000001&"
        Me.frabase.ResumeLayout(False)
        CType(Me.Line2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
