<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBill
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents cmdback As System.Windows.Forms.Button
    Public WithEvents Picbox As System.Windows.Forms.PictureBox
    Public WithEvents txtinput As System.Windows.Forms.TextBox
    Public WithEvents cmdreceipt As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents cmddelete As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cmdCancelbill As System.Windows.Forms.Button
    Public WithEvents cmdXportToXl As System.Windows.Forms.Button
    Public WithEvents MSFGViewbill As AxwingridCAERPV1.Axwingrid
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBill))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdback = New System.Windows.Forms.Button
        Me.cmdreceipt = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmddelete = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.cmdCancelbill = New System.Windows.Forms.Button
        Me.cmdXportToXl = New System.Windows.Forms.Button
        Me.Picbox = New System.Windows.Forms.PictureBox
        Me.txtinput = New System.Windows.Forms.TextBox
        Me.MSFGViewbill = New AxwingridCAERPV1.Axwingrid
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.Picbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSFGViewbill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdback
        '
        Me.cmdback.BackColor = System.Drawing.SystemColors.Control
        Me.cmdback.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdback.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdback.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdback.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdback.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdback.Location = New System.Drawing.Point(400, 456)
        Me.cmdback.Name = "cmdback"
        Me.cmdback.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdback.Size = New System.Drawing.Size(120, 25)
        Me.cmdback.TabIndex = 11
        Me.cmdback.Text = "&Show Bills Details"
        Me.ToolTip1.SetToolTip(Me.cmdback, "Show Bills Details")
        Me.cmdback.UseVisualStyleBackColor = False
        Me.cmdback.Visible = False
        '
        'cmdreceipt
        '
        Me.cmdreceipt.BackColor = System.Drawing.SystemColors.Control
        Me.cmdreceipt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdreceipt.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdreceipt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdreceipt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdreceipt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdreceipt.Location = New System.Drawing.Point(368, 456)
        Me.cmdreceipt.Name = "cmdreceipt"
        Me.cmdreceipt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdreceipt.Size = New System.Drawing.Size(100, 25)
        Me.cmdreceipt.TabIndex = 8
        Me.cmdreceipt.Text = "Enter &Receipts"
        Me.ToolTip1.SetToolTip(Me.cmdreceipt, "Enter Receipts Details")
        Me.cmdreceipt.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(608, 457)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(67, 25)
        Me.cmdExit.TabIndex = 6
        Me.cmdExit.Text = "E&xit"
        Me.ToolTip1.SetToolTip(Me.cmdExit, "Close This Window")
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'cmddelete
        '
        Me.cmddelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmddelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmddelete.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmddelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmddelete.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmddelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmddelete.Location = New System.Drawing.Point(129, 457)
        Me.cmddelete.Name = "cmddelete"
        Me.cmddelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmddelete.Size = New System.Drawing.Size(54, 25)
        Me.cmddelete.TabIndex = 2
        Me.cmddelete.Text = "&Delete"
        Me.ToolTip1.SetToolTip(Me.cmddelete, "Delete Bill")
        Me.cmddelete.UseVisualStyleBackColor = False
        '
        'cmdPrint
        '
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPrint.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Location = New System.Drawing.Point(272, 457)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(54, 25)
        Me.cmdPrint.TabIndex = 4
        Me.cmdPrint.Text = "&Print"
        Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print Bill")
        Me.cmdPrint.UseVisualStyleBackColor = False
        '
        'cmdOpen
        '
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(61, 457)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(54, 25)
        Me.cmdOpen.TabIndex = 1
        Me.cmdOpen.Text = "&Open"
        Me.ToolTip1.SetToolTip(Me.cmdOpen, "Open Bill")
        Me.cmdOpen.UseVisualStyleBackColor = False
        '
        'cmdCancelbill
        '
        Me.cmdCancelbill.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelbill.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelbill.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdCancelbill.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelbill.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelbill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelbill.Location = New System.Drawing.Point(204, 457)
        Me.cmdCancelbill.Name = "cmdCancelbill"
        Me.cmdCancelbill.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelbill.Size = New System.Drawing.Size(54, 25)
        Me.cmdCancelbill.TabIndex = 3
        Me.cmdCancelbill.Text = "&Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancelbill, "Cancel Bill")
        Me.cmdCancelbill.UseVisualStyleBackColor = False
        '
        'cmdXportToXl
        '
        Me.cmdXportToXl.BackColor = System.Drawing.SystemColors.Control
        Me.cmdXportToXl.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdXportToXl.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdXportToXl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdXportToXl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdXportToXl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdXportToXl.Location = New System.Drawing.Point(530, 457)
        Me.cmdXportToXl.Name = "cmdXportToXl"
        Me.cmdXportToXl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdXportToXl.Size = New System.Drawing.Size(67, 25)
        Me.cmdXportToXl.TabIndex = 5
        Me.cmdXportToXl.Text = "&Export All"
        Me.ToolTip1.SetToolTip(Me.cmdXportToXl, "Export All Bills")
        Me.cmdXportToXl.UseVisualStyleBackColor = False
        '
        'Picbox
        '
        Me.Picbox.BackColor = System.Drawing.SystemColors.Control
        Me.Picbox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picbox.Location = New System.Drawing.Point(680, 432)
        Me.Picbox.Name = "Picbox"
        Me.Picbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picbox.Size = New System.Drawing.Size(65, 17)
        Me.Picbox.TabIndex = 10
        Me.Picbox.Visible = False
        '
        'txtinput
        '
        Me.txtinput.AcceptsReturn = True
        Me.txtinput.BackColor = System.Drawing.SystemColors.Window
        Me.txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtinput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtinput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtinput.Location = New System.Drawing.Point(376, 160)
        Me.txtinput.MaxLength = 0
        Me.txtinput.Name = "txtinput"
        Me.txtinput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtinput.Size = New System.Drawing.Size(129, 25)
        Me.txtinput.TabIndex = 9
        Me.txtinput.Visible = False
        '
        'MSFGViewbill
        '
        Me.MSFGViewbill.Location = New System.Drawing.Point(8, 16)
        Me.MSFGViewbill.Name = "MSFGViewbill"
        Me.MSFGViewbill.OcxState = CType(resources.GetObject("MSFGViewbill.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGViewbill.Size = New System.Drawing.Size(734, 408)
        Me.MSFGViewbill.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 432)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(353, 17)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = " Note : Cancelled bills are indicated in pale yellow colour"
        '
        'frmBill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(757, 494)
        Me.Controls.Add(Me.cmdback)
        Me.Controls.Add(Me.Picbox)
        Me.Controls.Add(Me.txtinput)
        Me.Controls.Add(Me.cmdreceipt)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmddelete)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdCancelbill)
        Me.Controls.Add(Me.cmdXportToXl)
        Me.Controls.Add(Me.MSFGViewbill)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBill"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bills Details"
        CType(Me.Picbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGViewbill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
