Partial Class frmmain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        frmmain_loadcompleted = 0
        filemodule.IsInitializing = True
        InitializeComponent()
        filemodule.IsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents mnunew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnusubfile_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnusubfile_7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuPyImportArr_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuPyImportArr_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_10 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_11 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnutemplateArray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutemplateArray_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutemplateArray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubfile_12 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnurevisedreturn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuupdatedReturn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRectificationReturn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRectificationDefective As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnufileline4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexporttoexcel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexporttoexcelsave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MNUETX As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuonepage As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRecentList_0 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuRecentList_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnufile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuGSTR1ereturnArr_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuGSTR1ereturnArr_8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_10 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_11 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_12 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_13 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR1ereturnArr_14 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubGstForms_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuGSTR_1A_ereturnArr_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR_1A_ereturnArr_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnusubGstForms_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR2ereturnArr_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuGSTR2ereturnArr_1 As System.Windows.Forms.ToolStripMenuItem
End Class
