Partial Friend Class frmform16
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents cmdclose As System.Windows.Forms.Button
    Public WithEvents txtform16grid As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_5 As System.Windows.Forms.TextBox
    Public WithEvents cmbmasterrec As System.Windows.Forms.ComboBox
    Public WithEvents cmdupdate As System.Windows.Forms.Button
    Public WithEvents cmddelete As System.Windows.Forms.Button
    Public WithEvents cmdform16aa As System.Windows.Forms.Button
    Public WithEvents MSFGform16 As AxwingridCAERPV1.Axwingrid
    Public WithEvents LblCITDetails As System.Windows.Forms.Label
    Public WithEvents _LblCit_0 As System.Windows.Forms.Label
    Public WithEvents _LblCit_1 As System.Windows.Forms.Label
    Public WithEvents _LblCit_2 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_0 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_1 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_2 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_3 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_4 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_9 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_10 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_8 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_7 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_6 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _Line3_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line3_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents fradetail As System.Windows.Forms.Panel
    Public WithEvents LblCit As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents Line1 As LineShapeArray
    Public WithEvents Line2 As LineShapeArray
    Public WithEvents Line3 As LineShapeArray
    Public WithEvents lblacknum As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblemployername As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents txtCIT As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents txtemployernam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents txtemployernam_16B As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region
End Class
