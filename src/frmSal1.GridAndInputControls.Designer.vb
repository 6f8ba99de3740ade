Partial Class frmSal1
    Inherits System.Windows.Forms.Form

    Public WithEvents lstsalaryitems As TelvaNix.WinListBox
    Public WithEvents txtinput As System.Windows.Forms.TextBox
    Public WithEvents msfg1 As AxwingridCAERPV1.Axwingrid
    Public WithEvents txtdummy As System.Windows.Forms.TextBox
    Public WithEvents Prg1 As System.Windows.Forms.ProgressBar
    Public WithEvents PBExportDesign As System.Windows.Forms.ProgressBar
    Public WithEvents Pic_QM As System.Windows.Forms.PictureBox
    Public WithEvents Pic_Note As System.Windows.Forms.PictureBox
    Public WithEvents lbl_Note As System.Windows.Forms.Label
    Public WithEvents lblCaption As System.Windows.Forms.Label
    Public WithEvents ImgHelp As System.Windows.Forms.PictureBox
    Public WithEvents ImgPrint As System.Windows.Forms.PictureBox
    Public WithEvents ImgRedo As System.Windows.Forms.PictureBox
    Public WithEvents ImgUndo As System.Windows.Forms.PictureBox
    Public WithEvents lblerrlist As System.Windows.Forms.Label
    Public WithEvents optview As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
End Class
