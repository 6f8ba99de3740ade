<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTBMap
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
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
	Public WithEvents MsfgPnL As AxwingridCAERPV1.Axwingrid
	Public WithEvents pictooltip As System.Windows.Forms.PictureBox
	Public WithEvents lbltooltip As System.Windows.Forms.Label
	Public WithEvents msfgsubTemp As AxwingridCAERPV1.Axwingrid
	Public WithEvents MSFgTree As AxwingridCAERPV1.Axwingrid
	Public WithEvents wingrid2 As AxwingridCAERPV1.Axwingrid
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBMap))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.MsfgPnL = New AxwingridCAERPV1.Axwingrid
		Me.pictooltip = New System.Windows.Forms.PictureBox
		Me.lbltooltip = New System.Windows.Forms.Label
		Me.msfgsubTemp = New AxwingridCAERPV1.Axwingrid
		Me.MSFgTree = New AxwingridCAERPV1.Axwingrid
		Me.wingrid2 = New AxwingridCAERPV1.Axwingrid
		CType(Me.MsfgPnL, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgsubTemp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFgTree, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.wingrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'MsfgPnL
		'
		Me.MsfgPnL.Location = New System.Drawing.Point(88, 656)
		Me.MsfgPnL.Name = "MsfgPnL"
		Me.MsfgPnL.OcxState = CType(resources.GetObject("MsfgPnL.OcxState"), System.Windows.Forms.AxHost.State)
		Me.MsfgPnL.Size = New System.Drawing.Size(41, 25)
		Me.MsfgPnL.TabIndex = 4
		Me.MsfgPnL.Visible = False
		'
		'pictooltip
		'
		Me.pictooltip.BackColor = System.Drawing.Color.FromARGB(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.pictooltip.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.pictooltip.Location = New System.Drawing.Point(0, 616)
		Me.pictooltip.Name = "pictooltip"
		Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.pictooltip.Size = New System.Drawing.Size(134, 20)
		Me.pictooltip.TabIndex = 2
		Me.pictooltip.Visible = False
		'
		'lbltooltip
		'
		Me.lbltooltip.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbltooltip.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lbltooltip.Location = New System.Drawing.Point(0, 0)
		Me.lbltooltip.Name = "lbltooltip"
		Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbltooltip.Size = New System.Drawing.Size(133, 20)
		Me.lbltooltip.TabIndex = 3
		Me.lbltooltip.Text = "Enter the Source Name here"
		Me.lbltooltip.Visible = False
		'
		'msfgsubTemp
		'
		Me.msfgsubTemp.Location = New System.Drawing.Point(24, 656)
		Me.msfgsubTemp.Name = "msfgsubTemp"
		Me.msfgsubTemp.OcxState = CType(resources.GetObject("msfgsubTemp.OcxState"), System.Windows.Forms.AxHost.State)
		Me.msfgsubTemp.Size = New System.Drawing.Size(41, 25)
		Me.msfgsubTemp.TabIndex = 0
		Me.msfgsubTemp.Visible = False
		'
		'MSFgTree
		'
		Me.MSFgTree.Location = New System.Drawing.Point(0, 0)
		Me.MSFgTree.Name = "MSFgTree"
		Me.MSFgTree.OcxState = CType(resources.GetObject("MSFgTree.OcxState"), System.Windows.Forms.AxHost.State)
		Me.MSFgTree.Size = New System.Drawing.Size(1030, 480)
		Me.MSFgTree.TabIndex = 1
		Me.MSFgTree.Visible = False
		'
		'wingrid2
		'
		Me.wingrid2.Location = New System.Drawing.Point(152, 656)
		Me.wingrid2.Name = "wingrid2"
		Me.wingrid2.OcxState = CType(resources.GetObject("wingrid2.OcxState"), System.Windows.Forms.AxHost.State)
		Me.wingrid2.Size = New System.Drawing.Size(41, 25)
		Me.wingrid2.TabIndex = 5
		Me.wingrid2.Visible = False
		'
		'frmTBMap
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1126, 690)
		Me.ControlBox = False
		Me.Controls.Add(Me.MsfgPnL)
		Me.Controls.Add(Me.pictooltip)
		Me.Controls.Add(Me.lbltooltip)
		Me.Controls.Add(Me.msfgsubTemp)
		Me.Controls.Add(Me.MSFgTree)
		Me.Controls.Add(Me.wingrid2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(1, 1)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTBMap"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		CType(Me.MsfgPnL, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.msfgsubTemp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.MSFgTree, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.wingrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
