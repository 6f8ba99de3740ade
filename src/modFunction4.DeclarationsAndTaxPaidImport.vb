' Excel enumeration values, GST portal operation codes, file names, column indexes and validation
' patterns are defined here for use across the program, and several GST and main-form routines
' share the module. The GSTR-3B import walks a list of months, opens each month's GST sub-window
' and feeds that month's slice of a tax-paid string into subtables before saving and reopening the
' annual return. Other routines update a membership list and a PAN status in cells of the main
' grid, build a reconciliation type table from filter grids, and write export data or text to
' files. Several routines toggle the shared flags Avoidformloadforvarref, importall and
' frmfbt.mass_web_get_import around form operations.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System
Partial Module modFunction4

    ''' <summary>
    ''' These integers match the values of Excel's object-model enumerations (alignment, borders,
    ''' paper size, sorting, paste types and cell types), so Excel calls can pass them as plain
    ''' numbers.
    ''' </summary>
    Public Const xlRight As Integer = -4152
    Public Const xlCenter As Integer = -4108
    Public Const xlLeft As Integer = -4131
    Public Const xlValidateList As Byte = 3
    Public Const xlValidAlertStop As Byte = 1
    Public Const xlBetween As Byte = 1
    Public Const xlContinuous As Byte = 1
    Public Const xlPaperA4 As Byte = 9
    Public Const xlHAlignLeft As Integer = -4131
    Public Const xlVAlignCenter As Integer = -4108
    Public Const xlNormal As Integer = -4143
    Public Const xlMaximized As Integer = -4137
    Public Const xlDown As Integer = -4121
    Public Const xlThin As Byte = 2
    Public Const xlDouble As Integer = -4119
    Public Const xlThick As Byte = 4
    Public Const xlEdgeLeft As Byte = 7
    Public Const xlEdgeTop As Byte = 8
    Public Const xlEdgeRight As Byte = 10
    Public Const xlEdgeBottom As Byte = 9
    Public Const xlNone As Integer = -4142
    Public Const xlMinimized As Integer = -4140
    Public Const xlPart As Byte = 2
    Public Const xlHAlignCenter As Integer = -4108
    Public Const xlCellTypeLastCell As Byte = 11
    Public Const xlFormulas As Integer = -4123
    Public Const xlByRows As Byte = 1
    Public Const xlNext As Byte = 1
    Public Const xlByColumns As Byte = 2
    Public Const xlPrevious As Byte = 2
    Public Const xlHAlignRight As Integer = -4152
    Public Const xlPageBreakManual As Integer = -4135
    Public Const xlDiagonalDown As Byte = 5
    Public Const xlDiagonalUp As Byte = 6
    Public Const xlAutomatic As Integer = -4105
    Public Const xlInsideVertical As Byte = 11
    Public Const xlSheetHidden As Byte = 0
    Public Const xlSheetVeryHidden As Byte = 2
    Public Const xlLandscape As Byte = 2
    Public Const xlInsideHorizontal As Byte = 12
    Public Const xlToRight As Integer = -4161
    Public Const xlPaperLegal As Byte = 5
    Public Const xlPortrait As Byte = 1
    Public Const xlManual As Integer = -4135
    Public Const xlTop As Integer = -4160
    Public Const xlSheetVisible As Integer = -1
    Public Const xlGeneral As Byte = 1
    Public Const xlFormatFromLeftOrAbove As Byte = 0
    Public Const xlYellow As Integer = 65535
    Public Const xlPaleYellow As Integer = 10092543
    Public Const xlPalePink As Integer = 15855615
    Public Const xlSortOnValues As Byte = 0
    Public Const xlDescending As Byte = 2
    Public Const xlAscending As Byte = 1
    Public Const xlSortTextAsNumbers As Byte = 1
    Public Const xlGuess As Byte = 0
    Public Const xlTopToBottom As Byte = 1
    Public Const xlPinYin As Byte = 1
    Public Const xlCellTypeVisible As Byte = 12
    Public Const xlShiftUp As Integer = -4162
    Public Const xlPasteValues As Integer = -4163
    Public Const xlPasteFormats As Integer = -4122
    Public Const xlValidAlertWarning As Integer = 2
    Public Const xlFilterNoFill As Integer = 12
    Public Const xlCellTypeFormulas As Integer = -4123

    ''' <summary>
    ''' Each file name starts with a backslash so it can be appended directly to a folder path.
    ''' </summary>
    Public Const SurCodeFileName_FW As String = "\RegInfo.txt"
    Public Const SurCodeAutoRegFileName_FW As String = "\RegInfo_Register.txt"
    Public Const SurCodeGuideFileName As String = "\SurrenderCode.rtf"
    Public QRMP_visible_menuindex As String
    Public Const defaultskinclr As Integer = 2
    ''' <summary>
    ''' These are numeric operation codes; consumers compare against these values, so changing a
    ''' number changes which operation is selected.
    ''' </summary>
    Public Const gsp_get As Byte = 0
    Public Const gsp_save As Byte = 1
    Public Const gsp_get_returnstatus As Byte = 2
    Public Const gsp_get_summary As Byte = 3
    Public Const gsp_submit As Byte = 4
    Public Const gsp_file As Byte = 6
    Public Const gsp_regDSC As Byte = 7
    Public Const gsp_getallinvoice As Byte = 8
    Public Const Gsp_offset As Byte = 9
    Public Const gsp_get_summary_only As Byte = 10
    Public Const gsp_proceedtofile As Byte = 12

    Public formula_bfor_eval As String
    Public isgstr1_nireturn As Byte
    Public lstfbtleavestart As Byte
    Public jsdt As Dictionary(Of String, Integer)
    Public AvoidMainActv As Boolean

    Public Const Screen3X As Integer = 1024
    Public Const Screen3Y As Integer = 768

    Public avoid_list_event As Byte

    ''' <summary>
    ''' These are column indexes 0 to 4 of a backup list: checkbox, check value, description,
    ''' original path and backup path.
    ''' </summary>
    Public Const bkChkbox As Byte = 0
    Public Const bkChkVal As Byte = 1
    Public Const bkDescription As Byte = 2
    Public Const bkOrgPath As Byte = 3
    Public Const bkBackupPath As Byte = 4

    Public Const aadhaar_otp_option As Byte = 1
    Public Const everify_later_option As Byte = 2
    Public Const dsc_option As Byte = 3
    Public Const ITRV_option As Byte = 4

    Public Const jl_sep_str As String = "$%JL$%"

    Public Const InputvalidnFormula As String = "`D`"

    ''' <summary>
    ''' This is a VB Like pattern for five letters, four digits and one letter; TAN_pattern below
    ''' uses four letters, five digits and one letter.
    ''' </summary>
    Public Const PAN_pattern As String = "[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]"
    Public Const TAN_pattern As String = "[A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]"
    Public Const CapiCom_dll_File_Missing_repair As Byte = 70

    ''' <summary>
    ''' This is a .NET date format giving a two-digit day, an abbreviated month name and a
    ''' four-digit year, separated by hyphens.
    ''' </summary>
    Public Const FullDateFormat As String = "dd-MMM-yyyy"

    Public Const GSTR1_HSN_GRPSummary_FormulaResult As String = "`G`GSTR1_HSN_GRP`G`"

#Region "FBTR FORM RELATED "
    Public Sub import3btaxpaidtosubtable(ByVal ValStr As String, ByVal monthstr As String)
        On Error GoTo err1
        Dim bval As Boolean
        Dim getmonth As String, getrsyear As String
        Dim gdp As String, ri As Integer, mon As Integer
        Dim arrmth() As String, findgstrrow As Integer
        Dim mthi As Integer
        Dim sendvalStr As String
        Dim ret As Boolean
        Dim i As Integer
        Dim gstr_form As String


        arrmth = Split(monthstr, "%")
        Dim ubl As Integer
        ' VB's Split returns one empty element for an empty string, so ubl is forced to -1 to skip
        ' the month loop; the routine then goes straight to saving and reopening the annual
        ' return.
        If monthstr = "" Then ubl = -1 Else ubl = UBound(arrmth)
        For mthi = LBound(arrmth) To ubl
            getmonth = arrmth(mthi)
            mon = RetrunMonthNumber(getmonth)

            ' The import flag is raised while Avoidformloadforvarref is 1, then cleared once the
            ' month window has opened.
            Avoidformloadforvarref = 1
            frmfbt.mass_web_get_import = 1
            Avoidformloadforvarref = 0

            ret = OpenGST_SubWindow("GST_MONTH", CByte(mon), False)
            If ret = True Then
                Avoidformloadforvarref = 1
                frmfbt.mass_web_get_import = 0
                Avoidformloadforvarref = 0
                getrsyear = "GSTR3B"
                gstr_form = "GSTR3B"
                If IsFormLoaded("frmfbt", "") = True Then
                    findgstrrow = GETRowNum_Group(getrsyear, Nothing, "", Nothing)
                    ' This takes ValStr from its start through the last "month#" marker plus one
                    ' more character, searching case-insensitively. For month "Mar" found at
                    ' position 3, the length is 3+3+1=7, which covers the "#" at position 6 and
                    ' the next character.
                    sendvalStr = Mid(ValStr, 1, InStrRev(ValStr, Trim(getmonth) & "#", -1, CompareMethod.Text) + Len(Trim(getmonth)) + 1)
                    If mthi = ubl Then
                        ValStr = Replace(ValStr, sendvalStr, "")
                    Else
                        ValStr = Replace(ValStr, sendvalStr & "/", "")
                    End If
                    ' A plain removal follows the separator-aware one, so the slice is removed
                    ' from ValStr in either form.
                    ValStr = Replace(ValStr, sendvalStr, "")
                    ' Dropping the extra character leaves a slice that ends in "month#", and that
                    ' slice is what the importer receives.
                    sendvalStr = Mid(sendvalStr, 1, Len(sendvalStr) - 1)
                    ' importall stays 11 for the whole scan and is reset to 0 on every normal exit
                    ' path.
                    importall = 11
                    ' A fresh empty hidden grid with two columns serves as the import buffer for
                    ' this month.
                    frmmain.msfg_importedSWDAta = New winhidegrid
                    frmmain.msfg_importedSWDAta.Rows = 0
                    frmmain.msfg_importedSWDAta.Cols = 2
                    For ri = findgstrrow To frmfbt.msfg1.Rows - 1
                        gdp = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(ri, 27), "PARENTGRPID", 3)
                        ' Wrapping both sides in slashes matches only a whole group id, so
                        ' "GSTR3B" is not found inside a longer id.
                        If InStr(1, "/" & gdp & "/", "/" & gstr_form & "/", CompareMethod.Text) > 0 Then
                            i = return_part_value(gdp, gstr_form)
                            Dim findform As String
                            findform = Replace(gstr_form, "GSTR", "", 1, -1, CompareMethod.Text)
                            ' A row is imported only when its JSONSPL part i equals that of the
                            ' GSTR3B group row, which ties each row to the group's JSON section.
                            If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", ri, 27, "", "", "", 0, Nothing, ""), "JSONSPL", i)) = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", findgstrrow, 27, "", "", "", 0, Nothing, ""), "JSONSPL", i)) Then
                                ' getmonth and gdp are reused here to hold columns 17 and 8; an
                                ' empty column 17 skips the row.
                                getmonth = frmfbt.msfg1.TextMatrix(ri, 17)
                                gdp = frmfbt.msfg1.TextMatrix(ri, 8)
                                If getmonth <> "" Then
                                    ' The importer reads the current row through the grid
                                    ' selection and the global colsel and rowsel values, so these
                                    ' must be set before the call.
                                    frmfbt.msfg1.Row = ri
                                    frmfbt.msfg1.Col = 1
                                    colsel = frmfbt.msfg1.Col
                                    rowsel = frmfbt.msfg1.Row
                                    importGSTRSubtable_FromJson(gdp, False, findform, "", "", frmmain.msfg_importedSWDAta, False, False, Nothing, sendvalStr, "GST3BIMPORTTABLEFROMWEB", bval, "", False, False, False)
                                    ' When the importer returns True, the whole routine stops at
                                    ' once, without saving, without processing the remaining
                                    ' months and without reopening the annual return.
                                    If bval = True Then
                                        importall = 0
                                        frmmain.msfg_importedSWDAta = Nothing
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If ri >= frmfbt.msfg1.Rows - 1 Then Exit For
                    Next ri
                    importall = 0
                    frmmain.msfg_importedSWDAta = Nothing
                End If
            End If
        Next mthi
        ' The save runs only after every month has been processed.
        Call GSTSave()
        Avoidformloadforvarref = 1
        frmfbt.mass_web_get_import = 1
        Avoidformloadforvarref = 0
        OpenGST_SubWindow("GST_ANNUALRETURN", 0, False)
        frmfbt.mass_web_get_import = 0
        MsgWelrezo("1904", "", "", "")
        Exit Sub
' The handler resets only Avoidformloadforvarref; importall and mass_web_get_import keep whatever
' values they had when the error occurred.
err1:
        Avoidformloadforvarref = 0
        msglog(Err.Description & Space(10) & "import3btaxpaidtosubtable", False, True)
    End Sub


#End Region

    ''' <summary>
    ''' Cell (5,6) holds a comma list of FORM-number pairs, and this routine adds or updates the
    ''' pair for the FORMNAME and MEMNO arguments.
    ''' </summary>
    Public Sub savememshipno(ByVal cmdLine As String)
        On Error GoTo err1
        Dim fmtyp As String
        Dim memno As String
        Dim fillval As String
        Dim cString As String
        fmtyp = getArgColVal("FORMNAME", cmdLine)
        memno = getArgColVal("MEMNO", cmdLine)
        fillval = frmmain.msfg1.TextMatrix(5, 6)
        cString = Trim(UCase(fmtyp)) & "-" & memno


        If InStr(1, fillval, fmtyp & "-", CompareMethod.Text) > 0 Then
            If InStr(1, fillval, cString, CompareMethod.Text) = 0 Then
                ' The replacement assumes the number is six characters long. With "ABC-123456" and
                ' memno "654321", the prefix "ABC-" at position 1 gives Mid length 4+6=10, so the
                ' whole old pair becomes "ABC-654321".
                fillval = Replace(fillval, Mid(fillval, InStr(1, fillval, Trim(fmtyp) & "-", CompareMethod.Text), Len(Trim(fmtyp) & "-") + 6), cString)
            End If
        Else
            fillval = fillval & "," & cString
        End If

        ' When the cell was empty, appending produces a leading comma, which is removed here.
        If Mid(fillval, 1, 1) = "," Then
            fillval = Mid(fillval, 2)
        End If
        frmmain.msfg1.TextMatrix(5, 6) = fillval
        ' The form name is appended to column 23 on each call, whether or not it is already
        ' listed.
        frmmain.msfg1.TextMatrix(5, 23) = frmmain.msfg1.TextMatrix(5, 23) & "," & Trim(UCase(fmtyp))

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "savememshipno", False, True)
    End Sub

    ''' <summary>
    ''' This fills rows 1 to 5 of ReconType for filter ids 4, 5, 6, 7 and 13. Column 1 receives the
    ''' filter's combo text and column 2 a comma list of values; row 0 and column 0 stay unused, and
    ''' rows with any other id are ignored.
    ''' </summary>
    Public Sub InitReconTypeValuArr(ByRef ReconType(,) As String, ByRef MSFGFilter As AxwingridCAERPV1.Axwingrid, ByRef MsfgLstCond As AxwingridCAERPV1.Axwingrid, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef wgrd_recon_rules As winhidegrid)
        Dim tctcutl As Integer, tctccond As Integer, tctcval As Integer, tctccol As Integer, tctccutl As Integer
        Dim i As Integer, j As Integer, tctcfil As Integer, k As Integer, l As Integer, tctct As Integer
        Dim dynamindx As Byte, tctcexp As Integer
        On Error GoTo err1
        ' An empty filter grid is filled first, so the column lookups below work on loaded data.
        If MSFGFilter.Rows = 0 Then
            MsfgLstCond.Rows = 0
            ModFilter.GetfilterTextForCombo(Nothing, MSFGFilter, MsfgLstCond, "", msfg1, Nothing, Nothing)
        End If
        ' When a rules grid is supplied, the values come from its RESULTID and CUSTFILTERID
        ' columns, located by header row 2; otherwise they come from the condition grid.
        If Not wgrd_recon_rules Is Nothing Then
            dynamindx = 1
            With wgrd_recon_rules
                For k = 1 To .Cols - 1
                    If UCase(Trim(.TextMatrix(2, k))) = "RESULTID" Then
                        tctcexp = k
                    ElseIf UCase(Trim(.TextMatrix(2, k))) = "CUSTFILTERID" Then
                        tctcfil = k
                    End If
                Next k
            End With
        Else
            dynamindx = 0
        End If

        tctcutl = getcolnum("id", MSFGFilter, 0, "", False)
        tctccol = getcolnum("comboText", MSFGFilter, 0, "", False)

        If dynamindx = 0 Then
            tctccond = getcolnum("id", MsfgLstCond, 0, "", False)
            tctcval = getcolnum("ColumnName", MsfgLstCond, 0, "", False)
            tctct = getcolnum("condition", MsfgLstCond, 0, "", False)
            tctccutl = getcolnum("Value", MsfgLstCond, 0, "", False)
        End If
        ReDim ReconType(5, 2)
        For k = 1 To MSFGFilter.Rows - 1
            l = -1
            If Trim(MSFGFilter.TextMatrix(k, tctcutl)) = "4" Then
                l = 1
            ElseIf Trim(MSFGFilter.TextMatrix(k, tctcutl)) = "5" Then
                l = 2
            ElseIf Trim(MSFGFilter.TextMatrix(k, tctcutl)) = "6" Then
                l = 3
            ElseIf Trim(MSFGFilter.TextMatrix(k, tctcutl)) = "7" Then
                l = 4
            ElseIf Trim(MSFGFilter.TextMatrix(k, tctcutl)) = "13" Then
                l = 5
            End If
            If l <> -1 Then
                ReconType(l, 1) = MSFGFilter.TextMatrix(k, tctccol)
                If dynamindx = 1 Then
                    With wgrd_recon_rules
                        ReconType(l, 2) = ","
                        ' Rules are read from row 5 through the second-to-last row. Each cell is
                        ' split on "|" and parts 0 and 1 are paired, so filter "4|6" with result
                        ' "A|B" gives filter 4 "A" and filter 6 "B". A cell without "|" raises an
                        ' index error, which ends the routine in the handler.
                        For i = 5 To .Rows - 2
                            For j = 0 To 2 - 1
                                If Trim(Split(.TextMatrix(i, tctcfil), "|")(j)) = Trim(MSFGFilter.TextMatrix(k, tctcutl)) Then
                                    ' The list is kept comma-wrapped during the build, so the
                                    ' duplicate check matches whole values only.
                                    If InStr(1, "," & ReconType(l, 2) & ",", "," & Trim(Split(.TextMatrix(i, tctcexp), "|")(j)) & ",", CompareMethod.Text) = 0 Then
                                        ReconType(l, 2) = ReconType(l, 2) & Trim(Split(.TextMatrix(i, tctcexp), "|")(j)) & ","
                                    End If
                                End If
                            Next j
                        Next i
                        ' The leading comma from the seed and any trailing comma are stripped.
                        ReconType(l, 2) = Mid(ReconType(l, 2), 2)
                        If Right(ReconType(l, 2), 1) = "," Then
                            ReconType(l, 2) = Mid(ReconType(l, 2), 1, Len(ReconType(l, 2)) - 1)
                        End If
                    End With
                Else
                    ReconType(l, 2) = ""
                    For i = 1 To MsfgLstCond.Rows - 1
                        If Trim(MsfgLstCond.TextMatrix(i, tctccond)) = Trim(MSFGFilter.TextMatrix(k, tctcutl)) Then
                            ' Only conditions on that column code using EQUALS contribute their
                            ' Value.
                            If UCase(Trim(MsfgLstCond.TextMatrix(i, tctcval))) = "$%C$%6$%C$%" Then
                                If UCase(Trim(MsfgLstCond.TextMatrix(i, tctct))) = "EQUALS" Then
                                    ReconType(l, 2) = ReconType(l, 2) & Trim(MsfgLstCond.TextMatrix(i, tctccutl)) & ","
                                End If
                            End If
                        Else
                            ' Once values have been found, the first row with a different id ends
                            ' the scan, which relies on each id's rows being contiguous.
                            If ReconType(l, 2) <> "" Then
                                Exit For
                            End If
                        End If
                    Next i
                    If Right(ReconType(l, 2), 1) = "," Then
                        ReconType(l, 2) = Mid(ReconType(l, 2), 1, Len(ReconType(l, 2)) - 1)
                    End If
                End If
            End If
        Next k

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "InitReconTypeValuArr", False, True)
    End Sub


    ''' <summary>
    ''' The log starts with a context line, followed by export_data written from index 1 in both
    ''' dimensions, tab-separated with one line per row. Each call overwrites the file in
    ''' CurUserAPPpath.
    ''' </summary>
    Sub reportinexcelErrLog(export_data As Object, MainExcelPrint As String, bForPrintMoreCol As String, StrXLInfo As String, strErr As String)

        On Error GoTo err1
        Dim fso As New Scripting.FileSystemObject
        Dim objTxtStream As Scripting.TextStream
        Dim i, j As Integer
        Dim mstr As String
        mstr = "MainPrint:" & MainExcelPrint & ",MoreCol:" & bForPrintMoreCol & StrXLInfo & ",path:" & curdir1 & ",ErrorPC:" & pcname() & ",ErrorUser:" & Get_PC_UserName() & vbCrLf
        For i = 1 To UBound(export_data, 1)
            For j = 1 To UBound(export_data, 2)
                mstr = mstr & export_data(i, j) & vbTab
            Next
            mstr = mstr & vbCrLf
        Next
        ' The second argument True overwrites an existing file, and the third argument False
        ' writes ASCII text.
        objTxtStream = fso.CreateTextFile(CurUserAPPpath & "\reportinexcelErrLog.txt", True, False)
        objTxtStream.Write(mstr)
        objTxtStream.Close()
        fso = Nothing
        Exit Sub
err1:
        fso = Nothing
        msglog(Err.Description & Space(10) & "reportinexcelErrLog", False, True)
    End Sub
    Public Sub WriteContentToFile(ByVal filePath As String, ByVal filecontent As String)
        On Error GoTo err1
        Dim vint As Integer
        vint = FreeFile()
        ' Output mode creates or truncates the file, and PrintLine adds a line break after the
        ' content.
        FileOpen(vint, filePath, OpenMode.Output, OpenAccess.Write, OpenShare.[Shared])
        With vint
            PrintLine(vint, filecontent)
        End With
        FileClose(vint)
        ' Zeroing vint after a successful close keeps the handler from closing the file a second
        ' time.
        vint = 0
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "WriteContentToFile", False, True)
        If vint <> 0 Then FileClose(vint)
    End Sub

    ''' <summary>
    ''' Any case or spacing of "VALID" stores "valid PAN" under PANNAME in cell (5,4) of the main
    ''' grid; any other value stores "Invalid PAN" and calls setflags_forfile_edit(False). Both
    ''' paths then show the PAN image for the name in txtname(6).
    ''' </summary>
    Public Sub pan_validated_in_chrome(ByRef fullname As String)
        On Error GoTo err1
        Dim actualsavepan As String
        actualsavepan = ""
        If UCase(Trim(fullname)) = "VALID" Then
            AddToArgCol("PANNAME", "valid PAN", frmmain.msfg1, 5, 4, False)
            MsgWelrezo("1823", "", "", "")
        Else
            AddToArgCol("PANNAME", "Invalid PAN", frmmain.msfg1, 5, 4, False)
            setflags_forfile_edit(False)
            MsgWelrezo("515", "", "", "")
        End If
        PANimageshow("MAIN", Trim(frmmain.txtname(6).Text))

        Exit Sub
err1:
        Avoidformloadforvarref = 0
        msglog(Err.Description & Space(10) & "pan_validated_in_chrome", False, True)
    End Sub

End Module
