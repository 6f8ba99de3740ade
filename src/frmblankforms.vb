Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Security.AccessControl
Imports System.Xml
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form
    '---------------------------------------------------------------------------
    'CLASS NAME        : frmblankforms
    'DESCRIPTION       : TO FILL INPUTS AND GENERATE XML FILE
    'created date      : 12/10/2006
    '---------------------------------------------------------------------------
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declared without WithEvents, so Handles clauses cannot bind to these dialogs; any event must
    ''' be wired with AddHandler. Check that ShowDialog returned DialogResult.OK before reading
    ''' FileName.
    ''' </summary>
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' FolderBrowserDialog only works on an STA thread, so show it from the UI thread, and read
    ''' SelectedPath only after ShowDialog returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents fdBrowse As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents picImpHelp As System.Windows.Forms.PictureBox
    Public WithEvents lblDMpath As System.Windows.Forms.Label
    Public WithEvents txtDMpath As System.Windows.Forms.TextBox
    Public WithEvents pic_DmApp As System.Windows.Forms.PictureBox
    Public WithEvents txtdmDatapath As System.Windows.Forms.TextBox
    Public WithEvents lblDM_Datapath As System.Windows.Forms.Label
    Public WithEvents picDMdatapath As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Kept at form level so one ADO connection can span several methods. An ADODB.Connection is a
    ''' COM object that stays open until Close is called on it, and the field going unused does not
    ''' close it.
    ''' </summary>
    Dim impc As ADODB.Connection

    'THIk IT IS UNWANTED....,BT THERE IS A LOT OF USE IN FRM BLANK FORMS...AS OF MINE...
    Dim chk As String
    ''' <summary>
    ''' These Byte flags all start at 0 when the form is created. Under Option Strict Off, assigning
    ''' True to a Byte stores 255, not 1, so test these flags against 0 rather than comparing them
    ''' with 1.
    ''' </summary>
    Dim FormActivateDone As Byte
    Public argumentStr_ITRv As String
    Public isNamedit As Byte
    ''' <summary>
    ''' In VB.NET every name in this list is typed String, not only the last one. Each starts as
    ''' Nothing, so calling a member such as Trim or Length on one that was never set throws
    ''' NullReferenceException.
    ''' </summary>
    Dim Old_Fname, Old_Mname, Old_Lname, Old_DoorNo, Old_Building, Old_Road, Old_Area As String

    'to have non editable names in Partb_TTI 
    Dim bDont_Fill As Byte
    Dim IsEsc As Byte

    Dim secUpdation As Byte

    Public DSCdetails As String
    Dim isSigndone As Byte
    Dim frmblankforms_loadcompleted As Byte
    ''' <summary>
    ''' Declared without New, so it stays Nothing until something is assigned to it, and any use
    ''' before that throws.
    ''' </summary>
    Public MsfgComputationDet As winhidegrid
    Public IsMassXMLdownload As Byte 'To differentiate mass xml download and individual excel import in property picker
    Public MassXMLDwnldPath As String 'To store the path of XML directory selected in property picker
    Public Is_3cdjsonImport As Byte

    ''' <summary>
    ''' Boolean, so it starts False for each new instance of the form.
    ''' </summary>
    Public form_closed_in_code As Boolean

    ''' <summary>
    ''' Declared without New, so this stays Nothing until a Dictionary is assigned. Add throws
    ''' ArgumentException on a repeated key while the indexer overwrites, and keys compare
    ''' case-sensitively unless a comparer is passed to the constructor.
    ''' </summary>
    Public CHKListbox As System.Collections.Generic.Dictionary(Of String, String)    'added on 8 APR 2022 for chklistbox itrv form
End Class
