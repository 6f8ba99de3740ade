Partial Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		frmTB_loadcompleted = 0
		filemodule.IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		filemodule.IsInitializing = False
		If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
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
	Public WithEvents _mnuFileArray_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTallyImportArray_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTallyImportArray_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTallyImportArray_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_4 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_5 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_6 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_7 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _MnuTemplateOpen_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuTemplateOpen_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_8 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_9 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_10 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuImprtFrmXl_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuImprtFrmXl_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuImprtFrmXl_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_11 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFileArray_12 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnufile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_1 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuTbEditArray_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuInsertLedger_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuInsertLedger_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_4 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_5 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_6 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_7 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuTbEditArray_8 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_9 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuInsertGroup_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuInsertGroup_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuInsertGroup_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_10 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_11 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_12 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_13 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuTbEditArray_14 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_15 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_16 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_17 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuITRLinksArray_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuITRLinksArray_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuITRLinksArray_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuITRLinksArray_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_18 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFinalAccLinksArray_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuFinalAccLinksArray_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_19 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_20 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_21 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuTbEditArray_22 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_23 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_24 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _mnuTbEditArray_25 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_26 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_27 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuEditImprtFrmXl_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuEditImprtFrmXl_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuEditImprtFrmXl_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_28 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mnuTbEditArray_29 As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
