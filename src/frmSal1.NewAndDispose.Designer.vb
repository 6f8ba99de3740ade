Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' The shared flag is True only while InitializeComponent runs, so code that reads it can
        ' tell designer setup apart from later user actions.
        filemodule.IsInitializing = True
        InitializeComponent()
        ' It is cleared before form_load_manual runs, so that load code sees the form as fully
        ' initialized.
        filemodule.IsInitializing = False
        ' The manual load runs only when Avoidformloadforvarref is exactly 0. Any other value
        ' creates the controls but skips the load step, and the caller then owns any setup.
        If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False the call comes from finalization, and managed components must
        ' not be touched. Only the base class then runs.
        If Disposing Then
            ' components can be Nothing when the designer created no container-held components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is always disposed, whichever branch ran above.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents mnurcinsert As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurcdelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnusepbar As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuImportOverwrite_rc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportAdd_rc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExcelImportRC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurightclick As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPasteExcel2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportOverwrite_rc2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuImportAdd_rc2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExcelImportRC1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_convert_output As System.Windows.Forms.ToolStripMenuItem
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' This is a Public field, so code outside this form can read and change it at any time.
    ''' </summary>
    Public AvoidMainActvSal As Boolean
    Dim subwindowcreatedflag As Boolean
    Public sSubtableCaption As String
    ''' <summary>
    ''' Starts at 0 on every new instance, so each form begins as not yet loaded.
    ''' </summary>
    Dim frmSal1_loadcompleted As Byte = 0

End Class
