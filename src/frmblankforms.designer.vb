Partial Class frmblankforms
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        frmblankforms_loadcompleted = 0
        form_closed_in_code = False
        filemodule.IsInitializing = True
        InitializeComponent()
        filemodule.IsInitializing = False
        If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents mnucpy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnupst As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOther As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents _LblUpgrdExl_msg_3 As System.Windows.Forms.Label
    Public WithEvents _LblUpgrdExl_msg_0 As System.Windows.Forms.Label
    Public WithEvents _LblUpgrdExl_msg_1 As System.Windows.Forms.Label
    Public WithEvents _LblUpgrdExl_msg_2 As System.Windows.Forms.Label
    Public WithEvents FraUpgradeExcelVer As System.Windows.Forms.Panel
    Public WithEvents txtgstpassword As System.Windows.Forms.TextBox
    Public WithEvents BtnusernameOK As System.Windows.Forms.Button
    Public WithEvents TxtGSTUsername As System.Windows.Forms.TextBox
    Public WithEvents lblgstpassword As System.Windows.Forms.Label
    Public WithEvents lblGStnote As System.Windows.Forms.Label
    Public WithEvents lblUsernme As System.Windows.Forms.Label
    Public WithEvents FraGSTUsername As System.Windows.Forms.Panel
    Public WithEvents pb1 As System.Windows.Forms.ProgressBar
    Public WithEvents fra_prgbar As System.Windows.Forms.Panel
    Public WithEvents txtmonth As System.Windows.Forms.TextBox
    Public WithEvents cmdcncl As System.Windows.Forms.Button
    Public WithEvents cmdmapping As System.Windows.Forms.Button
    Public WithEvents cmdbrwse As System.Windows.Forms.Button
    Public WithEvents txtrw As System.Windows.Forms.TextBox
    Public WithEvents txtxlpath As System.Windows.Forms.TextBox
    Public WithEvents imghelp As System.Windows.Forms.PictureBox
    Public WithEvents lbltally2 As System.Windows.Forms.Label
    Public WithEvents lbltally4 As System.Windows.Forms.Label
    Public WithEvents lbltally3 As System.Windows.Forms.Label
    Public WithEvents fratallyXl As System.Windows.Forms.Panel
    Public WithEvents lstsearch As TelvaNix.WinListBox
    Public WithEvents _txtfiledetails_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtfiledetails_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtfiledetails_2 As System.Windows.Forms.TextBox
    Public WithEvents Shape3 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents _lblfiledetails_0 As System.Windows.Forms.Label
    Public WithEvents _lblfiledetails_1 As System.Windows.Forms.Label
    Public WithEvents _lblfiledetails_2 As System.Windows.Forms.Label
    Public WithEvents _lblfiledetails_3 As System.Windows.Forms.Label
    Public WithEvents imgfiledet As System.Windows.Forms.PictureBox
    Public WithEvents _fraadditionaldetails_1 As System.Windows.Forms.Panel
    Public WithEvents _CmdMainName_0 As System.Windows.Forms.Button
    Public WithEvents _TxtMainName_0 As System.Windows.Forms.TextBox
    Public WithEvents _TxtMainName_1 As System.Windows.Forms.TextBox
    Public WithEvents _TxtMainName_2 As System.Windows.Forms.TextBox
    Public WithEvents _CmdMainName_2 As System.Windows.Forms.Button
    Public WithEvents _CmdMainName_3 As System.Windows.Forms.Button
    Public WithEvents ImgClickhere As System.Windows.Forms.PictureBox
    Public WithEvents lblNamePanDb As System.Windows.Forms.Label
    Public WithEvents _lblpanname_1 As System.Windows.Forms.Label
    Public WithEvents _lblpanname_0 As System.Windows.Forms.Label
    Public WithEvents _lblpanname_2 As System.Windows.Forms.Label
    Public WithEvents _lblpanname_3 As System.Windows.Forms.Label
    Public WithEvents Shape2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents _LblMainName_1 As System.Windows.Forms.Label
    Public WithEvents _LblMainName_2 As System.Windows.Forms.Label
    Public WithEvents LbLHelpPan As System.Windows.Forms.Label
    Public WithEvents _ImgPanvalid_1 As System.Windows.Forms.PictureBox
    Public WithEvents _ImgPanvalid_0 As System.Windows.Forms.PictureBox
    Public WithEvents _LblMainName_0 As System.Windows.Forms.Label
    Public WithEvents _fraadditionaldetails_0 As System.Windows.Forms.Panel
    Public WithEvents _CmdMainName_4 As System.Windows.Forms.Button
    Public WithEvents _FraMainName_0 As System.Windows.Forms.Panel
    Public WithEvents _TxtMainName_3 As System.Windows.Forms.TextBox
    Public WithEvents _TxtMainName_4 As System.Windows.Forms.TextBox
    Public WithEvents _TxtMainName_5 As System.Windows.Forms.TextBox
End Class
