Partial Class frmforms
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents txtinput As System.Windows.Forms.TextBox
	Public WithEvents pictooltip As System.Windows.Forms.PictureBox
	Public WithEvents lbltooltip As System.Windows.Forms.Label
    Public WithEvents lstsalaryitems As WinListBox
    Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
	Public WithEvents _MSFGform1_0 As AxwingridCAERPV1.Axwingrid
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents msfg_fbt As AxwingridCAERPV1.Axwingrid
	Public WithEvents HScroll1 As System.Windows.Forms.HScrollBar
	Public WithEvents FraMassImport As System.Windows.Forms.Panel
	Public WithEvents PBExportDesign As System.Windows.Forms.ProgressBar
	Public WithEvents MSFGform1 As AxwingridArray
	Public WithEvents lblkey As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents mnuexportformats As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnumiscsub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents picFoldUnfold As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents ShapeContainer5 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Public WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Public WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region 
End Class
