Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public WithEvents __Toolbar_1_Button16 As ToolStripButton
    Public WithEvents __Toolbar_1_Button17 As ToolStripButton
    Public WithEvents __Toolbar_1_Button18 As ToolStripButton
    Public WithEvents _Toolbar_1 As ToolStrip
    Public WithEvents __Toolbar_2_Button1 As ToolStripButton
    Public WithEvents __Toolbar_2_Button2 As ToolStripButton
    Public WithEvents __Toolbar_2_Button3 As ToolStripButton
    Public WithEvents __Toolbar_2_Button4 As ToolStripButton
    Public WithEvents __Toolbar_2_Button5 As ToolStripButton
    Public WithEvents __Toolbar_2_Button6 As ToolStripButton
    Public WithEvents __Toolbar_2_Button7 As ToolStripButton
    Public WithEvents _Toolbar_2 As ToolStrip
    Public WithEvents pictooltip As PictureBox
    Public WithEvents lbltooltip As Label
    Public WithEvents lstsalaryitems As WinListBox
    Public WithEvents txtinput As TextBox
    Public WithEvents msfg1 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MsfgInter_0 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _lblreg_0 As Label
    Public WithEvents frarevised As Panel
    Public WithEvents msfgfocus As AxwingridCAERPV1.Axwingrid
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents _Picasstyear1_1 As PictureBox
    Public WithEvents _Picasstyear1_0 As PictureBox
    Public WithEvents PicDownloadUpdate As PictureBox
    Public WithEvents _txtname_2 As TextBox
    Public WithEvents _Label1_28 As Label
    Public WithEvents _Label1_20 As Label
    Public WithEvents lblxmlhelp As Label
    Public WithEvents lbl78reg As Label
    Public WithEvents _Label1_12 As Label
    Public WithEvents _Label1_13 As Label
    Public WithEvents shpassessborder As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents lblchangestatus As Label
    Public WithEvents _Label1_15 As Label
    Public WithEvents _Label1_11 As Label
    Public WithEvents frastatusdetails As Panel
    Public WithEvents _PicCmb_0 As PictureBox
    Public WithEvents _lstPin_1 As WinListBox
    Public WithEvents _lstPin_0 As WinListBox
End Class
