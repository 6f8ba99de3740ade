Partial Class MDIItax
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents mnusubviews As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnutbform26asarray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
#End Region 
End Class
