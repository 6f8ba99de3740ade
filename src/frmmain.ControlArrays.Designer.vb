Partial Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents cmbArray As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents cmdErrorWindow As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents framovepannel As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents lblErrWarningButton As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblHeading As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblalt As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblct As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblhot As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblreg As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lstPin As Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray
    Public WithEvents mnu9genannualreport As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuForm3CEB As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGST3B_Web As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR1ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR2ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR3ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR4ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR5ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR6ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR7ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTR_1A_ereturnArr As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGST_RETURN As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuGSTmonth As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuItrdata As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuOnlineChallanArray As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuOtherFormsDept As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuOtherFormsOnline As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuQutrGSTmonth As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuRecentList As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuSrvcTxPop As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuTBItr1 As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuTrialBalanceMainSub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnu_form61_array As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuexpndCollapse As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuformBA_Wtx As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuformline As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuformlineITR As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnumiscsub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnumiscsubs As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnusubDownData2 As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnusubEReturn As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnusubGSTErtrn As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
#End Region 
End Class
