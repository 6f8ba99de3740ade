' Holds the designer-managed half of the frmchallan0021 form: the control fields and the
' construction and disposal logic. The constructor raises filemodule.IsInitializing while
' InitializeComponent builds the controls and lowers it afterwards. It then runs form_load_manual
' only when modFunction3.Avoidformloadforvarref is 0. Two form-level fields near the end hold
' per-instance state that starts at False and 0.
Imports Microsoft.VisualBasic.PowerPacks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmchallan0021
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The order inside the constructor matters: the base form is built first, then the controls,
	''' and only after that may form_load_manual touch them.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        ' The shared flag is set to True before the controls are created, so any code that reads
        ' filemodule.IsInitializing during InitializeComponent sees True.
        filemodule.IsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The flag is cleared right after InitializeComponent returns. It is therefore False by
        ' the time form_load_manual runs.
        filemodule.IsInitializing = False
		'Add any initialization after the InitializeComponent() call.
		If modFunction3.Avoidformloadforvarref = 0 Then
			form_load_manual()
		End If
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The container of designer components is released only on an explicit dispose (Disposing
		' = True), not when the call comes from finalisation.
		If Disposing Then
			' The components container can be Nothing if no component needed it, so it is checked
			' before Dispose is called.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, whatever the value of Disposing.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' The grid is an ActiveX control wrapper. WithEvents lets handlers in the rest of the partial
	''' class bind to its events.
	''' </summary>
	Public WithEvents msfgtemp As AxwingridCAERPV1.Axwingrid
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents _Line2_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line1_1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line2_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _Line1_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents fraprogress As System.Windows.Forms.Panel
	Public WithEvents txtfee As System.Windows.Forms.TextBox
    Public WithEvents picselfasttaxhelp As System.Windows.Forms.PictureBox
    Public WithEvents croptword As System.Windows.Forms.RadioButton
    Public WithEvents croptdefault As System.Windows.Forms.RadioButton
    Public WithEvents cmbastyear As System.Windows.Forms.ComboBox
    Public WithEvents txtSc As System.Windows.Forms.TextBox
	Public WithEvents _txtname_2 As System.Windows.Forms.TextBox
	Public WithEvents cmbpaidin As System.Windows.Forms.ComboBox
	Public WithEvents txtdated As System.Windows.Forms.TextBox
	Public WithEvents cmbdrawnon As System.Windows.Forms.ComboBox
	Public WithEvents txtpaymentdate As System.Windows.Forms.TextBox
	Public WithEvents _txtname_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtname_5 As System.Windows.Forms.TextBox
	Public WithEvents txtinterest As System.Windows.Forms.TextBox
	Public WithEvents txttax As System.Windows.Forms.TextBox
	Public WithEvents txttotal As System.Windows.Forms.TextBox
	Public WithEvents _txtname_8 As System.Windows.Forms.TextBox
	Public WithEvents _txtname_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtname_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtname_7 As System.Windows.Forms.TextBox
	Public WithEvents _txtname_6 As System.Windows.Forms.TextBox
	Public WithEvents cmdchallan As System.Windows.Forms.Button
	Friend WithEvents cmdclose As System.Windows.Forms.Button
	Friend WithEvents Cmdchalancolr As System.Windows.Forms.Button
	Friend WithEvents _Label1_18 As System.Windows.Forms.Label
	Friend WithEvents _Label1_17 As System.Windows.Forms.Label
	Friend WithEvents _Label1_2 As System.Windows.Forms.Label
	Friend WithEvents _Label1_9 As System.Windows.Forms.Label
	Friend WithEvents _Label1_11 As System.Windows.Forms.Label
	Friend WithEvents _Label1_10 As System.Windows.Forms.Label
	Friend WithEvents _Label1_12 As System.Windows.Forms.Label
	Friend WithEvents _Label1_15 As System.Windows.Forms.Label
	Friend WithEvents _Label1_14 As System.Windows.Forms.Label
	Friend WithEvents _Label1_13 As System.Windows.Forms.Label
	Friend WithEvents _Label1_7 As System.Windows.Forms.Label
	Friend WithEvents _Label1_8 As System.Windows.Forms.Label
	Friend WithEvents _lblstar_0 As System.Windows.Forms.Label
	Friend WithEvents _Label1_0 As System.Windows.Forms.Label
	Friend WithEvents _Label1_3 As System.Windows.Forms.Label
	Friend WithEvents _Label1_1 As System.Windows.Forms.Label
	Friend WithEvents _lblstar_1 As System.Windows.Forms.Label
	Friend WithEvents _Label1_5 As System.Windows.Forms.Label
	Friend WithEvents _Label1_6 As System.Windows.Forms.Label
	Friend WithEvents _Label1_4 As System.Windows.Forms.Label
	Friend WithEvents fradetail As System.Windows.Forms.Panel
	Friend WithEvents _Label1_16 As System.Windows.Forms.Label
    ''' <summary>
    ''' Line1, Line2 and lblstar are array-style holders that come from the PowerPacks and VB6
    ''' compatibility libraries, not from standard WinForms controls.
    ''' </summary>
    Friend WithEvents Line1 As LineShapeArray
    Friend WithEvents Line2 As LineShapeArray
    Friend WithEvents lblstar As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents lbl_paychlln1 As System.Windows.Forms.Label
    Friend WithEvents lbl_paychlln2 As System.Windows.Forms.Label
#End Region

#Region "LOCAL VARIABLES"
    ''' <summary>
    ''' canpr is a form-level Boolean that starts as False for each new instance.
    ''' </summary>
    Dim canpr As Boolean
    ''' <summary>
    ''' This is a Byte field that starts at 0 for each new form instance.
    ''' </summary>
    Private frmchallan0021_loadcompleted As Byte = 0
#End Region

End Class
