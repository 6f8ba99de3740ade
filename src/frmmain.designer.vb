<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Visual Basic Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Friend WithEvents ShapeContainer9 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	Friend WithEvents _mnuGST3B_Web_18 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnusubGstForms_26 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnuOtherFormsOnline_6 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnusubGSTR9_26 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnusubGstForms_27 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnuGST3B_Web_19 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnuGSTR1ereturnArr_15 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _mnuGSTR1ereturnArr_16 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents lblNote As System.Windows.Forms.Label
	Friend WithEvents _mnuGSTR1ereturnArr_17 As System.Windows.Forms.ToolStripMenuItem
#End Region
	Private curlst As Integer
	Public allowfrmmainresize As Byte
	Private curtxt As String
	Private newflag As Boolean
	Private X As Integer
	Private movewhere As Boolean
	Public sen_flag As Boolean
	Private focus_flag As Boolean
	Public sampleclick As Boolean
	Public Msfg_JSONFILEDATA As winhidegrid
	Public msfg_importedSWDAta As winhidegrid
	Private isReadPDF_Request As String
	Private hwndvalue As Integer
	Private isChromeExe_Request As Byte
	Private frmmain_loadcompleted As Byte
	Public FromReadpdf_isInvalidValidPDF As String
	Public isPricecal_usrLoginDone As Byte
	Public DetailsFromReqSendExe As String
	Public DDEstringFromOtherExe As String
	Public fbtflag As Byte
	Private Showagain As Byte
	Private NetConnNow As Integer
	Public MassXMLdownloadstart As Byte
	Public isPopupMsg_Request As String
	Private iCounter As Integer
	Public XlClxn_SwMoreDet As Microsoft.VisualBasic.Collection
	Private Const dde_seperator_str As String = "%$SEP%$"
End Class
