Partial Class MDIItax
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents _mnuHelpArray_21 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_22 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_23 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_24 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_25 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuOtherArray_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOtherArray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOtherArray_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_26 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_27 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_28 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_29 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_30 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelpArray_31 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutbform26asarray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutbform26asarray_1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnutbform26asarray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutbform26asarray_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnutbform26as As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents Msfg_digestlog As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfg_webconfigCearp As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_GSTOrg As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_GST As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfg_DateTimeInfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSHFlexGrid1 As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGformsTemp As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_AllUser As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_AppInfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_ServerSetting As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_DPList As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGSWB4YRCH_2 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGSWB4YRCH_1 As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGrecreateOthers As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGserverInfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgLinkedwindow As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgXlReport As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgMISData As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgUndo As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfg_ITRmsgs As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGFRM1B4YRCH_0 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGFRM1B4YRCH_2 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGFRM1B4YRCH_1 As AxwingridCAERPV1.Axwingrid
    '23011 a
    Public WithEvents _MSFGFRM1_0 As AxwingridCAERPV1.Axwingrid
    '23011 e
    '22082018 S
    Public WithEvents _MSFGFRM1_1 As AxwingridCAERPV1.Axwingrid
    '22082018 E
    'Added for forms addition @20230411 start
    Public WithEvents _MSFGFRM1_2 As AxwingridCAERPV1.Axwingrid
    'Added for forms addition @20230411 end
    Public WithEvents msfg_format As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_TMP_Forms As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGYRCH As AxwingridCAERPV1.Axwingrid
    Public WithEvents _GrdTrBalMain_1 As AxwingridCAERPV1.Axwingrid
    Public WithEvents _GrdTrBalMain_0 As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgtmpInfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgRecent As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGforms As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_UserInfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_report As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFG_Pinfo As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfg_kts As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfg_bkup As AxwingridCAERPV1.Axwingrid
    Public WithEvents Toolbar1 As System.Windows.Forms.GroupBox
    Public WithEvents msfg_menulist As AxwingridCAERPV1.Axwingrid
    Public WithEvents _MSFGSWB4YRCH_3 As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgblockcheck As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_webblock As AxwingridCAERPV1.Axwingrid
    Public WithEvents Msfg_uploadcount As AxwingridCAERPV1.Axwingrid
    Public WithEvents GrdTrBalMain As AxwingridArray
    Public WithEvents MSFGFRM1 As AxwingridArray
    Public WithEvents MSFGFRM1B4YRCH As AxwingridArray
    Public WithEvents MSFGSWB4YRCH As AxwingridArray
    Public WithEvents MnuTrialBalanceView As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents Mnu_everifyReturn As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
#End Region 
End Class
