' Partial declarations for a settings form: its designer-managed controls, constructor and
' disposal, plus option-level codes, temp column indexes and per-form state fields. The
' constructor raises a shared initialization flag around InitializeComponent, then runs
' form_load_manual only when a module-level switch is zero, so building the controls and running
' the load step can be separated.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Collections.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' The shared flag is True only while InitializeComponent builds the controls and is reset
		' right after, so it marks that phase; if InitializeComponent throws, the flag is left
		' True.
		filemodule.IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		filemodule.IsInitializing = False
		' Any nonzero value of Avoidformloadforvarref skips form_load_manual, so the form is
		' constructed without its load step.
		If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose call (Disposing True) and
		' only when the container exists; the base class is disposed in every case.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _PicUserBtns_0 As System.Windows.Forms.Button
    Public WithEvents timeruserbtns As System.Windows.Forms.Timer
	Public WithEvents _PicUserBtns_1 As System.Windows.Forms.Button
	Public WithEvents pBar As System.Windows.Forms.ProgressBar
	Public WithEvents lblPBar As System.Windows.Forms.Label
    Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents Line2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents Line3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents Line4 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents fraPBar As System.Windows.Forms.Panel
	Public WithEvents pictooltip As System.Windows.Forms.PictureBox
	Public WithEvents lbltooltip As System.Windows.Forms.Label
	Public WithEvents txtoptInput As System.Windows.Forms.TextBox
	Public WithEvents lstOpts As TelvaNix.WinListBox
	Public WithEvents MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid
	Public WithEvents msfgtemp As AxwingridCAERPV1.Axwingrid
    Public WithEvents lblnote As System.Windows.Forms.Label
	Public WithEvents PicUserBtns As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
#End Region

#Region "Conasts and variables declarations"

    Private Const opt_FileLevel As String = "F"
    Private Const opt_PrgLevel As String = "P"
    Private Const opt_UserLevel As String = "U"
    ''' <summary>
    ''' Joins the program and user level codes with a comma, for options that apply at both levels.
    ''' </summary>
    Private Const opt_PrgAndUserLevel As String = "P,U"
    ''' <summary>
    ''' Column positions 0, 1 and 2 for ID, value and default value respectively.
    ''' </summary>
    Private Const opt_tmpIDCol As Integer = 0
    Private Const opt_tmpValueCol As Integer = 1
    Private Const opt_tmpDefValCol As Integer = 2

    Private OptOldRow As Integer
    Private OptOldCol As Integer
    Private TxtOptContent As String
    Private grpTypeDisplayed As Integer
    Private CurWindowName As String
    Private ForLockCheck As Byte
    Private CanEdit As Byte
    'To avoid the second occurance of form load
    Private frmSettings_loadcompleted As Byte = 0
    Public form_closed_in_code As Boolean = False
    Public flgBigFirmSettings As Byte

#End Region

End Class
