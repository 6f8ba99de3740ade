<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmmsg
#Region "Windows Form Designer generated code "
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
    Public WithEvents pictemp As System.Windows.Forms.PictureBox
    Public WithEvents picmsg As System.Windows.Forms.PictureBox
    Public WithEvents cmdcancel As System.Windows.Forms.Button
    Public WithEvents PicTextWidth As System.Windows.Forms.PictureBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdcontinue As System.Windows.Forms.Button
    Public WithEvents cmdNo As System.Windows.Forms.Button
    Public WithEvents cmdYes As System.Windows.Forms.Button
    Public WithEvents cmdok As System.Windows.Forms.Button
    Public WithEvents chkShowNever As System.Windows.Forms.CheckBox
    Public WithEvents lbldummy As System.Windows.Forms.Label
    Public WithEvents ImgMsgPic As System.Windows.Forms.PictureBox
    Public WithEvents lblMore As System.Windows.Forms.Label
    Public WithEvents lblMoreDet As System.Windows.Forms.Label
    Public WithEvents lblmsg As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pictemp = New System.Windows.Forms.PictureBox()
        Me.picmsg = New System.Windows.Forms.PictureBox()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.PicTextWidth = New System.Windows.Forms.PictureBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdcontinue = New System.Windows.Forms.Button()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.cmdok = New System.Windows.Forms.Button()
        Me.chkShowNever = New System.Windows.Forms.CheckBox()
        Me.lbldummy = New System.Windows.Forms.Label()
        Me.ImgMsgPic = New System.Windows.Forms.PictureBox()
        Me.lblMore = New System.Windows.Forms.Label()
        Me.lblMoreDet = New System.Windows.Forms.Label()
        Me.lblmsg = New System.Windows.Forms.Label()
        CType(Me.pictemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picmsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicTextWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgMsgPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pictemp
        '
        Me.pictemp.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.pictemp.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictemp.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictemp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictemp.Location = New System.Drawing.Point(192, 152)
        Me.pictemp.Name = "pictemp"
        Me.pictemp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictemp.Size = New System.Drawing.Size(373, 8000)
        Me.pictemp.TabIndex = 12
        Me.pictemp.TabStop = False
        Me.pictemp.Visible = False
        '
        'picmsg
        '
        Me.picmsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.picmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.picmsg.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picmsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picmsg.Location = New System.Drawing.Point(8, 136)
        Me.picmsg.Name = "picmsg"
        Me.picmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picmsg.Size = New System.Drawing.Size(373, 8000)
        Me.picmsg.TabIndex = 11
        Me.picmsg.TabStop = False
        Me.picmsg.Visible = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Window
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(464, 112)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdcancel.TabIndex = 10
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        Me.cmdcancel.Visible = False
        '
        'PicTextWidth
        '
        Me.PicTextWidth.BackColor = System.Drawing.SystemColors.Control
        Me.PicTextWidth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicTextWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicTextWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicTextWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicTextWidth.Location = New System.Drawing.Point(0, 0)
        Me.PicTextWidth.Name = "PicTextWidth"
        Me.PicTextWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicTextWidth.Size = New System.Drawing.Size(33, 9)
        Me.PicTextWidth.TabIndex = 9
        Me.PicTextWidth.TabStop = False
        Me.PicTextWidth.Visible = False
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Window
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(160, 112)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(65, 25)
        Me.cmdHelp.TabIndex = 8
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        Me.cmdHelp.Visible = False
        '
        'cmdcontinue
        '
        Me.cmdcontinue.BackColor = System.Drawing.SystemColors.Window
        Me.cmdcontinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcontinue.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcontinue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcontinue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcontinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcontinue.Location = New System.Drawing.Point(464, 112)
        Me.cmdcontinue.Name = "cmdcontinue"
        Me.cmdcontinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcontinue.Size = New System.Drawing.Size(73, 25)
        Me.cmdcontinue.TabIndex = 7
        Me.cmdcontinue.Text = "Con&tinue"
        Me.cmdcontinue.UseVisualStyleBackColor = False
        Me.cmdcontinue.Visible = False
        '
        'cmdNo
        '
        Me.cmdNo.BackColor = System.Drawing.SystemColors.Window
        Me.cmdNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNo.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNo.Location = New System.Drawing.Point(392, 112)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNo.Size = New System.Drawing.Size(65, 25)
        Me.cmdNo.TabIndex = 4
        Me.cmdNo.Text = "&No"
        Me.cmdNo.UseVisualStyleBackColor = False
        Me.cmdNo.Visible = False
        '
        'cmdYes
        '
        Me.cmdYes.BackColor = System.Drawing.SystemColors.Window
        Me.cmdYes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdYes.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdYes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdYes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdYes.Location = New System.Drawing.Point(320, 112)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdYes.Size = New System.Drawing.Size(65, 25)
        Me.cmdYes.TabIndex = 3
        Me.cmdYes.Text = "&Yes"
        Me.cmdYes.UseVisualStyleBackColor = False
        Me.cmdYes.Visible = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Window
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(232, 112)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(65, 25)
        Me.cmdok.TabIndex = 0
        Me.cmdok.Text = "&OK"
        Me.cmdok.UseVisualStyleBackColor = False
        Me.cmdok.Visible = False
        '
        'chkShowNever
        '
        Me.chkShowNever.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.chkShowNever.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowNever.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowNever.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowNever.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.chkShowNever.Location = New System.Drawing.Point(13, 116)
        Me.chkShowNever.Name = "chkShowNever"
        Me.chkShowNever.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowNever.Size = New System.Drawing.Size(153, 25)
        Me.chkShowNever.TabIndex = 1
        Me.chkShowNever.Text = "Don't show this again"
        Me.chkShowNever.UseVisualStyleBackColor = False
        '
        'lbldummy
        '
        Me.lbldummy.AutoSize = True
        Me.lbldummy.BackColor = System.Drawing.SystemColors.Control
        Me.lbldummy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldummy.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldummy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbldummy.Location = New System.Drawing.Point(0, 0)
        Me.lbldummy.Name = "lbldummy"
        Me.lbldummy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldummy.Size = New System.Drawing.Size(0, 16)
        Me.lbldummy.TabIndex = 13
        Me.lbldummy.Visible = False
        '
        'ImgMsgPic
        '
        Me.ImgMsgPic.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgMsgPic.Location = New System.Drawing.Point(16, 40)
        Me.ImgMsgPic.Name = "ImgMsgPic"
        Me.ImgMsgPic.Size = New System.Drawing.Size(41, 57)
        Me.ImgMsgPic.TabIndex = 14
        Me.ImgMsgPic.TabStop = False
        '
        'lblMore
        '
        Me.lblMore.AutoSize = True
        Me.lblMore.BackColor = System.Drawing.Color.Transparent
        Me.lblMore.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMore.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMore.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMore.Location = New System.Drawing.Point(0, 160)
        Me.lblMore.Name = "lblMore"
        Me.lblMore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMore.Size = New System.Drawing.Size(0, 16)
        Me.lblMore.TabIndex = 6
        Me.lblMore.Visible = False
        '
        'lblMoreDet
        '
        Me.lblMoreDet.AutoSize = True
        Me.lblMoreDet.BackColor = System.Drawing.Color.Transparent
        Me.lblMoreDet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoreDet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoreDet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMoreDet.Location = New System.Drawing.Point(454, 136)
        Me.lblMoreDet.Name = "lblMoreDet"
        Me.lblMoreDet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMoreDet.Size = New System.Drawing.Size(97, 16)
        Me.lblMoreDet.TabIndex = 5
        Me.lblMoreDet.Text = "More Details ..."
        Me.lblMoreDet.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMoreDet.Visible = False
        '
        'lblmsg
        '
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmsg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblmsg.Location = New System.Drawing.Point(13, 8)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmsg.Size = New System.Drawing.Size(519, 81)
        Me.lblmsg.TabIndex = 2
        '
        'frmmsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(545, 160)
        Me.Controls.Add(Me.pictemp)
        Me.Controls.Add(Me.picmsg)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.PicTextWidth)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdcontinue)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.chkShowNever)
        Me.Controls.Add(Me.lbldummy)
        Me.Controls.Add(Me.ImgMsgPic)
        Me.Controls.Add(Me.lblMore)
        Me.Controls.Add(Me.lblMoreDet)
        Me.Controls.Add(Me.lblmsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmmsg"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welrezo CA-ERP"
        CType(Me.pictemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picmsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicTextWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgMsgPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
