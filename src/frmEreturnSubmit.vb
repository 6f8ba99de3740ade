' Declares the form's designer-held controls (an ActiveX-hosted grid, a message panel and label,
' seven timers and five common dialogs) along with the many private fields and constants that the
' rest of the partial class shares as state. The constructor sets filemodule.IsInitializing to
' True before the designer builds the controls and clears it afterwards, so any code that reads
' that flag can tell construction is in progress. Dispose releases the designer's component
' container and then the base form. Option Strict Off allows late binding, which lets members of
' Object-typed fields such as xlWorkBookObj be called and resolved at run time.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports VBStyleScripting
Imports Microsoft.VisualBasic.CompilerServices
Imports SHDocVw
Imports System.ServiceModel
Imports System.ComponentModel
Imports System.Threading
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmEreturnSubmit
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' The flag stays True for the whole of InitializeComponent, so events raised while
		' controls are being created and configured see it set.
		filemodule.IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		filemodule.IsInitializing = False
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The container is disposed only on an explicit Dispose (Disposing True), never on the
		' finalizer path, while MyBase.Dispose runs in both cases.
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
    ''' <summary>
    ''' The Ax prefix follows the Windows Forms ActiveX wrapper convention, so this grid is a hosted
    ''' COM control, not a native .NET one.
    ''' </summary>
    Public WithEvents msfgmsg As AxwingridCAERPV1.Axwingrid
    Public WithEvents LblBrowserMsg As System.Windows.Forms.Label
    Public WithEvents framsg As System.Windows.Forms.Panel
    ''' <summary>
    ''' The seven timers are declared WithEvents so that their Tick handlers can be bound with
    ''' Handles clauses elsewhere in the class.
    ''' </summary>
    Public WithEvents tmrDialogboxfill As System.Windows.Forms.Timer
    Public WithEvents tmr_adhaar As System.Windows.Forms.Timer
    Public WithEvents Tmr_e_Veryfy As System.Windows.Forms.Timer
    Public WithEvents tmr_PCD As System.Windows.Forms.Timer
    Public WithEvents TmrURLchange As System.Windows.Forms.Timer
    Public WithEvents tmr_webPage_error As System.Windows.Forms.Timer
    Public WithEvents TmrjavaMsg As System.Windows.Forms.Timer
    ''' <summary>
    ''' One field per dialog type, so each kind of common dialog keeps its own instance and
    ''' settings.
    ''' </summary>
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
#End Region
	Private web_error As Integer
	Private fileDownloaded As Byte
	Private ereturnclosed As Boolean
    Private wbUID As Integer
    Private pdfFilePath As String
    Private pdf_passWord As String
    Private otherform_process_status As Boolean
	Private otherfrmrws_updt As Boolean
    Private ITRV_windowState As Integer
    ''' <summary>
    ''' Dim at class level is equivalent to Private.
    ''' </summary>
    Dim UseVbWeb As Boolean
    Public cur_url As String
    Private prev_url As String
    Private ismainpage As Byte
    Private ST_changePW_Done As Byte
	Private NavigateFlg As Byte
    Private upload_ASSTYr_try As Integer
    Private sessionexpcnt As Integer
    Private Main_url As String
    Private Const error_url As String = "res://C:\WINDOWS\system\shdoclc.dll/dnserror.htm#http://"

    Public ErrMsgForm26ASImport As String
    Const SignWithPfxStr As String = "Sign with .pfx file"
    Const SignwithUsbStr As String = "Sign with your USB token"
    Const UploadWithPfxStr As String = "Upload using .pfx file"
    Const RegisterWithPfxStr As String = "Register with .pfx file"
    ''' <summary>
    ''' These three Byte codes are distinct and nonzero, so a single Byte can record which condition
    ''' occurred and keep 0 free for none.
    ''' </summary>
    Const Prefill_Pan_mismatch As Byte = 1
    Const Prefill_json_empty As Byte = 2
    Const Format_error_26AS As Byte = 3

    Private rectStatus_try As Integer
    Private eFilingTableUpdated As Byte
    Public usr_name As String
    Private pass_word As String
    ''' <summary>
    ''' In VB.NET the trailing As clause applies to every name in the list, so all six variables are
    ''' Integer and start at 0.
    ''' </summary>
    Private login_url_try, login_validate_try, new_user_fill_try, new_user_fill2_try, Main_url_try, efilingStatus_try As Integer
    Private assesse_name As String
    ''' <summary>
    ''' Both names are String, with Nothing as the initial value.
    ''' </summary>
    Private cur_usr_name, cur_pass_word As String
    Private save_done As Integer
    Private cur_xml_path As String
    Private close_flag As Integer
    Private dont_ask_save As Integer
    Private progress_flag As Integer
    Private uploading_try As Integer
    ''' <summary>
    ''' Both names are String, with Nothing as the initial value.
    ''' </summary>
    Private new_usr_name, new_pass_word As String
    Private first_flag As Integer
    Private unload_flag As Integer
    Private web_quit As Integer
    Private seconds As Integer
    Private seconds_else As Integer
    Private firstearch As Integer
    Private Const submit_str As String = "welcome"
    Private Const logged_in_str As String = "Logged in as"
    Private Const SQ_str As String = "Select the Secret Question"
    Private Const LoginPageID As String = "Login"
    Private pdf_file_path As String
	Private MyReturnsFrmV_try As Integer
	Private XmlResultFrmV_try As Integer
    Private query_str As String
    Private FrmV_RepairTry As Byte
    Private logoutclick As Byte
    Private UploadDone As Boolean
    Private UploadSec As Integer
    Private Const success As String = "successfully"
    Private SecrityChkTry As Integer
    Private CurTaskFlag As Byte
    ''' <summary>
    ''' These task codes share CurTaskFlag's Byte type, so they compare directly with it, and the
    ''' values 2, 4, 5 and 13 are all distinct.
    ''' </summary>
    Private Const CurTaskEfiling As Byte = 2
	Const PANregistration As Byte = 4
    Const justLoginTo_IT_website As Byte = 5
    Const ChangeSTPassword As Byte = 13
    ''' <summary>
    ''' Both fields are Boolean because the As clause covers the whole list, and both start as
    ''' False.
    ''' </summary>
    Private LoginPageVisited, NavigateLogin As Boolean
	Private ForciblyLogout As Boolean
	Private logout_url_try As Integer
    Public assessYearChanged As Byte
    Private timerCountForBrowserMsg As Byte
    ''' <summary>
    ''' Double fields start at 0.0.
    ''' </summary>
    Private efilingTime As Double
    Private efilingTime_idle As Double
    Private passwordNotAvailable As Boolean
    Private submitOnContinueClick As Boolean
    Public xlWorkBookObj As Object
    Private digSignReqd As Boolean
    Private DigitalSignCompulsoryText As String
    Public ST_xml_file_path As String
    Private newpwd As String
    Private Save_newpwd As Byte
    Private try_cnt As Integer
    Private SP2_error As Byte
    Const MassNameCol As Integer = 3
    Private SessionExpire_Login_Try As Integer
    Private ITRV_DownldSrchStr As String
    Private ITRV_DownldSrchStr2 As String
    Private ITRV_Dwnld_Try_Cnt As Integer
    ''' <summary>
    ''' These identities are literal text fragments, and any search using them must match spacing,
    ''' case and punctuation exactly as written.
    ''' </summary>
    Const ProcessingStatusDwnldStr As String = "e-Filing/MyAccount/printITRVAck.html"
    ''' <summary>
    ''' The leading '&gt;' is part of the text, so these two match only where that character
    ''' directly precedes the words, as it does right after an HTML tag.
    ''' </summary>
    Const ITRProcessingRowIdentity As String = ">ITR processed"
    Const ITRProcessingRowIdentity_New As String = ">ITR Processing Completed"
    Const DialogBoxOpenIdentity As String = "Details Of Acknowledgement Number"
    Const TableOpenedIdentity As String = "Activity / Status"
    Const ITRProcessingMainIdentity As String = "ITR Processed"
    Private DialogBoxOpned_OpnReceipt As Byte
    Public ReceiptWindow_Opened As Boolean
    Private TmrJavaWindowCloseTryCnt As Integer
    ''' <summary>
    ''' These column-index fields are Integer and read 0 until code elsewhere in the class assigns
    ''' them, so any lookup made before that assignment uses column 0.
    ''' </summary>
    Private IncomeTaxEventFromFile As Byte
    Private UIDCol As Integer
    Private UrlCol As Integer
    Private UrlMatchCol As Integer
    Private EventsCol As Integer
    Private PrevUrlCol As Integer
    Private ControlNmCol As Integer
    Private ActionCol As Integer
    Private ElementNmCol As Integer
    Private ActionAfterFillingCol As Integer
    Private XlFormulaCol As Integer
    Private CompulsaryCol As Integer
    Private XlArgumentCol As Integer
    Private CaptionCol As Integer
    Private VbWebCol As Integer
    Private CALoginCol As Integer
    Private LoginDetailsCheck As Integer
    Private UsernameFromFile As Integer
    Private WebBrowserCol As Integer
    Private WaitUntilCol As Integer
    Private WebConditionCol As Integer
    Private CAMemberShipNo As String
    Private CApan As String
    Private CADOB As String
    Private CApassword As String
    Private CA_login_done As Boolean
    Private CAEmailId As String
    Private sFormsAddCA As String
    Private bUpldSuccess As Boolean
    Public FormNametoUpload As String
    Public PageNavError As Byte
    Private CADetailsPageCnt As Integer
    Private bUrlInB4navigate As Boolean
    Public MemNumCA_ToLogin As String
    Private sResumeTaskAfterSavingPw As String
    Private Form3CDXMLPDFDownload As Byte
    Private DownloadXML_PDF_FileName As String
    Private DecesasedAssesse As Byte
    Private bERITried As Byte
    Private RetryVisibleOnce As Boolean
    Private GenerateEVCClicked As Boolean
    Private AadhaarOTPclicked As Boolean
    Private OTPWindowVisible As Byte
    Private GenerateEVC_TmerCount As Integer
    Private aadhaarTimerIdentity As Byte
    Private aadharDialogShown As Boolean
    Private EVC_ButtonClicked As Boolean
    Private CA_username As String
    Public AllFormNames_Download As String
    Private AddCA_Details As String
    Private DigitalSignature_save As String
    Private LegalHierBtnClick As Byte
    Private iVbWebTop As Integer
    Private OSversion As String
    Public last_doc_url As String
    Private eret_urlstr As String
    Private eret_urlcnt As Integer
    Private SkipButtonClicked As Boolean
    Private unloadurl_flag As Byte
    Private pan_assessee As String
    ''' <summary>
    ''' Boolean, False until set.
    ''' </summary>
    Private Form26as_gstr3b_appl_case As Boolean
End Class
