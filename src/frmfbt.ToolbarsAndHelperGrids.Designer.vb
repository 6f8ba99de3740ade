Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Toolbar1 As System.Windows.Forms.ToolStrip
	Public WithEvents _Toolbar3_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar3 As System.Windows.Forms.ToolStrip
	Public WithEvents _Toolbar4_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button5 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button6 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button7 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar4_Button8 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar4 As System.Windows.Forms.ToolStrip
	Public WithEvents PBExportDesign As System.Windows.Forms.ProgressBar
	Public WithEvents _MsfgInter_0 As AxwingridCAERPV1.Axwingrid
	Public WithEvents MsfgCond As AxwingridCAERPV1.Axwingrid
	Public WithEvents MSFGFilter As AxwingridCAERPV1.Axwingrid
	Public WithEvents MsfgLstCond As AxwingridCAERPV1.Axwingrid
	Public WithEvents ImageList4 As System.Windows.Forms.ImageList
	Public WithEvents MsfgLstMsg As AxwingridCAERPV1.Axwingrid
	Public WithEvents MsfgMsg As AxwingridCAERPV1.Axwingrid
	Public WithEvents MsfgInter As AxwingridArray
	Public WithEvents mnuGSTXlXptData As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuGSTXlXptwithoutData As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuGSTimport As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuGSTtables As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuOnlineChallanArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuRetunstps As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnumiscsub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnusubGSTJson As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnusubGSTereturn As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnusubXlExpt As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnutallyimp As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnutallyimpPurchases As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnutallymainimp As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents optReconcile As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region 
End Class
