Option Strict Off
Option Explicit On
Imports MSXML2
Imports Microsoft.Win32
Imports TelvaNix.ADODB
Imports TelvaNix.DataManagementModule
Imports SARAL.Routines
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' The controls below are created in the designer part. WithEvents lets Handles clauses in this
	''' class attach to them. Assigning a new object to one of these fields moves its handlers from
	''' the old object to the new one.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Public and not WithEvents, so other forms can use these dialogs, but this class has no
    ''' Handles clauses for them.
    ''' </summary>
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents fdBrowse As System.Windows.Forms.FolderBrowserDialog

	''' <summary>
	''' Public so other forms can set it before a resize.
	''' </summary>
	Public avoidTBresize As Boolean
    Public OSNotCompatible As Boolean
    'this variables assigns the flag of frmtb form is activated or not when form is activating first time then it will set as 1 and avoid entire form resize
    Private frmTBactivated As Byte
    'this variable is set ,when frmtb form is loading complete means load fucntion is completed then we set 1 in this variable
    Private frmTB_loadcompleted As Byte

    Private copiedString As String
    Private setFocusToGrid As Boolean
    ''' <summary>
    ''' A synchronous send on this object blocks the calling thread until the response arrives or
    ''' the request times out. Called from this form, that freezes the screen for the whole wait.
    ''' </summary>
    Private objtally As MSXML2.ServerXMLHTTP
    Public TallyArgs As String
    ''' <summary>
    ''' Kept as text in six dot-separated two-digit parts. A value written with a different number
    ''' of digits per part is a different string, so any text comparison against this constant would
    ''' not match it.
    ''' </summary>
    Private Const SignSWindex As String = "9.18.00.00.00.00"
    Private Const FixdAssetSWindex As String = "9.19.00.00.00.00"
    Private DblClickGrpname As String
    ''' <summary>
    ''' Row positions held as Byte constants, so each must stay within 0 to 255.
    ''' </summary>
    Private Const TemplateSavRow As Integer = 4
    Private Const initial_row_index As Byte = 1
    Private Const UnGrouped_row_index As Byte = 7
    Private Const iscreated As String = "#ISCREATED$YES|"
    Public x_cord As Integer

    ''' <summary>
    ''' Positions within one grid. The highest is 8, so it needs at least 9 columns. No name here
    ''' uses 7.
    ''' </summary>
    Private Const XmlReadName As Integer = 0
    Private Const XmlReadnocols As Integer = 1
    Private Const XmlReadPath As Integer = 2
    Private Const XmlReadType As Integer = 3
    Private Const XmlReadGrptype As Integer = 4
    Private Const XmlReadTarget As Integer = 5
    Private Const XmlReadCol As Integer = 6
    Private Const XmlReadMaxOccr As Integer = 8
    'set the old selected row and col at rowcolchange event 
    Private oldrow As Integer
    Private oldcol As Integer

    'the max width and min width for a column
    Private MaxColWidth As Double
    Private Mincolwidth As Double
    'when value is TRUE,it halts the sub function and when it is FALSE,it shoulkd proceed to execute
    Private HaltRowColChange As Byte
    'this variable holds where it came when names were enterred in top row for combining colums and returns to the same point
    Private oldColNum As Integer
    'this variable passes the status whether it is reimported or not
    Private re_import As Boolean
    'these two vars are used as conditions in search while selecting tally column numbers
    Private Const TrueVal As String = "TRUE"
    ''' <summary>
    ''' Stored as upper-case text, not as Boolean. A search that compares against these matches only
    ''' text written the same way.
    ''' </summary>
    Private Const FalseVal As String = "FALSE"
    'sets true when unloading trial balances
    Private frmTbUnload As Boolean
    'sets true before unloading and when uploading is completed it sets false
    Private frmTbloaded As Boolean
    'declared as public because it is used in excel
    'the purpose of this variable is ,when it is TRUE it doesn allow to do rowcolchange sub function and when it is false it allow to execute sub function

    Public ExitRowColChange As Boolean
    'sets true ,when trial balance fine tuning is over
    Private ExitTrialBalAppearance As Byte

    'private LostFocusFlag sets true when focus is lost from the grid
    Private LostFocusFlag As Boolean

    Private oldval As String
    Private entry_REPEAT As Boolean
    Private copyrow As Integer

    ''' <summary>
    ''' A Byte used as a flag. Any non-zero value counts as true in an If test. Assigning True
    ''' stores 255, not 1, because CByte(True) is 255, so test such flags against 0 rather than
    ''' against 1. The same holds for the other Byte flags in this class.
    ''' </summary>
    Private UnloadProcess As Byte
    'sets true when tally scheduled county is fired
    Private TlyPcOkFlag As Byte
    Private copyDragRow As Integer
    Private CopyDragCol As Integer
    'as soon as change done on schedule grid ,right click is done,keeps this variable true to record undo stack
    Private CopyStarted As Boolean
    ''' <summary>
    ''' Public, so code outside this form can read or change the value between calls.
    ''' </summary>
    Public ChangedgrpNature As String
    Public CrDrSelRow As Integer
    ''' <summary>
    ''' The "&amp;" marks the next letter as the menu access key, here F in both captions. Swapping
    ''' one caption for the other keeps the same key.
    ''' </summary>
    Private Const ShowPYStr As String = "Show P.Y. &figures"
    Private Const HidePYStr As String = "Hide P.Y. &figures"

    Private ShiftRow As Integer


    ''' <summary>
    ''' Positions 0 to 3, so the grid read through them needs at least 4 columns.
    ''' </summary>
    Private Const UMParticulars As Byte = 0
    Private Const UMGroupNature As Byte = 1
    Private Const UMDisp As Byte = 2
    Private Const UMTargetIndex As Byte = 3

    Private IsMouseDown As Boolean
    Private IsDragDrop As Boolean
    ''' <summary>
    ''' Row positions, unlike the Adj column positions below. AdjVCHNO is also 8, but it is a
    ''' column, so the two must not be swapped. Rows 0 to 2 and 5 to 7 have no name here.
    ''' </summary>
    Private Const AdjFirstDataRow As Byte = 8
    Private Const AdjInputRow As Byte = 3
    Private Const AdjValidationRow As Byte = 4


    ''' <summary>
    ''' Column positions in one grid, running from 0 to 12, so that grid needs at least 13 columns.
    ''' Two names sharing a value would address the same cell.
    ''' </summary>
    Private Const AdjHeadrow As Byte = 0
    Private Const AdjEntryno As Byte = 1
    Private Const AdjVoucherNo As Byte = 2
    Private Const AdjDate As Byte = 3
    Private Const AdjDebit As Byte = 4
    Private Const AdjDebitRs As Byte = 5
    Private Const AdjCredit As Byte = 6
    Private Const AdjCreditRs As Byte = 7
    Private Const AdjVCHNO As Byte = 8
    Private Const AdjType As Byte = 9
    Private Const AdjPerNo As Byte = 10
    Private Const AdjDbtArg As Byte = 11
    Private Const AdjCrtArg As Byte = 12


    ''' <summary>
    ''' Holds View_All, View_Ldgr or View_Grp. The field starts at 0, so View_All is in effect until
    ''' it is assigned.
    ''' </summary>
    Private RowViews As Byte
    Private Const View_Ldgr As Byte = 1
    Private Const View_Grp As Byte = 2
    Private Const View_All As Byte = 0




    'this variable states whether the control lost focus form which grid or from which textbox 
    Private AdjLostFocusFlg As Boolean
    'this variable represents amount of total ledger present in any total group
    Private AdjTotalLedger As Boolean

    Private prevrow As Integer
    Private prevcol As Integer
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can attach to this grid. Its events need
    ''' AddHandler.
    ''' </summary>
    Private MsfgAdjEntry As AxwingridCAERPV1.Axwingrid
    Private AdjExitRowColChange As Boolean
    'this is for checking only for enter key__filter sorting
    Private ShiftIndex As String
    Private Const AdjOldNameCol As Integer = 0
    Private Const AdjIndexCol As Integer = 2
    Private AdjMouseDown As Boolean
    'This variable indicates List box text change event flag
    Private AdjListTextEvent As Boolean
    '-------------------------------------------------------------------------------------
    'Bal sheet & Profit loss Variables
    Private CurRowBs As Integer
    Private CurColBs As Integer
    Private CurRowPL As Integer
    Private CurColPL As Integer
    ''' <summary>
    ''' The BS and PL column positions below are Byte, so they can only address columns 0 to 255.
    ''' Assigning 256 or more raises an OverflowException unless integer overflow checks are turned
    ''' off for the project.
    ''' </summary>
    Private BSPrevAmtCol1 As Byte
    Private BSPrevAmtCol2 As Byte
    Private BSDespCol1 As Byte
    Private BSDespCol2 As Byte
    Private BSTBIndexCol1 As Byte
    Private BSTBIndexCol2 As Byte
    Private BSArgCol1 As Byte
    Private BSArgCol2 As Byte
    Private BSOrgSchCol1 As Byte
    Private BSOrgSchCol2 As Byte
    Private BSSchCol1 As Byte
    Private BSSchCol2 As Byte
    Private BSAmtCol1 As Byte
    Private BSAmtCol2 As Byte
    Private BSMainamtCol1 As Byte
    Private BSMainamtCol2 As Byte
    Private BSVerticalSeperatorCol As Byte
    Private PLPrevAmtCol2 As Byte
    Private PLPrefixCol1 As Byte
    Private PLPrefixCol2 As Byte
    Private PLDespCol1 As Byte
    Private PLDespCol2 As Byte
    Private PLTBIndexCol1 As Byte
    Private PLTBIndexCol2 As Byte
    Private PLArgCol1 As Byte
    Private PLArgCol2 As Byte
    Private PLOrgSchCol1 As Byte
    Private PLOrgSchCol2 As Byte
    Private PLSchCol1 As Byte
    Private PLSchCol2 As Byte
    Private PLAmtCol1 As Byte
    Private PLAmtCol2 As Byte
    Private PLMainamtCol1 As Byte
    Private PLMainamtCol2 As Byte
    Private PLVerticalSeperatorCol As Byte
    Private PrevSchDrCol As Byte
    Private PrevSchCrCol As Byte
    Private SchNumCol As Byte
    Private SchOrgNumCol As Byte
    Private SchTypeCol As Byte
    Private SchDespCol As Byte
    Private SchTBIndexCol As Byte
    ''' <summary>
    ''' The schedule Dr, Cr and Rs positions are Integer while the other schedule columns are Byte.
    ''' Copying one of these into a Byte field overflows once the value passes 255.
    ''' </summary>
    Private SchDrCol As Integer
    Private SchDrCol1 As Integer
    Private SchCrCol As Integer
    Private SchCrCol1 As Integer
    Private SchRsCol1 As Integer
    Private SchRsCol As Integer


    ''' <summary>
    ''' Positions within one grid. The highest is 9, so it needs at least 10 columns. No name here
    ''' uses 6.
    ''' </summary>
    Private Const MapResNameCol As Byte = 0
    Private Const MapAmtLinkedCol As Byte = 1
    Private Const MapReqdCol As Byte = 2
    Private Const MapArgCol As Byte = 3
    Private Const MapParentCol As Byte = 4
    Private Const MapNatureCol As Byte = 5
    Private Const MapParticularsCol As Byte = 7
    Private Const MapGroupCol As Byte = 8
    Private Const MapTbindxCol As Byte = 9


    ''' <summary>
    ''' These are literal names. Anything matching on them depends on the exact text, including
    ''' "&amp;", hyphens and capitalisation, for example "Stock-in-Hand" against "Purchases of
    ''' Stock-in-trade".
    ''' </summary>
    Private Const sCashResName As String = "Cash-in-hand"
    Private Const sBankAccResName As String = "Bank Accounts"
    Private Const sCurrasstResName As String = "Current Assets"
    Private Const sCurrLiabResName As String = "Current Liabilities"
    Private Const sCaptAcResName As String = "Capital Account"
    Private Const sFxdAsstResName As String = "Fixed Assets"
    Private Const sStkResName As String = "Stock-in-Hand"
    Private Const sDeprResName As String = "Depreciation"
    Private Const sCurrTaxResName As String = "Current Tax"
    Private Const sOpStkresName As String = "Opening stock"
    Private Const sClStkResName As String = "Closing stock"
    Private Const sSalesAcResName As String = "Sales Accounts"
    Private Const sDirectIncomeAcResName As String = "Direct Incomes"
    Private Const sPurchaseAcResName As String = "Purchase Accounts"
    Private Const sDirectExpensesAcResName As String = "Direct Expenses"
    Private Const sReservesAndSurplusAcResName As String = "Reserves & Surplus"
    Private Const sManufacturingExpenses As String = "Manufacturing Expenses"
    Private Const sOpStkTradACresName As String = "Opening stock - Trading A/c"
    Private Const sClStkTradACResName As String = "Closing stock - Trading A/c"
    Private Const sOpStkManuACresName As String = "Opening stock - Manufacturing A/c"
    Private Const sClStkManuACResName As String = "Closing stock - Manufacturing A/c"
    Private Const sPropPlantEquipResName As String = "Property, Plant and Equipment"
    Private Const sPurchasesOfStkInTradResName As String = "Purchases of Stock-in-trade"
    ''' <summary>
    ''' These two are upper-case and begin with "- ". They are separate strings from
    ''' sOtherPayablesName and sDuesOfMicroAndSmallEnterprisesName below, and do not match them.
    ''' </summary>
    Private Const OtherPayableDescInBS As String = "- OTHER PAYABLES"
    Private Const DuesOfMicroAndSmallDescInBS As String = "- DUES OF MICRO & SMALL ENTERPRISES"
    Private Const PropPlantEquipIntangibleAsset As String = "Property, Plant & Equipment and Intangible assets"

    Private Const sSundryDebtorsResName As String = "Sundry Debtors"
    Private Const sSundryCreditorsResName As String = "Sundry Creditors"
    Private Const sTradePayablesName As String = "Trade payables"
    Private Const sDuesOfMicroAndSmallEnterprisesName As String = "Dues of Micro & Small enterprises"
    Private Const sOtherPayablesName As String = "Other payables"
    Private Const sTradePayablesToMSMEName As String = "Trade payables to MSME"
    Private Const sShortTermBorrowingsName As String = "Short-term borrowings"
    Private Const sRevenueFromOperationsName As String = "Revenue from operations"
    Private Const sOtherIncomeName As String = "Other income"

    Private Const ADJENTRYAMT As String = "ADJENTRYAMT"
    Private Const LEDPLNAME As String = "LEDPLNAME"
    Private Const CUSTSCH As String = "CUSTSCH"
    Private Const SAVESCH As String = "SAVESCH"
    Private Const SCHORGNUM As String = "SCHORGNUM"
    Private Const SCHCUSTNOPRINT As String = "SCHCUSTNOPRINT"
    ''' <summary>
    ''' Its text is "AffectGP", unlike the other constants here, whose text equals their name.
    ''' Lookups use the text, not the constant's name.
    ''' </summary>
    Private Const AffectGRP As String = "AffectGP"
    Private Const SCHHEAD As String = "SCHHEAD"
    Private Const SchDescr As String = "SCHDESCR"
    Private Const GRPBEHAVELIKESUBLEDGER As String = "GRPBEHAVELIKESUBLEDGER"

    Private RoundOffToRs As Boolean
    ''' <summary>
    ''' Holds NegAmtInBrackets or NegAmtShowMinus. A Byte field starts at 0, so brackets apply until
    ''' another value is assigned.
    ''' </summary>
    Private NegetiveAmtOption As Byte
    Private Const NegAmtInBrackets As Byte = 0
    Private Const NegAmtShowMinus As Byte = 1

    Private Const OptGrdTBShowAppr = "TB_PL_APPR"
    Private Const OptGrdTBRoundOff As String = "TB_ROUND_OFF"
    Private Const OptGrdPrevYr As String = "TB_PREV_YR"
    Private Const OptGrdPLHeading As String = "PL_HEADING"
    Private Const OptGrdPLVerticalHeading As String = "PL_HEADING_V"
    Private Const OptGrdSchPLLevel As String = "PL_SCH"
    Private Const OptGrdPrefixPL As String = "PL_PREFIX"
    Private Const OptGrdTradingPL As String = "PL_TRADE"
    Private Const OptGrdBSHeading As String = "BS_HEADING"
    Private Const OptGrdSchBSLevel As String = "BS_SCH"
    Private Const OptGrdLiqBS As String = "BS_STYLE"
    Private Const OptGrdSchNumStyle As String = "SCH_NUM"
    Private Const OptGrdVerticalSchNumStyle As String = "SCH_NUM_V"
    Private Const OptGrdSchSepBSPL As String = "SCH_SEP"
    Private Const OptGrdVerticalSchSepBSPL As String = "SCH_SEP_V"
    Private Const OptGrdSchStyle As String = "SCH_STYLE"
    Private Const OptGrdSchLevel As String = "SCH_LEVEL"
    Private Const OptGrdSchOrientation As String = "SCH_ORIENT"
    Private Const OptGrdManufacturingPL As String = "PL_MANUFACTURE"
    Private Const OptGrdPLBSAcount As String = "PLBS_ACNT"
    Private Const OptGrdPLBSProfit As String = "PLBS_PROFIT"
    Private Const OptGrdPLBSLoss As String = "PLBS_LOSS"
    Private Const OptGrdPLBSApprFrofit As String = "PLBS_APPR"

    ''' <summary>
    ''' Only these two option keys are Public, so other forms can read them. The rest of the OptGrd
    ''' keys are private to this form.
    ''' </summary>
    Public Const OptGrdPrevYrPrint As String = "TB_PREV_PRINT"
    ''' <summary>
    ''' The key is matched as written, so changing its spelling breaks lookups of any value stored
    ''' under the old text.
    ''' </summary>
    Public Const OptGrdPrevYrView As String = "TB_PREV_VEIW"

    ''' <summary>
    ''' Each Insert/Remove pair shares its access letter, L for ledgers and G for groups, so
    ''' toggling a caption keeps the same key.
    ''' </summary>
    Private Const InsertBlnkLedg_Cap As String = "Auto Insert Blank &Ledgers"
    Private Const RemoveBlnkLedg_Cap As String = "Remove Blank &Ledgers"
    Private Const InsertBlnkGrp_Cap As String = "Auto Insert Blank &Groups"
    Private Const RemoveBlnkGrp_Cap As String = "Remove Blank &Groups"
    ''' <summary>
    ''' This is an account name, not a menu caption. If it is put into a label or menu with
    ''' mnemonics on, the "&amp;" is treated as an access-key marker and is not shown.
    ''' </summary>
    Private Const PLApprEntryAccountNameInAdjEntry As String = "P&L appropriation A/c"

    'below are used for Edit BS/PL screen

    Private Const AppEntries_DefaultVal As String = "ALL STATUS EXCEPT IND/HUF"

    Private TallyTB As Boolean
    ''' <summary>
    ''' A Byte, so it holds 0 to 255. Assigning True to it stores 255.
    ''' </summary>
    Private PLBalanceINBS As Byte
    'below variable identifies which is the active sheet
    Private IdentifySheet As Byte
    ''' <summary>
    ''' Values for IdentifySheet. Because that field starts at 0, the trial balance view is in
    ''' effect until another value is set.
    ''' </summary>
    Private Const TbView As Byte = 0
    Private Const PlView As Byte = 1
    Private Const BsView As Byte = 2

    '***************************
    'Bal sheet & Profit loss Variables

    'setting these variables true when final accounts are linked to TRIAL balance
    Private FinalAccountsLinks As Boolean

    'when user wants to input input narration of schedules,then only user needs this option for writing narration below the schedule head
    'BELOW is set default
    Private Const NarrationOptionBelowName As String = "BELOW"
    ''' <summary>
    ''' Alternatives to NarrationOptionBelowName. A stored option compares against these exact
    ''' upper-case words.
    ''' </summary>
    Private Const NarrationOptionGrpEnd As String = "END"
    Private Const NarrationOptionAlongWithDesc As String = "WITHDESC"

    'setting this variable to get subform from double click on schedule grid's number column
    Private ShowSubWindow As Byte
    ''' <summary>
    ''' A number held as text. With Option Strict Off it converts implicitly where a number is
    ''' expected, so a non-numeric value here would fail only at run time.
    ''' </summary>
    Private Const LessRowSpace As String = "8"
    Private Const AvoidTotalArg As String = "AVOIDTOTAL"
    'depricated variable
    Private LoadParentGrid As Byte

    ''' <summary>
    ''' A Byte holding 8, used where a small whole number is expected.
    ''' </summary>
    Private Const font_narration As Byte = 8
    '------------------------------------------------------------------------------------
    'XmlRead grid column and rows
    Private Const XlGrdNameCol As Integer = 0
    ''' <summary>
    ''' Positions 0 to 7 with no gaps, so this grid needs at least 8 columns.
    ''' </summary>
    Private Const XlGrdDRCol As Integer = 1
    Private Const XlGrdCrCol As Integer = 2
    Private Const XlGrdParentCol As Integer = 3
    Private Const XlGrdSlNoCol As Integer = 4
    Private Const XlGrdGrpTypeCol As Integer = 5
    Private Const XlGrdImportedCol As Integer = 6
    Private Const XlGrdCommentCol As Integer = 7


    'BALANCE SHEET AND PROFIT AND LOSS

    Private PLGroupRow As Integer
    Private PLGroupEndRow As Integer
    Private PLOpenBalRow As Integer
    ''' <summary>
    ''' A Byte flag. Any non-zero value counts as set.
    ''' </summary>
    Private IsgrpComp As Byte

    'we foound the decimal places for the report to set default
    Private RoundOffToNearestPlaces As String
    ''' <summary>
    ''' A Byte used as a first-time marker. It starts at 0 on every new instance of the form.
    ''' </summary>
    Private CY_TBUpdate_FirstTime As Byte

End Class
