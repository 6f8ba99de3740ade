<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmassessmentyearchange
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		If Avoidformloadforvarref = 0 Then Form_load_manual()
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
	Public WithEvents _PicArray_0 As System.Windows.Forms.PictureBox
	Public WithEvents Chkstatus As System.Windows.Forms.CheckBox
	Public WithEvents TimerComboScroll As System.Windows.Forms.Timer
	Public WithEvents cmbassementyeardata As System.Windows.Forms.ComboBox
	Public WithEvents cmdok As System.Windows.Forms.Button
	Public WithEvents cmdcancel As System.Windows.Forms.Button
    Public WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Public WithEvents _lbl_3 As System.Windows.Forms.Label
    Public WithEvents _lbl_0 As System.Windows.Forms.Label
    Public WithEvents _lbl_1 As System.Windows.Forms.Label
	Public WithEvents _lbl_2 As System.Windows.Forms.Label
	Public WithEvents PicArray As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents lbl As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._PicArray_0 = New System.Windows.Forms.PictureBox
        Me.Chkstatus = New System.Windows.Forms.CheckBox
        Me.TimerComboScroll = New System.Windows.Forms.Timer(Me.components)
        Me.cmbassementyeardata = New System.Windows.Forms.ComboBox
        Me.cmdok = New System.Windows.Forms.Button
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.cmbStatus = New System.Windows.Forms.ComboBox
        Me._lbl_3 = New System.Windows.Forms.Label
        Me._lbl_0 = New System.Windows.Forms.Label
        Me._lbl_1 = New System.Windows.Forms.Label
        Me._lbl_2 = New System.Windows.Forms.Label
        Me.PicArray = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.lbl = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me._PicArray_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_PicArray_0
        '
        Me._PicArray_0.BackColor = System.Drawing.SystemColors.Menu
        Me._PicArray_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicArray_0.Enabled = False
        Me._PicArray_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicArray_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicArray.SetIndex(Me._PicArray_0, CType(0, Short))
        Me._PicArray_0.Location = New System.Drawing.Point(330, 245)
        Me._PicArray_0.Name = "_PicArray_0"
        Me._PicArray_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicArray_0.Size = New System.Drawing.Size(16, 15)
        Me._PicArray_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._PicArray_0.TabIndex = 9
        Me._PicArray_0.TabStop = False
        Me._PicArray_0.Visible = False
        '
        'Chkstatus
        '
        Me.Chkstatus.BackColor = System.Drawing.SystemColors.Control
        Me.Chkstatus.CausesValidation = False
        Me.Chkstatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.Chkstatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chkstatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chkstatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Chkstatus.Location = New System.Drawing.Point(31, 244)
        Me.Chkstatus.Name = "Chkstatus"
        Me.Chkstatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chkstatus.Size = New System.Drawing.Size(394, 20)
        Me.Chkstatus.TabIndex = 7
        Me.Chkstatus.Text = "Show this window while creating a new file     every time."
        Me.Chkstatus.UseVisualStyleBackColor = False
        Me.Chkstatus.Visible = False
        '
        'TimerComboScroll
        '
        Me.TimerComboScroll.Interval = 200
        '
        'cmbassementyeardata
        '
        Me.cmbassementyeardata.BackColor = System.Drawing.SystemColors.Window
        Me.cmbassementyeardata.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbassementyeardata.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbassementyeardata.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbassementyeardata.Items.AddRange(New Object() {"2003-2004", "2004-2005", "2005-2006", "2006-2007"})
        Me.cmbassementyeardata.Location = New System.Drawing.Point(24, 96)
        Me.cmbassementyeardata.Name = "cmbassementyeardata"
        Me.cmbassementyeardata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbassementyeardata.Size = New System.Drawing.Size(204, 26)
        Me.cmbassementyeardata.TabIndex = 1
        Me.cmbassementyeardata.Text = "2003-2004"
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(112, 192)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(89, 41)
        Me.cmdok.TabIndex = 2
        Me.cmdok.Text = "&Ok"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(280, 192)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(89, 41)
        Me.cmdcancel.TabIndex = 3
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'cmbStatus
        '
        Me.cmbStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cmbStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbStatus.IntegralHeight = False
        Me.cmbStatus.Items.AddRange(New Object() {"Individual", "Domestic Company", "Partnership Firm", "HUF"})
        Me.cmbStatus.Location = New System.Drawing.Point(256, 96)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbStatus.Size = New System.Drawing.Size(204, 26)
        Me.cmbStatus.TabIndex = 0
        '
        '_lbl_3
        '
        Me._lbl_3.BackColor = System.Drawing.Color.Transparent
        Me._lbl_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lbl_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl.SetIndex(Me._lbl_3, CType(3, Short))
        Me._lbl_3.Location = New System.Drawing.Point(54, 262)
        Me._lbl_3.Name = "_lbl_3"
        Me._lbl_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_3.Size = New System.Drawing.Size(414, 49)
        Me._lbl_3.TabIndex = 8
        Me._lbl_3.Visible = False
        '
        '_lbl_0
        '
        Me._lbl_0.BackColor = System.Drawing.SystemColors.Menu
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.SetIndex(Me._lbl_0, CType(0, Short))
        Me._lbl_0.Location = New System.Drawing.Point(24, 40)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(204, 25)
        Me._lbl_0.TabIndex = 6
        Me._lbl_0.Text = "Assessment Year"
        Me._lbl_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_lbl_1
        '
        Me._lbl_1.BackColor = System.Drawing.SystemColors.Menu
        Me._lbl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lbl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl.SetIndex(Me._lbl_1, CType(1, Short))
        Me._lbl_1.Location = New System.Drawing.Point(256, 40)
        Me._lbl_1.Name = "_lbl_1"
        Me._lbl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_1.Size = New System.Drawing.Size(204, 25)
        Me._lbl_1.TabIndex = 5
        Me._lbl_1.Text = "Status"
        Me._lbl_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_lbl_2
        '
        Me._lbl_2.BackColor = System.Drawing.SystemColors.Control
        Me._lbl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lbl_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl.SetIndex(Me._lbl_2, CType(2, Short))
        Me._lbl_2.Location = New System.Drawing.Point(48, 314)
        Me._lbl_2.Name = "_lbl_2"
        Me._lbl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_2.Size = New System.Drawing.Size(361, 34)
        Me._lbl_2.TabIndex = 4
        Me._lbl_2.Text = "Note : Existing file will be closed and a new file will be opened with changed St" & _
            "atus / Assessment Year."
        '
        'frmassessmentyearchange
        '
        Me.AcceptButton = Me.cmdok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(484, 357)
        Me.Controls.Add(Me._PicArray_0)
        Me.Controls.Add(Me.Chkstatus)
        Me.Controls.Add(Me.cmbassementyeardata)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.cmbStatus)
        Me.Controls.Add(Me._lbl_3)
        Me.Controls.Add(Me._lbl_0)
        Me.Controls.Add(Me._lbl_1)
        Me.Controls.Add(Me._lbl_2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmassessmentyearchange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Status & Assessment Year Change"
        CType(Me._PicArray_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
