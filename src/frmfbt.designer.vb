Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        frmfbt_loadcompleted = 0
        filemodule.IsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        filemodule.IsInitializing = False
        If Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents mnusave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexportexcel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnudelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnufile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu115wjcalculation As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuchngdate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnutools As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuITR8show As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuITR8xml As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuITR8details As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuform3Bshow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuform3Bxml As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuform3Bdetails As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuformBA As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFormsBA_Eret As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuselfchallan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuchallan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineChallanArray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOnlineChallan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWtxChallan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOnlineWtxChallan As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuForms3CEB_Eret As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTtables_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTtables_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTtables_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTtables_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuforms As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurcinsert As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurcdelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnusepbar As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnurccut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurccopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurcpaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportOverwriteRC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportAddRC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExcelImportRC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRCaddtoex As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportandoverwriteRC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurightclick As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dl As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents del As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnucon_input As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnucon_output As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuconeversion As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRetunstps_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRetunstps_1 As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
