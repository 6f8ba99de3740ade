' Declares the program-wide state, record layouts and fixed codes that the other forms read and
' write; it contains no procedures. Each mutable field exists once for the whole process, so a
' value assigned by one form is the value every other form reads next. Byte and Integer fields
' start at 0, Booleans at False, and Strings and object references at Nothing. The constants form
' families of shared keys: grid row and column positions, marker strings embedded in cell text,
' relative paths appended to a base folder, and result or mode codes. Codes must be distinct
' within a family, but the same number is reused across families, so a value means nothing without
' knowing its family.
Option Strict Off

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ADODB
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Security


''' <summary>
''' Every member of this module is Shared and reachable anywhere in the TelvaNix namespace without
''' the module name, so all forms read and write one copy of this state. A local or class member
''' with the same name as a field or constant here (value, output, Index, password, sheet,
''' display) hides it. Code without such a local silently gets the module value instead.
''' </summary>
Module filemodule

    '------------------------
    ' Declaration Module
    '------------------------

    '------------------------------------
    'SUB,FUNCTIONS AND VARIABLES
    '------------------------------------

    Public IsInitializing As Boolean
    ''' <summary>
    ''' Each Is...Load flag is a Byte, not a Boolean. Under Option Strict Off, assigning True to one
    ''' stores 255, because True converts to 255 for Byte. A test such as "= 1" then fails, while
    ''' "&lt;&gt; 0" and CBool both work for any nonzero value.
    ''' </summary>
    Public IsfrmAboutLoad As Byte
    Public IsfrmAutoRegistrationLoad As Byte
    Public IsFrmBlankFormsLoad As Byte
    Public IsFrmFindLoad As Byte
    Public IsFrmMainLoad As Byte
    Public IsfrmmsgLoad As Byte
    Public IsFrmOptionsLoad As Byte
    Public IsfrmpaymentLoad As Byte
    Public IsfrmperiodicbackupLoad As Byte
    Public IsFrmReminderLoad As Byte
    Public IsFrmSalLoad As Byte
    Public IsfrmSettingsLoad As Byte
    Public IsfrmUserlistLoad As Byte
    Public IsfrmVbBrowserPopUpLoad As Byte
    Public openfnumber As Integer
    ''' <summary>
    ''' One row of a window definition, held entirely as text, so numeric settings such as in_dex or
    ''' priority must be converted before arithmetic. Many members share names with the Byte column
    ''' constants further down, but the member order is not the column order. windowname, foldsign,
    ''' morecolumns and mergeflag have no column constant, and foldflag and the two indication
    ''' columns have no member. Fill it by name, never by position.
    ''' </summary>
    Public Structure client_info

        Dim windowname As String
        Dim foldsign As String
        Dim fieldname As String
        Dim col2 As String
        Dim col3 As String
        Dim col4 As String
        Dim col5 As String
        Dim morecolumns As String
        Dim subwindowvalue1 As String
        Dim subwindowvalue2 As String
        ''' <summary>
        ''' The matching column constant is named Index (8). On an instance, x.in_dex is this
        ''' String, while a bare Index anywhere in the namespace is the Byte 8.
        ''' </summary>
        Dim in_dex As String
        Dim display As String
        Dim fieldtype As String
        Dim in_put As String
        Dim output As String
        Dim formula As String
        Dim category As String
        Dim inputvalidation As String
        Dim subwindowformulaflow As String
        Dim mergeflag As String
        Dim subwindow As String
        Dim condition As String
        ''' <summary>
        ''' Reached as x.value this is a String member. An unqualified value elsewhere resolves to
        ''' the Byte constant 20 unless a local of that name exists.
        ''' </summary>
        Dim value As String
        Dim formulaflow As String
        Dim rowhide As String
        Dim showoutput As String
        Dim messages As String
        Dim reportcolumnorder As String
        Dim underline As String
        Dim spaces As String
        Dim changedtext As String
        Dim subinmain As String
        Dim reportrowhide As String
        Dim subtomain As String
        Dim priority As String
    End Structure
    ''' <summary>
    ''' The modification date is kept as text, so sorting or comparing backups on it orders them
    ''' character by character unless the caller parses it first.
    ''' </summary>
    Public Structure backup_file_info
        Dim bkup_filepath As String
        Dim bkup_file_modidate As String
    End Structure

    ''' <summary>
    ''' reclmt and minrec are Short and top out at 32767, while reccnt and the three row numbers are
    ''' Integer. With default overflow checking, an implicit copy of reccnt = 40000 into reclmt
    ''' throws OverflowException at run time even with Option Strict Off.
    ''' </summary>
    Public Structure csv_attachment_info
        Dim reclmt As Short
        Dim reccnt As Integer
        Dim minrec As Short
        Dim ccrow As Integer
        Dim cgrow As Integer
        Dim delrow As Integer
    End Structure

    ''' <summary>
    ''' The counter is a String. Under Option Strict Off, "9" + 1 converts and gives 10, while "9"
    ''' &amp; 1 concatenates and gives "91", so the operator chosen decides the result.
    ''' </summary>
    Public Structure filecount_info
        Dim filecounter As String
        Dim selectedoptn As String
    End Structure
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public conmis As ADODB.Connection
    Public ConOldMIS As ADODB.Connection
    Public ConCommonMIS As ADODB.Connection
    Public ConStaticMIS As ADODB.Connection
    Public ConConvrtFormula As ADODB.Connection
    Public fullmode As Boolean
    Public frmArrayIndex As Integer

    ''' <summary>
    ''' Paired with frmArrayIndex; all three start at 0 and change only when code assigns them, so
    ''' the previous value is kept only if it is copied before cur_frmArrayIndex is overwritten.
    ''' </summary>
    Public prev_frmArrayIndex As Integer
    Public cur_frmArrayIndex As Integer

    Public oldrwsel As Integer
    Public oldcolsel As Integer

    ''' <summary>
    ''' Wraps a single file name so that a list of files can be held as an array of this structure;
    ''' the member starts as Nothing.
    ''' </summary>
    Public Structure filelist_info
        Dim file_name As String
    End Structure
    Public totalrowsinmaingrid As Integer

    ''' <summary>
    ''' The values are not in declaration order. 1 is the old full key; 2 to 5 are the lowest-year
    ''' keys, 6 to 9 the highest-year keys and 10 to 12 the future-year keys. Each group runs Full,
    ''' FbtIt, IT, FBT. The future group has no FBT member, so 13 is not a valid value, and 0, the
    ''' default of an unassigned variable, matches no member.
    ''' </summary>
    Public Enum keyOptions
        Full_key_old = 1
        Full_key_highest = 6
        FbtIt_key_highest = 7
        IT_key_highest = 8
        FBT_key_highest = 9
        Full_key_lowest = 2
        FbtIt_key_lowest = 3
        IT_key_lowest = 4
        FBT_key_lowest = 5
        Full_key_future = 10
        FbtIt_key_future = 11
        IT_key_future = 12
    End Enum
    ''' <summary>
    ''' Numbered from 1, so a variable of this type that was never assigned holds 0, which is none
    ''' of the three members.
    ''' </summary>
    Public Enum regStatus
        lowestAYregistered = 1
        highestAYregistered = 2
        futureAYregistered = 3
    End Enum

    Public checkblankflag As Boolean

    Public templateflag As Boolean

    Public dataentered As Boolean
    Public flagautorecover As Boolean
    Public versionopenflag As Boolean

    'Declared for File status
    Public CurStatus_Char As String
    Public CurStatus_List_Char As String

    Public lfcol As Integer
    Public tprow As Integer
    Public NextflexRowGlob As String

    ''' <summary>
    ''' The year is held as text, and ay_First_part is a separate Integer. Nothing here keeps the
    ''' two in step, so code that changes AssYear must also update ay_First_part.
    ''' </summary>
    Public AssYear As String
    Public ay_First_part As Integer
    'This variable is to check whether records are deleted in single source
    'and if records are deleted update heads below 1.10 should not come
    Public singlesourcedeleteflag As Boolean
    Public filepassword As String
    Public autosavefile As String
    Public totalcolumns As Integer
    Public totalsubwindowcolumns As Integer
    ''' <summary>
    ''' Describes one XML element or attribute of a template, with every schema facet held as text.
    ''' xmltemplatedata89Below has compulsory in the seventh place where this has Attributes, and
    ''' lacks the three Err members. xmltemplatedata_3cdOther is this exact layout plus Nillable,
    ''' Feature1 and Feature2. They are separate types, so one cannot be assigned to another; values
    ''' must be copied member by member.
    ''' </summary>
    Public Structure xmltemplatedata
        Dim FirstCol As String
        Dim path As String
        Dim Element As String
        Dim Labels As String
        Dim Reference As String
        Dim Input As String
        Dim Attributes As String
        Dim xmlfiledata As String
        Dim StaticValue As String
        Dim Description As String
        Dim xmlconvertionFormula As String
        Dim GroupName As String
        Dim DataType As String
        Dim DefaultValue As String
        Dim Enumeration As String
        Dim Fixed As String
        ''' <summary>
        ''' Length facets are text, so comparing two of them with &lt; compares strings: "9" &lt;
        ''' "10" is False because "9" sorts after "1". Convert to numbers before testing a length
        ''' against MaxLength or MinLength.
        ''' </summary>
        Dim Length As String
        Dim MaxLength As String
        Dim MinLength As String
        Dim WhiteSP As String
        Dim Fraction As String
        Dim MaxOccurs As String
        Dim MinOccurs As String
        Dim Pattern As String
        Dim TotalDigits As String
        Dim MaxInclusve As String
        Dim MinInclusive As String
        Dim Documentation As String
        Dim id As String
        Dim ErrorMessage As String
        Dim InputValid As String
        Dim ValidCoding As String
        Dim Errwindowname As String
        Dim ErrIndex As String
        Dim Errcolnum As String

    End Structure

    Public Structure xmltemplatedata89Below
        Dim FirstCol As String
        Dim path As String
        Dim Element As String
        Dim Labels As String
        Dim Reference As String
        Dim Input As String
        ''' <summary>
        ''' Takes the seventh position that Attributes holds in the other two template layouts.
        ''' </summary>
        Dim compulsory As String
        Dim xmlfiledata As String
        Dim StaticValue As String
        Dim Description As String
        Dim xmlconvertionFormula As String
        Dim GroupName As String
        Dim DataType As String
        Dim DefaultValue As String
        Dim Enumeration As String
        Dim Fixed As String
        Dim Length As String
        Dim MaxLength As String
        Dim MinLength As String
        Dim WhiteSP As String
        Dim Fraction As String
        Dim MaxOccurs As String
        Dim MinOccurs As String
        Dim Pattern As String
        Dim TotalDigits As String
        Dim MaxInclusve As String
        Dim MinInclusive As String
        Dim Documentation As String
        Dim id As String
        Dim ErrorMessage As String
        Dim InputValid As String
        Dim ValidCoding As String
    End Structure
    Public Structure xmltemplatedata_3cdOther
        Dim FirstCol As String
        Dim path As String
        Dim Element As String
        Dim Labels As String
        Dim Reference As String
        Dim Input As String
        Dim Attributes As String
        Dim xmlfiledata As String
        Dim StaticValue As String
        Dim Description As String
        Dim xmlconvertionFormula As String
        Dim GroupName As String
        Dim DataType As String
        Dim DefaultValue As String
        Dim Enumeration As String
        Dim Fixed As String
        Dim Length As String
        Dim MaxLength As String
        Dim MinLength As String
        Dim WhiteSP As String
        Dim Fraction As String
        Dim MaxOccurs As String
        Dim MinOccurs As String
        Dim Pattern As String
        Dim TotalDigits As String
        Dim MaxInclusve As String
        Dim MinInclusive As String
        Dim Documentation As String
        Dim id As String
        Dim ErrorMessage As String
        Dim InputValid As String
        Dim ValidCoding As String
        Dim Errwindowname As String
        Dim ErrIndex As String
        Dim Errcolnum As String
        ''' <summary>
        ''' These three members appear only in this layout, so code that fills it from an
        ''' xmltemplatedata value must set them separately or leave them as Nothing.
        ''' </summary>
        Dim Nillable As String
        Dim Feature1 As String
        Dim Feature2 As String
    End Structure
    ''' <summary>
    ''' rowsel/colsel and rowselmain/colselmain, with rowselsub/colselsub further down, are
    ''' independent pairs. Each pair keeps its last value after focus moves to another grid, until
    ''' it is overwritten.
    ''' </summary>
    Public rowsel As Integer
    Public colsel As Integer
    Public rowselmain As Integer
    Public colselmain As Integer

    Public subwindowindicationpicture As String
    Public subwindowindicationpicture1 As String
    Public curdir1 As String
    Public changeflag As Boolean
    Public rowheight As Integer
    Public txtContent As String
    Public curfile As String
    Public headsselected As Integer

    Public changes_saved As Boolean
    Public auto_changes_saved As Boolean
    Public placetxtflag As Boolean
    Public traverseflag As Boolean
    Public samecolwidth As Boolean
    Public notblank As Boolean
    Public isview As Boolean
    Public printflag As Integer
    Public frow As Integer
    Public varX As String
    Public varY As String
    Public varZ As String
    '---para window
    Public in_subwindow As String
    Public cntSalary As Integer
    Public cntHouse As Integer
    Public cntBusiness As Integer
    Public cntCapitalgain As Integer
    Public cntOtherincome As Integer
    ''' <summary>
    ''' The combo counters cntSalarycombo to cntShorttermcombo line up by name with oldvalueSalary
    ''' to oldvalueShortterm and with the cmb column constants further down. Those constants put
    ''' cmbSelfOccupied last (6), although here SelfOccupied comes second.
    ''' </summary>
    Public cntSalarycombo As Integer
    Public cntSelfOccupiedcombo As Integer
    Public cntLetoutcombo As Integer
    Public cntBusinesscombo As Integer
    Public cntProfessioncombo As Integer
    Public cntLongtermcombo As Integer
    Public cntShorttermcombo As Integer

    Public headalreadyselected As Boolean

    Public comboselected As String
    Public oldvalueSalary As Integer
    Public oldvalueSelfOccupied As Integer
    Public oldvalueLetout As Integer
    Public oldvalueBusiness As Integer
    Public oldvalueProfession As Integer
    Public oldvalueLongterm As Integer
    Public oldvalueShortterm As Integer

    Public ieversion_global As String

    Public sub_excel_print As Boolean
    Public gridbkcolor As Integer

    Public subwindowcreatdedindication As Integer

    Public form2dcolorin As Integer

    Public colorFront As Integer
    Public colorin As Integer
    Public colorHeading As Integer
    Public colorsubHeading As Integer
    Public currentcolorbit As Integer
    Public select_status As String

    Public dontgolostfocus As Boolean
    Public caniE As Boolean

    ''' <summary>
    ''' Base folder for the relative path constants below that start with a backslash. Appending
    ''' gives data_folder_path &amp; "\OtherData\MassPan.txt"; if the base already ends in a
    ''' backslash, the result contains a doubled separator.
    ''' </summary>
    Public data_folder_path As String
    Public ServiceTax_data_folder_path As String

    Public defaultfillingdate As Boolean
    'limited usage variables...
    Public demoremaindate As Integer
    Public demoremainprint As Integer
    Public demoremainEreturn As Integer
    Public demoremain_3cd_Ereturn As Integer
    Public demoremain_ServiceTax_Ereturn As Integer

    Public Const demo_time As Integer = 15
    Public Const demo_print As Integer = 25
    Public Const demo_E_Return As Integer = 5
    Public Const demo_3cd_EReturn As Integer = 3

    Public Const demo_SVTAX_EReturn As Integer = 5

    Public openstring As String

    Public duechange As Boolean
    Public tempsetting As String
    Public temptabno As Byte

    Public auto_bool As Boolean
    Public time_demo As Boolean

    ''' <summary>
    ''' Comma-separated form names that code can search with InStr. A substring test for "FORMGSTR3"
    ''' also matches inside "FORMGSTR3B", and "FORMGSTR9" matches inside "FORMGSTR9A". Default InStr
    ''' is case-sensitive, so the mixed-case "FormGSTR1SUMMARY" is not found by "FORMGSTR1SUMMARY".
    ''' Matching a whole entry needs the commas around it.
    ''' </summary>
    Public Const skip_form_for_msg As String = "FORM3CD,FORMBA,FORM3CEB,FORMBB,FORMGSTR1,FORMGSTR2,FORMGSTR3,FORMGSTR4,FORMGSTR5,FORMGSTR6,FORMGSTR7,FORMGSTR8,FORMGSTR3B,FormGSTR1SUMMARY,FormGSTR2SUMMARY,FORMGSTRRETURNSTATUS,FORMGSTR2RETURNSTATUS,FORMGSTR4RETURNSTATUS,FORMGSTR9,FORMGSTR9A,FORMGSTR9C,FORMGSTR9SUMMARY,FORMGSTR9ASUMMARY,FORMGSTR4SUMMARY,FORMGSTR7RETURNSTATUS,FORMGSTRCMP,FORMGSTRCMPRETURNSTATUS,FORMGSTR9SUMMARY3B"

    ''' <summary>
    ''' These year constants are text, made of two four-digit years joined by a hyphen, and are
    ''' fixed at compile time. Default_asst_year_GST differs from Default_asst_year, so each must be
    ''' updated on its own.
    ''' </summary>
    Public Const Highest_asst_year As String = "2024-2025"

    Public Const GST_Highest_asst_year As String = "2024-2025"

    Public Const Renewal_year As String = "2024-2025"

    Public Const Default_asst_year As String = "2024-2025"
    Public Const Default_asst_year_GST As String = "2023-2024"

    ''' <summary>
    ''' This path carries no extension, unlike Your_info_file_path. Like the other relative paths
    ''' here, it starts with a backslash so it can be appended directly to a base folder.
    ''' </summary>
    Public Const perm_info_file_path As String = "\OtherData\Perm_Info"

    Public Const Your_info_file_path As String = "\OtherData\Your_Info.txt"
    Public no_print_doc As Boolean

    ''' <summary>
    ''' Kept as a String, while rowheight is an Integer; assigning one to the other relies on Option
    ''' Strict Off converting "340" to 340.
    ''' </summary>
    Public Const default_row_height As String = "340"
    ''' <summary>
    ''' A four-character string of digit characters, compared as text, so "0000" is not equal to "0"
    ''' or to the number 0 converted to a String.
    ''' </summary>
    Public Const default_TempSet As String = "0000"
    Public DontUnloadSalSW As Boolean

    Public xlpath As String
    Public avoid_change_list As Boolean
    Public sheetname As String

    ''' <summary>
    ''' Non-empty marker text for an empty value. Its ± framing is the same character as treeSep, so
    ''' splitting stored text on treeSep also cuts this marker apart; look for the whole marker
    ''' before splitting.
    ''' </summary>
    Public Const emptyIndicator = "±A±EMPTY±A±"
    Public Const regFileName = "CAERP_RF.txt"

    Public Gridfocus As Boolean
    Public Const AppUNCfile = "\ST Help\pageU1.jpg"

    ''' <summary>
    ''' Repair option codes are identifiers, not a sequence. They have gaps such as 3, 5, 8 and 9,
    ''' and two more, 55 and 64, are declared further down. Every value is currently distinct, so a
    ''' new code must avoid all of them.
    ''' </summary>
    Public Const MDAC_repair As Byte = 1
    Public Const JET_repair As Byte = 2
    Public Const Regional_set_repair As Byte = 4
    Public Const Network_path_repair As Byte = 6
    Public Const Userlist_db_readonly_repair As Byte = 7
    Public Const Fonts_File_Missing_repair As Byte = 10
    Public Const MSFLXGRD_OCX_File_Missing_repair As Byte = 11
    Public Const MSDASC_DLL_File_Missing_repair As Byte = 13
    Public Const MSSTDFMT_DLL_File_Missing_repair As Byte = 14
    Public Const Reinstall_saral_repair As Byte = 15
    Public Const Install_all_DLL_repair As Byte = 16
    Public Const Crystal_report_repair As Byte = 17
    Public Const ForNetwork_repair As Byte = 22
    Public Const DownloadUpdate_repair As Byte = 23
    Public Const Turn_Off_User_Accounts As Byte = 24
    Public Const Crystal_8_Conflict As Byte = 26

    Public Const WinData_readonly_repair As Byte = 27

    Public Const Disc_network_error_repair As Byte = 36

    Public Const RegionalAdvanceTab_set_repair As Byte = 40

    Public Const Onchange_Repair_Saral As Byte = 46
    Public Const Add_DP_TrustLocation_repair As Byte = 56
    Public Const reInstall_vbMHWdll As Byte = 60
    Public Const Install_java As Byte = 54
    Public Const region_settings As Byte = 65

    ''' <summary>
    ''' Registration modes run 1 to 9 with 7 left unused.
    ''' </summary>
    Public Const bRepRegistration As Byte = 1
    Public Const bAutoRegistration As Byte = 2
    Public Const bPriceCalulator As Byte = 3
    Public Const bNWRegistration As Byte = 4
    Public Const bSurrenderReReg As Byte = 5
    Public Const bValidateUser As Byte = 6
    Public Const bSurrenderRegUpdateInfo As Byte = 8
    Public Const bAutoOnlineRereg As Byte = 9

    ''' <summary>
    ''' GSTFullVersion is 1 and the other three run 2 to 4, so all four edition codes are distinct
    ''' and 0 matches none of them.
    ''' </summary>
    Public Const PremiumVersion As Byte = 2
    Public Const StandardVersion As Byte = 3
    Public Const BasicVersion As Byte = 4
    Public Const GSTFullVersion As Byte = 1

    ''' <summary>
    ''' Relative paths under \OtherData, each starting with a backslash so it is appended straight
    ''' onto a base folder. These constants only name the files and do not create, test or remove
    ''' them.
    ''' </summary>
    Public Const BillInfoTxtName As String = "\OtherData\ConBillInfo.txt"
    Public Const ReadPdfInfoTxtName As String = "\OtherData\ConReadPdfInfo.txt"
    Public Const PYfileMassImpoTxtName As String = "\OtherData\ConPYmassImpo.txt"
    Public Const TDSxmlImpoTxtName As String = "\OtherData\ConTDSxmlImpo.txt"
    Public Const ExportTDSTxtName As String = "\OtherData\ConExportTDSLock.txt"
    Public Const EflingStausALLTxtName As String = "\OtherData\ConEfilngStausAllLock.txt"
    Public Const MassAdvTaxPlanTxtName As String = "\OtherData\ConMassAdvanceTaxLock.txt"
    Public Const AllFilesSettingsTxtName As String = "\OtherData\ConAllFilesSettingsLock.txt"
    Public Const PermInfoTxtName As String = "\OtherData\ConPermInfoLock.txt"
    Public Const DateChangeTxtName As String = "\OtherData\ConDateChnageLock.txt"
    Public Const ViewOptionsLockTxtName As String = "\OtherData\ConViewOptionsLock.txt"
    Public Const SQLserverintergrationLockTxtName As String = "\OtherData\SQLintegrationLock.txt"
    Public Const MassPANValidationTxtName As String = "\OtherData\MassPan.txt"
    Public Const eProceeding_DMInstallLockTxtName As String = "\OtherData\DMInstLock.txt"
    Public Const EProceedingALLTxtName As String = "\OtherData\ConEProceedingAllLock.txt"

    ''' <summary>
    ''' special_chars and replace_chars are both 63 characters long and pair position by position.
    ''' For example, the 14th character É pairs with E, and the last character ÿ pairs with y. Any
    ''' edit must keep the two strings the same length and aligned, or every later pair shifts.
    ''' </summary>
    Public Const special_chars As String = "ŠŽšžŸÀÁÂÃÄÅÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝŸàáâãäåçèéêëìíîïðñòóôõöøùúûüýÿ"
    Public Const replace_chars As String = "SZszYAAAAAACEEEEIIIIDNOOOOOOUUUUYYaaaaaaceeeeiiiidnoooooouuuuyy"
    Public Const error_cell_color As Integer = 15000063

    ''' <summary>
    ''' Row names and column positions of one table. Column 4 has no constant, so the named columns
    ''' are 0 to 3 and 5 to 7.
    ''' </summary>
    Public Const WithoutRenewalRowName As String = "WITHOUT_RENEWAL"
    Public Const ExtentRowName As String = "EXTENT"
    Public Const DemoExtentRowName As String = "DEMO_EXTENT"
    Public Const DemoCountRowName As String = "DEMO_COUNT"
    Public Const ExtentRowInfocol As Integer = 0
    Public Const ExtentSavingcountcol As Integer = 1
    Public Const ExtentEreturncountcol As Integer = 2
    Public Const ExtentPrintcountcol As Integer = 3
    Public Const Extent3cd_EReturncountcol As Integer = 5
    Public Const ExtentSVTAX_EReturncountcol As Integer = 6
    Public Const ExtentDate_col As Integer = 7

    Public Const SetupFoldName As String = "ReF"
    Public Const BatchNumFileName As String = "BatchNum.txt"
    ''' <summary>
    ''' Positions within a recent-file entry: index at 0, file name at 1, full path at 2.
    ''' </summary>
    Public Const RecentIndex As Byte = 0
    Public Const RecentFileName As Byte = 1
    Public Const RecentFilePath As Byte = 2
    Public Const CheckInstallFileName As String = "ChkInst.txt"
    Public Const PendingRenewalTxtName As String = "\PendingRenewal.txt"

    Public Const ToGetRegKeyFromWeb As Byte = 1
    Public Const ToReportRegistrationSuccessToWeb As Byte = 2
    Public Const ToGetPendingKeyFromWeb As Byte = 3
    Public Const RegErroACK As Byte = 4

    Public impcon As Byte
    Public misdopload As Byte
    Public batchno As String
    Public islocked As Boolean
    Public pastecheck As String
    Public pastestr As String
    Public can_pro As Boolean

    Public next_add As String

    Public Const toprow As Byte = 20

    Public no_rwcl_chg As Byte
    Public gridid As Integer
    Public frmforms_form_name As String
    Public chngdate_234IO_flag As Byte
    Public avoid_pro_formula As Byte
    Public avoid_pf_sub As Byte
    Public avoid_pf_all As Byte
    Public specialFBT_flag As Byte
    Public rowselsub As Integer
    Public colselsub As Integer
    Public inchildwindow As Boolean

    Public dataenteredinchildgrid As Boolean

    Public strOpenSublist As String
    Public loaded_enterdet_grd As Byte

    Public ref_table_name As String
    Public showperiod As Byte
    Public form1_loading_flag As Byte
    Public special_sw_name As String
    Public Form_E_or_Paper As String
    Public Toolbar_options As Byte
    Public xml_file_path As String
    Public txtCurHeight As Integer
    Public txtCurTop As Integer
    Public frmformsCloseFor As Byte
    Public XmlErrOcc As Boolean
    Public CurActiveForm As String
    Public Old_Is_Original As Boolean
    Public filetypechanged As Boolean
    Public main_already_activated As Byte
    Public MainCaption As String
    Public PrevMode As Boolean
    Public PrevMainRow As Integer
    Public xml_submit_cur_task As String
    Public lastopenfileinfotxt As String

    ''' <summary>
    ''' ITR, GST and Saral each get their own copy of this flag, as with IsFirtsCopyOpen and
    ''' bAppOTPRunning further down. Setting one copy leaves the other two unchanged.
    ''' </summary>
    Public OneTimeProc As Byte
    Public OneTimeProc_gst As Byte
    Public OneTimeProc_saral As Byte
    Public DP_onetimeproc As Byte
    Public DP_OneTimeProc_Sucesss As Byte
    Public PaymentBlock As Byte
    Public EndPrgFor As Byte
    Public temp_rwselmain As Integer
    Public temp_rwselsub As Integer
    Public Miscdb_Folder_Path As String

    'Adv_setting mistbl_column names
    Public Const Advrecreate_label As Integer = 1
    Public Const Advrecreate_sl_no As Integer = 2
    Public Const Advrecreate_RecreateFormsCol As Integer = 3
    Public Const Advrecreate_mistabl As Integer = 4
    Public Const Advrecreate_miscol As Integer = 5
    Public Const Advrecreate_misSubcol As Integer = 6
    Public Const Advrecreate_misDatatype As Integer = 7
    Public Const Advrecreate_orderCol As Integer = 8
    Public Const Advrecreate_recreateval As Integer = 10


    Public STaxRunInNW As Boolean
    Public DoOneTimeProcess As Boolean
    Public AutoRepairOption As Byte
    Public bRepair_started As Byte
    Public AutoRegIECon As Byte
    Public bWebIndex As Byte
    Public YearChangePro As Byte
    Public VCChangePro As Byte
    Public LockedFile As Boolean
    Public xml_err_view As Byte
    Public ErrWindowNme As String
    Public UnRegister As Boolean
    Public IsBilling As Byte
    Public IsTallyImport As Byte
    Public BillFlag As Byte
    Public BillPKStr As String
    Public validPassword As Byte
    Public swLoading As Byte
    Public show_msg_sw_open As Byte
    Public BillStart As Byte
    Public flg_avoid_list As Boolean
    Public ShowEnterDetailsMsg As Byte
    Public PrevYear_PermInfo_Loaded As Byte
    Public FromNextPermYr As String
    Public fromExportBtn As Byte
    Public TReeStartCol As Integer

    ''' <summary>
    ''' A question mark used as the empty-column separator, so any real "?" inside a value is taken
    ''' as a separator when text built with it is split.
    ''' </summary>
    Public Const emptycolsep As String = "?"
    Public isTempDP As Byte

    Public RestorePndgFiles As String

    Public AvoidF1Refresh As Byte


    ''' <summary>
    ''' Starts at 0, which is neither FullSetup (1) nor LiteSetup (2), until code assigns it.
    ''' </summary>
    Public InstalledSetupOption As Byte
    Public Const FullSetup As Byte = 1
    Public Const LiteSetup As Byte = 2
    Public MessageRetVal As Byte
    Public PriceCalExe As Byte

    Public converterToITR As Byte

    Public str_forms As String
    Public msg_alreadygivenfor As String
    Public exception_msg As String
    Public itr_alreadyentered As String
    Public twoMinutesPast As Byte
    Public Internet_Found_flag As Byte
    Public AvoidIOProcessFormula As Byte
    Public SwRowNumLoopIndx As Byte
    Public Ais_export As Byte
    Public ExportSWtoExcel As Byte
    Public Mult_cell_Auto_proc As Byte
    Public PaperReturn_Auto As Byte
    Public PaperReturn_AutoFileName As String
    Public importall As Byte
    Public imported_count As Integer
    Public FileSameName As Integer
    Public PrevYearImporting As Byte
    Public frmAutoRegistration_flag As Byte
    Public AutoAccessReg_flag As Byte
    Public AutoReg_flag As Byte
    Public ShowPBar_PaperEret As Byte
    Public DataEntry_ScrollPos As String
    Public ForRevisedReturn As Byte
    Public ForupdatedReturn As Byte
    Public ForRectifiedReturn As Byte
    Public IORetainOutput As Byte
    Public showSendPayDetOnly As Byte
    Public TDSSWVersionConversionFlag As Byte
    Public linkActions As Byte
    Public XMLSavePath As String
    Public fResStatus As Boolean
    Public FileLockedByError As Byte
    Public Fileopening As Byte
    Public LockIdentityUpdated As Byte
    Public UnlockedTheForm As Byte
    Public CurrentDateTickMsg As Boolean
    Public plflag As Byte
    Public UndoEventAvoidMassProcess As Byte
    Public UndoEventInProgress As Byte
    Public UndoEvent_ColSel As Integer
    Public UndoEvent_RowSel As Integer
    Public UndoEventFlag As Byte
    Public OldValue_forUndoCheck As String
    Public OldValue_forUndoSave As String
    Public NewValue_forUndoSave As String
    Public FromToolbar26AS As Byte
    Public FromToolbarITRV As Byte

    ''' <summary>
    ''' Fixed rows of the definition grid: field names in row 0, fold markers in row 2 column 0,
    ''' input in row 3, validation in row 4, alignment in row 7, and data from row 8.
    ''' tbRelatedRow_mw (5), MW_7thIndexRow (6) and MW_8thIndexRow (7) reuse some of the same
    ''' numbers, so the number alone does not say which kind of row is meant.
    ''' </summary>
    Public Const FoldUnfoldRow As Byte = 2
    Public Const FoldUnfoldCol As Byte = 0
    Public Const TbFieldNamesRow As Byte = 0
    Public Const MainInputRow As Byte = 3
    Public Const MainValidationRow As Byte = 4
    Public Const TbAlignRow As Byte = 7
    Public Const FirstDataRow As Byte = 8
    'These variables used in trail balance window
    'these columns indexes based old columns(tally columns)
    'trailbal grid columns vary according to taly columns this changes done due to special
    'tb changes with prev year
    'Variable changed as per new cp import changes
    Public Const MainOldDr As Byte = 1
    Public Const MainOldCr As Byte = 2
    Public Const MainTreeStatus As Byte = 3 'fixed column width

    Public Const MainParticulars As Byte = 4

    Public Const MainTreeLeft As Byte = 5
    Public Const MainTreeParticulars As Byte = 6
    Public Const MainTreeright As Byte = 7
    Public Const MainDr As Byte = 8
    Public Const MainCr As Byte = 9
    Public Const MainSelectList As Byte = 10
    Public Const MainIndex As Byte = 11
    Public Const MainRemarks As Byte = 12
    Public Const MainTargetwindowname As Byte = 13
    Public Const MainTargetSubGrd As Byte = 14
    Public Const MainTargetIndex As Byte = 15
    Public Const MainTargetcol As Byte = 16
    Public Const MainTargetformula As Byte = 17
    Public Const MainGroup As Byte = 18
    Public Const mainTallyReserved As Byte = 19

    Public Const MainNature As Byte = 20

    Public Const MainArg As Byte = 21
    Public Const total_row_index As Byte = 8 'total row index in trial balace
    Public Const MainMapRes As Byte = 22

    Public Const OldSelectList As Byte = 23
    Public Const MainTallyTree As Byte = 24
    Public Const MainTallyName As Byte = 25
    Public Const MainParentLink As Byte = 26
    Public Const MainMapParticular As Byte = 27

    Public Const BlnkLedGrp As String = "BLNKGRPLDGR"
    ''' <summary>
    ''' This single character also appears inside ChkBxTypeSep, IOtypeSep, emptyIndicator,
    ''' imported_sw_identity and subtablename_identity. Those markers must be found before text is
    ''' split on treeSep, or their pieces get mixed into the fields.
    ''' </summary>
    Public Const treeSep As String = "±"
    Public Const special_row_index As Byte = 9

    Public Const ChkBxTypeSep As String = "±C±"
    Public Const IOtypeSep As String = "±I±"

    Public Const RenewalType As Byte = 0
    Public Const IOColorI As Integer = &HF5FFF5
    Public Const IOColorO As Integer = &HF5EBF5


    ''' <summary>
    ''' Three one-character separators. colsep is the same "/" as SameRow_2Grp_seprtr and as the
    ''' framing of the /ER/-style markers further down, so splitting on colsep also cuts those
    ''' markers at their slashes.
    ''' </summary>
    Public Const rowsep As String = "#"
    Public Const colsep As String = "/"
    Public Const tblsep As String = ">"
    Public Const grdSettings As Byte = 0

    Public Const winwebEXE As String = "WinWebMsg.exe"
    Public Const windmEXE As String = "Welrezo Data Manager.exe"
    Public Const Winlauncher_exe_name As String = "Welrezo_Launcher.exe"

    Public Const TrailMain As Byte = 0
    Public Const AdjMain As Byte = 1

    Public Const NARRTEXT As String = "NARRTEXT"
    Public Const NARROPT As String = "NARROPT"

    Public Const PlApprSec As String = "PLAPPSEC"
    Public Const PLApprSecName As String = "P & L APPROPRIATION"
    Public Const PLapprEntries As String = "P&L appropriation entries"
    Public Const PLapprEntriesVertical As String = "P&L appropriation"
    Public Const PLOpeningBalance As String = "P&L A/c (Opening Balance)"
    Public Const sProfitLossAcResName As String = "Profit & Loss A/c"
    ''' <summary>
    ''' These follow a "#name$value|" layout, the same as GST_CmdLine and vcreopencmdline further
    ''' down. NWERR_reopencmdln has no closing "|", and Saveparentfile_cmdln has no value after the
    ''' "$".
    ''' </summary>
    Public Const MANUALTB As String = "#MANUALTB$YES|"
    Public Const ISDefault As String = "#DEFAULT$YES|"
    Public Const Sep_crdr As String = " | "

    ''' <summary>
    ''' Options grid columns 0 to 19 are declared here in order. 20 to 23 are scattered:
    ''' OptProgLevelRuleCol 20, OptProRemarksCol 21, OptCurrentUserOnlyCol 22,
    ''' OptCurUserOnlySavedCol 23. Rows 0 to 2 are the heading, width and header rows.
    ''' OptOldSavedCol is a String label, not a position, despite its Col suffix.
    ''' </summary>
    Public Const OptColIDCol As Integer = 0
    Public Const OptDescriptionCol As Integer = 1
    Public Const OptHelpCol As Integer = 2
    Public Const OptAllFilesCol As Integer = 3
    Public Const OptCurrentFileOnlyCol As Integer = 4
    Public Const OptAllFilesSavedCol As Integer = 5
    Public Const OptCurFileOnlySavedCol As Integer = 6
    Public Const OptCurrentUserOnlyCol As Integer = 22
    Public Const OptCurUserOnlySavedCol As Integer = 23
    Public Const OptDefaultCol As Integer = 7
    Public Const OptLevelTypeCol As Integer = 8
    Public Const OptWindowNameCol As Integer = 9
    Public Const OptAffectsComputationCol As Integer = 10
    Public Const OptProgLevelRuleCol As Integer = 20
    Public Const OptOptionsTypeCol As Integer = 11
    Public Const OptInputValidationCol As Integer = 12
    Public Const OptOptionsValueCol As Integer = 13
    Public Const OptIndexCol As Integer = 14
    Public Const OptIDCol As Integer = 15
    Public Const OptFormulaCol As Integer = 16
    Public Const OptProcessIndexCol As Integer = 17
    Public Const OptYearCol As Integer = 18
    Public Const OptHiderowCol As Integer = 19
    Public Const OptHeaderRow As Integer = 2
    Public Const OptColWidthRow As Integer = 1
    Public Const optHeadingColRow As Integer = 0
    Public Const OptProRemarksCol As Integer = 21
    Public Const OptOldSavedCol As String = "Saved in the file"

    Public Const backRedColor As Integer = &HF0F5FF
    Public Const backHeaderColor As Integer = &HF0F0F0
    Public Const foreBlackColor As Integer = &H80000008
    ''' <summary>
    ''' Both markers are two characters long, a sign and a space, so the label after them starts at
    ''' character 3: Mid("+ Salary", 3) gives "Salary".
    ''' </summary>
    Public Const Expand As String = "+ "
    Public Const Collapse As String = "- "
    Public Const spacecnt As Integer = 3
    ''' <summary>
    ''' Same value as the Windows ShowWindow command that shows a window maximised.
    ''' </summary>
    Public Const SW_SHOWMAXIMIZED As Integer = 3
    ''' <summary>
    ''' Internet check results: 0 to 5, then 7 to 9. 6 is unused, and Internet_Found_flag holds one
    ''' of these values.
    ''' </summary>
    Public Const File_not_read As Byte = 0
    Public Const Internet_Found As Byte = 1
    Public Const Internet_not_Found As Byte = 2
    Public Const Primary_Failed As Byte = 3
    Public Const Secondary_Failed As Byte = 4

    Public Const Tertiary_Failed As Byte = 7
    Public Const Primary_Failed_new As Byte = 8
    Public Const Secondary_Failed_new As Byte = 9

    Public Const Dont_check_again As Byte = 5

    Public Const writeBatchHistory As Byte = 0
    Public Const readBatchHistory_appendLatest As Byte = 1
    Public Const readBatchHistory As Byte = 2

    ''' <summary>
    ''' Positions 0 to 9 in one column set. The _read set below reuses 0 to 6 for different
    ''' meanings, skips 7 and 8, and continues at 9 to 11.
    ''' </summary>
    Public Const TableNameCol As Byte = 0
    Public Const CategoryCol As Byte = 1
    Public Const ConditionCol As Byte = 2
    Public Const ColumnOrderCol As Byte = 3
    Public Const DescriptionCol As Byte = 4
    Public Const ArgumentCol As Byte = 5

    Public Const partOfTable As Byte = 6
    Public Const sheet As Byte = 7
    Public Const StartRowCol As Byte = 8
    Public Const EndRowCol As Byte = 9


    Public Const partOfTable_read As Byte = 0
    Public Const roundOffCols_read As Byte = 1
    Public Const positiveMatchCol_read As Byte = 2
    Public Const negativeMatchCol_read As Byte = 3
    Public Const ArgumentCol_read As Byte = 4
    Public Const startRowCol_read As Byte = 5
    Public Const endRowCol_read As Byte = 6
    Public Const SrchStartStrCol As Byte = 9
    Public Const SrchEndStrCol As Byte = 10
    Public Const Append_NamePANCol As Byte = 11

    Public Const form26ASgrid As String = "form26ASgrid"
    Public Const Msfg26ASTempDetailed As String = "Msfg26ASTempDetailed"
    Public Const SortGrdDateAscending As Byte = 10

    Public Const rulesGrid As String = "rulesGrid"
    Public Const DownloadTxtPath As String = "\temp\Downloads.grd"
    Public Const SubGridCol As Integer = 0

    ''' <summary>
    ''' Import mode codes 1 to 15; 10 has no constant, and each value is distinct.
    ''' </summary>
    Public Const PyReImport As Integer = 3
    Public Const PyImportAll As Integer = 2
    Public Const CancelImport As Integer = 4
    Public Const XMLImport As Integer = 5
    Public Const ConvertorImport_CY As Integer = 1
    Public Const ConvertorImport_PY As Integer = 6
    Public Const ConvertorImport_OY As Integer = 7
    Public Const ConvertorImport_CY_3CDIMPORT As Integer = 15

    Public Const ITRLoad_ForRecreation As Integer = 8
    Public Const BelatedLossCorrId As Integer = 9

    Public Const JSONIMPORT As Integer = 11
    Public Const BROWSEJSONIMPORT As Integer = 12



    Public Const PDFImport As Integer = 13
    Public Const PDFImport_del As Integer = 14

    Public Const BelatedLossCorrGrid As String = "BelatedLossCorrGrid"
    Public Const PYMassImprtGrd As String = "PyMassImprtGrd"

    ''' <summary>
    ''' The Windows path length limit, which includes the terminating null, so a buffer of this size
    ''' holds at most 259 visible characters.
    ''' </summary>
    Public Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' The S suffix makes the literal a Short 1024, which widens to Integer.
    ''' </summary>
    Public Const WM_USER As Integer = &H400S

    ''' <summary>
    ''' Folder-browse dialog message numbers. BFFM_SETSTATUSTEXT is 1124 and BFFM_SETSELECTION is
    ''' 1126, the ANSI forms of those shell messages, so the text or path sent with them is expected
    ''' as ANSI.
    ''' </summary>
    Public Const BFFM_INITIALIZED As Integer = 1
    Public Const BFFM_SELCHANGED As Integer = 2
    Public Const BFFM_SETSTATUSTEXT As Integer = (WM_USER + 100)
    Public Const BFFM_SETSELECTION As Integer = (WM_USER + 102)

    ''' <summary>
    ''' ITR and 3CD variants cannot be told apart by parity. ITR takes 1, 3, 5 and 6, while 3CD
    ''' takes 2, 4, 7 and 8, because ERet_VC_ITR (6) comes before PprRet_VC_3CD (7).
    ''' </summary>
    Public Const DataNotFilled_ITR As Integer = 1
    Public Const DataNotFilled_3CD As Integer = 2
    Public Const DataAutoFilled_ITR As Integer = 3
    Public Const DataAutoFilled_3CD As Integer = 4
    Public Const PprRet_VC_ITR As Integer = 5
    Public Const ERet_VC_ITR As Integer = 6
    Public Const PprRet_VC_3CD As Integer = 7
    Public Const ERet_VC_3CD As Integer = 8


    Public Const SavedSettingsCols As Integer = 3 'count of cols in grid for tally nav save settings txt

    ''' <summary>
    ''' 1, 3 and 4 are used; 2 has no constant.
    ''' </summary>
    Public Const bvbWebUnloadEvent As Integer = 1

    Public Const bvbForm26AsDownload As Integer = 3

    Public Const bvbFormITRVDownload As Integer = 4
    ''' <summary>
    ''' These match Excel's XlFileFormat values: 56 for the 97-2003 workbook, 51 and 52 for Open XML
    ''' without and with macros, and -4143 for the normal format. -4143 cannot fit a Byte, which is
    ''' why it and 56 are Integer.
    ''' </summary>
    Public Const bxlExcel8 As Integer = 56
    Public Const bxlOpenXMLWorkbookMacroEnabled As Byte = 52
    Public Const bxlOpenXMLWorkbook As Byte = 51
    Public Const bxlOpenXMLNormal As Integer = -4143

    Public Const TBFileArraySize As Byte = 39
    ''' <summary>
    ''' A bit position within linkActions. The renew action is tested with linkActions And (2 ^ 0),
    ''' so for linkActions = 5, 5 And 1 = 1 means it is set, and for 4 it is not.
    ''' </summary>
    Public Const linkActions_renewActionBitPosition As Byte = 0

    ''' <summary>
    ''' 1, 3 and 4 are used; 2 has no constant.
    ''' </summary>
    Public Const SpecialXML_TDS As Byte = 1
    Public Const SpecialXML_3CD As Byte = 3
    Public Const SpecialXML_Others As Byte = 4

    Public Const ServiceTaxMIS As String = "ST_MIS.mdb"
    Public Const STMISTablename As String = "LoginDetails"

    Public Const GridArrayIndex_ITR As Byte = 1
    Public Const GridArrayIndex_3CD As Byte = 2
    ''' <summary>
    ''' Kept as a Double, unlike the Byte codes beside it. Converting it to Byte or Integer under
    ''' Option Strict Off rounds half to even, which gives 0, so it only keeps its value in a
    ''' floating-point variable.
    ''' </summary>
    Public Const AutoFinalise As Double = 0.5
    Public Const eRtrnFinalise As Byte = 1
    Public Const PprRtrnFinalise As Byte = 2
    Public Const ManualLock As Byte = 3

    Public Const NetTaxpayable As String = "Net tax payable"
    Public Const NetTax As String = "Net Tax"
    Public Const GrossTotalIncome As String = "Gross Total Income"

    ''' <summary>
    ''' Undo states 0 to 2, held in UndoEventFlag-style Byte fields, whose default of 0 equals
    ''' UnDoEventComplete.
    ''' </summary>
    Public Const UnDoEventComplete As Byte = 0
    Public Const UnDoEventStart As Byte = 1

    Public Const UnDoEventBlock As Byte = 2
    Public Const MisTblPrimaryKey As String = "AssesseeKey"

    Public Const UndoEnablePic As String = "\Icons\Undo_enabled.ico"
    Public Const UndoDisablePic As String = "\Icons\Undo_Disabled.ico"

    Public Const RedoEnablePic As String = "\Icons\Redo_enabled.ico"
    Public Const RedoDisablePic As String = "\Icons\Redo_Disabled.ico"

    Public Const grdForeColorSel As Integer = 225
    Public Const grdBackColorSel As Integer = 16769505
    Public Const ErrCellBackcolorSel As Integer = &HDFEFFF

    Public Const patterns_sep_id As String = "$%P$%"
    Public Const patterns_msg_sep_id As String = "$%PM$%"
    Public Const patterns_or_cond As String = "$%OR$%"
    Public Const ITR_NO_TB_IMP_ID As String = "$%NO_TB_IMP$%"
    Public Const ITR_TB_IMP_ADDL As String = "$%TB_IMP_ADDL$%"
    Public Const isFBT_Form As String = "$%FRMFBT$%"
    Public Const GST_MONTH_VALUE As String = "$%GST_MNTH$%"
    Public Const GST_MONTH_ANNUAL_VALUE As String = "$%GST_MNTH_ANNUAL$%"
    Public Const JsonImport_identity As String = "$%JSONIMPORT$%"
    Public Const ImpForm16_identity As String = "$%ImpForm16$%"
    Public Const Browseandimport_identity As String = "$%BROWSEANDIMPORT$%"
    Public Const DONTDELOTHERS_identity As String = "$%DONT_DEL_OTHERS$%"
    Public Const col_id_keystr As String = "$%COLID$%"
    Public Const xl_incl_skp_cols_keystr As String = "$%XL_INCL_SKP_COLS$%"
    Public Const DefaultListSepId As String = "±DL±"
    Public Const ListSepIdYear As Integer = 2016
    Public Const sInvalidPAN As String = "INVALID PAN"
    Public Const sNotMatchPAN As String = "NOTMATCH"

    ''' <summary>
    ''' Every $%NAME$% marker in this module is framed by this two-character string. Splitting text
    ''' on col_sep_id therefore also cuts every such marker apart; the markers have to be located
    ''' first.
    ''' </summary>
    Public Const col_sep_id As String = "$%"
    ''' <summary>
    ''' Equal to vbYes, which is 6, the same number as winYesNoContinue in Winmsgboxstyle, though
    ''' the two belong to different families.
    ''' </summary>
    Public Const YesNoContinue As Integer = vbYes

    ''' <summary>
    ''' Each MIS update marker starts with this prefix. For example, "MISUpdate[DOB]" begins with
    ''' "MISUpdate[", so one StartsWith test recognises all three.
    ''' </summary>
    Public Const MISUpdateConIdentity As String = "MISUpdate["
    Public Const MISFileUpdt As String = "MISUpdate[File_Save]"
    Public Const MISDOBUpdt As String = "MISUpdate[DOB]"
    Public Const MISAdvplnrUpdt As String = "MISUpdate[AdvPlnr]"

    Public Const EFILINGUpdateConIdentity As String = "Efiling[all]"
    Public Const UsedSpecialChars As String = "ÿû¿êæ§±¥¢á!ß£÷µ«»¬ÇÉ¡lô•úâäèîì·ò"

    Public Const maxDigit As Byte = 13

    Public Const b_validation_maxDigit As Byte = 14

    ''' <summary>
    ''' Import results: 0 for success, then 1 to 3. Because success is 0, an unassigned Byte result
    ''' reads as success.
    ''' </summary>
    Public Const TdsImport_PanExist_Createnew As Byte = 1

    Public Const TdsImport_PanExist_AvoidImport As Byte = 2

    Public Const TdsImportFail As Byte = 3
    Public Const TdsImportSuccess As Byte = 0

    ''' <summary>
    ''' The xsi prefix in NillableAtribute only means anything in XML when it is bound, which is
    ''' what NillableExtraAtribute declares. Using the first without the second in scope produces an
    ''' undeclared prefix.
    ''' </summary>
    Public Const NillableAtribute As String = "xsi:nil=""true"""
    Public Const NillableExtraAtribute As String = "xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"""

    Public Const export_msfgxml_befor_minocc As Byte = 1

    ''' <summary>
    ''' Markers of four characters framed by slashes. JSON_CSV_ATCHMT_CNTCRT "/CC^/" is five
    ''' characters and does not contain "/CC/", so the two are found separately.
    ''' </summary>
    Public Const SelfRepeat As String = "/ER/"

    Public Const RemoveMinOccur As String = "/RM/"

    Public Const ReplaceZero As String = "/RD/"

    Public Const Avoiddecimal2digit As String = "/AC/"
    Public Const PrimaryKeyxmlxlsx As String = "/PK/"

    Public Const AddTagInJosn As String = "/AT/"
    Public Const JSON_CSV_ATCHMT_GRP As String = "/CG/"
    Public Const JSON_CSV_ATCHMT_CNTCRT As String = "/CC^/"
    Public Const JSON_CSV_ATCHMT_CNT As String = "/CC/"
    Public Const JSON_CSV_ATCHMT_ENC As String = "/CE/"
    Public Const JSON_CSV_ATCHMT_FLG As String = "/CF/"

    Public Const like_pat_id As String = "$%LIKE$%"
    Public Const like_pat_err_msgid As String = "$%LIKE_ERRMSG$%"

    ''' <summary>
    ''' Start, middle and end markers around an argument, each framed by percent signs like
    ''' ColSepIdentification "%C%". RM_CategorySep "%RI%" uses four characters in the same framing.
    ''' </summary>
    Public Const ArgStrtSep As String = "%S%"
    Public Const ArgMiddleSep As String = "%M%"
    Public Const ArgEndSep As String = "%E%"

    Public Const LinkedwindowStr As String = "$%LW$%"
    Public Const LinkedWindowIndicationPicture As String = "\Icons\linkedsw.ico"
    Public Const LinkedWindowIndicationPicture1 As String = "\Icons\LinkedSw_Click.ico"

    Public Const ExcelImportPicture As String = "\Icons\Excel.ico"
    Public Const ExcelImportPicture_bmp As String = "\Icons\Excel.ico"

    ''' <summary>
    ''' Fourteen comma-separated column names, held as one string. Code can split it on "," to get
    ''' the names, or place it as written in a column list.
    ''' </summary>
    Public Const ConvertFormulaCols As String = "target_col,WindowName,gr,gc,Year_applicable,listitem,SubWindow,Sw_Index,Sw_Col,SW_List,Col,validation,ParentIdentification,argument"
    ''' <summary>
    ''' oldmis is 2 and sqldb is 1, so a Byte selector left at 0 picks neither.
    ''' </summary>
    Public Const oldmis As Byte = 2
    Public Const sqldb As Byte = 1
    Public Const ServerSettingsFilePath As String = "\OtherData\ServerSettings.txt"
    Public Const ServerBackupFolder As String = "Mirror_Files"
    Public Const DatetimeInfotxtFilepath As String = "\OtherData\DateTimeInfo.txt"
    Public Const Import_DataEntry As Byte = 1
    Public Const Import_3cd As Byte = 2

    Public Const UpdRunChkFile As String = "\Update\UpdRunning.txt"
    Public Const SrvrLicInfoFile As String = "\Update\SrvrLicInfo.txt"
    Public Const SvrInstPendingTxt As String = "\Update\SvrInstPending.txt"
    ''' <summary>
    ''' RecreateITRMIS_SQLDbName is the prefix "Recreate_" and is joined to a database name, while
    ''' these two are complete names.
    ''' </summary>
    Public Const ITRMIS_SQLDbName As String = "ITR_MIS"
    Public Const TempITRMIS_SQLDbName As String = "TempITR_MIS"
    Public Const ITRMISRecreationTextName As String = "\OtherData\ITRMISRecreation.txt"

    Public Const recordnum_SG As String = "Rowid"
    Public Const SG_Rootname As String = "Root"

    Public Const SG_Rowname As String = "Row"
    Public Const SG_MaxPK As String = "Maxrowid"

    Public Const RecreateITRMIS_SQLDbName As String = "Recreate_"
    Public Const StcArg As String = "ALTNAME"
    Public Const AppInfoFile As String = "Appinfo.txt"

    Public Const col35SavedYr As Integer = 2015

    Public Const Common_DP_File As String = "\Commondp.txt"
    Public Const DomainUser_File As String = "\DomainUser.txt"
    Public Const AllUserFile As String = "AllUserInfo.txt"

    Public Const RegFolderConst As String = "PCWiseSetting"

    Public Const DPFile_onetimeproc As Byte = 1
    Public Const DPFile_onetimeprocForUserFile As Byte = 2

    Public Const ITR_BSPL_XLIMPORT_ID As String = "ITR_BSPL_XLIMPORT"

    Public Const It_ACT_Section_Sep As String = "$%IT_ACT$%"

    Public Const RowEditWarnMsg_Sep As String = "$%RW_MSGID$%"

    Public Const Tally_Pic_Char As String = "$%TLY$%"

    Public Const Home_Page As String = "Home Page"

    Public Const PINFO_Col_Name As String = "PINFO_Details"

    Public Const Str_Alignright As String = "$%ALIGN_R$%"
    Public Const Str_AlignMiddle As String = "$%ALIGN_M$%"

    Public Const No_Schedule As String = "$%NO_SCH$%"

    Public Const FilingDateColName As String = "Filing Date"
    Public Const FilingTypeColName As String = "Filing Type"
    Public Const FilingitrColName As String = "ITR/Form"

    Public Const Str_SW_Flow As String = "$%SW_FLOW$%"

    Public Const UpdateMenuClick As Byte = 1
    Public Const FeatureExeCheck As Byte = 2

    ''' <summary>
    ''' Codes 1 to 12, contiguous and distinct.
    ''' </summary>
    Public Const HM_MassITRVDownload As Byte = 1
    Public Const HM_AutoRegQM As Byte = 2
    Public Const HM_BelatedLossReport As Byte = 3
    Public Const HM_ServiceOTP As Byte = 4
    Public Const HM_ITR_MIS_Update As Byte = 5
    Public Const HM_ForotherinfoUpdate As Byte = 6
    Public Const HM_dbtypeConversion As Byte = 7
    Public Const HM_runningSilent As Byte = 8
    Public Const HM_saveparentfile As Byte = 9
    Public Const HM_Surrender As Byte = 10
    Public Const HM_eproceedingdwnld As Byte = 11
    Public Const HM_subtableerrorcase As Byte = 12
    Public Const PYNotFiledfolderName As String = "Last 2 years return not filed"

    Public Const Warning_Error_Char As String = "$%ERR$%"
    Public Const ignorable_critical_warning_char As String = "$%IGN_ERR$%"
    Public Const Warning_Help_Char As String = "$%WHLP$%"

    Public Const DP_Details_File As String = "DP_Details_"
    Public Const LR_ErrDetSep As String = "$%ERLNK$%"
    Public Const LR_ReptNoSep As String = "$%REPTNO$%"
    Public Const DelInput_Char As String = "$%DEL_INPUT$%"
    Public Const SW_Help_Char As String = "$%SWHLP$%"
    ''' <summary>
    ''' DataEntry_3CEB is 1 and DataEntry_GST is 2. The FromItr field declared between them is a
    ''' variable, not part of this pair.
    ''' </summary>
    Public Const DataEntry_3CEB As Byte = 1
    Public FromItr As Byte
    Public Const DataEntry_GST As Byte = 2

    Public ExportDataToTDS As Byte
    Public Form26asTxtImprt As Byte
    Public FileSaveFailureMsg As Byte
    Public CaseElseExecute_Error As Byte
    Public AdvanceTab_SettingsError As Byte
    Public USN_Incrmnt As Byte
    Public TaxFileClosedForFileLockError As String
    Public bJavaErrWebPageOpen As Byte
    Public grdXMLFileList As Integer
    Public FocusF6Flag As Byte
    Public LinkedwindowOpen As Byte
    Public PC_UserName As String
    Public CurUserAPPpath As String
    Public frmsplashLoaded As Byte
    Public newUserdataCreated As Byte
    Public BigFirmLic As Byte
    Public IsServerLic As Byte
    Public PYfileVersion As String
    Public IsFirtsCopyOpen As Byte
    Public IsFirtsCopyOpen_gst As Byte
    Public IsFirtsCopyOpen_saral As Byte
    Public WebRetValue_ValidateUser As Byte
    Public FILNUM_BKPDAT As Byte
    Public PowerUserLoggedIn_ForAll As Byte
    Public ShowOptionWindowForDP As Byte
    Public bAppOTPRunning As Byte
    Public bAppOTPRunning_gst As Byte
    Public bAppOTPRunning_saral As Byte
    Public ServerType As Byte
    Public BigFirmType As Byte
    Public SW_AutoCreate_Processing As Byte
    Public bAvoid_Name_Address As Byte
    Public ITR_To_TB As Byte
    Public SplSWGenRetFromMainWndw_4VC As Byte
    Public SendKeysMethod As Byte
    Public Firm2ParterImport_SubtblnavgnFlg As Byte
    Public Allow_PAN_Edit As Byte
    Public sPicMinimizeVariables As String
    Public bImportNotUpldFiles As Byte
    Public sPicMaximizeVariables As String
    Public ExeRunningInHiddenMode As Byte
    Public TempDPtoAvoidDeskToServer As Byte
    Public EditnameWindow As Boolean
    Public NameStrBeforeEdit As String
    Public ReadOnlyFile As String
    Public BackTo_DataEntry As Byte
    Public HscrollGridsList As String
    Public auto_regType As Byte
    Public dbmainInUserData As Boolean
    Public dbmainInLocalAppdata As Boolean
    Public LocalAppdataFolderPath As String
    Public ITRMISRecreation As Boolean
    Public recreateMISFast As Byte
    Public ServiceTax_CurFY As String
    Public HDkeyValue_XMLcomment As String
    Public ExcelReportShown As Boolean
    Public RecreateMISAutoContinue As Boolean
    Public InstFnsh_SetUpdtStatus As Byte
    Public GST_Software As Byte
    Public File_Extnsn As String
    Public GSTdata_folder_path As String
    Public AutorecoverStr As String
    Public Formula_Tbl As String
    Public PinCodemdbPath As String
    Public MISRenameTxt As String
    Public PrimaryKey As String
    Public Const StaticMISMDBname As String = "StaticMIS.mdb"
    Public Const TempStaticMISMDBname As String = "TempStaticMIS.mdb"
    Public Const StaticMISRenameTxt As String = "StaticMISRename.txt"
    Public MISMDBname As String
    Public TempMISMDBname As String
    Public MIS_SQLDbName_Default As String
    Public StaticMIS_SQLDbName_Default As String
    Public CommandForFAQ As String
    Public JavaNotInstalled As Byte
    Public VCmsgID As String
    Public GSTRreturnGridLoaded As Byte
    Public GSTuploadFinalise As Byte
    Public GSTuploadDetails As String
    Public GSTReturnForSubwindow As Byte
    ''' <summary>
    ''' A two-dimensional String array with no bounds. It stays Nothing until ReDim, so UBound on it
    ''' before that throws.
    ''' </summary>
    Public xlcurrowvalues(,) As String
    Public ChromeBrowserExe_ProcesseID As Integer
    Public pricecalc_exe_processid As Integer
    Public GSPsendreq_exe_processid As Integer
    Public GST_Ereturn_Offline As Byte
    Public FORMGSTR3B_Ereturn As String
    Public OtherFormDownload As Boolean
    Public GSTINStrBeforeEdit As String
    Public Iswebmethod As Byte
    Public ifreeSWOPENLockfile As Byte
    Public ifree_frstcopy_Lockfile As Byte
    Public TallyActNone As Byte
    Public PortNoChange As Byte
    Public Is3cdImported_succflly As Byte

    'Table column indexes
    Public Const bill_col_name As Byte = 0
    Public Const fieldname As Byte = 1
    Public Const col2 As Byte = 2
    Public Const col3 As Byte = 3
    Public Const col4 As Byte = 4
    Public Const col5 As Byte = 5
    Public Const subwindowvalue1 As Byte = 6
    Public Const subwindowvalue2 As Byte = 7
    Public Const Index As Byte = 8
    Public Const display As Byte = 9
    Public Const fieldtype As Byte = 10
    Public Const in_put As Byte = 11
    Public Const output As Byte = 12
    Public Const formula As Byte = 13
    Public Const category As Byte = 14
    Public Const inputvalidation As Byte = 15
    Public Const subwindowformulaflow As Byte = 16
    Public Const subwindow As Byte = 17
    Public Const foldflag As Byte = 18
    Public Const condition As Byte = 19
    Public Const value As Byte = 20
    Public Const formulaflow As Byte = 21
    Public Const rowhide As Byte = 22
    Public Const showoutput As Byte = 23
    Public Const messages As Byte = 24
    Public Const reportcolumnorder As Byte = 25
    Public Const underline As Byte = 26
    Public Const spaces As Byte = 27
    Public Const changedtext As Byte = 28
    Public Const subinmain As Byte = 29
    Public Const reportrowhide As Byte = 30
    Public Const subtomain As Byte = 31
    Public Const reportrowhideindication As Byte = 32
    Public Const rowhideindication As Byte = 33
    Public Const GST_codeindex1 As Byte = 2
    Public Const GST_codeindex2 As Byte = 3
    Public Const GST_codeindex3 As Byte = 4
    Public Const PaperReturn_SR_ForFile As Byte = 1
    Public Const PaperReturn_ForJson As Byte = 2
    Public Const paperReturn_AutoError As Byte = 3
    Public StaticMIS_SQLDbName As String
    Public TempStaticMIS_SQLDbName As String
    Public MIS_SQLDbName As String
    Public TempMIS_SQLDbName As String
    ''' <summary>
    ''' priority and MIS_Col are both 34 and address the same column.
    ''' </summary>
    Public Const priority As Byte = 34
    Public Const MIS_Col As Byte = 34
    Public Const Col35 As Byte = 35
    ''' <summary>
    ''' password and form30 are both 1, and form2d to form16 continue at 2 to 4, so form30 and
    ''' password cannot be told apart by value.
    ''' </summary>
    Public Const password As Byte = 1
    Public Const form2d As Byte = 2
    Public Const challan As Byte = 3
    Public Const form16 As Byte = 4
    Public Const form30 As Byte = 1
    ''' <summary>
    ''' These reuse 5 to 9, the same numbers as the definition-grid rows TbAlignRow (7) and
    ''' FirstDataRow (8).
    ''' </summary>
    Public Const tbRelatedRow_mw As Byte = 5
    Public Const MW_7thIndexRow As Byte = 6
    Public Const MW_8thIndexRow As Byte = 7
    Public Const MW_9thIndexRows As Byte = 8
    Public Const MW_10thIndexRows As Byte = 9
    Public Const Style As Integer = 276
    Public Const agelmt As Byte = 65
    Public Const salaryheadempchangepos As Byte = 6
    Public Const househeadempchangepos As Byte = 6
    Public Const businessheadempchangepos As Byte = 6
    Public Const capitalgainempchangepos As Byte = 9
    ''' <summary>
    ''' Source indexes are dot-separated groups whose first digit matches a head character near the
    ''' end of the module. "2.01" and "2.02" fall under househead "2", "3.01", "3.02", "3.00.02" and
    ''' the depreciation index under businesshead "3", and "5.01" and "5.06" under capitalgainhead
    ''' "5".
    ''' </summary>
    Public Const SelfOccSourceIndex As String = "2.01"
    Public Const LetOutSourceIndex As String = "2.02"
    Public Const SplBusSourceIndex As String = "3.00.02"
    Public Const BusinessSourceIndex As String = "3.01"
    Public Const ProfSourceIndex As String = "3.02"
    Public Const LTCGsourceIndex As String = "5.01"
    Public Const STCGsourceIndex As String = "5.06"
    Public Const DepreciationIndex As String = "3.04.05.01.00.00"
    ''' <summary>
    ''' Screen widths in pixels for four resolutions; the numbering skips 3.
    ''' </summary>
    Public Const Screen1X As Integer = 640
    Public Const Screen2X As Integer = 800
    Public Const Screen4X As Integer = 1152
    Public Const Screen5X As Integer = 1280
    Public Const LOGNUM As Integer = 255
    Public Const LOGLEN As Integer = 500
    Public SpecialLOGNUM As Integer
    Public db_password As String

    ''' <summary>
    ''' Toolbar button positions 0 to 7, contiguous.
    ''' </summary>
    Public Const TBbtn_Import As Byte = 0
    Public Const TBbtn_Refresh As Byte = 1
    Public Const TBbtn_Repair As Byte = 2
    Public Const TBbtn_TlyBrowse As Byte = 3
    Public Const TBbtn_TlyPathOK As Byte = 4
    Public Const TBbtn_TlyOpen As Byte = 5
    Public Const TBbtn_CnclDel As Byte = 6
    Public Const TBbtn_delete As Byte = 7

    ''' <summary>
    ''' Popup actions 0 to 3, contiguous.
    ''' </summary>
    Public Const frmVbBPopUp_Browse As Byte = 0
    Public Const frmVbBPopUp_Cancel As Byte = 1
    Public Const frmVbBPopUp_ExportToExcel As Byte = 2
    Public Const frmVbBPopUp_Form26ASimport As Byte = 3

    ''' <summary>
    ''' Identities framed by backticks, like GSTR_OrigGrid_Id and LinkedLB_Identity;
    ''' NoBlankList_SepId uses the $% framing instead.
    ''' </summary>
    Public Const OnlyOurList_Identity As String = "`OL`"
    Public Const NoBlankList_SepId As String = "$%NBL$%"

    Public Const EreturnMandatory_text As String = "Paper return [F8]. e-Return is mandatory(Rule 12)"
    Public Const MSHFLXGD_OCX_File_Missing_repair As Byte = 55
    Public Const VBFLXGRD_OCX_File_Missing_repair As Byte = 64
    Public Const DataEntry_XlSheetNameSep As String = "±$%XLSHNM$%"

    ''' <summary>
    ''' These are SQL Server system stored procedures. The add procedure fails if the property
    ''' already exists and the update procedure fails if it does not, so the caller must pick the
    ''' one that matches the current state.
    ''' </summary>
    Public Const ExtndPropertyTodbUpdate = "sp_updateextendedproperty"
    Public Const ExtndPropertyTodbAdd = "sp_addextendedproperty"

    Public Const ExtndPropertyID = "dpIDENTTY"
    Public Const ExtndPropertyDate = "LastAccesseddate"

    Public Const ServerLicLimit As Integer = 50
    Public Const RenewalReminderCount As Integer = 5

    Public Const ServiceTaxLblApplcblYr As String = "2016"
    ''' <summary>
    ''' Two different status file names that differ only in the middle part, so each must be used
    ''' consistently by the code that writes it and the code that reads it.
    ''' </summary>
    Public Const MassXMLdwnldtxt As String = "\MassXMLdownloadStatus.txt"
    Public Const MassXMLdwnldtext As String = "\MassXMLdownldStatus.txt"

    Public form3cd_flow_after_upload As Boolean
    Public Const delrowval_identity As String = "$%DELROWVAL$%"
    Public Const RowDelPF_identity As String = "$%RD_PF$%"
    Public Const GST_LoginData_Table As String = "LoginDetails"
    ''' <summary>
    ''' Extensions without a leading dot, so building a name needs "." &amp; GST_Extnsn.
    ''' </summary>
    Public Const GST_Extnsn As String = "wgst"
    Public Const Saral_Extnsn As String = "tax"
    Public Const GST_CmdLine As String = "#Type$GST|"
    Public Const GSt_Lower_year As String = "2017"
    Public Const RegFolderConst_GSTlogin As String = "GST"
    Public Const jsonReadExePath As String = "\SupportPrg\JsonToDat\JsonToDat.exe"

    Public permInfo_VC_Pending As Byte

    ''' <summary>
    ''' winOK to winNo (1 to 7) match VB's MsgBoxResult values. The rest auto-increment from there,
    ''' giving winCancelUpdate 12 and windontask 20.
    ''' </summary>
    Public Enum winMsgBoxResult
        winOK = 1
        winCancel
        winAbort
        winRetry
        winIgnore
        winYes
        winNo
        wininstallnow
        wininstalllater
        winupdatenow
        winupdatelater
        winCancelUpdate
        winBusiness
        winprofession
        winfile
        winproceed
        winhowtoshare
        wincontinue
        winasklater
        windontask

    End Enum
    ''' <summary>
    ''' The first four values match VB's MsgBoxStyle button sets; 2 and 5 are not used. winfile and
    ''' winproceed also exist in winMsgBoxResult with different values (15 and 16 there, 14 and 15
    ''' here), so they must be qualified by enum name.
    ''' </summary>
    Public Enum Winmsgboxstyle
        winOKOnly = 0
        winOKCancel = 1
        winYesNoCancel = 3
        winYesNo = 4
        winYesNoContinue = 6
        winContinueOnly = 7
        wininstallNowLater = 8
        winUPdateNowLaterCancel = 9
        winSharefolders = 10
        winMapTallyExcel = 11
        winbusiness_profession = 12
        winpermissionfolders = 13
        winfile = 14
        winproceed = 15
        winok_howtoshare = 16
        wincontinue_ask_dontask = 17

    End Enum
    ''' <summary>
    ''' Mirrors the Windows OSVERSIONINFO layout. The API reads dwOSVersionInfoSize first, so a
    ''' caller must set it to the marshalled size of this structure before the call.
    ''' </summary>
    Public Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> Dim szCSDVersion() As Char
    End Structure

    ''' <summary>
    ''' Members follow the order of the Windows BROWSEINFO structure. The handle, pointer and
    ''' callback members are Integer, so they hold 4-byte values.
    ''' </summary>
    Public Structure T_BROWSEINFO
        Dim HwndOwner As Integer
        Dim pIDLRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfnCallback As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

    Public MACaddress As String


    ''' <summary>
    ''' Starts at 0, so an unassigned variable of this type reads as NotRegistered.
    ''' </summary>
    Public Enum RenewalStatus
        NotRegistered = 0
        Pending = 1
        AlreadyRenewed = 2
    End Enum


    Public StartFolder As String

    ''' <summary>
    ''' The Windows message number for setting a window's text.
    ''' </summary>
    Public Const WM_SETTEXT As Integer = 12

    Public Const OfficeGridExport As Integer = 0
    Public Const TAxPayerType As Integer = 1
    Public Const QuarterPic As Integer = 2
    'Table Column Constance
    Public Const chkSalary As Integer = 0
    Public Const ChkSelfoccupied As Integer = 1
    Public Const ChkLetout As Integer = 2
    Public Const chkSpecialbusiness As Integer = 3
    Public Const ChkBusiness As Integer = 4
    Public Const ChkProfession As Integer = 5
    Public Const chkLongterm As Integer = 6
    Public Const chkShortterm As Integer = 7
    Public Const chkOthersource As Integer = 8
    Public Const CHKGST_QUARTER As Integer = 9
    Public Const ChkGST_quarter_Monthlypayment As Integer = 10


    Public Const ChkQRMP_AprJun As Integer = 0
    Public Const ChkQRMP_JulSep As Integer = 1
    Public Const ChkQRMP_OctDec As Integer = 2
    Public Const ChkQRMP_janMar As Integer = 3

    ''' <summary>
    ''' The combo positions run in a different order from the chk positions above. For example,
    ''' Letout is 2 among the chk positions but 1 among the cmb positions, so a chk index cannot be
    ''' reused as a cmb index.
    ''' </summary>
    Public Const cmbSalary As Integer = 0
    Public Const cmbLetout As Integer = 1
    Public Const cmbBusiness As Integer = 2
    Public Const cmbProfession As Integer = 3
    Public Const cmbLongterm As Integer = 4
    Public Const cmbShortterm As Integer = 5
    Public Const cmbSelfOccupied As Integer = 6


    Public Const GST_ProductName As String = "Welrezo GST"
    Public Const GST_IconFile As String = "\Icons\GST_win.ico"
    Public Const Saral_IconFile As String = "\Icons\Tax.ico"
    ''' <summary>
    ''' Column positions 0 to 11 in the layout of the file named by CAloginDetails_FileName.
    ''' </summary>
    Public Const CAMemNoCol As Integer = 0
    Public Const CADOBCol As Integer = 1
    Public Const CAPANCol As Integer = 2
    Public Const CAPassWrdCol As Integer = 3
    Public Const CAUserIdCol As Integer = 4
    Public Const CANameCol As Integer = 5
    Public Const CAEmailcol As Integer = 6
    Public Const CAdetailsSaveDateTimeCol As Integer = 7
    Public Const CAOLDPassword As Integer = 8
    Public Const CAPasswordSLNO As Integer = 9
    Public Const CASlNo_mismatchPassWrd As Integer = 10
    Public Const CA_udin_passwordcol As Integer = 11
    Public Const CAloginDetails_FileName As String = "\OtherData\CALogin_details.txt"

    Public Const GSTR_OrigGrid_Id As String = "`OGRID`"

    Public Const SwFullViewID As String = "$%FULLVIEW$%"

    Public Const ColSepIdentification As String = "%C%"

    Public Const GSTR1summaryGenerateCmdLine As String = "<sec_sum>\<{>\<cpty_sum>"
    Public Const GSTR2summaryGenerateCmdLine As String = "<section_summary>\<{>\<cpty_sum>"

    Public Const GST_DEMO As Byte = 0

    Public Const GSTRetStatusRprt As String = "||<error_report>\<{>\"
    ''' <summary>
    ''' PaperORPrint and GridUnloaded are both 0 and GridLoaded is 1; the number alone does not show
    ''' which family a 0 came from.
    ''' </summary>
    Public Const PaperORPrint As Byte = 0
    Public Const GridLoaded As Byte = 1

    Public Const GridUnloaded As Byte = 0

    Public Const Lock_identity As String = "LOCKTIME"

    Public Const Permanent_Lock_identity As String = "PermLOCK"

    Public Const eReturn_Generated_identity As String = "eReturnGen"


    Public Const LinkedLB_Identity As String = "`LR`"

    Public Const PaprRtnCptn_Aftsave As String = "Paper Return - All data"
    Public Const PaprRtnCptn_Aftsbmt As String = "Paper return"

    Public Const RM_CategorySep As String = "%RI%"
    Public Const RM_curxmlvalstr As String = "$%CURXMLVAL$%"
    Public Const JSON_GET_Identity As String = "JSONIMPDT"
    Public Const savecaptn As String = "e-Return Upload"
    Public Const prepareonlinecaptn As String = "Prepare online"
    Public Const submitcaptn As String = "e-Return Upload/Submit"
    Public Const epayment_captn As String = "e-Payment (PMT-06)"
    Public Const filecaptnGSTR3B As String = "Save/ e-Pay/ Set-off/ File"
    Public Const filecaptn As String = "File"
    Public Const filecaptn_nosubmit As String = "e-Return Upload/File"
    Public Const Paymentcaptn As String = "e-Payment/Set-off Liability"
    Public Const CaptnAftrFile As String = "Completed"
    Public Const GSTR2firststepcaptn As String = "Download GSTR-2A"
    Public Const GSTR2firststepcaptn_new As String = "Download GSTR-2A/2B"
    Public Const GSTR2firststep_captnnew_2b As String = "Download GSTR-2B"


    Public Const GSTR2secondstepcaptn As String = "Reconcile/e-Return Upload"
    Public Const GSTR2Reconcilestepcaptn As String = "Reconcile"


    Public Const AftrDueDate_Lock As String = "AFTRDUEDT_LOCK_AVOID"
    Public Const GSTR3B_OffsetLiability_SuccessMsg As String = "Payment of tax successfully done"

    Public Const FBTCodingrow1 As Byte = 2
    Public Const FBTCodingrow2 As Byte = 3
    Public Const FBTCodingrow3 As Byte = 4
    ''' <summary>
    ''' Three lengths of 25 characters each, declared without a type.
    ''' </summary>
    Public Const filenumberlen = 25
    Public Const filegrouplen = 25
    Public Const filesubgrouplen = 25

    Public Const ExportRow2ExcelID As String = "$%XPRTRW2XL$%"

    ''' <summary>
    ''' A negative sentinel, so it cannot clash with any count or position, which start at 0.
    ''' </summary>
    Public Const stopautomation As Integer = -1

    Public Const NotifyIcon_ID As String = "$%NI$%"
    Public Const WarningIcon_ID As String = "$%WI$%"
    Public Const warningico_SpacesId As String = "WI"
    Public Const HelpIcon_ID As String = "$%HLP$%"
    Public Const form16_SpacesId As String = "FRM16"

    Public Const SameRow_2Grp_seprtr As String = "/"

    ''' <summary>
    ''' Fourteen pipe-separated IDs. JSON_GET_Identity "JSONIMPDT" is one of them. A substring
    ''' search for "WEB_REQ_DT" also matches inside "WEB_REQ_DT_ORG" and "WEB_REQ_DT" is a prefix of
    ''' it, so matching a whole item needs the pipes around it.
    ''' </summary>
    Public Const IDsinspacecol As String = "JSONGRPID|DATFILE|GETUNQKEY|JSONREQID|JSONSPL|JSONIMPDT|PARENTGRPID|TOKENUNQ|WEB_REQ_DT|WEB_REQ_DT_ORG|SHOWINPAPERRETURN|FLTOKEN|GSP_PEND|WEB_REQ_XL_DT"

    Public vc_reopned_err As Boolean
    Public vc_reopned_file As String


    Public Const vcreopencmdline As String = "#Type$VC_ERR|"


    Public VC_errmsgid As String
    Public Const XLS_paper_return As Integer = 2
    Public updateinfolastdownloadtime As String

    Public webconfiglastdownloadtime As String

    Public pdf_file_assn_info As String
    Public Const NWERR_reopencmdln As String = "#DonotReopen$YES"
    Public Const Saveparentfile_cmdln As String = "#Saveparentfile$"

    Public Const self_cmdln As String = "SELF*#"
    Public NWERR_reopen As Boolean

    Public strchildcellval As String
    Public gstrannualsave As Boolean
    Public serverdate As String
    Public servertime As String
    Public pending_pf_rowno As Integer

    Public custinforowid As String

    Public Tdscustinforowid As String
    Public Slnofrom_rep As String
    Public errinSettings As Byte
    ''' <summary>
    ''' Both identities are framed by the treeSep character, so they must be found before text is
    ''' split on treeSep.
    ''' </summary>
    Public Const imported_sw_identity As String = "±P±"

    Public Const subtablename_identity As String = "±W±"

    Public ereturnupload_curfile As String
    Public Const FullViewFormulaRow_Id As String = "$%ApplyFullView$%"

    Public Const gst_smry_fullview_id As String = "$%GSTSMRYFULLVIEW$%"
    Public is_subtable_edited As Byte


    'for auto populate address
    Public Const txt_pincode_id As Byte = 8
    Public Const txt_state_id As Byte = 19
    Public Const txt_post_ofc_id As Byte = 21
    Public Const txt_place_id As Byte = 22
    Public Const lst_place_id As Byte = 0
    Public Const lst_post_ofc_id As Byte = 1
    Public Const pic_cmb_place_id As Byte = 0
    Public Const pic_cmb_post_ofc_id As Byte = 1

    Public gst_username_for_gsp As String
    Public GSTR3Berror_gstinlist As String

    Public Temp_data_folder_path As String

    Public Const JSON_folder_year As String = "2022"

    Public Const UploadedFile_Edit_Blocked_year As Integer = 2022

    Public Newfileonmenuclick As Byte

    Public msgvariables As String
    Public Newfile_forfiletypechange As String

    Public Upload_sts_msgshown As Byte

    ''' <summary>
    ''' An upper bound of 4 gives five elements, 0 to 4, all Nothing until assigned; LastandPrevMsg
    ''' below has the same shape.
    ''' </summary>
    Public IOCellRetainVal(4) As String

    ''' <summary>
    ''' As New creates each Connection as soon as the module is initialised, so these are never
    ''' Nothing but start closed. Open must run before Execute, and each object is reused rather
    ''' than replaced.
    ''' </summary>
    Public con As New ADODB.Connection
    Public conothers As New ADODB.Connection
    Public conRpt As New ADODB.Connection
    Public ConOtherAY As New ADODB.Connection
    Public condue As New ADODB.Connection
    Public conBill As New ADODB.Connection
    Public conPinCode As New ADODB.Connection
    ''' <summary>
    ''' Upper bounds are inclusive, so arrindexposition has 11 elements and rssalaryitems has 10.
    ''' The Recordset slots start as Nothing because the array declaration does not create objects.
    ''' </summary>
    Public arrindexposition(10) As Integer
    Public rssalaryitems(9) As ADODB.Recordset
    Public rssublist As New ADODB.Recordset
    Public rstcolor As New ADODB.Recordset
    Public frm26_import_clk_avoid As Boolean = False
    ''' <summary>
    ''' Sixteen Byte slots, 0 to 15, all starting at 0.
    ''' </summary>
    Public ifreeLockfile(15) As Byte
    Public LastandPrevMsg(4) As String
    ''' <summary>
    ''' Each head is a one-character fixed-length string. A longer assignment is cut to its first
    ''' character, and an empty one becomes a single space. There is no head "4": the values are 1,
    ''' 2, 3, 5, 6 and 7.
    ''' </summary>
    Public salaryhead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "1")
    Public househead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "2")
    Public businesshead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "3")
    Public capitalgainhead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "5")
    Public othersourceshead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "6")
    Public statichead As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1, "7")

End Module
