' Builds the MDI form, holding the shared filemodule.IsInitializing flag True while the designer
' components are created.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Class MDIItax

#Region "ToolBar"
	Dim MDIItax_loadcompleted As Integer = 0
#End Region

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' If InitializeComponent throws, the flag stays True, because nothing resets it on
		' failure.
		filemodule.IsInitializing = True
		InitializeComponent()
		filemodule.IsInitializing = False
	End Sub

#Region " Account "
#End Region

#Region " Disabling Keys and Mouse in TelvaNix "

#End Region

#Region " Non Initializing Form "

#End Region

End Class
