Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmmisadop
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
	Public WithEvents cmd_ais_cancel As System.Windows.Forms.Button
	Public WithEvents cmd_ais_import As System.Windows.Forms.Button
	Public WithEvents cmd_ais_browse As System.Windows.Forms.Button
	Public WithEvents txt_ais_json As System.Windows.Forms.TextBox
	Public WithEvents lbl_ais As System.Windows.Forms.Label
	Public WithEvents fra_ais_offline As System.Windows.Forms.Panel
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents cmdcnl As System.Windows.Forms.Button
	Public WithEvents cmdContinue As System.Windows.Forms.Button
	Public WithEvents cmbNoOfEmployee As System.Windows.Forms.ComboBox
	Public WithEvents cmdpdfBrowse As System.Windows.Forms.Button
	Public WithEvents txtForm16PdfPath As System.Windows.Forms.TextBox
	Public WithEvents lbl_form16pdf As System.Windows.Forms.Label
	Public WithEvents lblNoofemployes As System.Windows.Forms.Label
	Public WithEvents lblForm16PdfPath As System.Windows.Forms.Label
	Public WithEvents fraForm16Pdf As System.Windows.Forms.Panel
	Public WithEvents optaleverifynow As System.Windows.Forms.RadioButton
	Public WithEvents cmdeverify_continue As System.Windows.Forms.Button
	Public WithEvents cmdeverify_cancel As System.Windows.Forms.Button
	Public WithEvents lblselectverification As System.Windows.Forms.Label
	Public WithEvents fra_everification As System.Windows.Forms.GroupBox
	Public WithEvents Txtfilename As System.Windows.Forms.TextBox
	Public WithEvents cmdno As System.Windows.Forms.Button
	Public WithEvents cmdyes As System.Windows.Forms.Button
	Public WithEvents lblnewfilemsg As System.Windows.Forms.Label
	Public WithEvents lblfolderpath As System.Windows.Forms.Label
	Public WithEvents lblfilename As System.Windows.Forms.Label
	Public WithEvents franewfile As System.Windows.Forms.Panel
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents optalcaseno As System.Windows.Forms.RadioButton
	Public WithEvents optackno As System.Windows.Forms.RadioButton
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents frano As System.Windows.Forms.GroupBox
	Public WithEvents optalcasetax As System.Windows.Forms.RadioButton
	Public WithEvents optadtax As System.Windows.Forms.RadioButton
	Public WithEvents fratax As System.Windows.Forms.GroupBox
	Public WithEvents cmdok As System.Windows.Forms.Button
	Public WithEvents cmbward As System.Windows.Forms.ComboBox
	Public WithEvents lblward As System.Windows.Forms.Label
	Public WithEvents Optapaychallan As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Friend WithEvents lblereturnnote2 As System.Windows.Forms.Label
	Friend WithEvents lblereturnnote1 As System.Windows.Forms.Label
	Friend WithEvents optdsc As System.Windows.Forms.RadioButton
	Public WithEvents optaleverifylater As System.Windows.Forms.RadioButton
	Public WithEvents optsnditrv As System.Windows.Forms.RadioButton
#End Region
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fra_ais_offline = New System.Windows.Forms.Panel()
        Me.cmd_ais_cancel = New System.Windows.Forms.Button()
        Me.cmd_ais_import = New System.Windows.Forms.Button()
        Me.cmd_ais_browse = New System.Windows.Forms.Button()
        Me.txt_ais_json = New System.Windows.Forms.TextBox()
        Me.lbl_ais = New System.Windows.Forms.Label()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.fraForm16Pdf = New System.Windows.Forms.Panel()
        Me.cmdcnl = New System.Windows.Forms.Button()
        Me.cmdContinue = New System.Windows.Forms.Button()
        Me.cmbNoOfEmployee = New System.Windows.Forms.ComboBox()
        Me.cmdpdfBrowse = New System.Windows.Forms.Button()
        Me.txtForm16PdfPath = New System.Windows.Forms.TextBox()
        Me.lbl_form16pdf = New System.Windows.Forms.Label()
        Me.lblNoofemployes = New System.Windows.Forms.Label()
        Me.lblForm16PdfPath = New System.Windows.Forms.Label()
        Me.optaleverifynow = New System.Windows.Forms.RadioButton()
        Me.cmdeverify_continue = New System.Windows.Forms.Button()
        Me.cmdeverify_cancel = New System.Windows.Forms.Button()
        Me.fra_everification = New System.Windows.Forms.GroupBox()
        Me.lblereturnnote2 = New System.Windows.Forms.Label()
        Me.lblereturnnote1 = New System.Windows.Forms.Label()
        Me.lblselectverification = New System.Windows.Forms.Label()
        Me.franewfile = New System.Windows.Forms.Panel()
        Me.Txtfilename = New System.Windows.Forms.TextBox()
        Me.cmdno = New System.Windows.Forms.Button()
        Me.cmdyes = New System.Windows.Forms.Button()
        Me.lblnewfilemsg = New System.Windows.Forms.Label()
        Me.lblfolderpath = New System.Windows.Forms.Label()
        Me.lblfilename = New System.Windows.Forms.Label()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.frano = New System.Windows.Forms.GroupBox()
        Me.optalcaseno = New System.Windows.Forms.RadioButton()
        Me.optackno = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.fratax = New System.Windows.Forms.GroupBox()
        Me.optalcasetax = New System.Windows.Forms.RadioButton()
        Me.optadtax = New System.Windows.Forms.RadioButton()
        Me.cmdok = New System.Windows.Forms.Button()
        Me.cmbward = New System.Windows.Forms.ComboBox()
        Me.lblward = New System.Windows.Forms.Label()
        Me.Optapaychallan = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optdsc = New System.Windows.Forms.RadioButton()
        Me.optaleverifylater = New System.Windows.Forms.RadioButton()
        Me.optsnditrv = New System.Windows.Forms.RadioButton()
        Me.fra_ais_offline.SuspendLayout()
        Me.fraForm16Pdf.SuspendLayout()
        Me.fra_everification.SuspendLayout()
        Me.franewfile.SuspendLayout()
        Me.frano.SuspendLayout()
        Me.fratax.SuspendLayout()
        CType(Me.Optapaychallan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fra_ais_offline
        '
        Me.fra_ais_offline.BackColor = System.Drawing.SystemColors.Control
        Me.fra_ais_offline.Controls.Add(Me.cmd_ais_cancel)
        Me.fra_ais_offline.Controls.Add(Me.cmd_ais_import)
        Me.fra_ais_offline.Controls.Add(Me.cmd_ais_browse)
        Me.fra_ais_offline.Controls.Add(Me.txt_ais_json)
        Me.fra_ais_offline.Controls.Add(Me.lbl_ais)
        Me.fra_ais_offline.Cursor = System.Windows.Forms.Cursors.Default
        Me.fra_ais_offline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fra_ais_offline.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra_ais_offline.Location = New System.Drawing.Point(0, 0)
        Me.fra_ais_offline.Name = "fra_ais_offline"
        Me.fra_ais_offline.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra_ais_offline.Size = New System.Drawing.Size(523, 170)
        Me.fra_ais_offline.TabIndex = 42
        Me.fra_ais_offline.Visible = False
        '
        'cmd_ais_cancel
        '
        Me.cmd_ais_cancel.AutoSize = True
        Me.cmd_ais_cancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_ais_cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_ais_cancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_ais_cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_ais_cancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_ais_cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_ais_cancel.Location = New System.Drawing.Point(272, 93)
        Me.cmd_ais_cancel.Name = "cmd_ais_cancel"
        Me.cmd_ais_cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_ais_cancel.Size = New System.Drawing.Size(93, 28)
        Me.cmd_ais_cancel.TabIndex = 46
        Me.cmd_ais_cancel.Text = "Cancel"
        Me.cmd_ais_cancel.UseVisualStyleBackColor = False
        '
        'cmd_ais_import
        '
        Me.cmd_ais_import.AutoSize = True
        Me.cmd_ais_import.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_ais_import.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_ais_import.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_ais_import.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_ais_import.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_ais_import.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_ais_import.Location = New System.Drawing.Point(112, 93)
        Me.cmd_ais_import.Name = "cmd_ais_import"
        Me.cmd_ais_import.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_ais_import.Size = New System.Drawing.Size(93, 28)
        Me.cmd_ais_import.TabIndex = 45
        Me.cmd_ais_import.Text = "Import"
        Me.cmd_ais_import.UseVisualStyleBackColor = False
        '
        'cmd_ais_browse
        '
        Me.cmd_ais_browse.AutoSize = True
        Me.cmd_ais_browse.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_ais_browse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_ais_browse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_ais_browse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_ais_browse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_ais_browse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_ais_browse.Location = New System.Drawing.Point(400, 45)
        Me.cmd_ais_browse.Name = "cmd_ais_browse"
        Me.cmd_ais_browse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_ais_browse.Size = New System.Drawing.Size(93, 28)
        Me.cmd_ais_browse.TabIndex = 44
        Me.cmd_ais_browse.Text = "Browse"
        Me.cmd_ais_browse.UseVisualStyleBackColor = False
        '
        'txt_ais_json
        '
        Me.txt_ais_json.AcceptsReturn = True
        Me.txt_ais_json.BackColor = System.Drawing.SystemColors.Window
        Me.txt_ais_json.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_ais_json.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txt_ais_json.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ais_json.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_ais_json.Location = New System.Drawing.Point(24, 45)
        Me.txt_ais_json.MaxLength = 0
        Me.txt_ais_json.Name = "txt_ais_json"
        Me.txt_ais_json.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt_ais_json.Size = New System.Drawing.Size(353, 15)
        Me.txt_ais_json.TabIndex = 43
        '
        'lbl_ais
        '
        Me.lbl_ais.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ais.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_ais.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ais.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_ais.Location = New System.Drawing.Point(24, 22)
        Me.lbl_ais.Name = "lbl_ais"
        Me.lbl_ais.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_ais.Size = New System.Drawing.Size(130, 31)
        Me.lbl_ais.TabIndex = 47
        Me.lbl_ais.Text = "Select AIS JSON file"
        '
        'fraForm16Pdf
        '
        Me.fraForm16Pdf.BackColor = System.Drawing.SystemColors.Control
        Me.fraForm16Pdf.Controls.Add(Me.cmdcnl)
        Me.fraForm16Pdf.Controls.Add(Me.cmdContinue)
        Me.fraForm16Pdf.Controls.Add(Me.cmbNoOfEmployee)
        Me.fraForm16Pdf.Controls.Add(Me.cmdpdfBrowse)
        Me.fraForm16Pdf.Controls.Add(Me.txtForm16PdfPath)
        Me.fraForm16Pdf.Controls.Add(Me.lbl_form16pdf)
        Me.fraForm16Pdf.Controls.Add(Me.lblNoofemployes)
        Me.fraForm16Pdf.Controls.Add(Me.lblForm16PdfPath)
        Me.fraForm16Pdf.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraForm16Pdf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraForm16Pdf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraForm16Pdf.Location = New System.Drawing.Point(0, 0)
        Me.fraForm16Pdf.Name = "fraForm16Pdf"
        Me.fraForm16Pdf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraForm16Pdf.Size = New System.Drawing.Size(544, 192)
        Me.fraForm16Pdf.TabIndex = 24
        Me.fraForm16Pdf.Visible = False
        '
        'cmdcnl
        '
        Me.cmdcnl.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcnl.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcnl.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcnl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcnl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcnl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcnl.Location = New System.Drawing.Point(312, 111)
        Me.cmdcnl.Name = "cmdcnl"
        Me.cmdcnl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcnl.Size = New System.Drawing.Size(93, 31)
        Me.cmdcnl.TabIndex = 29
        Me.cmdcnl.Text = "Cancel"
        Me.cmdcnl.UseVisualStyleBackColor = False
        '
        'cmdContinue
        '
        Me.cmdContinue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdContinue.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdContinue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdContinue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdContinue.Location = New System.Drawing.Point(160, 111)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdContinue.Size = New System.Drawing.Size(93, 31)
        Me.cmdContinue.TabIndex = 28
        Me.cmdContinue.Text = "Continue"
        Me.cmdContinue.UseVisualStyleBackColor = False
        '
        'cmbNoOfEmployee
        '
        Me.cmbNoOfEmployee.BackColor = System.Drawing.SystemColors.Window
        Me.cmbNoOfEmployee.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbNoOfEmployee.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNoOfEmployee.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbNoOfEmployee.Location = New System.Drawing.Point(160, 74)
        Me.cmbNoOfEmployee.Name = "cmbNoOfEmployee"
        Me.cmbNoOfEmployee.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbNoOfEmployee.Size = New System.Drawing.Size(249, 21)
        Me.cmbNoOfEmployee.TabIndex = 27
        '
        'cmdpdfBrowse
        '
        Me.cmdpdfBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdpdfBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdpdfBrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdpdfBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdpdfBrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdpdfBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdpdfBrowse.Location = New System.Drawing.Point(440, 30)
        Me.cmdpdfBrowse.Name = "cmdpdfBrowse"
        Me.cmdpdfBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdpdfBrowse.Size = New System.Drawing.Size(69, 25)
        Me.cmdpdfBrowse.TabIndex = 26
        Me.cmdpdfBrowse.Text = "Browse"
        Me.cmdpdfBrowse.UseVisualStyleBackColor = False
        '
        'txtForm16PdfPath
        '
        Me.txtForm16PdfPath.AcceptsReturn = True
        Me.txtForm16PdfPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtForm16PdfPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtForm16PdfPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtForm16PdfPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtForm16PdfPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtForm16PdfPath.Location = New System.Drawing.Point(160, 30)
        Me.txtForm16PdfPath.MaxLength = 0
        Me.txtForm16PdfPath.Name = "txtForm16PdfPath"
        Me.txtForm16PdfPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtForm16PdfPath.Size = New System.Drawing.Size(249, 15)
        Me.txtForm16PdfPath.TabIndex = 25
        '
        'lbl_form16pdf
        '
        Me.lbl_form16pdf.BackColor = System.Drawing.Color.Transparent
        Me.lbl_form16pdf.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_form16pdf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_form16pdf.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_form16pdf.Location = New System.Drawing.Point(40, 155)
        Me.lbl_form16pdf.Name = "lbl_form16pdf"
        Me.lbl_form16pdf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_form16pdf.Size = New System.Drawing.Size(361, 62)
        Me.lbl_form16pdf.TabIndex = 32
        Me.lbl_form16pdf.Text = "Note: Import option is available only for ITR-1 and ITR-4."
        '
        'lblNoofemployes
        '
        Me.lblNoofemployes.AutoSize = True
        Me.lblNoofemployes.BackColor = System.Drawing.Color.Transparent
        Me.lblNoofemployes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoofemployes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoofemployes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblNoofemployes.Location = New System.Drawing.Point(40, 74)
        Me.lblNoofemployes.Name = "lblNoofemployes"
        Me.lblNoofemployes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoofemployes.Size = New System.Drawing.Size(63, 16)
        Me.lblNoofemployes.TabIndex = 31
        Me.lblNoofemployes.Text = "Employer"
        '
        'lblForm16PdfPath
        '
        Me.lblForm16PdfPath.AutoSize = True
        Me.lblForm16PdfPath.BackColor = System.Drawing.Color.Transparent
        Me.lblForm16PdfPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblForm16PdfPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForm16PdfPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblForm16PdfPath.Location = New System.Drawing.Point(40, 30)
        Me.lblForm16PdfPath.Name = "lblForm16PdfPath"
        Me.lblForm16PdfPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblForm16PdfPath.Size = New System.Drawing.Size(94, 16)
        Me.lblForm16PdfPath.TabIndex = 30
        Me.lblForm16PdfPath.Text = "Form 16 (PDF)"
        '
        'optaleverifynow
        '
        Me.optaleverifynow.AutoSize = True
        Me.optaleverifynow.BackColor = System.Drawing.SystemColors.Control
        Me.optaleverifynow.Cursor = System.Windows.Forms.Cursors.Default
        Me.optaleverifynow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optaleverifynow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optaleverifynow.Location = New System.Drawing.Point(15, 43)
        Me.optaleverifynow.Margin = New System.Windows.Forms.Padding(2)
        Me.optaleverifynow.Name = "optaleverifynow"
        Me.optaleverifynow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optaleverifynow.Size = New System.Drawing.Size(108, 20)
        Me.optaleverifynow.TabIndex = 21
        Me.optaleverifynow.TabStop = True
        Me.optaleverifynow.Text = "Aadhaar OTP "
        Me.optaleverifynow.UseVisualStyleBackColor = False
        Me.optaleverifynow.Visible = False
        '
        'cmdeverify_continue
        '
        Me.cmdeverify_continue.AutoSize = True
        Me.cmdeverify_continue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdeverify_continue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdeverify_continue.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdeverify_continue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdeverify_continue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdeverify_continue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdeverify_continue.Location = New System.Drawing.Point(141, 56)
        Me.cmdeverify_continue.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdeverify_continue.Name = "cmdeverify_continue"
        Me.cmdeverify_continue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdeverify_continue.Size = New System.Drawing.Size(71, 28)
        Me.cmdeverify_continue.TabIndex = 20
        Me.cmdeverify_continue.Text = "Continue"
        Me.cmdeverify_continue.UseVisualStyleBackColor = False
        Me.cmdeverify_continue.Visible = False
        '
        'cmdeverify_cancel
        '
        Me.cmdeverify_cancel.AutoSize = True
        Me.cmdeverify_cancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdeverify_cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdeverify_cancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdeverify_cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdeverify_cancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdeverify_cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdeverify_cancel.Location = New System.Drawing.Point(28, 56)
        Me.cmdeverify_cancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdeverify_cancel.Name = "cmdeverify_cancel"
        Me.cmdeverify_cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdeverify_cancel.Size = New System.Drawing.Size(56, 28)
        Me.cmdeverify_cancel.TabIndex = 19
        Me.cmdeverify_cancel.Text = "Exit"
        Me.cmdeverify_cancel.UseVisualStyleBackColor = False
        Me.cmdeverify_cancel.Visible = False
        '
        'fra_everification
        '
        Me.fra_everification.BackColor = System.Drawing.SystemColors.Control
        Me.fra_everification.Controls.Add(Me.lblereturnnote2)
        Me.fra_everification.Controls.Add(Me.lblereturnnote1)
        Me.fra_everification.Controls.Add(Me.lblselectverification)
        Me.fra_everification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fra_everification.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fra_everification.Location = New System.Drawing.Point(0, -2)
        Me.fra_everification.Margin = New System.Windows.Forms.Padding(2)
        Me.fra_everification.Name = "fra_everification"
        Me.fra_everification.Padding = New System.Windows.Forms.Padding(0)
        Me.fra_everification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fra_everification.Size = New System.Drawing.Size(500, 300)
        Me.fra_everification.TabIndex = 18
        Me.fra_everification.TabStop = False
        Me.fra_everification.Visible = False
        '
        'lblereturnnote2
        '
        Me.lblereturnnote2.AutoSize = True
        Me.lblereturnnote2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblereturnnote2.Location = New System.Drawing.Point(15, 76)
        Me.lblereturnnote2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblereturnnote2.Name = "lblereturnnote2"
        Me.lblereturnnote2.Size = New System.Drawing.Size(0, 16)
        Me.lblereturnnote2.TabIndex = 25
        Me.lblereturnnote2.Visible = False
        '
        'lblereturnnote1
        '
        Me.lblereturnnote1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblereturnnote1.Location = New System.Drawing.Point(15, 76)
        Me.lblereturnnote1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblereturnnote1.Name = "lblereturnnote1"
        Me.lblereturnnote1.Size = New System.Drawing.Size(225, 12)
        Me.lblereturnnote1.TabIndex = 24
        '
        'lblselectverification
        '
        Me.lblselectverification.AutoSize = True
        Me.lblselectverification.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblselectverification.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblselectverification.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblselectverification.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblselectverification.Location = New System.Drawing.Point(15, 14)
        Me.lblselectverification.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblselectverification.Name = "lblselectverification"
        Me.lblselectverification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblselectverification.Size = New System.Drawing.Size(188, 17)
        Me.lblselectverification.TabIndex = 23
        Me.lblselectverification.Text = "Select a Verification method"
        Me.lblselectverification.Visible = False
        '
        'franewfile
        '
        Me.franewfile.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.franewfile.Controls.Add(Me.Txtfilename)
        Me.franewfile.Controls.Add(Me.cmdno)
        Me.franewfile.Controls.Add(Me.cmdyes)
        Me.franewfile.Controls.Add(Me.lblnewfilemsg)
        Me.franewfile.Controls.Add(Me.lblfolderpath)
        Me.franewfile.Controls.Add(Me.lblfilename)
        Me.franewfile.Cursor = System.Windows.Forms.Cursors.Default
        Me.franewfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.franewfile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.franewfile.Location = New System.Drawing.Point(0, 0)
        Me.franewfile.Name = "franewfile"
        Me.franewfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.franewfile.Size = New System.Drawing.Size(481, 201)
        Me.franewfile.TabIndex = 10
        Me.franewfile.Visible = False
        '
        'Txtfilename
        '
        Me.Txtfilename.AcceptsReturn = True
        Me.Txtfilename.BackColor = System.Drawing.SystemColors.Window
        Me.Txtfilename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txtfilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txtfilename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txtfilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txtfilename.Location = New System.Drawing.Point(135, 104)
        Me.Txtfilename.MaxLength = 0
        Me.Txtfilename.Name = "Txtfilename"
        Me.Txtfilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtfilename.Size = New System.Drawing.Size(340, 22)
        Me.Txtfilename.TabIndex = 16
        '
        'cmdno
        '
        Me.cmdno.BackColor = System.Drawing.SystemColors.Control
        Me.cmdno.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdno.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdno.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdno.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdno.Location = New System.Drawing.Point(216, 171)
        Me.cmdno.Name = "cmdno"
        Me.cmdno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdno.Size = New System.Drawing.Size(90, 30)
        Me.cmdno.TabIndex = 13
        Me.cmdno.Text = "No"
        Me.cmdno.UseVisualStyleBackColor = False
        '
        'cmdyes
        '
        Me.cmdyes.BackColor = System.Drawing.SystemColors.Control
        Me.cmdyes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdyes.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdyes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdyes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdyes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdyes.Location = New System.Drawing.Point(120, 171)
        Me.cmdyes.Name = "cmdyes"
        Me.cmdyes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdyes.Size = New System.Drawing.Size(90, 30)
        Me.cmdyes.TabIndex = 12
        Me.cmdyes.Text = "Yes"
        Me.cmdyes.UseVisualStyleBackColor = False
        '
        'lblnewfilemsg
        '
        Me.lblnewfilemsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblnewfilemsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnewfilemsg.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnewfilemsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblnewfilemsg.Location = New System.Drawing.Point(48, 15)
        Me.lblnewfilemsg.Name = "lblnewfilemsg"
        Me.lblnewfilemsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnewfilemsg.Size = New System.Drawing.Size(0, 40)
        Me.lblnewfilemsg.TabIndex = 15
        Me.lblnewfilemsg.UseCompatibleTextRendering = True
        '
        'lblfolderpath
        '
        Me.lblfolderpath.AutoSize = True
        Me.lblfolderpath.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblfolderpath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfolderpath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfolderpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblfolderpath.Location = New System.Drawing.Point(48, 136)
        Me.lblfolderpath.Name = "lblfolderpath"
        Me.lblfolderpath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfolderpath.Size = New System.Drawing.Size(64, 16)
        Me.lblfolderpath.TabIndex = 14
        Me.lblfolderpath.Text = "File Path:"
        '
        'lblfilename
        '
        Me.lblfilename.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblfilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblfilename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblfilename.Location = New System.Drawing.Point(48, 104)
        Me.lblfilename.Name = "lblfilename"
        Me.lblfilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblfilename.Size = New System.Drawing.Size(100, 19)
        Me.lblfilename.TabIndex = 11
        Me.lblfilename.Text = "File Name:"
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(272, 156)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(89, 31)
        Me.cmdcancel.TabIndex = 6
        Me.cmdcancel.Text = "&Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'frano
        '
        Me.frano.BackColor = System.Drawing.SystemColors.Control
        Me.frano.Controls.Add(Me.optalcaseno)
        Me.frano.Controls.Add(Me.optackno)
        Me.frano.Controls.Add(Me.Label1)
        Me.frano.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frano.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frano.Location = New System.Drawing.Point(16, 97)
        Me.frano.Name = "frano"
        Me.frano.Padding = New System.Windows.Forms.Padding(0)
        Me.frano.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frano.Size = New System.Drawing.Size(449, 45)
        Me.frano.TabIndex = 9
        Me.frano.TabStop = False
        '
        'optalcaseno
        '
        Me.optalcaseno.BackColor = System.Drawing.SystemColors.Control
        Me.optalcaseno.Checked = True
        Me.optalcaseno.Cursor = System.Windows.Forms.Cursors.Default
        Me.optalcaseno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optalcaseno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optalcaseno.Location = New System.Drawing.Point(16, 15)
        Me.optalcaseno.Name = "optalcaseno"
        Me.optalcaseno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optalcaseno.Size = New System.Drawing.Size(105, 16)
        Me.optalcaseno.TabIndex = 3
        Me.optalcaseno.TabStop = True
        Me.optalcaseno.Text = "All &cases"
        Me.optalcaseno.UseVisualStyleBackColor = False
        '
        'optackno
        '
        Me.optackno.BackColor = System.Drawing.SystemColors.Control
        Me.optackno.Cursor = System.Windows.Forms.Cursors.Default
        Me.optackno.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optackno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optackno.Location = New System.Drawing.Point(176, 15)
        Me.optackno.Name = "optackno"
        Me.optackno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optackno.Size = New System.Drawing.Size(265, 16)
        Me.optackno.TabIndex = 4
        Me.optackno.TabStop = True
        Me.optackno.Text = "Cases without &Ack. Number only"
        Me.optackno.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(0, 16)
        Me.Label1.TabIndex = 17
        '
        'fratax
        '
        Me.fratax.BackColor = System.Drawing.SystemColors.Control
        Me.fratax.Controls.Add(Me.optalcasetax)
        Me.fratax.Controls.Add(Me.optadtax)
        Me.fratax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fratax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fratax.Location = New System.Drawing.Point(16, 37)
        Me.fratax.Name = "fratax"
        Me.fratax.Padding = New System.Windows.Forms.Padding(0)
        Me.fratax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fratax.Size = New System.Drawing.Size(449, 45)
        Me.fratax.TabIndex = 8
        Me.fratax.TabStop = False
        '
        'optalcasetax
        '
        Me.optalcasetax.BackColor = System.Drawing.SystemColors.Control
        Me.optalcasetax.Checked = True
        Me.optalcasetax.Cursor = System.Windows.Forms.Cursors.Default
        Me.optalcasetax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optalcasetax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optalcasetax.Location = New System.Drawing.Point(16, 22)
        Me.optalcasetax.Name = "optalcasetax"
        Me.optalcasetax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optalcasetax.Size = New System.Drawing.Size(105, 16)
        Me.optalcasetax.TabIndex = 1
        Me.optalcasetax.TabStop = True
        Me.optalcasetax.Text = "A&ll cases"
        Me.optalcasetax.UseVisualStyleBackColor = False
        '
        'optadtax
        '
        Me.optadtax.BackColor = System.Drawing.SystemColors.Control
        Me.optadtax.Cursor = System.Windows.Forms.Cursors.Default
        Me.optadtax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optadtax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optadtax.Location = New System.Drawing.Point(176, 22)
        Me.optadtax.Name = "optadtax"
        Me.optadtax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optadtax.Size = New System.Drawing.Size(225, 16)
        Me.optadtax.TabIndex = 2
        Me.optadtax.TabStop = True
        Me.optadtax.Text = "Advance &Tax payable cases only"
        Me.optadtax.UseVisualStyleBackColor = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(120, 156)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(89, 31)
        Me.cmdok.TabIndex = 5
        Me.cmdok.Text = "&OK"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'cmbward
        '
        Me.cmbward.BackColor = System.Drawing.SystemColors.Window
        Me.cmbward.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbward.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbward.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbward.Location = New System.Drawing.Point(160, 7)
        Me.cmbward.Name = "cmbward"
        Me.cmbward.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbward.Size = New System.Drawing.Size(161, 21)
        Me.cmbward.TabIndex = 0
        '
        'lblward
        '
        Me.lblward.AutoSize = True
        Me.lblward.BackColor = System.Drawing.Color.Transparent
        Me.lblward.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblward.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblward.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblward.Location = New System.Drawing.Point(40, 7)
        Me.lblward.Name = "lblward"
        Me.lblward.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblward.Size = New System.Drawing.Size(39, 16)
        Me.lblward.TabIndex = 7
        Me.lblward.Text = "&Ward"
        '
        'optdsc
        '
        Me.optdsc.AutoSize = True
        Me.optdsc.BackColor = System.Drawing.SystemColors.Control
        Me.optdsc.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.optdsc.Location = New System.Drawing.Point(116, 40)
        Me.optdsc.Margin = New System.Windows.Forms.Padding(2)
        Me.optdsc.Name = "optdsc"
        Me.optdsc.Size = New System.Drawing.Size(53, 20)
        Me.optdsc.TabIndex = 43
        Me.optdsc.TabStop = True
        Me.optdsc.Text = "DSC"
        Me.optdsc.UseVisualStyleBackColor = False
        Me.optdsc.Visible = False
        '
        'optaleverifylater
        '
        Me.optaleverifylater.AutoSize = True
        Me.optaleverifylater.BackColor = System.Drawing.SystemColors.Control
        Me.optaleverifylater.Cursor = System.Windows.Forms.Cursors.Default
        Me.optaleverifylater.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optaleverifylater.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optaleverifylater.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.optaleverifylater.Location = New System.Drawing.Point(76, 34)
        Me.optaleverifylater.Margin = New System.Windows.Forms.Padding(2)
        Me.optaleverifylater.Name = "optaleverifylater"
        Me.optaleverifylater.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optaleverifylater.Size = New System.Drawing.Size(98, 20)
        Me.optaleverifylater.TabIndex = 44
        Me.optaleverifylater.TabStop = True
        Me.optaleverifylater.Text = "e-Verify later"
        Me.optaleverifylater.UseVisualStyleBackColor = False
        Me.optaleverifylater.Visible = False
        '
        'optsnditrv
        '
        Me.optsnditrv.AutoSize = True
        Me.optsnditrv.BackColor = System.Drawing.SystemColors.Control
        Me.optsnditrv.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optsnditrv.Location = New System.Drawing.Point(0, 0)
        Me.optsnditrv.Name = "optsnditrv"
        Me.optsnditrv.Size = New System.Drawing.Size(92, 20)
        Me.optsnditrv.TabIndex = 46
        Me.optsnditrv.TabStop = True
        Me.optsnditrv.Text = "Send ITR-V"
        Me.optsnditrv.UseVisualStyleBackColor = False
        Me.optsnditrv.Visible = False
        '
        'frmmisadop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(603, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.optsnditrv)
        Me.Controls.Add(Me.optaleverifylater)
        Me.Controls.Add(Me.optdsc)
        Me.Controls.Add(Me.fra_ais_offline)
        Me.Controls.Add(Me.fraForm16Pdf)
        Me.Controls.Add(Me.optaleverifynow)
        Me.Controls.Add(Me.cmdeverify_continue)
        Me.Controls.Add(Me.cmdeverify_cancel)
        Me.Controls.Add(Me.fra_everification)
        Me.Controls.Add(Me.franewfile)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.frano)
        Me.Controls.Add(Me.fratax)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.cmbward)
        Me.Controls.Add(Me.lblward)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmmisadop"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Options"
        Me.fra_ais_offline.ResumeLayout(False)
        Me.fra_ais_offline.PerformLayout()
        Me.fraForm16Pdf.ResumeLayout(False)
        Me.fraForm16Pdf.PerformLayout()
        Me.fra_everification.ResumeLayout(False)
        Me.fra_everification.PerformLayout()
        Me.franewfile.ResumeLayout(False)
        Me.franewfile.PerformLayout()
        Me.frano.ResumeLayout(False)
        Me.frano.PerformLayout()
        Me.fratax.ResumeLayout(False)
        CType(Me.Optapaychallan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
