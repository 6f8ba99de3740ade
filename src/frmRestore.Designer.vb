<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRestore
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
	Public WithEvents cmdadvancesearch As System.Windows.Forms.Button
	Public WithEvents cmdcontinue As System.Windows.Forms.Button
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents cmdChange As System.Windows.Forms.Button
	Public WithEvents TxtDataPath As System.Windows.Forms.TextBox
	Public WithEvents cmdbrowse As System.Windows.Forms.Button
	Public WithEvents chkOtherData As System.Windows.Forms.CheckBox
	Public WithEvents ChkTaxData As System.Windows.Forms.CheckBox
	Public WithEvents OptTaxData As System.Windows.Forms.RadioButton
	Public WithEvents optOtherData As System.Windows.Forms.RadioButton
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents _OptBucket_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBucket_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBucket_3 As System.Windows.Forms.RadioButton
	Public WithEvents _OptBucket_4 As System.Windows.Forms.RadioButton
	Public WithEvents fraRestoreOther As System.Windows.Forms.GroupBox
	Public WithEvents txtBackUpPath As System.Windows.Forms.TextBox
	Public WithEvents MsfgOtherData As AxwingridCAERPV1.Axwingrid
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents PrgRestore As System.Windows.Forms.ProgressBar
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents OptBucket As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRestore))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdcontinue = New System.Windows.Forms.Button
		Me.cmdcancel = New System.Windows.Forms.Button
		Me.cmdChange = New System.Windows.Forms.Button
		Me.cmdbrowse = New System.Windows.Forms.Button
		Me.Frame3 = New System.Windows.Forms.Panel
		Me.cmdadvancesearch = New System.Windows.Forms.Button
		Me.TxtDataPath = New System.Windows.Forms.TextBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.chkOtherData = New System.Windows.Forms.CheckBox
		Me.ChkTaxData = New System.Windows.Forms.CheckBox
		Me.OptTaxData = New System.Windows.Forms.RadioButton
		Me.optOtherData = New System.Windows.Forms.RadioButton
		Me.fraRestoreOther = New System.Windows.Forms.GroupBox
		Me._OptBucket_2 = New System.Windows.Forms.RadioButton
		Me._OptBucket_1 = New System.Windows.Forms.RadioButton
		Me._OptBucket_3 = New System.Windows.Forms.RadioButton
		Me._OptBucket_4 = New System.Windows.Forms.RadioButton
		Me.txtBackUpPath = New System.Windows.Forms.TextBox
		Me.MsfgOtherData = New AxwingridCAERPV1.Axwingrid
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.PrgRestore = New System.Windows.Forms.ProgressBar
		Me.Label3 = New System.Windows.Forms.Label
		Me.OptBucket = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fdbrowse = New System.Windows.Forms.FolderBrowserDialog
		Me.Frame3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.fraRestoreOther.SuspendLayout()
		CType(Me.MsfgOtherData, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OptBucket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdcontinue.BackColor = System.Drawing.SystemColors.Control
		Me.cmdcontinue.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdcontinue.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdcontinue.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdcontinue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdcontinue.Location = New System.Drawing.Point(149, 351)
		Me.cmdcontinue.Name = "cmdcontinue"
		Me.cmdcontinue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdcontinue.Size = New System.Drawing.Size(98, 33)
		Me.cmdcontinue.TabIndex = 12
		Me.cmdcontinue.Text = "Co&ntinue"
		Me.ToolTip1.SetToolTip(Me.cmdcontinue, "Restore files")
		Me.cmdcontinue.UseVisualStyleBackColor = False
		Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdcancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdcancel.Location = New System.Drawing.Point(289, 353)
		Me.cmdcancel.Name = "cmdcancel"
		Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdcancel.Size = New System.Drawing.Size(98, 33)
		Me.cmdcancel.TabIndex = 13
		Me.cmdcancel.Text = "&Cancel"
		Me.ToolTip1.SetToolTip(Me.cmdcancel, "Close")
		Me.cmdcancel.UseVisualStyleBackColor = False
		Me.cmdChange.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdChange.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdChange.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChange.Location = New System.Drawing.Point(439, 312)
		Me.cmdChange.Name = "cmdChange"
		Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdChange.Size = New System.Drawing.Size(62, 26)
		Me.cmdChange.TabIndex = 11
		Me.cmdChange.Text = "C&hange"
		Me.ToolTip1.SetToolTip(Me.cmdChange, "Select restore path")
		Me.cmdChange.UseVisualStyleBackColor = False
		Me.cmdbrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdbrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdbrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdbrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdbrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdbrowse.Location = New System.Drawing.Point(426, 235)
		Me.cmdbrowse.Name = "cmdbrowse"
		Me.cmdbrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdbrowse.Size = New System.Drawing.Size(62, 24)
		Me.cmdbrowse.TabIndex = 9
		Me.cmdbrowse.Text = "&Browse"
		Me.ToolTip1.SetToolTip(Me.cmdbrowse, "Select the periodic auto backup Path")
		Me.cmdbrowse.UseVisualStyleBackColor = False
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.cmdadvancesearch)
		Me.Frame3.Controls.Add(Me.cmdcontinue)
		Me.Frame3.Controls.Add(Me.cmdcancel)
		Me.Frame3.Controls.Add(Me.cmdChange)
		Me.Frame3.Controls.Add(Me.TxtDataPath)
		Me.Frame3.Controls.Add(Me.Frame1)
		Me.Frame3.Controls.Add(Me.Label1)
		Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(4, 4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(547, 390)
		Me.Frame3.TabIndex = 0
		Me.cmdadvancesearch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdadvancesearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdadvancesearch.FlatAppearance.BorderColor = System.Drawing.Color.Gray
		Me.cmdadvancesearch.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdadvancesearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdadvancesearch.Location = New System.Drawing.Point(8, 351)
		Me.cmdadvancesearch.Name = "cmdadvancesearch"
		Me.cmdadvancesearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdadvancesearch.Size = New System.Drawing.Size(121, 33)
		Me.cmdadvancesearch.TabIndex = 23
		Me.cmdadvancesearch.Text = "Advanced Search"
		Me.cmdadvancesearch.UseVisualStyleBackColor = False
		Me.TxtDataPath.AcceptsReturn = True
		Me.TxtDataPath.BackColor = System.Drawing.SystemColors.Window
		Me.TxtDataPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TxtDataPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtDataPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtDataPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtDataPath.Location = New System.Drawing.Point(39, 312)
		Me.TxtDataPath.MaxLength = 0
		Me.TxtDataPath.Name = "TxtDataPath"
		Me.TxtDataPath.ReadOnly = True
		Me.TxtDataPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtDataPath.Size = New System.Drawing.Size(372, 22)
		Me.TxtDataPath.TabIndex = 10
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmdbrowse)
		Me.Frame1.Controls.Add(Me.Frame4)
		Me.Frame1.Controls.Add(Me.fraRestoreOther)
		Me.Frame1.Controls.Add(Me.txtBackUpPath)
		Me.Frame1.Controls.Add(Me.MsfgOtherData)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(10, 9)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(534, 278)
		Me.Frame1.TabIndex = 15
		Me.Frame1.TabStop = False
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.chkOtherData)
		Me.Frame4.Controls.Add(Me.ChkTaxData)
		Me.Frame4.Controls.Add(Me.OptTaxData)
		Me.Frame4.Controls.Add(Me.optOtherData)
		Me.Frame4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(20, 19)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(209, 45)
		Me.Frame4.TabIndex = 17
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Restore What?"
		Me.chkOtherData.BackColor = System.Drawing.SystemColors.Control
		Me.chkOtherData.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOtherData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOtherData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOtherData.Location = New System.Drawing.Point(116, 20)
		Me.chkOtherData.Name = "chkOtherData"
		Me.chkOtherData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOtherData.Size = New System.Drawing.Size(90, 19)
		Me.chkOtherData.TabIndex = 2
		Me.chkOtherData.Text = "&Other Data"
		Me.chkOtherData.UseVisualStyleBackColor = False
		Me.ChkTaxData.BackColor = System.Drawing.SystemColors.Control
		Me.ChkTaxData.Checked = True
		Me.ChkTaxData.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ChkTaxData.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkTaxData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkTaxData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkTaxData.Location = New System.Drawing.Point(9, 19)
		Me.ChkTaxData.Name = "ChkTaxData"
		Me.ChkTaxData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkTaxData.Size = New System.Drawing.Size(108, 19)
		Me.ChkTaxData.TabIndex = 1
		Me.ChkTaxData.Text = "&Tax/GST Data"
		Me.ChkTaxData.UseVisualStyleBackColor = False
		Me.OptTaxData.BackColor = System.Drawing.SystemColors.Control
		Me.OptTaxData.Checked = True
		Me.OptTaxData.Cursor = System.Windows.Forms.Cursors.Default
		Me.OptTaxData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OptTaxData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptTaxData.Location = New System.Drawing.Point(254, 13)
		Me.OptTaxData.Name = "OptTaxData"
		Me.OptTaxData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptTaxData.Size = New System.Drawing.Size(129, 15)
		Me.OptTaxData.TabIndex = 19
		Me.OptTaxData.TabStop = True
		Me.OptTaxData.Text = "Restore &Tax Data"
		Me.OptTaxData.UseVisualStyleBackColor = False
		Me.OptTaxData.Visible = False
		Me.optOtherData.BackColor = System.Drawing.SystemColors.Control
		Me.optOtherData.Cursor = System.Windows.Forms.Cursors.Default
		Me.optOtherData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optOtherData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optOtherData.Location = New System.Drawing.Point(254, 13)
		Me.optOtherData.Name = "optOtherData"
		Me.optOtherData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optOtherData.Size = New System.Drawing.Size(133, 15)
		Me.optOtherData.TabIndex = 18
		Me.optOtherData.TabStop = True
		Me.optOtherData.Text = "Restore &Other Data"
		Me.optOtherData.UseVisualStyleBackColor = False
		Me.optOtherData.Visible = False
		Me.fraRestoreOther.BackColor = System.Drawing.SystemColors.Control
		Me.fraRestoreOther.Controls.Add(Me._OptBucket_2)
		Me.fraRestoreOther.Controls.Add(Me._OptBucket_1)
		Me.fraRestoreOther.Controls.Add(Me._OptBucket_3)
		Me.fraRestoreOther.Controls.Add(Me._OptBucket_4)
		Me.fraRestoreOther.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraRestoreOther.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraRestoreOther.Location = New System.Drawing.Point(20, 82)
		Me.fraRestoreOther.Name = "fraRestoreOther"
		Me.fraRestoreOther.Padding = New System.Windows.Forms.Padding(0)
		Me.fraRestoreOther.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraRestoreOther.Size = New System.Drawing.Size(209, 130)
		Me.fraRestoreOther.TabIndex = 16
		Me.fraRestoreOther.TabStop = False
		Me._OptBucket_2.BackColor = System.Drawing.SystemColors.Control
		Me._OptBucket_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBucket_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OptBucket_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBucket.SetIndex(Me._OptBucket_2, CType(2, Short))
		Me._OptBucket_2.Location = New System.Drawing.Point(11, 47)
		Me._OptBucket_2.Name = "_OptBucket_2"
		Me._OptBucket_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBucket_2.Size = New System.Drawing.Size(85, 19)
		Me._OptBucket_2.TabIndex = 5
		Me._OptBucket_2.TabStop = True
		Me._OptBucket_2.Tag = "Buck2"
		Me._OptBucket_2.Text = "Backup 2"
		Me._OptBucket_2.UseVisualStyleBackColor = False
		Me._OptBucket_1.BackColor = System.Drawing.SystemColors.Control
		Me._OptBucket_1.Checked = True
		Me._OptBucket_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBucket_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OptBucket_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBucket.SetIndex(Me._OptBucket_1, CType(1, Short))
		Me._OptBucket_1.Location = New System.Drawing.Point(12, 19)
		Me._OptBucket_1.Name = "_OptBucket_1"
		Me._OptBucket_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBucket_1.Size = New System.Drawing.Size(164, 19)
		Me._OptBucket_1.TabIndex = 4
		Me._OptBucket_1.TabStop = True
		Me._OptBucket_1.Tag = "Buck1"
		Me._OptBucket_1.Text = "Backup 1 - Latest"
		Me._OptBucket_1.UseVisualStyleBackColor = False
		Me._OptBucket_3.BackColor = System.Drawing.SystemColors.Control
		Me._OptBucket_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBucket_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OptBucket_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBucket.SetIndex(Me._OptBucket_3, CType(3, Short))
		Me._OptBucket_3.Location = New System.Drawing.Point(12, 74)
		Me._OptBucket_3.Name = "_OptBucket_3"
		Me._OptBucket_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBucket_3.Size = New System.Drawing.Size(91, 19)
		Me._OptBucket_3.TabIndex = 6
		Me._OptBucket_3.TabStop = True
		Me._OptBucket_3.Tag = "Buck3"
		Me._OptBucket_3.Text = "Backup 3"
		Me._OptBucket_3.UseVisualStyleBackColor = False
		Me._OptBucket_4.BackColor = System.Drawing.SystemColors.Control
		Me._OptBucket_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._OptBucket_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._OptBucket_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptBucket.SetIndex(Me._OptBucket_4, CType(4, Short))
		Me._OptBucket_4.Location = New System.Drawing.Point(12, 100)
		Me._OptBucket_4.Name = "_OptBucket_4"
		Me._OptBucket_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._OptBucket_4.Size = New System.Drawing.Size(164, 19)
		Me._OptBucket_4.TabIndex = 7
		Me._OptBucket_4.TabStop = True
		Me._OptBucket_4.Tag = "Buck4"
		Me._OptBucket_4.Text = "Backup 4 - Oldest"
		Me._OptBucket_4.UseVisualStyleBackColor = False
		Me.txtBackUpPath.AcceptsReturn = True
		Me.txtBackUpPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtBackUpPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtBackUpPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBackUpPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtBackUpPath.ForeColor = System.Drawing.SystemColors.MenuText
		Me.txtBackUpPath.Location = New System.Drawing.Point(28, 237)
		Me.txtBackUpPath.MaxLength = 0
		Me.txtBackUpPath.Name = "txtBackUpPath"
		Me.txtBackUpPath.ReadOnly = True
		Me.txtBackUpPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBackUpPath.Size = New System.Drawing.Size(372, 22)
		Me.txtBackUpPath.TabIndex = 8
		Me.MsfgOtherData.Location = New System.Drawing.Point(232, 25)
		Me.MsfgOtherData.Name = "MsfgOtherData"
		Me.MsfgOtherData.OcxState = CType(resources.GetObject("MsfgOtherData.OcxState"), System.Windows.Forms.AxHost.State)
		Me.MsfgOtherData.Size = New System.Drawing.Size(292, 206)
		Me.MsfgOtherData.TabIndex = 3
		Me.MsfgOtherData.Visible = False
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(34, 219)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(93, 16)
		Me.Label2.TabIndex = 21
		Me.Label2.Text = "Restore From"
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(46, 293)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(75, 16)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "Restore To"
		Me.PrgRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.PrgRestore.Location = New System.Drawing.Point(109, 188)
		Me.PrgRestore.Name = "PrgRestore"
		Me.PrgRestore.Size = New System.Drawing.Size(339, 19)
		Me.PrgRestore.TabIndex = 14
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(113, 166)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(245, 16)
		Me.Label3.TabIndex = 22
		Me.Label3.Text = "Restoring Process Going On.Please wait"
		Me.AcceptButton = Me.cmdcontinue
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Menu
		Me.ClientSize = New System.Drawing.Size(556, 401)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.PrgRestore)
		Me.Controls.Add(Me.Label3)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmRestore"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Restore"
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.Frame4.ResumeLayout(False)
		Me.fraRestoreOther.ResumeLayout(False)
		CType(Me.MsfgOtherData, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OptBucket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents fdbrowse As System.Windows.Forms.FolderBrowserDialog
#End Region 
End Class
