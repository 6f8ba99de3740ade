Partial Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents MsfgLedgers As AxwingridCAERPV1.Axwingrid
    Public WithEvents cmdBS_PL As System.Windows.Forms.Button
    Public WithEvents cmdBSPLclose As System.Windows.Forms.Button
    Public WithEvents txtBSPL As System.Windows.Forms.TextBox
    Public WithEvents MsfgBsProfit As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFgTrialBalAdj As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgPL As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgBS As AxwingridCAERPV1.Axwingrid
    Public WithEvents fraBS_PL As System.Windows.Forms.Panel
    Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Label2_8 As System.Windows.Forms.Label
    Public WithEvents _lblalt_2 As System.Windows.Forms.Label
    Public WithEvents _lblalt_4 As System.Windows.Forms.Label
    Public WithEvents _lblalt_3 As System.Windows.Forms.Label
    Public WithEvents _lblalt_7 As System.Windows.Forms.Label
    Public WithEvents _lblalt_1 As System.Windows.Forms.Label
    Public WithEvents _lblalt_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_4 As System.Windows.Forms.Label
    Public WithEvents _Label2_3 As System.Windows.Forms.Label
    Public WithEvents _Label2_2 As System.Windows.Forms.Label
    Public WithEvents _Label2_7 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _Label2_5 As System.Windows.Forms.Label
    Public WithEvents _Label2_6 As System.Windows.Forms.Label
    Public WithEvents _lblalt_5 As System.Windows.Forms.Label
    Public WithEvents _lblalt_6 As System.Windows.Forms.Label
    Public WithEvents frapanel As System.Windows.Forms.Panel
    Public WithEvents pb1 As System.Windows.Forms.ProgressBar
    Public WithEvents lblpb As System.Windows.Forms.Label
    Public WithEvents frapb As System.Windows.Forms.Panel
    Public WithEvents PicTB As System.Windows.Forms.PictureBox
    Public WithEvents txtinput As System.Windows.Forms.TextBox
    Public WithEvents cmd_master_outgrid As System.Windows.Forms.Button
    Public WithEvents cbPic As System.Windows.Forms.PictureBox
    Public WithEvents pictooltip As System.Windows.Forms.PictureBox
    Public WithEvents lbltooltip As System.Windows.Forms.Label
    Public WithEvents msfgmainsdf As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgtemp As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgMyTemp As AxwingridCAERPV1.Axwingrid
    Public WithEvents _Toolbar1_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button3 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button4 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button5 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button6 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button7 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button8 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar1_Button9 As System.Windows.Forms.ToolStripButton
#End Region
End Class
