Partial Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form

    Public WithEvents Optdigital As System.Windows.Forms.RadioButton
    Public WithEvents txtpath As System.Windows.Forms.TextBox
    Public WithEvents txtpass As System.Windows.Forms.TextBox
    Public WithEvents txtname As System.Windows.Forms.TextBox
    Public WithEvents lblwait As System.Windows.Forms.Label
    Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents frausername As System.Windows.Forms.Panel
    Public WithEvents pb As System.Windows.Forms.ProgressBar
    Public WithEvents msfGrid As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGProcessingStatus As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgEvents As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGCAdetails As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFg_befornav As AxwingridCAERPV1.Axwingrid
    Public WithEvents LbldecessedFile As System.Windows.Forms.Label
    Public WithEvents Lbl_skipADDCA As System.Windows.Forms.Label
    Public WithEvents LblAddCALink As System.Windows.Forms.Label
    Public WithEvents LblUsbToken As System.Windows.Forms.Label
    Public WithEvents lblwarning As System.Windows.Forms.Label
    Public WithEvents imgforward As System.Windows.Forms.PictureBox
    Public WithEvents imgback As System.Windows.Forms.PictureBox
    Public WithEvents OptAnnual As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptImport As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptQuater As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents OptXlExport As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents cmdContinueMassStatus As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents imgToolbar As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents optview As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents picToolBar As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
End Class
