' Builds an Excel report of GST taxpayers whose latest return filing looks overdue, for the one
' financial year that the date checks let through. Client rows are read from the current-year MIS
' table and then from the prior-year one. For each taxpayer type, the applicable forms are looked
' up in an Efiling table to find the latest filed period, its filing date and whether returns are
' monthly, quarterly or annual. The gap between that period and the current period puts each form
' into one of three categories, which fill three grid controls loaded at run time. Those grids are
' copied into three worksheets of a workbook made from a template, and once loaded they are
' unloaded through UnloadInterGrids on the normal, early and error exits.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Scripting
Partial Module modFunction3
    ''' <summary>
    ''' Takes no arguments and returns nothing; its output is the visible Excel workbook or a
    ''' MsgWelrezo message, and it relies on the shared ConCommonMIS connection and frmmain's
    ''' MsfgInter control array.
    ''' </summary>
    Public Sub GenerateReportinXl_GST()

        ' Any runtime error jumps to ER, whether from a query, a grid call or Excel automation; ER
        ' logs it, closes the three recordsets and unloads the grids recorded so far in tmpstr.
        On Error GoTo ER
        Dim h1 As Boolean
        Dim tempfileno As Integer
        Dim GstTable As Boolean
        Dim TCSTable As Boolean
        Dim applicableForms() As String
        Dim LbForms As Integer
        Dim tmpArr() As String = Nothing
        ' -2 marks tmpLbForms as never set: the IIf in the fallback lookup then uses the bound of
        ' tmpArr instead.
        Dim tmpLbForms As Integer = -2
        Dim isAyMonth As Boolean
        ' filingMonth stays -1 until a filed period is ranked, and -1 keeps the prior-year label
        ' off maxperiod further down.
        Dim filingMonth As Integer = -1
        Dim popPeriod As Integer
        Dim popCategory As Byte
        Dim filingDate As String = ""
        Dim filePath1 As String = ""
        Dim filePath2 As String = ""
        Dim filePath3 As String = ""
        Dim filepath As String
        Dim applicform As String
        Dim case1 As Byte
        Dim formname As String = ""
        Dim returnperiod As String = ""
        Dim formvalue As String
        Dim xlapp As Object = Nothing

        Dim w As Integer
        Dim fx As New Scripting.FileSystemObject

        Dim k As Integer
        Dim strsql As String
        Dim strfilename As String
        Dim Grid3, grid4, Grid1 As AxwingridCAERPV1.Axwingrid
        Dim tempIndex As Integer
        Dim tempIndex1 As Integer
        Dim tmpstr As String, maxperiod As String = ""
        Dim ConCommon1, conCommon2, ConCommon3 As ADODB.Recordset
        Dim setupdate As String
        Dim popflag As Boolean
        Dim momentDateString As String = ""
        Dim objname As Object
        Dim objname1 As Object = Nothing
        Dim tmpIndex As Integer
        Dim FYString As String
        Dim tabname As String

        setupdate = get_setupdate()
        'Checking setupdate is activated or not.
        If (setupdate <> "") Then
            ' When a set-up date is stored and parses as a date, the report is refused until that
            ' date arrives; a set-up date next week makes today earlier, so message 1866 is shown
            ' and nothing is loaded.
            If CommonObj.is_date_fromDLL(setupdate) = True Then
                ' Both sides are formatted to DD-MMM-YYYY and converted back with CDate, so whole
                ' dates in one format are compared.
                If CDate(VB6.Format(Today, "DD-MMM-YYYY")) < CDate(VB6.Format(Trim(setupdate), "DD-MMM-YYYY")) Then
                    MsgWelrezo("1866", "", "", "")
                    Exit Sub
                End If
            End If
        End If

        'Function to extract FY string
        If Month(Today) > 4 Then
            ' The year label switches after April: May 2023 gives "2023-2024", and January to
            ' April 2024 reach the Else branch and also give "2023-2024". In this nine-character
            ' layout, Mid(1,4) is the start year, Mid(3,2) and Mid(8,2) the short years, and
            ' Mid(4,1) and Mid(9,1) their last digits.
            FYString = Year(Today) & "-" & Year(Today) + 1
        Else
            FYString = Year(Today) - 1 & "-" & Year(Today)
        End If

        'checking FY is active or not
        If Val(Mid(FYString, 1, 4)) > Val(Mid("2023-2024", 1, 4)) Then
            ' Only a start year equal to 2023 passes these checks. A later year is reported with
            ' message 1861 and an earlier one with 1866, each ending the sub before any grid is
            ' loaded; "2024-2025" would be shown as "2024-25".
            MsgWelrezo("1861", "FY", Mid(FYString, 1, 4) & "-" & Mid(FYString, 8, 2), "")
            Exit Sub
        ElseIf Val(Mid(FYString, 1, 4)) < Val(Mid("2023-2024", 1, 4)) Then
            MsgWelrezo("1866", "", "", "")
            Exit Sub
        End If

        'Function to extract latest filing month
        If Month(Today) = 4 And Val(Mid(FYString, 1, 4)) = Val(Mid("2023-2024", 1, 4)) Then
            ' popPeriod is the reference point that the filing gaps below are measured from. The
            ' current month's rank is offset by TokenSessionId, the same offset later added to
            ' current-year filing months, so popPeriod and filingMonth share one scale. In April
            ' of the 2023-2024 year it is fixed at 25 instead.
            popPeriod = 25
        Else
            popPeriod = Gstgetmonthpriority(MonthName(Month(Today), False)) + TokenSessionId
        End If

        'initialize winGrid Variables
        tmpIndex = My.Forms.frmmain.MsfgInter.UBound() + 1
        ' Each report grid is a new element of MsfgInter, loaded at the next free index and
        ' renamed through getArrayGridname. Its index is added to tmpstr so UnloadInterGrids can
        ' remove exactly these grids; if UBound is 4, the grids get 5, 6 and 7 and tmpstr becomes
        ' "5,6,7".
        My.Forms.frmmain.MsfgInter.Load(tmpIndex)
        My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name = getArrayGridname(My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name, tmpIndex)
        ' Grid3 collects category 3 rows and ends up on worksheet 1; it starts with no rows and
        ' five columns, and rows are appended one at a time.
        Grid3 = My.Forms.frmmain.MsfgInter.Item(tmpIndex)
        Grid3.Rows = 0
        Grid3.Cols = 5

        tmpstr = tmpIndex

        tmpIndex = My.Forms.frmmain.MsfgInter.UBound() + 1
        My.Forms.frmmain.MsfgInter.Load(tmpIndex)
        My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name = getArrayGridname(My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name, tmpIndex)
        ' grid4 collects every categorised form and ends up on worksheet 2.
        grid4 = My.Forms.frmmain.MsfgInter.Item(tmpIndex)
        grid4.Rows = 0
        grid4.Cols = 5

        tmpstr = tmpstr & "," & tmpIndex

        tmpIndex = My.Forms.frmmain.MsfgInter.UBound() + 1
        My.Forms.frmmain.MsfgInter.Load(tmpIndex)
        My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name = getArrayGridname(My.Forms.frmmain.MsfgInter.Item(tmpIndex).Name, tmpIndex)
        ' Grid1 collects category 2 rows and ends up on worksheet 3.
        Grid1 = My.Forms.frmmain.MsfgInter.Item(tmpIndex)
        Grid1.Rows = 0
        Grid1.Cols = 5
        tmpstr = tmpstr & "," & tmpIndex

        ' ConCommon1 reads Efiling rows for one GSTIN and form, conCommon2 walks the MIS client
        ' list, and ConCommon3 checks whether a prior-year GSTIN also appears in the current year.
        ConCommon1 = New Recordset
        conCommon2 = New Recordset
        ConCommon3 = New Recordset

        Dim tabname1 As String = ""

        ' For "2023-2024" the three names checked are MIS34, Efiling2324 and Efiling2223;
        ' Mid(FYString,3,2) - 1 turns "23" into 22 numerically under Option Strict Off.
        tabname = "MIS" & Mid(FYString, 4, 1) & Mid(FYString, 9, 1)
        h1 = CheckTableExist(ConCommonMIS, tabname, 0)

        tabname = "Efiling" & Mid(FYString, 3, 2) & Mid(FYString, 8, 2)
        GstTable = CheckTableExist(ConCommonMIS, tabname, 0)

        tabname = "Efiling" & Mid(FYString, 3, 2) - 1 & Mid(FYString, 3, 2)
        TCSTable = CheckTableExist(ConCommonMIS, tabname, 0)

        ' The MIS table is required, while one Efiling table is enough. Without them the sub stops
        ' with message 1839, the same one shown when there is nothing to report.
        If h1 = False Or (GstTable = False And TCSTable = False) Then
            MsgWelrezo("1839", "AY", Mid(FYString, 1, 4) & "-" & Mid(FYString, 8, 2), "")
            UnloadInterGrids(tmpstr)
            Exit Sub
        Else
            ' tabname1 names whichever Efiling table is missing: the current-year one if GstTable
            ' is False, otherwise the prior-year one if TCSTable is False.
            If GstTable = False Then
                tabname1 = "Efiling" & Mid(FYString, 3, 2) & Mid(FYString, 8, 2)
            Else
                If TCSTable = False Then
                    tabname1 = "Efiling" & Mid(FYString, 3, 2) - 1 & Mid(FYString, 3, 2)
                End If
            End If

            If GstTable = False Or TCSTable = False Then
                ' The missing table is created through createFilesForEfilingProcessingStatusCheck.
                ' The shared ConCommonMIS connection is then closed and reopened before any lookup
                ' runs on it.
                createFilesForEfilingProcessingStatusCheck(Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString, "efilingGST", tabname1, "")
                ConCommonMIS.Close()
                ConCommonMIS.Open()
                ' The creation is logged only when bit 1 of DatabaseType is clear.
                If Not ((DatabaseType And 1) = 1) Then
                    SaveMisUpdationINUpdationLog(tabname1, "", "CreateEfilingTable", "", False, False)
                End If
            End If

            ' Pass 1 reads the current-year MIS table and pass 2 the prior-year one, reusing
            ' conCommon2 after closing it.
            For k = 1 To 2
                If k = 1 Then
                    strsql = "Select * from MIS" & Mid(FYString, 4, 1) & Mid(FYString, 9, 1)
                    conCommon2.Open(strsql, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                ElseIf k = 2 Then
                    If conCommon2.State = 1 Then conCommon2.Close()
                    ' For "2023-2024" this builds MIS23, since "3" - 1 and "4" - 1 evaluate to 2
                    ' and 3.
                    strsql = "Select * from MIS" & Mid(FYString, 4, 1) - 1 & Mid(FYString, 9, 1) - 1
                    conCommon2.Open(strsql, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                End If

                ' EOF and BOF both False means at least one row, so an empty MIS table skips the
                ' pass.
                If conCommon2.EOF = False And conCommon2.BOF = False Then
                    conCommon2.MoveFirst()
                    Do While conCommon2.EOF = False
                        ' Rows whose GSTIN is null or blank add nothing.
                        If IsDBNull(conCommon2.Fields("GSTIN").Value) = False Then
                            If Trim(conCommon2.Fields("GSTIN").Value) <> "" Then
                                popflag = True
                                ' In pass 2, a GSTIN that also exists in the current-year table is
                                ' dropped, so a taxpayer listed in both years is reported once,
                                ' from pass 1.
                                If k = 2 Then
                                    If ConCommon3.State = 1 Then ConCommon3.Close()
                                    ' Single quotes in the GSTIN are doubled so the value stays
                                    ' one SQL string literal; A'B becomes A''B.
                                    strsql = "Select * from MIS" & Mid(FYString, 4, 1) & Mid(FYString, 9, 1) & " where [GSTIN] = '" & Replace(conCommon2.Fields("GSTIN").Value, "'", "''") & "'"
                                    ConCommon3.Open(strsql, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                                    If ConCommon3.EOF = False And ConCommon3.BOF = False Then
                                        popflag = False
                                    End If
                                End If
                                If popflag = True Then
                                    applicform = ""
                                    ' Taxpayer_type is the key that getArgColVal looks up in a
                                    ' global constant. A null or empty type means no forms apply
                                    ' and the row produces nothing.
                                    If IsDBNull(conCommon2.Fields("Taxpayer_type").Value) = False Then
                                        applicform = conCommon2.Fields("Taxpayer_type").Value
                                    End If
                                    If applicform <> "" Then

                                        ' formvalue is a comma-separated form list for the
                                        ' taxpayer type. When it is empty, LbForms is forced to -1
                                        ' so the form loop runs zero times, because Split of an
                                        ' empty string still returns one empty element.
                                        If Val(Mid(FYString, 1, 4)) < 2019 Then
                                            formvalue = getArgColVal(applicform, GetGlobalConstantValue("GST_ApplicableForms_below2019", ""))
                                            applicableForms = Split(formvalue, ",")
                                            If formvalue = "" Then
                                                LbForms = -1
                                            Else
                                                LbForms = UBound(applicableForms)
                                            End If
                                        Else
                                            formvalue = getArgColVal(applicform, GetGlobalConstantValue("GST_ApplicableForms_from2019", ""))
                                            applicableForms = Split(formvalue, ",")
                                            If formvalue = "" Then
                                                LbForms = -1
                                            Else
                                                LbForms = UBound(applicableForms)
                                            End If
                                        End If

                                        ' The prior year's form list goes into tmpArr only when
                                        ' the taxpayer type text occurs in the constant
                                        ' (case-insensitive InStr). isAyMonth records that tmpArr
                                        ' was filled, so the fallback lookup may use it.
                                        If Val(Mid(FYString, 1, 4)) - 1 < 2019 Then
                                            If InStr(1, GetGlobalConstantValue("GST_ApplicableForms_below2019", ""), applicform, vbTextCompare) > 0 Then
                                                formvalue = getArgColVal(applicform, GetGlobalConstantValue("GST_ApplicableForms_below2019", ""))
                                                tmpArr = Split(formvalue, ",")
                                                If formvalue = "" Then
                                                    tmpLbForms = -1
                                                Else
                                                    tmpLbForms = UBound(applicableForms)
                                                End If
                                                isAyMonth = True
                                            End If

                                        Else
                                            If InStr(1, GetGlobalConstantValue("GST_ApplicableForms_from2019", ""), applicform, vbTextCompare) > 0 Then
                                                formvalue = getArgColVal(applicform, GetGlobalConstantValue("GST_ApplicableForms_from2019", ""))
                                                tmpArr = Split(formvalue, ",")
                                                If formvalue = "" Then
                                                    tmpLbForms = -1
                                                Else
                                                    tmpLbForms = UBound(applicableForms)
                                                End If
                                                isAyMonth = True
                                            End If
                                        End If

                                        ' Each applicable form is handled on its own; blank
                                        ' entries left by doubled commas are skipped, and the
                                        ' per-form state is cleared at the bottom of the loop.
                                        For w = LBound(applicableForms) To LbForms
                                            If Trim(applicableForms(w)) <> "" Then
                                                If ConCommon1.State = 1 Then ConCommon1.Close()
                                                ' The current-year Efiling table is checked first
                                                ' for filings of this form; a hit sets case1 to 1.
                                                strsql = "Select * from Efiling" & Mid(FYString, 3, 2) & Mid(FYString, 8, 2) & " where [GSTIN] = '" & Replace(conCommon2.Fields("GSTIN").Value, "'", "''") & "' and [Form_name] = '" & Replace(applicableForms(w), "'", "''") & "'"
                                                ConCommon1.Open(strsql, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

                                                If ConCommon1.EOF = False And ConCommon1.BOF = False Then
                                                    case1 = 1
                                                    formname = applicableForms(w)
                                                Else
                                                    ' With no current-year filing, the form at the same
                                                    ' position w in tmpArr is looked up in the
                                                    ' prior-year table, and a hit sets case1 to 2. If
                                                    ' neither lookup matches, case1 stays 0 and the form
                                                    ' adds no row.
                                                    If Val(Mid(FYString, 1, 4)) > 2017 Then
                                                        If ConCommon1.State = 1 Then ConCommon1.Close()
                                                        If isAyMonth = True Then
                                                            ' The fallback needs a non-empty prior-year list:
                                                            ' tmpLbForms is used when it has been set, otherwise
                                                            ' the bound of tmpArr.
                                                            If IIf(tmpLbForms <> -2, tmpLbForms, UBound(tmpArr)) <> -1 Then
                                                                If Trim(tmpArr(w)) <> "" Then
                                                                    formname = Trim(tmpArr(w))
                                                                    strsql = "Select * from Efiling" & Mid(FYString, 3, 2) - 1 & Mid(FYString, 3, 2) & " where [GSTIN] = '" & Replace(conCommon2.Fields("GSTIN").Value, "'", "''") & "' and [Form_name] = '" & Replace(formname, "'", "''") & "'"
                                                                    ConCommon1.Open(strsql, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                                                                    If ConCommon1.EOF = False And ConCommon1.BOF = False Then
                                                                        case1 = 2
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                If case1 = 1 Or case1 = 2 Then

                                                    ' Scans every filing row for this GSTIN and form to
                                                    ' find the latest period. Gstgetmonthpriority ranks
                                                    ' Month values, and the row with the highest rank
                                                    ' (ties go to the later row) supplies maxperiod,
                                                    ' filingMonth, filingDate and returnperiod. The
                                                    ' first row seeds maxperiod and then passes the >=
                                                    ' test against itself.
                                                    If ConCommon1.State = 1 Then ConCommon1.MoveFirst()
                                                    Do While ConCommon1.EOF = False
                                                        If IsDBNull(ConCommon1.Fields("Month").Value) = False Then
                                                            If Trim(ConCommon1.Fields("Month").Value) <> "" Then
                                                                If Trim(maxperiod) = "" Then
                                                                    maxperiod = ConCommon1.Fields("Month").Value
                                                                End If
                                                                ' While maxperiod holds ANNUAL, no ranking is done;
                                                                ' later rows only overwrite filingDate and
                                                                ' returnperiod, and filingMonth keeps its last
                                                                ' value.
                                                                If UCase(Trim(maxperiod)) <> "ANNUAL" Then
                                                                    If Gstgetmonthpriority(ConCommon1.Fields("Month").Value) >= Gstgetmonthpriority(maxperiod) Then
                                                                        maxperiod = ConCommon1.Fields("Month").Value
                                                                        filingMonth = Gstgetmonthpriority(maxperiod)
                                                                        ' Only current-year filings (case1 = 1) are shifted
                                                                        ' by TokenSessionId, matching the offset in
                                                                        ' popPeriod; prior-year filings keep their plain
                                                                        ' rank.
                                                                        If case1 = 1 Then
                                                                            filingMonth = filingMonth + TokenSessionId
                                                                        End If

                                                                        If IsDBNull(ConCommon1.Fields("filingDate").Value) = False Then
                                                                            filingDate = ConCommon1.Fields("filingDate").Value
                                                                        End If
                                                                        If IsDBNull(ConCommon1.Fields("returnperiod").Value) = False Then
                                                                            returnperiod = ConCommon1.Fields("returnperiod").Value
                                                                        End If

                                                                    End If
                                                                Else
                                                                    If IsDBNull(ConCommon1.Fields("filingDate").Value) = False Then
                                                                        filingDate = ConCommon1.Fields("filingDate").Value
                                                                    End If
                                                                    If IsDBNull(ConCommon1.Fields("returnperiod").Value) = False Then
                                                                        returnperiod = ConCommon1.Fields("returnperiod").Value
                                                                    End If

                                                                End If
                                                            End If
                                                        End If
                                                        ConCommon1.MoveNext()
                                                    Loop

                                                    ' For a monthly return the next due period is one
                                                    ' rank after the last filed one. A gap of 0 or 1 is
                                                    ' category 1, exactly 2 is category 2 and anything
                                                    ' larger is category 3; popPeriod 25 with
                                                    ' filingMonth 22 gives a gap of 3, so category 3.
                                                    If UCase(returnperiod) = "MONTHLY" Then
                                                        momentDateString = Gstgetmonthnamefrompriority(filingMonth + 1)
                                                        ' A filingMonth below TokenSessionId gets the
                                                        ' prior-year label in proper case, such as "... of
                                                        ' FY 2022-2023" when FYString is "2023-2024".
                                                        If filingMonth < TokenSessionId Then
                                                            momentDateString = StrConv(momentDateString, VbStrConv.ProperCase) & " of FY " & Val(Mid(FYString, 1, 4) - 1) & "-" & Val(Mid(FYString, 1, 4))
                                                        End If
                                                        If popPeriod - filingMonth = 1 Or popPeriod - filingMonth = 0 Then
                                                            popCategory = 1
                                                        Else
                                                            If (popPeriod - filingMonth) = 2 Then
                                                                popCategory = 2
                                                            Else
                                                                popCategory = 3
                                                            End If
                                                        End If
                                                    ElseIf UCase(returnperiod) = "QUARTERLY" Then
                                                        ' For a quarterly return the next due period is
                                                        ' three ranks on. A gap up to 3 is category 1, 4 to
                                                        ' 6 is category 2 and beyond 6 is category 3;
                                                        ' popPeriod 25 with filingMonth 20 gives 5, so
                                                        ' category 2.
                                                        momentDateString = Gstgetmonthnamefrompriority(filingMonth + 3)
                                                        If filingMonth < TokenStatistics Then
                                                            momentDateString = StrConv(momentDateString, VbStrConv.ProperCase) & " of FY " & Val(Mid(FYString, 1, 4) - 1) & "-" & Val(Mid(FYString, 1, 4))
                                                        End If
                                                        If popPeriod - filingMonth <= 3 Then
                                                            popCategory = 1
                                                        ElseIf popPeriod - filingMonth <= 6 And popPeriod - filingMonth >= 4 Then
                                                            popCategory = 2
                                                        Else
                                                            popCategory = 3
                                                        End If
                                                    ElseIf UCase(returnperiod) = "ANNUAL" Then
                                                        ' Annual returns are always category 1. Any other
                                                        ' returnperiod leaves popCategory at 0, so the form
                                                        ' is added to no grid.
                                                        popCategory = 1
                                                    End If

                                                    ' The last filed period gets the same prior-year
                                                    ' label when a period was ranked and filingMonth is
                                                    ' at most TokenSessionId.
                                                    If filingMonth <> -1 And filingMonth <= TokenSessionId Then
                                                        maxperiod = StrConv(maxperiod, VbStrConv.ProperCase) & " of FY " & Val(Mid(FYString, 1, 4) - 1) & "-" & Val(Mid(FYString, 1, 4))
                                                    End If

                                                    ' The three MIS path columns are combined by
                                                    ' GST_Filepath_from_MIS. They are cleared straight
                                                    ' after because a null column leaves its variable
                                                    ' unassigned, and an earlier taxpayer's parts would
                                                    ' otherwise be reused.
                                                    If IsDBNull(conCommon2.Fields("filepath1").Value) = False Then
                                                        filePath1 = conCommon2.Fields("filepath1").Value
                                                    End If
                                                    If IsDBNull(conCommon2.Fields("filepath2").Value) = False Then
                                                        filePath2 = conCommon2.Fields("filepath2").Value
                                                    End If
                                                    If IsDBNull(conCommon2.Fields("filepath3").Value) = False Then
                                                        filePath3 = conCommon2.Fields("filepath3").Value
                                                    End If
                                                    filepath = GST_Filepath_from_MIS(filePath1, filePath2, filePath3)
                                                    filePath1 = ""
                                                    filePath2 = ""
                                                    filePath3 = ""
                                                    If popCategory = 1 Or popCategory = 2 Or popCategory = 3 Then

                                                        ' grid4 row: proper-cased legal name, GSTIN, form
                                                        ' name with "GSTR" removed (GSTR3B becomes 3B), last
                                                        ' period and filing date as DD-MMM-YYYY.
                                                        grid4.Rows = grid4.Rows + 1
                                                        grid4.set_TextMatrix(grid4.Rows - 1, 0, StrConv(conCommon2.Fields("Legal_name").Value, VbStrConv.ProperCase))
                                                        grid4.set_TextMatrix(grid4.Rows - 1, 1, conCommon2.Fields("GSTIN").Value)
                                                        grid4.set_TextMatrix(grid4.Rows - 1, 2, Replace(formname, "GSTR", ""))
                                                        grid4.set_TextMatrix(grid4.Rows - 1, 3, maxperiod)
                                                        grid4.set_TextMatrix(grid4.Rows - 1, 4, VB6.Format(filingDate, "DD-MMM-YYYY"))

                                                        ' Category 2 rows also go to Grid1 and category 3
                                                        ' rows to Grid3. These rows hold the next due period
                                                        ' and the file path instead of the last period and
                                                        ' date, with GSTIN in the last column.
                                                        If popCategory = 2 Or popCategory = 3 Then

                                                            If popCategory = 2 Then
                                                                Grid1.Rows = Grid1.Rows + 1
                                                                Grid1.set_TextMatrix(Grid1.Rows - 1, 0, StrConv(conCommon2.Fields("Legal_name").Value, VbStrConv.ProperCase))
                                                                Grid1.set_TextMatrix(Grid1.Rows - 1, 1, Replace(formname, "GSTR", ""))
                                                                Grid1.set_TextMatrix(Grid1.Rows - 1, 2, momentDateString)
                                                                Grid1.set_TextMatrix(Grid1.Rows - 1, 3, filepath)
                                                                Grid1.set_TextMatrix(Grid1.Rows - 1, 4, conCommon2.Fields("GSTIN").Value)
                                                            ElseIf popCategory = 3 Then

                                                                Grid3.Rows = Grid3.Rows + 1
                                                                Grid3.set_TextMatrix(Grid3.Rows - 1, 0, StrConv(conCommon2.Fields("Legal_name").Value, VbStrConv.ProperCase))
                                                                Grid3.set_TextMatrix(Grid3.Rows - 1, 1, Replace(formname, "GSTR", ""))
                                                                Grid3.set_TextMatrix(Grid3.Rows - 1, 2, momentDateString)
                                                                Grid3.set_TextMatrix(Grid3.Rows - 1, 3, filepath)
                                                                Grid3.set_TextMatrix(Grid3.Rows - 1, 4, conCommon2.Fields("GSTIN").Value)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' Per-form values are reset after every form,
                                            ' including skipped ones. case1 and popCategory are
                                            ' only set on a match, and maxperiod must be empty for
                                            ' the seeding test, so stale values would otherwise
                                            ' carry into the next form.
                                            momentDateString = ""
                                            maxperiod = ""
                                            filingDate = ""
                                            popCategory = 0
                                            filepath = ""
                                            case1 = 0
                                            returnperiod = ""
                                            filingMonth = -1
                                            formname = ""
                                        Next

                                    End If
                                End If
                            End If
                        End If
                        ' Per-taxpayer reset: clearing isAyMonth and erasing both arrays stops the
                        ' next MIS row from using this row's prior-year list.
                        isAyMonth = False

                        Erase applicableForms, tmpArr

                        conCommon2.MoveNext()
                    Loop
                End If
            Next

            ' The recordsets are closed only when open (State = 1); ConCommon3 goes through
            ' close_recordsetcommon.
            If ConCommon1.State = 1 Then ConCommon1.Close()
            If conCommon2.State = 1 Then conCommon2.Close()
            close_recordsetcommon(ConCommon3, 0, 0, True)
            ConCommon1 = Nothing
            conCommon2 = Nothing
        End If

        ' Excel is started only when at least one grid has rows; otherwise message 1839 reports
        ' that there is nothing for the year.
        If grid4.Rows > 0 Or Grid3.Rows > 0 Or Grid1.Rows > 0 Then

            'Checking report format file for existing or not
            strfilename = curdir1 & "\docs\" & "GST not filed report.xlt"

            ' Without the template in the docs folder under curdir1, the problem is logged and the
            ' grids are unloaded before leaving, and no Excel instance is created.
            If fx.FileExists(strfilename) = False Then
                msglog("GenerateReportinXl Report Excel Template Not Found - FileName: " & strfilename, False, True)
                fx = Nothing
                UnloadInterGrids(tmpstr)
                Exit Sub
            End If

            CreateExcelappObject(xlapp)
            ' The workbook title carries the short years, e.g. "GST e-Return not filed
            ' cases_23-24"; objname1 is then pointed at the first workbook of this Excel instance.
            AddExcelWorkBook(strfilename, xlapp, objname1, "GST e-Return not filed cases_" & Mid(FYString, 3, 2) & "-" & Mid(FYString, 8, 2), "", False)
            objname1 = xlapp.Workbooks(1)

            ' Each grid is copied into a 2-D string array of the same shape and written in one
            ' Range assignment starting at row 3, column 1, leaving the template's top two rows
            ' untouched. A grid of 4 rows by 5 columns fills Cells(3,1) to Cells(6,5).
            If Grid3.Rows > 0 Then
                objname = objname1.Worksheets(1)
                ' Each temppararr is declared inside its own If block, so the three arrays are
                ' separate locals sized to their grid.
                Dim temppararr(Grid3.Rows - 1, Grid3.Cols - 1) As String
                For tempIndex = 0 To Grid3.Rows - 1
                    For tempIndex1 = 0 To Grid3.Cols - 1
                        temppararr(tempIndex, tempIndex1) = Grid3.get_TextMatrix(tempIndex, tempIndex1)
                    Next
                Next
                objname.Range(objname.Cells(3, 1), objname.Cells(3 + UBound(temppararr, 1), 1 + UBound(temppararr, 2))).Value = VB6.CopyArray(temppararr)
                Erase temppararr
            End If

            If grid4.Rows > 0 Then
                objname = objname1.Worksheets(2)
                Dim temppararr(grid4.Rows - 1, grid4.Cols - 1) As String
                For tempIndex = 0 To grid4.Rows - 1
                    For tempIndex1 = 0 To grid4.Cols - 1
                        temppararr(tempIndex, tempIndex1) = grid4.get_TextMatrix(tempIndex, tempIndex1)
                    Next
                Next
                objname.Range(objname.Cells(3, 1), objname.Cells(3 + UBound(temppararr, 1), 1 + UBound(temppararr, 2))).Value = VB6.CopyArray(temppararr)
                Erase temppararr
            End If

            If Grid1.Rows > 0 Then
                objname = objname1.Worksheets(3)
                Dim temppararr(Grid1.Rows - 1, Grid1.Cols - 1) As String
                For tempIndex = 0 To Grid1.Rows - 1
                    For tempIndex1 = 0 To Grid1.Cols - 1
                        temppararr(tempIndex, tempIndex1) = Grid1.get_TextMatrix(tempIndex, tempIndex1)
                    Next
                Next
                objname.Range(objname.Cells(3, 1), objname.Cells(3 + UBound(temppararr, 1), 1 + UBound(temppararr, 2))).Value = VB6.CopyArray(temppararr)
                Erase temppararr

            End If


            ' The sheet shown first is chosen in this order: category 2 (sheet 3), then category 3
            ' (sheet 1), then the all-forms sheet (sheet 2).
            If Grid1.Rows > 0 Then
                objname1.Worksheets(3).Select()
            ElseIf Grid3.Rows > 0 Then
                objname1.Worksheets(1).Select()
            ElseIf grid4.Rows > 0 Then
                objname1.Worksheets(2).Select()
            End If

            ' Excel is left open and visible for the user; only the object references are released
            ' afterwards.
            xlapp.Visible = True

        Else
            MsgWelrezo("1839", "AY", Mid(FYString, 1, 4) & "-" & Mid(FYString, 8, 2), "")
        End If

        xlapp = Nothing
        objname1 = Nothing
        objname = Nothing
        fx = Nothing
        ' On the normal exit the three grids listed in tmpstr are unloaded from frmmain.
        UnloadInterGrids(tmpstr)
        Exit Sub

ER:
        ' Logs the error text followed by a run of spaces and the sub name; the cleanup after it
        ' mirrors the normal exit.
        msglog(Err.Description & Space(TokenStatistics) & "GenerateReportinXl_GST", False, True)
        close_recordsetcommon(ConCommon1, 0, 0, True)
        close_recordsetcommon(conCommon2, 0, 0, True)
        close_recordsetcommon(ConCommon3, 0, 0, True)
        xlapp = Nothing
        objname1 = Nothing
        objname = Nothing
        fx = Nothing
        If tempfileno <> 0 Then
            FileClose(tempfileno)
        End If
        ' Only the grid indices already appended to tmpstr are unloaded, so an error during grid
        ' creation removes just the grids loaded so far.
        UnloadInterGrids(tmpstr)

    End Sub

End Module
