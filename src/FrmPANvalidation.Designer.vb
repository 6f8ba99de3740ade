<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPANvalidation
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		filemodule.IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		filemodule.IsInitializing = False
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
	Public WithEvents timer_unloadForm As System.Windows.Forms.Timer
	Public WithEvents TmrCopyCaptchaCode As System.Windows.Forms.Timer
	Public WithEvents timeruserbtns As System.Windows.Forms.Timer
	Public WithEvents _PicUserBtns_1 As System.Windows.Forms.Button
	Public WithEvents _PicUserBtns_0 As System.Windows.Forms.Button
    Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Public WithEvents PicCaption As System.Windows.Forms.PictureBox
    Public WithEvents TxtCaptcha As System.Windows.Forms.TextBox
    Public WithEvents CmdProceed As System.Windows.Forms.Button
    Public WithEvents PicRefresh As System.Windows.Forms.PictureBox
    Public WithEvents LblCaptcha As System.Windows.Forms.Label
    Public WithEvents lblnote As System.Windows.Forms.Label
	Public WithEvents Fra_CaptchaCode As System.Windows.Forms.Panel
	Public WithEvents TmrURLchange As System.Windows.Forms.Timer
	Public WithEvents lblmsg As System.Windows.Forms.Label
	Public WithEvents framsg As System.Windows.Forms.Panel
	Public WithEvents TimerPANverify As System.Windows.Forms.Timer
	Public WithEvents MSFGtrack As AxwingridCAERPV1.Axwingrid
	Public WithEvents msfgMain As AxwingridCAERPV1.Axwingrid
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents lblPANvalid As System.Windows.Forms.Label
	Public WithEvents lblpanname As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblCountCompltd As System.Windows.Forms.Label
    Public WithEvents PicUserBtns As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPANvalidation))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicRefresh = New System.Windows.Forms.PictureBox
        Me.timer_unloadForm = New System.Windows.Forms.Timer(Me.components)
        Me.TmrCopyCaptchaCode = New System.Windows.Forms.Timer(Me.components)
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me._PicUserBtns_1 = New System.Windows.Forms.Button
        Me._PicUserBtns_0 = New System.Windows.Forms.Button
        Me.Fra_CaptchaCode = New System.Windows.Forms.Panel
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.PicCaption = New System.Windows.Forms.PictureBox
        Me.TxtCaptcha = New System.Windows.Forms.TextBox
        Me.CmdProceed = New System.Windows.Forms.Button
        Me.LblCaptcha = New System.Windows.Forms.Label
        Me.lblnote = New System.Windows.Forms.Label
        Me.TmrURLchange = New System.Windows.Forms.Timer(Me.components)
        Me.framsg = New System.Windows.Forms.Panel
        Me.lblmsg = New System.Windows.Forms.Label
        Me.TimerPANverify = New System.Windows.Forms.Timer(Me.components)
        Me.MSFGtrack = New AxwingridCAERPV1.Axwingrid
        Me.msfgMain = New AxwingridCAERPV1.Axwingrid
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblPANvalid = New System.Windows.Forms.Label
        Me.lblpanname = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblCountCompltd = New System.Windows.Forms.Label
        Me.PicUserBtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        CType(Me.PicRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Fra_CaptchaCode.SuspendLayout()
        CType(Me.PicCaption, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.framsg.SuspendLayout()
        CType(Me.MSFGtrack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicRefresh
        '
        Me.PicRefresh.BackColor = System.Drawing.SystemColors.Window
        Me.PicRefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicRefresh.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicRefresh.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicRefresh.Image = CType(resources.GetObject("PicRefresh.Image"), System.Drawing.Image)
        Me.PicRefresh.Location = New System.Drawing.Point(200, 54)
        Me.PicRefresh.Name = "PicRefresh"
        Me.PicRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicRefresh.Size = New System.Drawing.Size(21, 21)
        Me.PicRefresh.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicRefresh.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.PicRefresh, "Refresh")
        '
        'timer_unloadForm
        '
        Me.timer_unloadForm.Interval = 10
        '
        'TmrCopyCaptchaCode
        '
        Me.TmrCopyCaptchaCode.Interval = 300
        '
        'timeruserbtns
        '
        Me.timeruserbtns.Interval = 10
        '
        '_PicUserBtns_1
        '
        Me._PicUserBtns_1.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_1, CType(1, Short))
        Me._PicUserBtns_1.Location = New System.Drawing.Point(192, 108)
        Me._PicUserBtns_1.Name = "_PicUserBtns_1"
        Me._PicUserBtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_1.Size = New System.Drawing.Size(89, 25)
        Me._PicUserBtns_1.TabIndex = 16
        Me._PicUserBtns_1.Tag = "Cancel"
        Me._PicUserBtns_1.UseVisualStyleBackColor = False
        '
        '_PicUserBtns_0
        '
        Me._PicUserBtns_0.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_0, CType(0, Short))
        Me._PicUserBtns_0.Location = New System.Drawing.Point(192, 108)
        Me._PicUserBtns_0.Name = "_PicUserBtns_0"
        Me._PicUserBtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_0.Size = New System.Drawing.Size(89, 25)
        Me._PicUserBtns_0.TabIndex = 15
        Me._PicUserBtns_0.Tag = "OK"
        Me._PicUserBtns_0.UseVisualStyleBackColor = False
        '
        'Fra_CaptchaCode
        '
        Me.Fra_CaptchaCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Fra_CaptchaCode.Controls.Add(Me.WebBrowser1)
        Me.Fra_CaptchaCode.Controls.Add(Me.PicCaption)
        Me.Fra_CaptchaCode.Controls.Add(Me.TxtCaptcha)
        Me.Fra_CaptchaCode.Controls.Add(Me.CmdProceed)
        Me.Fra_CaptchaCode.Controls.Add(Me.PicRefresh)
        Me.Fra_CaptchaCode.Controls.Add(Me.LblCaptcha)
        Me.Fra_CaptchaCode.Controls.Add(Me.lblnote)
        Me.Fra_CaptchaCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.Fra_CaptchaCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fra_CaptchaCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fra_CaptchaCode.Location = New System.Drawing.Point(0, 0)
        Me.Fra_CaptchaCode.Name = "Fra_CaptchaCode"
        Me.Fra_CaptchaCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fra_CaptchaCode.Size = New System.Drawing.Size(500, 153)
        Me.Fra_CaptchaCode.TabIndex = 9
        Me.Fra_CaptchaCode.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(16, 136)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(289, 97)
        Me.WebBrowser1.TabIndex = 18
        Me.WebBrowser1.Visible = False
        '
        'PicCaption
        '
        Me.PicCaption.BackColor = System.Drawing.SystemColors.Window
        Me.PicCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicCaption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicCaption.Location = New System.Drawing.Point(32, 40)
        Me.PicCaption.Name = "PicCaption"
        Me.PicCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicCaption.Size = New System.Drawing.Size(161, 49)
        Me.PicCaption.TabIndex = 12
        '
        'TxtCaptcha
        '
        Me.TxtCaptcha.AcceptsReturn = True
        Me.TxtCaptcha.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCaptcha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtCaptcha.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtCaptcha.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCaptcha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtCaptcha.Location = New System.Drawing.Point(32, 104)
        Me.TxtCaptcha.MaxLength = 6
        Me.TxtCaptcha.Name = "TxtCaptcha"
        Me.TxtCaptcha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtCaptcha.Size = New System.Drawing.Size(161, 25)
        Me.TxtCaptcha.TabIndex = 11
        '
        'CmdProceed
        '
        Me.CmdProceed.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CmdProceed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdProceed.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CmdProceed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdProceed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdProceed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdProceed.Location = New System.Drawing.Point(296, 96)
        Me.CmdProceed.Name = "CmdProceed"
        Me.CmdProceed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdProceed.Size = New System.Drawing.Size(81, 33)
        Me.CmdProceed.TabIndex = 10
        Me.CmdProceed.Text = "Proceed"
        Me.CmdProceed.UseVisualStyleBackColor = False
        '
        'LblCaptcha
        '
        Me.LblCaptcha.AutoSize = True
        Me.LblCaptcha.BackColor = System.Drawing.Color.Transparent
        Me.LblCaptcha.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCaptcha.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCaptcha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblCaptcha.Location = New System.Drawing.Point(2, 8)
        Me.LblCaptcha.Name = "LblCaptcha"
        Me.LblCaptcha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCaptcha.Size = New System.Drawing.Size(498, 16)
        Me.LblCaptcha.TabIndex = 14
        Me.LblCaptcha.Text = "Enter characters as in the picture shown below. These characters are case sensiti" & _
            "ve."
        '
        'lblnote
        '
        Me.lblnote.AutoSize = True
        Me.lblnote.BackColor = System.Drawing.Color.Transparent
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.Color.Red
        Me.lblnote.Location = New System.Drawing.Point(200, 34)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(297, 16)
        Me.lblnote.TabIndex = 13
        Me.lblnote.Text = "Note: Please re-check and enter the correct code."
        Me.lblnote.Visible = False
        '
        'TmrURLchange
        '
        Me.TmrURLchange.Enabled = True
        Me.TmrURLchange.Interval = 20000
        '
        'framsg
        '
        Me.framsg.BackColor = System.Drawing.SystemColors.Window
        Me.framsg.Controls.Add(Me.lblmsg)
        Me.framsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.framsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.framsg.Location = New System.Drawing.Point(32, 544)
        Me.framsg.Name = "framsg"
        Me.framsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framsg.Size = New System.Drawing.Size(345, 73)
        Me.framsg.TabIndex = 7
        Me.framsg.Text = "Frame1"
        '
        'lblmsg
        '
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmsg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.ForeColor = System.Drawing.Color.Red
        Me.lblmsg.Location = New System.Drawing.Point(16, 16)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmsg.Size = New System.Drawing.Size(184, 16)
        Me.lblmsg.TabIndex = 8
        Me.lblmsg.Text = "Please enter the code shown"
        '
        'TimerPANverify
        '
        Me.TimerPANverify.Interval = 10
        '
        'MSFGtrack
        '
        Me.MSFGtrack.Location = New System.Drawing.Point(1040, 760)
        Me.MSFGtrack.Name = "MSFGtrack"
        Me.MSFGtrack.OcxState = CType(resources.GetObject("MSFGtrack.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSFGtrack.Size = New System.Drawing.Size(337, 113)
        Me.MSFGtrack.TabIndex = 0
        '
        'msfgMain
        '
        Me.msfgMain.Location = New System.Drawing.Point(16, 560)
        Me.msfgMain.Name = "msfgMain"
        Me.msfgMain.OcxState = CType(resources.GetObject("msfgMain.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgMain.Size = New System.Drawing.Size(457, 289)
        Me.msfgMain.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(104, 72)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(289, 17)
        Me.ProgressBar1.TabIndex = 2
        '
        'lblPANvalid
        '
        Me.lblPANvalid.BackColor = System.Drawing.Color.Transparent
        Me.lblPANvalid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPANvalid.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPANvalid.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPANvalid.Location = New System.Drawing.Point(16, 24)
        Me.lblPANvalid.Name = "lblPANvalid"
        Me.lblPANvalid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPANvalid.Size = New System.Drawing.Size(465, 17)
        Me.lblPANvalid.TabIndex = 6
        Me.lblPANvalid.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblpanname
        '
        Me.lblpanname.BackColor = System.Drawing.Color.Transparent
        Me.lblpanname.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblpanname.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpanname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblpanname.Location = New System.Drawing.Point(24, 48)
        Me.lblpanname.Name = "lblpanname"
        Me.lblpanname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblpanname.Size = New System.Drawing.Size(449, 41)
        Me.lblpanname.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(296, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Completed :"
        Me.Label1.Visible = False
        '
        'lblCountCompltd
        '
        Me.lblCountCompltd.BackColor = System.Drawing.Color.Transparent
        Me.lblCountCompltd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountCompltd.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountCompltd.ForeColor = System.Drawing.Color.Red
        Me.lblCountCompltd.Location = New System.Drawing.Point(376, 112)
        Me.lblCountCompltd.Name = "lblCountCompltd"
        Me.lblCountCompltd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountCompltd.Size = New System.Drawing.Size(49, 17)
        Me.lblCountCompltd.TabIndex = 3
        Me.lblCountCompltd.Visible = False
        '
        'PicUserBtns
        '
        '
        'FrmPANvalidation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(494, 153)
        Me.Controls.Add(Me._PicUserBtns_1)
        Me.Controls.Add(Me._PicUserBtns_0)
        Me.Controls.Add(Me.Fra_CaptchaCode)
        Me.Controls.Add(Me.framsg)
        Me.Controls.Add(Me.MSFGtrack)
        Me.Controls.Add(Me.msfgMain)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblPANvalid)
        Me.Controls.Add(Me.lblpanname)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCountCompltd)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(3, 21)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPANvalidation"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PAN Validation"
        CType(Me.PicRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Fra_CaptchaCode.ResumeLayout(False)
        Me.Fra_CaptchaCode.PerformLayout()
        CType(Me.PicCaption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.framsg.ResumeLayout(False)
        CType(Me.MSFGtrack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
