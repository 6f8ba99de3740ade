' Declares the controls and per-form state of a Windows Forms window, and handles its disposal and
' construction. The constructor sets IsInitializing to True while InitializeComponent runs and
' back to False afterwards. It then calls form_load_manual only when Avoidformloadforvarref is
' zero, so the form either loads at once or only gets its controls built. Fields below hold
' integer positions, a shared ADODB recordset, Byte constants and flags used by the form's
' procedures.
Option Strict Off
Option Explicit On

Imports ADODB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmextra
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only when Disposing is True. The base Dispose runs in both
        ' cases.
        If Disposing Then
            ' components stays Nothing when no component was ever added to the container, so it is
            ' checked before use.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Pichelp As System.Windows.Forms.PictureBox
    Public WithEvents lstadv As WinListBox
    Public WithEvents Picbox As System.Windows.Forms.PictureBox
    Public WithEvents PicAdvTaxPlanExport As System.Windows.Forms.PictureBox
    Public WithEvents PicAdvTaxHelp As System.Windows.Forms.PictureBox
    Public WithEvents cmbFilter As System.Windows.Forms.ComboBox
    Public WithEvents pictooltip As System.Windows.Forms.PictureBox
    Public WithEvents lbltooltip As System.Windows.Forms.Label
    Public WithEvents picT As System.Windows.Forms.PictureBox
    Public WithEvents picR As System.Windows.Forms.PictureBox
    Public WithEvents picL As System.Windows.Forms.PictureBox
    Public WithEvents picB As System.Windows.Forms.PictureBox
    Public WithEvents cmbAssessmentyr As System.Windows.Forms.ComboBox
    Public WithEvents txtextra As System.Windows.Forms.TextBox
    Public WithEvents cmbnames As System.Windows.Forms.ComboBox
    Public WithEvents MSFGextra As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgMISDetail As AxwingridCAERPV1.Axwingrid
    Public WithEvents MSFGFilter As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgLstCond As AxwingridCAERPV1.Axwingrid
    Public WithEvents MsfgCondition As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgtemp As AxwingridCAERPV1.Axwingrid
    Public WithEvents lblfilter As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_note As System.Windows.Forms.Label

    Dim prerow As Integer
    Dim precol As Integer
    Dim crow As Integer
    Dim ccol As Integer
    Dim cn As Boolean
    Public bFromComboClick As Byte
    Private isdt As String
    Private msg As String
    Private fldstr As String
    ''' <summary>
    ''' rsmaster is created along with each form instance, so all procedures of that instance share
    ''' one Recordset object.
    ''' </summary>
    Dim rsmaster As ADODB.Recordset = New ADODB.Recordset
    '-----------ADVANCE PLANNER----------
    Const AdvancePlanner As Byte = 1 '''advance planner
    Const EnterMis As Byte = 2 '''enter mis
    Const AdTaxEditableRow As Integer = 3
    Const AdTaxFormulaRow As Integer = 1
    Dim menuType As Byte
    Dim ADTaxIOColsNo As Integer
    Dim RecordStartRow As Integer
    ''' <summary>
    ''' CellEditable (0), CellNonEditable (1) and CellIO (2) are three distinct Byte codes, so a
    ''' cell state held in a Byte matches at most one of them.
    ''' </summary>
    Const CellNonEditable As Byte = 1

    Const CellEditable As Byte = 0
    Const CellIO As Byte = 2
    Dim AvoidPicSet As Byte 'Avoid resetting particular Extras. to avoid MISdetail SelRow Invalid method call.
    Dim AvoidMainActv As Byte 'used to avoid MainMenu Activation after inptschedule Screen Unload
    Dim OneTimeMsgShown As Boolean
    Public form_closed_in_code As Boolean = False

    ''' <summary>
    ''' Each new instance starts with frmextra_loadcompleted at 0 and avoid_txtextra_leave at False.
    ''' </summary>
    Dim frmextra_loadcompleted As Byte = 0
    Dim avoid_txtextra_leave As Boolean = False
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' IsInitializing reads True for the whole of InitializeComponent and is reset only after
        ' it returns.
        IsInitializing = True
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        IsInitializing = False
        'Add any initialization after the InitializeComponent() call.
        If Avoidformloadforvarref = 0 Then
            ' When Avoidformloadforvarref is nonzero, construction stops after the controls are
            ' built, and the fields keep their declared initial values.
            Call form_load_manual()
        End If

    End Sub

#Region "Control Array Event"
#End Region

#Region "MENU RELATED PROCEDURES"
#End Region

#Region "HELP RELATED PROCEDURES"
#End Region

#Region "WELCOME RELATED PROCEDURES"
#End Region

#Region "INTERNET RELATED PROCEDURES"
#End Region

#Region " CODE SHORTCUT PROCEDURES"
#End Region

#Region "PIC/BUT/LABEL RELATED PROCEDURES"

#End Region


#Region "CHECKBOX/OPTION RELATED PROCEDURES"
#End Region

#Region "TEXT RELATED PROCEDURES"
#End Region

#Region "COMBO/LIST RELATED PROCEDURES"
#End Region

#Region "GRID RELATED PROCEDURES"
#End Region
End Class
