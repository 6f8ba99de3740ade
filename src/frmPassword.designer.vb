<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPassword
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		If modFunction3.Avoidformloadforvarref = 0 Then
			form_load_manual()
		End If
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
	Public WithEvents optChange As System.Windows.Forms.RadioButton
	Public WithEvents optRemove As System.Windows.Forms.RadioButton
	Public WithEvents fraopt As System.Windows.Forms.Panel
	Public WithEvents cmdforgot As System.Windows.Forms.Button
	Public WithEvents cmdok As System.Windows.Forms.Button
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents txtHintAnswer As System.Windows.Forms.TextBox
	Public WithEvents txtHintQuestion As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frahint As System.Windows.Forms.Panel
	Public WithEvents txtConfirm As System.Windows.Forms.TextBox
	Public WithEvents txtpassword As System.Windows.Forms.TextBox
	Public WithEvents txtoldpassword As System.Windows.Forms.TextBox
	Public WithEvents lblfilename As System.Windows.Forms.Label
	Public WithEvents lblwarning As System.Windows.Forms.Label
	Public WithEvents lblPass As System.Windows.Forms.Label
	Public WithEvents lblConfirm As System.Windows.Forms.Label
	Public WithEvents lbloldpassword As System.Windows.Forms.Label
	Public WithEvents lblnote As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraopt = New System.Windows.Forms.Panel()
        Me.optChange = New System.Windows.Forms.RadioButton()
        Me.optRemove = New System.Windows.Forms.RadioButton()
        Me.cmdforgot = New System.Windows.Forms.Button()
        Me.cmdok = New System.Windows.Forms.Button()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.Frahint = New System.Windows.Forms.Panel()
        Me.txtHintAnswer = New System.Windows.Forms.TextBox()
        Me.txtHintQuestion = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtConfirm = New System.Windows.Forms.TextBox()
        Me.txtpassword = New System.Windows.Forms.TextBox()
        Me.txtoldpassword = New System.Windows.Forms.TextBox()
        Me.lblfilename = New System.Windows.Forms.Label()
        Me.lblwarning = New System.Windows.Forms.Label()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.lblConfirm = New System.Windows.Forms.Label()
        Me.lbloldpassword = New System.Windows.Forms.Label()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.fraopt.SuspendLayout()
        Me.Frahint.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraopt
        '
        Me.fraopt.BackColor = System.Drawing.SystemColors.Control
        Me.fraopt.Controls.Add(Me.optChange)
        Me.fraopt.Controls.Add(Me.optRemove)
        Me.fraopt.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraopt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraopt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraopt.Location = New System.Drawing.Point(104, 8)
        Me.fraopt.Name = "fraopt"
        Me.fraopt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraopt.Size = New System.Drawing.Size(257, 18)
        Me.fraopt.TabIndex = 16
        Me.fraopt.Visible = False
        '
        'optChange
        '
        Me.optChange.BackColor = System.Drawing.SystemColors.Control
        Me.optChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.optChange.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optChange.Location = New System.Drawing.Point(32, 0)
        Me.optChange.Name = "optChange"
        Me.optChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optChange.Size = New System.Drawing.Size(89, 20)
        Me.optChange.TabIndex = 18
        Me.optChange.TabStop = True
        Me.optChange.Text = "Change"
        Me.optChange.UseVisualStyleBackColor = False
        '
        'optRemove
        '
        Me.optRemove.BackColor = System.Drawing.SystemColors.Control
        Me.optRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRemove.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemove.Location = New System.Drawing.Point(176, 0)
        Me.optRemove.Name = "optRemove"
        Me.optRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemove.Size = New System.Drawing.Size(97, 17)
        Me.optRemove.TabIndex = 17
        Me.optRemove.TabStop = True
        Me.optRemove.Text = "Remove"
        Me.optRemove.UseVisualStyleBackColor = False
        '
        'cmdforgot
        '
        Me.cmdforgot.BackColor = System.Drawing.SystemColors.Control
        Me.cmdforgot.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdforgot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdforgot.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdforgot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdforgot.Location = New System.Drawing.Point(32, 248)
        Me.cmdforgot.Name = "cmdforgot"
        Me.cmdforgot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdforgot.Size = New System.Drawing.Size(116, 26)
        Me.cmdforgot.TabIndex = 7
        Me.cmdforgot.Text = "&Forgot Password"
        Me.cmdforgot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdforgot.UseVisualStyleBackColor = False
        Me.cmdforgot.Visible = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(192, 248)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(64, 26)
        Me.cmdok.TabIndex = 5
        Me.cmdok.Text = "&OK"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(304, 248)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(64, 26)
        Me.cmdcancel.TabIndex = 6
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'Frahint
        '
        Me.Frahint.BackColor = System.Drawing.SystemColors.Control
        Me.Frahint.Controls.Add(Me.txtHintAnswer)
        Me.Frahint.Controls.Add(Me.txtHintQuestion)
        Me.Frahint.Controls.Add(Me.Label2)
        Me.Frahint.Controls.Add(Me.Label1)
        Me.Frahint.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frahint.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frahint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frahint.Location = New System.Drawing.Point(8, 152)
        Me.Frahint.Name = "Frahint"
        Me.Frahint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frahint.Size = New System.Drawing.Size(419, 65)
        Me.Frahint.TabIndex = 13
        '
        'txtHintAnswer
        '
        Me.txtHintAnswer.AcceptsReturn = True
        Me.txtHintAnswer.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtHintAnswer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHintAnswer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHintAnswer.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHintAnswer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHintAnswer.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHintAnswer.Location = New System.Drawing.Point(112, 32)
        Me.txtHintAnswer.MaxLength = 0
        Me.txtHintAnswer.Name = "txtHintAnswer"
        Me.txtHintAnswer.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtHintAnswer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHintAnswer.Size = New System.Drawing.Size(307, 26)
        Me.txtHintAnswer.TabIndex = 4
        '
        'txtHintQuestion
        '
        Me.txtHintQuestion.AcceptsReturn = True
        Me.txtHintQuestion.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtHintQuestion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHintQuestion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHintQuestion.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHintQuestion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHintQuestion.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHintQuestion.Location = New System.Drawing.Point(112, 0)
        Me.txtHintQuestion.MaxLength = 0
        Me.txtHintQuestion.Name = "txtHintQuestion"
        Me.txtHintQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHintQuestion.Size = New System.Drawing.Size(307, 26)
        Me.txtHintQuestion.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(51, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Answer"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(87, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Hint Question"
        '
        'txtConfirm
        '
        Me.txtConfirm.AcceptsReturn = True
        Me.txtConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtConfirm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtConfirm.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtConfirm.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtConfirm.Location = New System.Drawing.Point(120, 107)
        Me.txtConfirm.MaxLength = 0
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtConfirm.Size = New System.Drawing.Size(307, 26)
        Me.txtConfirm.TabIndex = 2
        '
        'txtpassword
        '
        Me.txtpassword.AcceptsReturn = True
        Me.txtpassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtpassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtpassword.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtpassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtpassword.Location = New System.Drawing.Point(120, 73)
        Me.txtpassword.MaxLength = 0
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtpassword.Size = New System.Drawing.Size(307, 26)
        Me.txtpassword.TabIndex = 1
        '
        'txtoldpassword
        '
        Me.txtoldpassword.AcceptsReturn = True
        Me.txtoldpassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtoldpassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtoldpassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtoldpassword.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtoldpassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtoldpassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtoldpassword.Location = New System.Drawing.Point(120, 40)
        Me.txtoldpassword.MaxLength = 0
        Me.txtoldpassword.Name = "txtoldpassword"
        Me.txtoldpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtoldpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtoldpassword.Size = New System.Drawing.Size(307, 26)
        Me.txtoldpassword.TabIndex = 0
        '
        'lblfilename
        '
        Me.lblfilename.AutoSize = True
        Me.lblfilename.BackColor = System.Drawing.Color.Transparent
        Me.lblfilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfilename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblfilename.Location = New System.Drawing.Point(40, 304)
        Me.lblfilename.Name = "lblfilename"
        Me.lblfilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfilename.Size = New System.Drawing.Size(0, 16)
        Me.lblfilename.TabIndex = 19
        Me.lblfilename.Visible = False
        '
        'lblwarning
        '
        Me.lblwarning.BackColor = System.Drawing.SystemColors.Control
        Me.lblwarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblwarning.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwarning.ForeColor = System.Drawing.Color.Red
        Me.lblwarning.Location = New System.Drawing.Point(16, 0)
        Me.lblwarning.Name = "lblwarning"
        Me.lblwarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblwarning.Size = New System.Drawing.Size(417, 89)
        Me.lblwarning.TabIndex = 12
        Me.lblwarning.Visible = False
        '
        'lblPass
        '
        Me.lblPass.AutoSize = True
        Me.lblPass.BackColor = System.Drawing.Color.Transparent
        Me.lblPass.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPass.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPass.Location = New System.Drawing.Point(8, 80)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPass.Size = New System.Drawing.Size(65, 16)
        Me.lblPass.TabIndex = 11
        Me.lblPass.Text = "Password"
        '
        'lblConfirm
        '
        Me.lblConfirm.AutoSize = True
        Me.lblConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConfirm.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfirm.Location = New System.Drawing.Point(8, 112)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConfirm.Size = New System.Drawing.Size(113, 16)
        Me.lblConfirm.TabIndex = 10
        Me.lblConfirm.Text = "Confirm Password"
        '
        'lbloldpassword
        '
        Me.lbloldpassword.AutoSize = True
        Me.lbloldpassword.BackColor = System.Drawing.Color.Transparent
        Me.lbloldpassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbloldpassword.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbloldpassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbloldpassword.Location = New System.Drawing.Point(8, 48)
        Me.lbloldpassword.Name = "lbloldpassword"
        Me.lbloldpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbloldpassword.Size = New System.Drawing.Size(89, 16)
        Me.lbloldpassword.TabIndex = 9
        Me.lbloldpassword.Text = "Old Password"
        '
        'lblnote
        '
        Me.lblnote.AutoSize = True
        Me.lblnote.BackColor = System.Drawing.Color.Transparent
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblnote.Location = New System.Drawing.Point(96, 312)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(276, 16)
        Me.lblnote.TabIndex = 8
        Me.lblnote.Text = "Note : Settings effected only in the current file."
        Me.lblnote.Visible = False
        '
        'frmPassword
        '
        Me.AcceptButton = Me.cmdok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(443, 343)
        Me.Controls.Add(Me.fraopt)
        Me.Controls.Add(Me.cmdforgot)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.Frahint)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.txtpassword)
        Me.Controls.Add(Me.txtoldpassword)
        Me.Controls.Add(Me.lblfilename)
        Me.Controls.Add(Me.lblwarning)
        Me.Controls.Add(Me.lblPass)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.lbloldpassword)
        Me.Controls.Add(Me.lblnote)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(189, 232)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Security settings"
        Me.fraopt.ResumeLayout(False)
        Me.Frahint.ResumeLayout(False)
        Me.Frahint.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
