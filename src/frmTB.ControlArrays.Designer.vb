Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fraDelTB As System.Windows.Forms.GroupBox
    Public WithEvents _imgclose_0 As System.Windows.Forms.PictureBox
    Public WithEvents CmdNarration As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents CmdSchView As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents Label2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents MnuTemplateOpen As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents Optnarration As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents PicUserBtns As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents imgclose As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents lblalt As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents mnuBsPlViewArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuEditBsPlArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuEditImprtFrmXl As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuFileArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuFinalAccLinksArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuITRLinksArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuImprtFrmXl As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuInsertGroup As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuInsertLedger As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuLevels As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuTallyImportArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuTbEditArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuTbViewArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuViewBsPlScheduleArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnumiscsub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents picTallyHelp As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region 
End Class
