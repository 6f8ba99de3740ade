<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmExcelImport
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtfilepath As System.Windows.Forms.TextBox
    Public WithEvents cmdbrowse As System.Windows.Forms.Button
    Public WithEvents cmdcontinue As System.Windows.Forms.Button
    Public WithEvents cmdcancel As System.Windows.Forms.Button
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Label1 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtfilepath = New System.Windows.Forms.TextBox
        Me.cmdbrowse = New System.Windows.Forms.Button
        Me.cmdcontinue = New System.Windows.Forms.Button
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtfilepath
        '
        Me.txtfilepath.AcceptsReturn = True
        Me.txtfilepath.BackColor = System.Drawing.SystemColors.Window
        Me.txtfilepath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtfilepath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtfilepath.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfilepath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtfilepath.Location = New System.Drawing.Point(31, 48)
        Me.txtfilepath.MaxLength = 0
        Me.txtfilepath.Name = "txtfilepath"
        Me.txtfilepath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtfilepath.Size = New System.Drawing.Size(345, 25)
        Me.txtfilepath.TabIndex = 3
        '
        'cmdbrowse
        '
        Me.cmdbrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdbrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdbrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdbrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdbrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdbrowse.Location = New System.Drawing.Point(376, 48)
        Me.cmdbrowse.Name = "cmdbrowse"
        Me.cmdbrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbrowse.Size = New System.Drawing.Size(32, 25)
        Me.cmdbrowse.TabIndex = 0
        Me.cmdbrowse.Text = "..."
        Me.cmdbrowse.UseVisualStyleBackColor = False
        '
        'cmdcontinue
        '
        Me.cmdcontinue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcontinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcontinue.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcontinue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcontinue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcontinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcontinue.Location = New System.Drawing.Point(139, 96)
        Me.cmdcontinue.Name = "cmdcontinue"
        Me.cmdcontinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcontinue.Size = New System.Drawing.Size(81, 33)
        Me.cmdcontinue.TabIndex = 1
        Me.cmdcontinue.Text = "Continue"
        Me.cmdcontinue.UseVisualStyleBackColor = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(219, 96)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(81, 33)
        Me.cmdcancel.TabIndex = 2
        Me.cmdcancel.Text = "Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(31, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(257, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Please select the Excel file to be imported."
        '
        'frmExcelImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(439, 145)
        Me.Controls.Add(Me.txtfilepath)
        Me.Controls.Add(Me.cmdbrowse)
        Me.Controls.Add(Me.cmdcontinue)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcelImport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Excel Import"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
