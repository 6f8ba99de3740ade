Partial Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Toolbar1 As System.Windows.Forms.ToolStrip
	Public WithEvents _Toolbar2_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button5 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar2 As System.Windows.Forms.ToolStrip
    Public WithEvents msfgroundoff As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgtrialbalsdf As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgcondn As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgXmlRead As AxwingridCAERPV1.Axwingrid
    Public WithEvents _Toolbar3_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button5 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button6 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button7 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar3 As System.Windows.Forms.ToolStrip
    Public WithEvents MsfgCrDr As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFgTrialBal As AxwingridCAERPV1.Axwingrid
    Public WithEvents lstAdjentry As WinListBox
    Public WithEvents txtAdjentry As System.Windows.Forms.TextBox
    Public WithEvents MsfgLedgerAmount As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgLedgerNotFound As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgClosingEntry As AxwingridCAERPV1.Axwingrid
	Public WithEvents lblAmountDr As System.Windows.Forms.Label
	Public WithEvents lblAmountCr As System.Windows.Forms.Label
	Public WithEvents fraAdjEntry As System.Windows.Forms.GroupBox
	Public WithEvents _PicUserBtns_5 As System.Windows.Forms.Button
	Public WithEvents _imgclose_5 As System.Windows.Forms.PictureBox
	Public WithEvents lblRepair As System.Windows.Forms.Label
	Public WithEvents FraRepair As System.Windows.Forms.GroupBox
	Public WithEvents _PicUserBtns_6 As System.Windows.Forms.Button
	Public WithEvents _PicUserBtns_7 As System.Windows.Forms.Button
	Public WithEvents chkTB As System.Windows.Forms.CheckBox
	Public WithEvents chkEntrDet As System.Windows.Forms.CheckBox
	Public WithEvents _imgclose_2 As System.Windows.Forms.PictureBox
#End Region 
End Class
