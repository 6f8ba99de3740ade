Partial Class MDIItax
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents _mnuOnlineArray26AS_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26AS_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26AS_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26AS_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26ASNxtYr_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26ASNxtYr_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray26AS_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArrayAis_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArrayAis_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArrayAis_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArrayAis_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuProcessingStatusArray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuProcessingStatusArray_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuProcessingStatusArray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuProcessingStatusArray_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuintimations_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuOnlineArray_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Password_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Password_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Password_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Password_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Password_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuITRArray_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuITRArray_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuITRArray_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuITRArray_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_download_XML_PDF_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_download_XML_PDF_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_10 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_11 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_12 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_13 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_14 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuOnlineArray_15 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Chrome_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_Chrome_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_16 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_17 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_18 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuERI_Reports_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuERI_Reports_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_19 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_20 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuOnlineArray_CA_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_CA_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_CA_addca_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_CA_addca_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineArray_CA_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineCA_UDIN_Array_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineCA_UDIN_Array_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuOnlineCA_UDIN_Array_3 As System.Windows.Forms.ToolStripMenuItem
End Class
