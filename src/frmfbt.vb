' Declares the designer-held members of the frmfbt form: buttons for two toolbars, the common
' open, save, font, color and print dialogs, a shape container, menu items, and String, Byte and
' Boolean state fields.
Option Strict Off
Option Explicit On

Imports SARALsupport
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports ErpEncDec = CAERP.ERPENCDEC
Imports wingridCAERPV1
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets event handlers attach to these buttons through Handles clauses, and
	''' assigning a new button to the field moves those handlers to it.
	''' </summary>
	Friend WithEvents _Toolbar2_Button1 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button2 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button3 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button4 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button5 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button6 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar2_Button7 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button1 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button2 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button3 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button4 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button5 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button6 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button7 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button8 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button9 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button10 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button11 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button12 As System.Windows.Forms.ToolStripButton
	Friend WithEvents _Toolbar1_Button13 As System.Windows.Forms.ToolStripButton
	''' <summary>
	''' These five dialogs are Public fields without WithEvents, so their events can be hooked only
	''' with AddHandler, and any code with access to the form can replace them.
	''' </summary>
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	''' <summary>
	''' A PowerPacks ShapeContainer is the surface that hosts line and shape controls drawn on the
	''' form.
	''' </summary>
	Friend WithEvents ShapeContainer5 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Friend WithEvents mnuannualsummary As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnannualsummary01 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnugstr_01 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnugstr_02 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnannualsummary02 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnu_gstr2A_data As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnu_gstr2B_data As System.Windows.Forms.ToolStripMenuItem

	''' <summary>
	''' Declared without New, so it is Nothing until assigned; once filled, Add with a repeated key
	''' throws ArgumentException and reading a missing key through the indexer throws
	''' KeyNotFoundException.
	''' </summary>
	Public CHKListbox As Generic.Dictionary(Of String, String)
	
	Private lfcoltoprow As String
	Private scrolltype As String
	''' <summary>
	''' Byte holds 0 to 255, and because Option Strict Off lets wider values convert implicitly, an
	''' out-of-range assignment fails at run time with OverflowException rather than at compile
	''' time.
	''' </summary>
	Private frmfbtActivated As Byte
	Private subwindowcreatedflag As Boolean
	Public AvoidfbtActv As Boolean
	Public movehere As Byte  ''this variable is used to move doc startig points to selected point.
	Private FormHide As Boolean
	
	Private strFormTag As String
	''' <summary>
	''' Both Booleans start as False until set.
	''' </summary>
	Private fORM3ceb_eRETURN As Boolean
	Private fORM3ceb_Paperreturn As Boolean
	Public mass_web_get_import As Byte
	Private frmfbt_loadcompleted As Byte
	
End Class
