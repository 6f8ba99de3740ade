' Options dialog with a tabbed layout, data-path controls, assessment-year combos and template
' check boxes. Construction raises a shared initializing flag while the designer builds the
' controls, lowers it, then runs a manual load routine unless a module-level switch is nonzero.
' Per-instance fields below the designer region hold data-path and load-state values and a
' file-system object that lives with the form.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' Set before InitializeComponent and cleared right after, so filemodule.IsInitializing is
		' True only while the designer code creates and configures the controls.
		filemodule.IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		filemodule.IsInitializing = False
		' form_load_manual runs only when modFunction3.Avoidformloadforvarref is exactly 0; any
		' other value, for example 1, builds the form without calling it.
		If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True for an explicit Dispose call, and only then is the designer component
		' container released; a finalizer-driven call skips it.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form's cleanup runs on both paths, after the container has been disposed.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents TimerAsstYrScroll As System.Windows.Forms.Timer
	Public WithEvents fraSample4 As System.Windows.Forms.GroupBox
	Public WithEvents _picOptions_3 As System.Windows.Forms.Panel
	Public WithEvents fraSample3 As System.Windows.Forms.GroupBox
	Public WithEvents _picOptions_2 As System.Windows.Forms.Panel
	Public WithEvents fraSample2 As System.Windows.Forms.GroupBox
	Public WithEvents _picOptions_1 As System.Windows.Forms.Panel
	Public WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents cmdok As System.Windows.Forms.Button
	''' <summary>
	''' A wrapped ActiveX grid control, hosted through its generated Ax wrapper class.
	''' </summary>
	Public WithEvents MsfgMergeDP As AxwingridCAERPV1.Axwingrid
	Public WithEvents picDataPathMergeHelp As System.Windows.Forms.PictureBox
	Public WithEvents cmdcreatfolder As System.Windows.Forms.Button
	''' <summary>
	''' A VB6 compatibility directory list box, taken from the compatibility library imported at the
	''' top of the file.
	''' </summary>
	Public WithEvents dirpath As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents cmdbrowse As System.Windows.Forms.Button
	Public WithEvents txtdatapath As System.Windows.Forms.TextBox
	Public WithEvents pb As System.Windows.Forms.ProgressBar
	Public WithEvents LblPB As System.Windows.Forms.Label
	Public WithEvents lblDPnotfound As System.Windows.Forms.Label
	Public WithEvents lbldummydir As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _SSTaboption_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents _Label10_0 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents lbldefaltasyearstatus As System.Windows.Forms.Label
	Public WithEvents cmbStatus As System.Windows.Forms.ComboBox
	Public WithEvents cmbassementyeardata As System.Windows.Forms.ComboBox
	Public WithEvents ChKDisableRepair As System.Windows.Forms.CheckBox
	Public WithEvents _SSTaboption_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents _chktempset_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chktempset_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chktempset_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chktempset_0 As System.Windows.Forms.CheckBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdtemplatedefault As System.Windows.Forms.Button
	Public WithEvents chkselectall As System.Windows.Forms.CheckBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents _SSTaboption_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTaboption As System.Windows.Forms.TabControl
	Public WithEvents lblServerLicence As System.Windows.Forms.Label
	''' <summary>
	''' These three fields use the VB6 compatibility array types, which give indexed access to
	''' groups of labels, check boxes and panels.
	''' </summary>
	Public WithEvents Label10 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents chktempset As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents picOptions As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	Friend WithEvents fdBrowse As System.Windows.Forms.FolderBrowserDialog
#End Region
	''' <summary>
	''' Created as a new Scripting.FileSystemObject when each form instance is constructed, and kept
	''' for the life of that form.
	''' </summary>
	Dim fs As New Scripting.FileSystemObject
    Dim data_path_change_flag As Boolean
    Dim Old_Data_Path As String
    Dim DP_Transfering As Boolean
	Dim AlreayInUse As Boolean
	Dim NewDpGiven As Boolean
    ''' <summary>
    ''' Declared as a Byte rather than a Boolean and starts at 0 for each new instance.
    ''' </summary>
    Dim frmOptions_loadcompleted As Byte = 0
    ''' <summary>
    ''' Public, so code outside the form can read or set it; it starts False for each instance.
    ''' </summary>
    Public form_closed_in_code As Boolean = False
	
End Class
