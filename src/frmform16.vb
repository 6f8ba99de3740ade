Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmform16
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'FB 2389-Resize & Form Positioning - Form load properly & retains its size - start
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
        'FB 2389-Resize & Form Positioning - Form load properly & retains its size - start
        IsInitializing = True
		InitializeComponent()
        ' It must be reset right after InitializeComponent, before form_load_manual runs;
        ' otherwise that load step would still look like designer setup.
        IsInitializing = False
        'FB 2389-Resize & Form Positioning - Form load properly & retains its size - end
        'Add any initialization after the InitializeComponent() call
        'FB 2389-Resize & Form Positioning - Form load properly & retains its size - start
        If Avoidformloadforvarref = 0 Then
            Call form_load_manual()
        End If
        'FB 2389-Resize & Form Positioning - Form load properly & retains its size - end
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose call, not when Disposing is
		' False.
		If Disposing Then
			' components stays Nothing when the designer added no container-owned components, so
			' the check avoids a null call.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, after the components it owns.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdform16partb As System.Windows.Forms.Button
    Public WithEvents _txtemployernam_16B_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_16B_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_16B_2 As System.Windows.Forms.TextBox
    Public WithEvents cmdclose16_B As System.Windows.Forms.Button
    Public WithEvents _lblemployername_11 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_12 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_13 As System.Windows.Forms.Label
    Public WithEvents _lblemployername_14 As System.Windows.Forms.Label
    Public WithEvents fra16partB As System.Windows.Forms.Panel
    Public WithEvents pictooltip As System.Windows.Forms.PictureBox
    Public WithEvents lbltooltip As System.Windows.Forms.Label
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents _Line2_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line2_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line1_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _Line1_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents fraprogress As System.Windows.Forms.Panel
    Public WithEvents txtQ1 As System.Windows.Forms.TextBox
    Public WithEvents txtQ2 As System.Windows.Forms.TextBox
    Public WithEvents txtQ3 As System.Windows.Forms.TextBox
    Public WithEvents txtQ4 As System.Windows.Forms.TextBox
    Public WithEvents _lblacknum_16 As System.Windows.Forms.Label
    Public WithEvents lblQ1 As System.Windows.Forms.Label
    Public WithEvents lblQ2 As System.Windows.Forms.Label
    Public WithEvents lblQ3 As System.Windows.Forms.Label
    Public WithEvents lblQ4 As System.Windows.Forms.Label
    Public WithEvents fraacknum As System.Windows.Forms.Panel
    Public WithEvents _txtCIT_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCIT_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCIT_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtemployernam_0 As System.Windows.Forms.TextBox
    Public WithEvents cmdform16 As System.Windows.Forms.Button
#End Region 
    Dim prerow As Integer
    Dim precol As Integer
    ''' <summary>
    ''' In VB.NET both crow and ccol are Integer; the trailing As Integer applies to every name in
    ''' the list, so crow is not left as Object.
    ''' </summary>
    Dim crow, ccol As Integer
    Dim l_c As Boolean
    Dim skip_cmb As Boolean
    ''' <summary>
    ''' Each form instance gets its own ADODB connection object; creating it does not open it.
    ''' </summary>
    Dim conemp As New ADODB.Connection
    ''' <summary>
    ''' A Byte that starts at 0 when the form is created; nothing shown here changes it.
    ''' </summary>
    Dim frmform16_loadcompleted As Byte = 0
    ''' <summary>
    ''' Starts False for every new instance; nothing shown here sets it.
    ''' </summary>
    Public form_closed_in_code As Boolean = False

End Class
