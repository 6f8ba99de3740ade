Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' These fields are WithEvents so handlers in the other half of this partial class can attach
    ''' with Handles. Renaming a field, numbered suffix included, breaks every Handles clause that
    ''' names it. Assigning a new control to a field moves those handlers to it.
    ''' </summary>
    Public WithEvents __Toolbar_0_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents __Toolbar_0_Button3 As System.Windows.Forms.ToolStripButton
    Public WithEvents _Toolbar_0 As System.Windows.Forms.ToolStrip
    Public WithEvents txtLink As System.Windows.Forms.TextBox
    Public WithEvents _chkShowAll_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkShowAll_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkShowAll_0 As System.Windows.Forms.CheckBox
    Public WithEvents _lblErrWarningButton_2 As System.Windows.Forms.Label
    Public WithEvents _lblErrWarningButton_3 As System.Windows.Forms.Label
    Public WithEvents _lblErrWarningButton_1 As System.Windows.Forms.Label
    Public WithEvents _lblErrWarningButton_0 As System.Windows.Forms.Label
    Public WithEvents lblPages As System.Windows.Forms.Label
    Public WithEvents LstPreChange As WinListBox
    Public WithEvents picdummy As System.Windows.Forms.PictureBox
    Public WithEvents _cmdErrorWindow_4 As System.Windows.Forms.Button
    Public WithEvents _cmdErrorWindow_2 As System.Windows.Forms.Button
    Public WithEvents _cmdErrorWindow_3 As System.Windows.Forms.Button
    Public WithEvents _MSFGsw_0 As AxwingridCAERPV1.Axwingrid
    Public WithEvents lblwaitfew As System.Windows.Forms.Label
    Public WithEvents lblform As System.Windows.Forms.Label
    ''' <summary>
    ''' Power Packs line shapes are not ordinary controls. They are drawn only when placed in a
    ''' ShapeContainer, not when added straight to a Panel's Controls.
    ''' </summary>
    Public WithEvents _Lines_12 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Lines_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Lines_13 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Lines_2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Label2_2 As System.Windows.Forms.Label
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_45 As System.Windows.Forms.Label
    Public WithEvents _Label2_44 As System.Windows.Forms.Label
    Public WithEvents _Label2_43 As System.Windows.Forms.Label
    Public WithEvents _Label2_42 As System.Windows.Forms.Label
    Public WithEvents _Label2_41 As System.Windows.Forms.Label
    Public WithEvents _Label2_40 As System.Windows.Forms.Label
    Public WithEvents _lblalt_0 As System.Windows.Forms.Label
    Public WithEvents _lblalt_1 As System.Windows.Forms.Label
    Public WithEvents _lblalt_2 As System.Windows.Forms.Label
    Public WithEvents _lblalt_3 As System.Windows.Forms.Label
#End Region
End Class
