<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFind
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdFind As System.Windows.Forms.Button
    Public WithEvents cmdclose As System.Windows.Forms.Button
    Public WithEvents cmdReplace As System.Windows.Forms.Button
    Public WithEvents cmdReplaceAll As System.Windows.Forms.Button
    Public WithEvents cmbSearch As System.Windows.Forms.ComboBox
    Public WithEvents chkMatch As System.Windows.Forms.CheckBox
    Public WithEvents chkCell As System.Windows.Forms.CheckBox
    Public WithEvents txtFind As System.Windows.Forms.TextBox
    Public WithEvents txtReplace As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Labelreplace As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdFind = New System.Windows.Forms.Button()
        Me.cmdclose = New System.Windows.Forms.Button()
        Me.cmdReplace = New System.Windows.Forms.Button()
        Me.cmdReplaceAll = New System.Windows.Forms.Button()
        Me.cmbSearch = New System.Windows.Forms.ComboBox()
        Me.chkMatch = New System.Windows.Forms.CheckBox()
        Me.chkCell = New System.Windows.Forms.CheckBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Labelreplace = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdFind
        '
        Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFind.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdFind.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFind.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFind.Location = New System.Drawing.Point(337, 21)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFind.Size = New System.Drawing.Size(83, 23)
        Me.cmdFind.TabIndex = 6
        Me.cmdFind.Text = "&Find Next"
        Me.cmdFind.UseCompatibleTextRendering = True
        Me.cmdFind.UseVisualStyleBackColor = False
        '
        'cmdclose
        '
        Me.cmdclose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdclose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdclose.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdclose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdclose.Location = New System.Drawing.Point(337, 47)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdclose.Size = New System.Drawing.Size(83, 23)
        Me.cmdclose.TabIndex = 7
        Me.cmdclose.Text = "Close"
        Me.cmdclose.UseVisualStyleBackColor = False
        '
        'cmdReplace
        '
        Me.cmdReplace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReplace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReplace.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdReplace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdReplace.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReplace.Location = New System.Drawing.Point(337, 74)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReplace.Size = New System.Drawing.Size(83, 23)
        Me.cmdReplace.TabIndex = 6
        Me.cmdReplace.Text = "&Replace ..."
        Me.cmdReplace.UseVisualStyleBackColor = False
        Me.cmdReplace.Visible = False
        '
        'cmdReplaceAll
        '
        Me.cmdReplaceAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReplaceAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReplaceAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdReplaceAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdReplaceAll.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReplaceAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReplaceAll.Location = New System.Drawing.Point(337, 100)
        Me.cmdReplaceAll.Name = "cmdReplaceAll"
        Me.cmdReplaceAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReplaceAll.Size = New System.Drawing.Size(83, 23)
        Me.cmdReplaceAll.TabIndex = 5
        Me.cmdReplaceAll.Text = "Replace All"
        Me.cmdReplaceAll.UseVisualStyleBackColor = False
        Me.cmdReplaceAll.Visible = False
        '
        'cmbSearch
        '
        Me.cmbSearch.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearch.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSearch.Location = New System.Drawing.Point(55, 91)
        Me.cmbSearch.Name = "cmbSearch"
        Me.cmbSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSearch.Size = New System.Drawing.Size(104, 23)
        Me.cmbSearch.TabIndex = 8
        '
        'chkMatch
        '
        Me.chkMatch.BackColor = System.Drawing.SystemColors.Control
        Me.chkMatch.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMatch.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMatch.Location = New System.Drawing.Point(174, 93)
        Me.chkMatch.Name = "chkMatch"
        Me.chkMatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMatch.Size = New System.Drawing.Size(96, 16)
        Me.chkMatch.TabIndex = 3
        Me.chkMatch.Text = "Match &case"
        Me.chkMatch.UseVisualStyleBackColor = False
        '
        'chkCell
        '
        Me.chkCell.BackColor = System.Drawing.SystemColors.Control
        Me.chkCell.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCell.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCell.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCell.Location = New System.Drawing.Point(174, 113)
        Me.chkCell.Name = "chkCell"
        Me.chkCell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCell.Size = New System.Drawing.Size(151, 16)
        Me.chkCell.TabIndex = 2
        Me.chkCell.Text = "Match en&tire cell"
        Me.chkCell.UseVisualStyleBackColor = False
        Me.chkCell.Visible = False
        '
        'txtFind
        '
        Me.txtFind.AcceptsReturn = True
        Me.txtFind.BackColor = System.Drawing.SystemColors.Window
        Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFind.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFind.Location = New System.Drawing.Point(8, 21)
        Me.txtFind.MaxLength = 0
        Me.txtFind.Name = "txtFind"
        Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFind.Size = New System.Drawing.Size(316, 21)
        Me.txtFind.TabIndex = 1
        '
        'txtReplace
        '
        Me.txtReplace.AcceptsReturn = True
        Me.txtReplace.BackColor = System.Drawing.SystemColors.Window
        Me.txtReplace.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReplace.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReplace.Location = New System.Drawing.Point(8, 66)
        Me.txtReplace.MaxLength = 0
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReplace.Size = New System.Drawing.Size(316, 21)
        Me.txtReplace.TabIndex = 11
        Me.txtReplace.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(60, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Fi&nd what"
        '
        'Labelreplace
        '
        Me.Labelreplace.AutoSize = True
        Me.Labelreplace.BackColor = System.Drawing.SystemColors.Control
        Me.Labelreplace.Cursor = System.Windows.Forms.Cursors.Default
        Me.Labelreplace.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Labelreplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Labelreplace.Location = New System.Drawing.Point(8, 45)
        Me.Labelreplace.Name = "Labelreplace"
        Me.Labelreplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelreplace.Size = New System.Drawing.Size(78, 15)
        Me.Labelreplace.TabIndex = 10
        Me.Labelreplace.Text = "R&eplace with"
        Me.Labelreplace.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(52, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "&Search :"
        '
        'FrmFind
        '
        Me.AcceptButton = Me.cmdFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdclose
        Me.ClientSize = New System.Drawing.Size(426, 134)
        Me.Controls.Add(Me.cmdFind)
        Me.Controls.Add(Me.cmdclose)
        Me.Controls.Add(Me.cmdReplace)
        Me.Controls.Add(Me.cmdReplaceAll)
        Me.Controls.Add(Me.cmbSearch)
        Me.Controls.Add(Me.chkMatch)
        Me.Controls.Add(Me.chkCell)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.txtReplace)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Labelreplace)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFind"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
