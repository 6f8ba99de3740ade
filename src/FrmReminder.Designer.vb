<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmReminder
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
	Public WithEvents PDFBrowser As System.Windows.Forms.WebBrowser
	Public WithEvents PicHurry As System.Windows.Forms.PictureBox
	Public WithEvents txtmsg As System.Windows.Forms.TextBox
	Public WithEvents lblHeadMsg As System.Windows.Forms.Label
	Public WithEvents LblDiscount As System.Windows.Forms.Label
	Public WithEvents lblHurry As System.Windows.Forms.Label
	Public WithEvents lblHeading As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents CmdReneval As System.Windows.Forms.Button
	Public WithEvents CmdPaymentOk As System.Windows.Forms.Button
	Public WithEvents CmbRem As System.Windows.Forms.ComboBox
	Public WithEvents Shape4 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents lblmsg As System.Windows.Forms.Label
	Public WithEvents lblrem As System.Windows.Forms.Label
	Public WithEvents framsg As System.Windows.Forms.Panel
	Public WithEvents RemindTimer As System.Windows.Forms.Timer
	Public WithEvents lblwait As System.Windows.Forms.Label
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReminder))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Shape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
		Me.framsg = New System.Windows.Forms.Panel()
		Me.pnlrenewal = New System.Windows.Forms.Panel()
		Me.PicRenewal = New System.Windows.Forms.PictureBox()
		Me.PDFBrowser = New System.Windows.Forms.WebBrowser()
		Me.PicHurry = New System.Windows.Forms.PictureBox()
		Me.Frame1 = New System.Windows.Forms.Panel()
		Me.txtmsg = New System.Windows.Forms.TextBox()
		Me.lblHeadMsg = New System.Windows.Forms.Label()
		Me.LblDiscount = New System.Windows.Forms.Label()
		Me.lblHurry = New System.Windows.Forms.Label()
		Me.lblHeading = New System.Windows.Forms.Label()
		Me.CmdReneval = New System.Windows.Forms.Button()
		Me.CmdPaymentOk = New System.Windows.Forms.Button()
		Me.CmbRem = New System.Windows.Forms.ComboBox()
		Me.lblmsg = New System.Windows.Forms.Label()
		Me.lblrem = New System.Windows.Forms.Label()
		Me.RemindTimer = New System.Windows.Forms.Timer(Me.components)
		Me.lblwait = New System.Windows.Forms.Label()
		Me.framsg.SuspendLayout()
		Me.pnlrenewal.SuspendLayout()
		CType(Me.PicRenewal, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PicHurry, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape4})
		Me.ShapeContainer1.Size = New System.Drawing.Size(717, 444)
		Me.ShapeContainer1.TabIndex = 15
		Me.ShapeContainer1.TabStop = False
		'
		'Shape4
		'
		Me.Shape4.BackColor = System.Drawing.SystemColors.Window
		Me.Shape4.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Shape4.FillColor = System.Drawing.Color.Black
		Me.Shape4.Location = New System.Drawing.Point(0, 8)
		Me.Shape4.Name = "Shape4"
		Me.Shape4.Size = New System.Drawing.Size(633, 369)
		'
		'framsg
		'
		Me.framsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
		Me.framsg.Controls.Add(Me.pnlrenewal)
		Me.framsg.Controls.Add(Me.PDFBrowser)
		Me.framsg.Controls.Add(Me.PicHurry)
		Me.framsg.Controls.Add(Me.Frame1)
		Me.framsg.Controls.Add(Me.CmdReneval)
		Me.framsg.Controls.Add(Me.CmdPaymentOk)
		Me.framsg.Controls.Add(Me.CmbRem)
		Me.framsg.Controls.Add(Me.lblmsg)
		Me.framsg.Controls.Add(Me.lblrem)
		Me.framsg.Controls.Add(Me.ShapeContainer1)
		Me.framsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.framsg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.framsg.ForeColor = System.Drawing.Color.Black
		Me.framsg.Location = New System.Drawing.Point(91, 37)
		Me.framsg.Name = "framsg"
		Me.framsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.framsg.Size = New System.Drawing.Size(717, 444)
		Me.framsg.TabIndex = 0
		Me.framsg.Visible = False
		'
		'pnlrenewal
		'
		Me.pnlrenewal.BackColor = System.Drawing.Color.White
		Me.pnlrenewal.Controls.Add(Me.PicRenewal)
		Me.pnlrenewal.Location = New System.Drawing.Point(0, 0)
		Me.pnlrenewal.Name = "pnlrenewal"
		Me.pnlrenewal.Size = New System.Drawing.Size(200, 100)
		Me.pnlrenewal.TabIndex = 16
		'
		'PicRenewal
		'
		Me.PicRenewal.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.PicRenewal.Location = New System.Drawing.Point(0, 0)
		Me.PicRenewal.Name = "PicRenewal"
		Me.PicRenewal.Size = New System.Drawing.Size(100, 50)
		Me.PicRenewal.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PicRenewal.TabIndex = 0
		Me.PicRenewal.TabStop = False
		'
		'PDFBrowser
		'
		Me.PDFBrowser.Location = New System.Drawing.Point(0, 0)
		Me.PDFBrowser.Name = "PDFBrowser"
		Me.PDFBrowser.Size = New System.Drawing.Size(105, 41)
		Me.PDFBrowser.TabIndex = 14
		'
		'PicHurry
		'
		Me.PicHurry.BackColor = System.Drawing.SystemColors.Control
		Me.PicHurry.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.PicHurry.Cursor = System.Windows.Forms.Cursors.Default
		Me.PicHurry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PicHurry.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PicHurry.Image = CType(resources.GetObject("PicHurry.Image"), System.Drawing.Image)
		Me.PicHurry.Location = New System.Drawing.Point(0, 0)
		Me.PicHurry.Name = "PicHurry"
		Me.PicHurry.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PicHurry.Size = New System.Drawing.Size(83, 99)
		Me.PicHurry.TabIndex = 13
		Me.PicHurry.TabStop = False
		Me.PicHurry.Visible = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.Color.White
		Me.Frame1.Controls.Add(Me.txtmsg)
		Me.Frame1.Controls.Add(Me.lblHeadMsg)
		Me.Frame1.Controls.Add(Me.LblDiscount)
		Me.Frame1.Controls.Add(Me.lblHurry)
		Me.Frame1.Controls.Add(Me.lblHeading)
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 0)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(600, 343)
		Me.Frame1.TabIndex = 4
		'
		'txtmsg
		'
		Me.txtmsg.AcceptsReturn = True
		Me.txtmsg.BackColor = System.Drawing.Color.White
		Me.txtmsg.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtmsg.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtmsg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtmsg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtmsg.Location = New System.Drawing.Point(17, 41)
		Me.txtmsg.MaxLength = 0
		Me.txtmsg.Multiline = True
		Me.txtmsg.Name = "txtmsg"
		Me.txtmsg.ReadOnly = True
		Me.txtmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtmsg.Size = New System.Drawing.Size(567, 20)
		Me.txtmsg.TabIndex = 5
		'
		'lblHeadMsg
		'
		Me.lblHeadMsg.AutoSize = True
		Me.lblHeadMsg.BackColor = System.Drawing.Color.Transparent
		Me.lblHeadMsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHeadMsg.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHeadMsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblHeadMsg.Location = New System.Drawing.Point(0, 0)
		Me.lblHeadMsg.Name = "lblHeadMsg"
		Me.lblHeadMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHeadMsg.Size = New System.Drawing.Size(0, 16)
		Me.lblHeadMsg.TabIndex = 12
		'
		'LblDiscount
		'
		Me.LblDiscount.AutoSize = True
		Me.LblDiscount.BackColor = System.Drawing.Color.Transparent
		Me.LblDiscount.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblDiscount.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.LblDiscount.Location = New System.Drawing.Point(0, 0)
		Me.LblDiscount.Name = "LblDiscount"
		Me.LblDiscount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblDiscount.Size = New System.Drawing.Size(0, 18)
		Me.LblDiscount.TabIndex = 11
		Me.LblDiscount.Visible = False
		'
		'lblHurry
		'
		Me.lblHurry.AutoSize = True
		Me.lblHurry.BackColor = System.Drawing.Color.Transparent
		Me.lblHurry.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHurry.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHurry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblHurry.Location = New System.Drawing.Point(0, 0)
		Me.lblHurry.Name = "lblHurry"
		Me.lblHurry.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHurry.Size = New System.Drawing.Size(55, 16)
		Me.lblHurry.TabIndex = 10
		Me.lblHurry.Text = "Hurry!"
		Me.lblHurry.Visible = False
		'
		'lblHeading
		'
		Me.lblHeading.AutoSize = True
		Me.lblHeading.BackColor = System.Drawing.Color.Transparent
		Me.lblHeading.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHeading.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblHeading.Location = New System.Drawing.Point(408, 0)
		Me.lblHeading.Name = "lblHeading"
		Me.lblHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHeading.Size = New System.Drawing.Size(175, 18)
		Me.lblHeading.TabIndex = 9
		Me.lblHeading.Text = "Renewal Reminder"
		'
		'CmdReneval
		'
		Me.CmdReneval.BackColor = System.Drawing.SystemColors.Control
		Me.CmdReneval.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdReneval.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.CmdReneval.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.CmdReneval.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdReneval.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdReneval.Location = New System.Drawing.Point(360, 385)
		Me.CmdReneval.Name = "CmdReneval"
		Me.CmdReneval.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdReneval.Size = New System.Drawing.Size(110, 33)
		Me.CmdReneval.TabIndex = 3
		Me.CmdReneval.Text = "&Renew now"
		Me.CmdReneval.UseVisualStyleBackColor = False
		'
		'CmdPaymentOk
		'
		Me.CmdPaymentOk.BackColor = System.Drawing.SystemColors.Control
		Me.CmdPaymentOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdPaymentOk.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.CmdPaymentOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.CmdPaymentOk.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdPaymentOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdPaymentOk.Location = New System.Drawing.Point(249, 385)
		Me.CmdPaymentOk.Name = "CmdPaymentOk"
		Me.CmdPaymentOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdPaymentOk.Size = New System.Drawing.Size(81, 33)
		Me.CmdPaymentOk.TabIndex = 2
		Me.CmdPaymentOk.Text = "Exit"
		Me.CmdPaymentOk.UseVisualStyleBackColor = False
		'
		'CmbRem
		'
		Me.CmbRem.BackColor = System.Drawing.SystemColors.Window
		Me.CmbRem.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbRem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbRem.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbRem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbRem.Location = New System.Drawing.Point(142, 389)
		Me.CmbRem.Name = "CmbRem"
		Me.CmbRem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbRem.Size = New System.Drawing.Size(48, 24)
		Me.CmbRem.TabIndex = 1
		'
		'lblmsg
		'
		Me.lblmsg.AutoSize = True
		Me.lblmsg.BackColor = System.Drawing.Color.Transparent
		Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblmsg.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblmsg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblmsg.Location = New System.Drawing.Point(192, 392)
		Me.lblmsg.Name = "lblmsg"
		Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblmsg.Size = New System.Drawing.Size(45, 16)
		Me.lblmsg.TabIndex = 7
		Me.lblmsg.Text = "Days."
		'
		'lblrem
		'
		Me.lblrem.AutoSize = True
		Me.lblrem.BackColor = System.Drawing.Color.Transparent
		Me.lblrem.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblrem.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblrem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblrem.Location = New System.Drawing.Point(30, 393)
		Me.lblrem.Name = "lblrem"
		Me.lblrem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblrem.Size = New System.Drawing.Size(128, 16)
		Me.lblrem.TabIndex = 6
		Me.lblrem.Text = "Remind me after"
		'
		'RemindTimer
		'
		Me.RemindTimer.Interval = 1000
		'
		'lblwait
		'
		Me.lblwait.AutoSize = True
		Me.lblwait.BackColor = System.Drawing.Color.Transparent
		Me.lblwait.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblwait.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblwait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblwait.Location = New System.Drawing.Point(360, 231)
		Me.lblwait.Name = "lblwait"
		Me.lblwait.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblwait.Size = New System.Drawing.Size(166, 23)
		Me.lblwait.TabIndex = 8
		Me.lblwait.Text = "Please Wait...."
		'
		'FrmReminder
		'
		Me.AcceptButton = Me.CmdPaymentOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(870, 525)
		Me.Controls.Add(Me.framsg)
		Me.Controls.Add(Me.lblwait)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmReminder"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Payment Reminder"
		Me.framsg.ResumeLayout(False)
		Me.framsg.PerformLayout()
		Me.pnlrenewal.ResumeLayout(False)
		CType(Me.PicRenewal, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PicHurry, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents pnlrenewal As System.Windows.Forms.Panel
	Friend WithEvents PicRenewal As System.Windows.Forms.PictureBox
#End Region
 End Class
