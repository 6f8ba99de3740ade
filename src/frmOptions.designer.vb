Partial Class frmOptions
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picDataPathMergeHelp = New System.Windows.Forms.PictureBox
        Me.TimerAsstYrScroll = New System.Windows.Forms.Timer(Me.components)
        Me._picOptions_3 = New System.Windows.Forms.Panel
        Me.fraSample4 = New System.Windows.Forms.GroupBox
        Me._picOptions_2 = New System.Windows.Forms.Panel
        Me.fraSample3 = New System.Windows.Forms.GroupBox
        Me._picOptions_1 = New System.Windows.Forms.Panel
        Me.fraSample2 = New System.Windows.Forms.GroupBox
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.cmdok = New System.Windows.Forms.Button
        Me.MsfgMergeDP = New AxwingridCAERPV1.Axwingrid
        Me.SSTaboption = New System.Windows.Forms.TabControl
        Me._SSTaboption_TabPage0 = New System.Windows.Forms.TabPage
        Me.cmdcreatfolder = New System.Windows.Forms.Button
        Me.dirpath = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.cmdbrowse = New System.Windows.Forms.Button
        Me.txtdatapath = New System.Windows.Forms.TextBox
        Me.pb = New System.Windows.Forms.ProgressBar
        Me.LblPB = New System.Windows.Forms.Label
        Me.lblDPnotfound = New System.Windows.Forms.Label
        Me.lbldummydir = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._SSTaboption_TabPage1 = New System.Windows.Forms.TabPage
        Me.cmbassementyeardata = New System.Windows.Forms.ComboBox
        Me.cmbStatus = New System.Windows.Forms.ComboBox
        Me._Label10_0 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lbldefaltasyearstatus = New System.Windows.Forms.Label
        Me.ChKDisableRepair = New System.Windows.Forms.CheckBox
        Me._SSTaboption_TabPage2 = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._chktempset_3 = New System.Windows.Forms.CheckBox
        Me._chktempset_2 = New System.Windows.Forms.CheckBox
        Me._chktempset_1 = New System.Windows.Forms.CheckBox
        Me._chktempset_0 = New System.Windows.Forms.CheckBox
        Me.cmdtemplatedefault = New System.Windows.Forms.Button
        Me.chkselectall = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblServerLicence = New System.Windows.Forms.Label
        Me.Label10 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.chktempset = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.picOptions = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.fdBrowse = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.picDataPathMergeHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._picOptions_3.SuspendLayout()
        Me._picOptions_2.SuspendLayout()
        Me._picOptions_1.SuspendLayout()
        CType(Me.MsfgMergeDP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTaboption.SuspendLayout()
        Me._SSTaboption_TabPage0.SuspendLayout()
        Me._SSTaboption_TabPage1.SuspendLayout()
        Me._SSTaboption_TabPage2.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chktempset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picDataPathMergeHelp
        '
        Me.picDataPathMergeHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picDataPathMergeHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picDataPathMergeHelp.ForeColor = System.Drawing.Color.White
        Me.picDataPathMergeHelp.Location = New System.Drawing.Point(200, 45)
        Me.picDataPathMergeHelp.Name = "picDataPathMergeHelp"
        Me.picDataPathMergeHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picDataPathMergeHelp.Size = New System.Drawing.Size(18, 20)
        Me.picDataPathMergeHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDataPathMergeHelp.TabIndex = 24
        Me.picDataPathMergeHelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picDataPathMergeHelp, "Show Help")
        '
        'TimerAsstYrScroll
        '
        Me.TimerAsstYrScroll.Interval = 200
        '
        '_picOptions_3
        '
        Me._picOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_3.Controls.Add(Me.fraSample4)
        Me._picOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picOptions.SetIndex(Me._picOptions_3, CType(3, Short))
        Me._picOptions_3.Location = New System.Drawing.Point(-1333, 30)
        Me._picOptions_3.Name = "_picOptions_3"
        Me._picOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_3.Size = New System.Drawing.Size(379, 234)
        Me._picOptions_3.TabIndex = 4
        '
        'fraSample4
        '
        Me.fraSample4.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample4.Location = New System.Drawing.Point(140, 52)
        Me.fraSample4.Name = "fraSample4"
        Me.fraSample4.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSample4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample4.Size = New System.Drawing.Size(137, 110)
        Me.fraSample4.TabIndex = 7
        Me.fraSample4.TabStop = False
        Me.fraSample4.Text = "Sample 4"
        '
        '_picOptions_2
        '
        Me._picOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_2.Controls.Add(Me.fraSample3)
        Me._picOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picOptions.SetIndex(Me._picOptions_2, CType(2, Short))
        Me._picOptions_2.Location = New System.Drawing.Point(-1333, 30)
        Me._picOptions_2.Name = "_picOptions_2"
        Me._picOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_2.Size = New System.Drawing.Size(379, 234)
        Me._picOptions_2.TabIndex = 3
        '
        'fraSample3
        '
        Me.fraSample3.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample3.Location = New System.Drawing.Point(103, 42)
        Me.fraSample3.Name = "fraSample3"
        Me.fraSample3.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSample3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample3.Size = New System.Drawing.Size(137, 110)
        Me.fraSample3.TabIndex = 6
        Me.fraSample3.TabStop = False
        Me.fraSample3.Text = "Sample 3"
        '
        '_picOptions_1
        '
        Me._picOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_1.Controls.Add(Me.fraSample2)
        Me._picOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picOptions.SetIndex(Me._picOptions_1, CType(1, Short))
        Me._picOptions_1.Location = New System.Drawing.Point(-1333, 30)
        Me._picOptions_1.Name = "_picOptions_1"
        Me._picOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_1.Size = New System.Drawing.Size(379, 234)
        Me._picOptions_1.TabIndex = 2
        '
        'fraSample2
        '
        Me.fraSample2.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample2.Location = New System.Drawing.Point(43, 19)
        Me.fraSample2.Name = "fraSample2"
        Me.fraSample2.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSample2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample2.Size = New System.Drawing.Size(137, 110)
        Me.fraSample2.TabIndex = 5
        Me.fraSample2.TabStop = False
        Me.fraSample2.Text = "Sample 2"
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(352, 343)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(73, 23)
        Me.cmdcancel.TabIndex = 1
        Me.cmdcancel.Text = "Cancel"
        Me.cmdcancel.UseVisualStyleBackColor = False
        '
        'cmdok
        '
        Me.cmdok.BackColor = System.Drawing.SystemColors.Control
        Me.cmdok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdok.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdok.Location = New System.Drawing.Point(270, 342)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdok.Size = New System.Drawing.Size(73, 23)
        Me.cmdok.TabIndex = 0
        Me.cmdok.Text = "O&K"
        Me.cmdok.UseVisualStyleBackColor = False
        '
        'MsfgMergeDP
        '
        Me.MsfgMergeDP.Location = New System.Drawing.Point(40, 368)
        Me.MsfgMergeDP.Name = "MsfgMergeDP"
        Me.MsfgMergeDP.OcxState = CType(resources.GetObject("MsfgMergeDP.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgMergeDP.Size = New System.Drawing.Size(41, 25)
        Me.MsfgMergeDP.TabIndex = 8
        Me.MsfgMergeDP.Visible = False
        '
        'SSTaboption
        '
        Me.SSTaboption.Controls.Add(Me._SSTaboption_TabPage0)
        Me.SSTaboption.Controls.Add(Me._SSTaboption_TabPage1)
        Me.SSTaboption.Controls.Add(Me._SSTaboption_TabPage2)
        Me.SSTaboption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTaboption.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTaboption.Location = New System.Drawing.Point(6, 7)
        Me.SSTaboption.Name = "SSTaboption"
        Me.SSTaboption.SelectedIndex = 1
        Me.SSTaboption.Size = New System.Drawing.Size(521, 328)
        Me.SSTaboption.TabIndex = 10
        '
        '_SSTaboption_TabPage0
        '
        Me._SSTaboption_TabPage0.Controls.Add(Me.picDataPathMergeHelp)
        Me._SSTaboption_TabPage0.Controls.Add(Me.cmdcreatfolder)
        Me._SSTaboption_TabPage0.Controls.Add(Me.dirpath)
        Me._SSTaboption_TabPage0.Controls.Add(Me.cmdbrowse)
        Me._SSTaboption_TabPage0.Controls.Add(Me.txtdatapath)
        Me._SSTaboption_TabPage0.Controls.Add(Me.pb)
        Me._SSTaboption_TabPage0.Controls.Add(Me.LblPB)
        Me._SSTaboption_TabPage0.Controls.Add(Me.lblDPnotfound)
        Me._SSTaboption_TabPage0.Controls.Add(Me.lbldummydir)
        Me._SSTaboption_TabPage0.Controls.Add(Me.Label1)
        Me._SSTaboption_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTaboption_TabPage0.Name = "_SSTaboption_TabPage0"
        Me._SSTaboption_TabPage0.Size = New System.Drawing.Size(513, 302)
        Me._SSTaboption_TabPage0.TabIndex = 0
        Me._SSTaboption_TabPage0.Text = "Data Path"
        '
        'cmdcreatfolder
        '
        Me.cmdcreatfolder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcreatfolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcreatfolder.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdcreatfolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdcreatfolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcreatfolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcreatfolder.Location = New System.Drawing.Point(420, 115)
        Me.cmdcreatfolder.Name = "cmdcreatfolder"
        Me.cmdcreatfolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcreatfolder.Size = New System.Drawing.Size(80, 29)
        Me.cmdcreatfolder.TabIndex = 23
        Me.cmdcreatfolder.Text = "&Create Folder"
        Me.cmdcreatfolder.UseVisualStyleBackColor = False
        '
        'dirpath
        '
        Me.dirpath.BackColor = System.Drawing.SystemColors.Window
        Me.dirpath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dirpath.Cursor = System.Windows.Forms.Cursors.Default
        Me.dirpath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dirpath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.dirpath.FormattingEnabled = True
        Me.dirpath.IntegralHeight = False
        Me.dirpath.Location = New System.Drawing.Point(24, 115)
        Me.dirpath.Name = "dirpath"
        Me.dirpath.Size = New System.Drawing.Size(385, 159)
        Me.dirpath.TabIndex = 22
        '
        'cmdbrowse
        '
        Me.cmdbrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdbrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbrowse.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdbrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdbrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdbrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdbrowse.Location = New System.Drawing.Point(420, 71)
        Me.cmdbrowse.Name = "cmdbrowse"
        Me.cmdbrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbrowse.Size = New System.Drawing.Size(80, 29)
        Me.cmdbrowse.TabIndex = 21
        Me.cmdbrowse.Text = "&Browse"
        Me.cmdbrowse.UseVisualStyleBackColor = False
        '
        'txtdatapath
        '
        Me.txtdatapath.AcceptsReturn = True
        Me.txtdatapath.BackColor = System.Drawing.SystemColors.Window
        Me.txtdatapath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtdatapath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdatapath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdatapath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdatapath.Location = New System.Drawing.Point(24, 71)
        Me.txtdatapath.MaxLength = 0
        Me.txtdatapath.Name = "txtdatapath"
        Me.txtdatapath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdatapath.Size = New System.Drawing.Size(385, 22)
        Me.txtdatapath.TabIndex = 20
        '
        'pb
        '
        Me.pb.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pb.Location = New System.Drawing.Point(6, 301)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(505, 23)
        Me.pb.TabIndex = 26
        Me.pb.Visible = False
        '
        'LblPB
        '
        Me.LblPB.BackColor = System.Drawing.Color.Transparent
        Me.LblPB.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblPB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblPB.Location = New System.Drawing.Point(8, 282)
        Me.LblPB.Name = "LblPB"
        Me.LblPB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblPB.Size = New System.Drawing.Size(505, 16)
        Me.LblPB.TabIndex = 34
        Me.LblPB.Text = "Transfer process started. It may take around 10 minutes."
        Me.LblPB.Visible = False
        '
        'lblDPnotfound
        '
        Me.lblDPnotfound.BackColor = System.Drawing.SystemColors.Window
        Me.lblDPnotfound.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDPnotfound.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDPnotfound.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDPnotfound.Location = New System.Drawing.Point(416, 186)
        Me.lblDPnotfound.Name = "lblDPnotfound"
        Me.lblDPnotfound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDPnotfound.Size = New System.Drawing.Size(99, 17)
        Me.lblDPnotfound.TabIndex = 33
        Me.lblDPnotfound.Text = "The existing Data-path not available! Please browse/copy-paste the path. If you d" & _
            "o not wish to change data-path, then click 'Cancel'."
        Me.lblDPnotfound.Visible = False
        '
        'lbldummydir
        '
        Me.lbldummydir.BackColor = System.Drawing.SystemColors.Control
        Me.lbldummydir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbldummydir.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldummydir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldummydir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbldummydir.Location = New System.Drawing.Point(280, 156)
        Me.lbldummydir.Name = "lbldummydir"
        Me.lbldummydir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldummydir.Size = New System.Drawing.Size(60, 27)
        Me.lbldummydir.TabIndex = 32
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(168, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Select/enter Data Folder Location"
        '
        '_SSTaboption_TabPage1
        '
        Me._SSTaboption_TabPage1.Controls.Add(Me.cmbassementyeardata)
        Me._SSTaboption_TabPage1.Controls.Add(Me.cmbStatus)
        Me._SSTaboption_TabPage1.Controls.Add(Me._Label10_0)
        Me._SSTaboption_TabPage1.Controls.Add(Me.Label9)
        Me._SSTaboption_TabPage1.Controls.Add(Me.lbldefaltasyearstatus)
        Me._SSTaboption_TabPage1.Controls.Add(Me.ChKDisableRepair)
        Me._SSTaboption_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTaboption_TabPage1.Name = "_SSTaboption_TabPage1"
        Me._SSTaboption_TabPage1.Size = New System.Drawing.Size(513, 302)
        Me._SSTaboption_TabPage1.TabIndex = 1
        Me._SSTaboption_TabPage1.Text = "Others"
        '
        'cmbassementyeardata
        '
        Me.cmbassementyeardata.BackColor = System.Drawing.SystemColors.Window
        Me.cmbassementyeardata.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbassementyeardata.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbassementyeardata.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbassementyeardata.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbassementyeardata.Items.AddRange(New Object() {"2003-2004", "2004-2005", "2005-2006", "2006-2007"})
        Me.cmbassementyeardata.Location = New System.Drawing.Point(136, 104)
        Me.cmbassementyeardata.Name = "cmbassementyeardata"
        Me.cmbassementyeardata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbassementyeardata.Size = New System.Drawing.Size(147, 24)
        Me.cmbassementyeardata.TabIndex = 19
        '
        'cmbStatus
        '
        Me.cmbStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cmbStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbStatus.Items.AddRange(New Object() {"Individual", "Domestic Company", "Partnership Firm", "HUF"})
        Me.cmbStatus.Location = New System.Drawing.Point(360, 104)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbStatus.Size = New System.Drawing.Size(147, 24)
        Me.cmbStatus.TabIndex = 18
        '
        '_Label10_0
        '
        Me._Label10_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label10_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label10_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label10.SetIndex(Me._Label10_0, CType(0, Short))
        Me._Label10_0.Location = New System.Drawing.Point(288, 108)
        Me._Label10_0.Name = "_Label10_0"
        Me._Label10_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_0.Size = New System.Drawing.Size(89, 16)
        Me._Label10_0.TabIndex = 29
        Me._Label10_0.Text = "Status"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(16, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(153, 23)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Assessment Year"
        '
        'lbldefaltasyearstatus
        '
        Me.lbldefaltasyearstatus.BackColor = System.Drawing.SystemColors.Control
        Me.lbldefaltasyearstatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldefaltasyearstatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldefaltasyearstatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbldefaltasyearstatus.Location = New System.Drawing.Point(70, 163)
        Me.lbldefaltasyearstatus.Name = "lbldefaltasyearstatus"
        Me.lbldefaltasyearstatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldefaltasyearstatus.Size = New System.Drawing.Size(380, 38)
        Me.lbldefaltasyearstatus.TabIndex = 31
        Me.lbldefaltasyearstatus.Text = "Select the Default status and Assessment year which should be shown at the time o" & _
            "f opening the 'Welrezo CA-ERP' Program."
        '
        'ChKDisableRepair
        '
        Me.ChKDisableRepair.BackColor = System.Drawing.SystemColors.Control
        Me.ChKDisableRepair.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChKDisableRepair.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChKDisableRepair.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChKDisableRepair.Location = New System.Drawing.Point(8, 282)
        Me.ChKDisableRepair.Name = "ChKDisableRepair"
        Me.ChKDisableRepair.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChKDisableRepair.Size = New System.Drawing.Size(217, 31)
        Me.ChKDisableRepair.TabIndex = 25
        Me.ChKDisableRepair.Text = "Disable Auto Repair Utility "
        Me.ChKDisableRepair.UseVisualStyleBackColor = False
        Me.ChKDisableRepair.Visible = False
        '
        '_SSTaboption_TabPage2
        '
        Me._SSTaboption_TabPage2.Controls.Add(Me.Frame2)
        Me._SSTaboption_TabPage2.Controls.Add(Me.cmdtemplatedefault)
        Me._SSTaboption_TabPage2.Controls.Add(Me.chkselectall)
        Me._SSTaboption_TabPage2.Controls.Add(Me.Label4)
        Me._SSTaboption_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTaboption_TabPage2.Name = "_SSTaboption_TabPage2"
        Me._SSTaboption_TabPage2.Size = New System.Drawing.Size(513, 302)
        Me._SSTaboption_TabPage2.TabIndex = 2
        Me._SSTaboption_TabPage2.Text = "Template"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me._chktempset_3)
        Me.Frame2.Controls.Add(Me._chktempset_2)
        Me.Frame2.Controls.Add(Me._chktempset_1)
        Me.Frame2.Controls.Add(Me._chktempset_0)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(40, 108)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(401, 112)
        Me.Frame2.TabIndex = 13
        Me.Frame2.TabStop = False
        '
        '_chktempset_3
        '
        Me._chktempset_3.BackColor = System.Drawing.SystemColors.Control
        Me._chktempset_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chktempset_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chktempset_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktempset.SetIndex(Me._chktempset_3, CType(3, Short))
        Me._chktempset_3.Location = New System.Drawing.Point(256, 67)
        Me._chktempset_3.Name = "_chktempset_3"
        Me._chktempset_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chktempset_3.Size = New System.Drawing.Size(89, 16)
        Me._chktempset_3.TabIndex = 17
        Me._chktempset_3.Text = "Ward/Circle"
        Me._chktempset_3.UseVisualStyleBackColor = False
        '
        '_chktempset_2
        '
        Me._chktempset_2.BackColor = System.Drawing.SystemColors.Control
        Me._chktempset_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chktempset_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chktempset_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktempset.SetIndex(Me._chktempset_2, CType(2, Short))
        Me._chktempset_2.Location = New System.Drawing.Point(256, 15)
        Me._chktempset_2.Name = "_chktempset_2"
        Me._chktempset_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chktempset_2.Size = New System.Drawing.Size(105, 16)
        Me._chktempset_2.TabIndex = 16
        Me._chktempset_2.Text = "Pin Code"
        Me._chktempset_2.UseVisualStyleBackColor = False
        '
        '_chktempset_1
        '
        Me._chktempset_1.BackColor = System.Drawing.SystemColors.Control
        Me._chktempset_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chktempset_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chktempset_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktempset.SetIndex(Me._chktempset_1, CType(1, Short))
        Me._chktempset_1.Location = New System.Drawing.Point(16, 67)
        Me._chktempset_1.Name = "_chktempset_1"
        Me._chktempset_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chktempset_1.Size = New System.Drawing.Size(161, 16)
        Me._chktempset_1.TabIndex = 15
        Me._chktempset_1.Text = "City / Place"
        Me._chktempset_1.UseVisualStyleBackColor = False
        '
        '_chktempset_0
        '
        Me._chktempset_0.BackColor = System.Drawing.SystemColors.Control
        Me._chktempset_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chktempset_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chktempset_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktempset.SetIndex(Me._chktempset_0, CType(0, Short))
        Me._chktempset_0.Location = New System.Drawing.Point(16, 15)
        Me._chktempset_0.Name = "_chktempset_0"
        Me._chktempset_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chktempset_0.Size = New System.Drawing.Size(161, 16)
        Me._chktempset_0.TabIndex = 14
        Me._chktempset_0.Text = "Address"
        Me._chktempset_0.UseVisualStyleBackColor = False
        '
        'cmdtemplatedefault
        '
        Me.cmdtemplatedefault.BackColor = System.Drawing.SystemColors.Control
        Me.cmdtemplatedefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdtemplatedefault.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmdtemplatedefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdtemplatedefault.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdtemplatedefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdtemplatedefault.Location = New System.Drawing.Point(344, 260)
        Me.cmdtemplatedefault.Name = "cmdtemplatedefault"
        Me.cmdtemplatedefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdtemplatedefault.Size = New System.Drawing.Size(97, 31)
        Me.cmdtemplatedefault.TabIndex = 12
        Me.cmdtemplatedefault.Text = "Set default"
        Me.cmdtemplatedefault.UseVisualStyleBackColor = False
        '
        'chkselectall
        '
        Me.chkselectall.BackColor = System.Drawing.SystemColors.Control
        Me.chkselectall.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkselectall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkselectall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkselectall.Location = New System.Drawing.Point(336, 85)
        Me.chkselectall.Name = "chkselectall"
        Me.chkselectall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkselectall.Size = New System.Drawing.Size(97, 23)
        Me.chkselectall.TabIndex = 11
        Me.chkselectall.Text = "Select All"
        Me.chkselectall.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(40, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(251, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Select the fields which you want to save in template"
        '
        'lblServerLicence
        '
        Me.lblServerLicence.BackColor = System.Drawing.Color.Transparent
        Me.lblServerLicence.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblServerLicence.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServerLicence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblServerLicence.Location = New System.Drawing.Point(8, 370)
        Me.lblServerLicence.Name = "lblServerLicence"
        Me.lblServerLicence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblServerLicence.Size = New System.Drawing.Size(520, 48)
        Me.lblServerLicence.TabIndex = 9
        Me.lblServerLicence.Visible = False
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(532, 377)
        Me.Controls.Add(Me._picOptions_3)
        Me.Controls.Add(Me._picOptions_2)
        Me.Controls.Add(Me._picOptions_1)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.cmdok)
        Me.Controls.Add(Me.MsfgMergeDP)
        Me.Controls.Add(Me.SSTaboption)
        Me.Controls.Add(Me.lblServerLicence)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(171, 100)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        CType(Me.picDataPathMergeHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me._picOptions_3.ResumeLayout(False)
        Me._picOptions_2.ResumeLayout(False)
        Me._picOptions_1.ResumeLayout(False)
        CType(Me.MsfgMergeDP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTaboption.ResumeLayout(False)
        Me._SSTaboption_TabPage0.ResumeLayout(False)
        Me._SSTaboption_TabPage0.PerformLayout()
        Me._SSTaboption_TabPage1.ResumeLayout(False)
        Me._SSTaboption_TabPage2.ResumeLayout(False)
        Me._SSTaboption_TabPage2.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chktempset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
