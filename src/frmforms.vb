' Partial designer half of a Windows form that declares a right-click menu of insert, delete,
' clipboard and import items, the standard file, font, colour and print dialogs, and fields for
' load, close and scroll state. The constructor sets the state fields, builds the controls, then
' runs form_load_manual.
Imports System.Collections.Generic
Imports System.String
Imports System.Drawing.Color
Imports TelvaNix.xlsheets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' Each new instance starts as not loaded and not closed from code, before any control
		' exists.
		frmforms_loadcompleted = 0
		form_closed_in_code = False
		' The shared filemodule.IsInitializing flag is True only while InitializeComponent builds
		' the controls, and form_load_manual runs after the flag is cleared.
		filemodule.IsInitializing = True
		InitializeComponent()
		filemodule.IsInitializing = False
		form_load_manual()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The designer container is disposed only on an explicit Dispose (Disposing True), while
		' the base Dispose runs in both cases.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
#End Region

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' Declaring these items WithEvents lets Handles clauses elsewhere in the partial class bind to
	''' their events.
	''' </summary>
	Public WithEvents mnurcinsert As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnurcdelete As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnusepbar As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnurccut As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnurccopy As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnurcpaste As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuImportOverwriteRC As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuImportAddRC As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuExcelImportRC As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnurightclick As System.Windows.Forms.ToolStripMenuItem
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Friend WithEvents ShapeContainer6 As Microsoft.VisualBasic.PowerPacks.ShapeContainer

	Public AvoidfrmformActv As Boolean
	Private load_val As Byte
	Private modeval As Byte
	
	Public movehere As Byte
	Private previous_scroll_val As Integer
	Private scrolltype As String
	Private lfcoltoprow As String
	Private frmforms_loadcompleted As Byte
	Const OptGrdTBShowVertical As String = "TB_VERTICAL"
	Public form_closed_in_code As Boolean
	Private isfprmsfrmclosed_forcefully As Byte
	Public CHKListbox As Dictionary(Of String, String)
	Public celltextchangestack As String
	Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
	
End Class
