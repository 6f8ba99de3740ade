' Reconciles the main grid msfg1 against an uploaded return file, identified by DatFileNm, and a
' reference number. It first reads the header rows to find which category the file feeds. It then
' walks that category's contiguous block of rows, handling each category row and its detail rows.
' In normal mode, each data row of each account group goes to UpdateRefNoBasedonGranularity,
' together with the granularity format and lock columns chosen for that group. With RemoveItems
' set, rows carrying refno whose Action or Delete value qualifies are moved into temporary
' MsfgInter grids on frmmain, exported through CreateAndExportPRGrid and then unloaded. Any
' runtime error is logged rather than raised.
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' GetB2BCount limits processing to categories whose name contains one of the two listed names
    ''' followed by "+". OtherThanB2B processes every category but sets format_to_Amount for those
    ''' names. RemoveItems switches from updating rows to moving matched rows out of msfg1.
    ''' </summary>
    Public Sub UpdtModifiedColForUploadedRows(ByRef DatFileNm As String, ByRef refno As String, Optional ByRef removerefno As Boolean = False, Optional ByRef RemoveItems As Boolean = False, Optional ByVal GetB2BCount As Boolean = False, Optional ByVal OtherThanB2B As Boolean = False)
        ' Any runtime error jumps to vberror, which logs it and returns. Rows already updated or
        ' removed, and grids already created, are left as they are at that point.
        On Error GoTo vberror
        'vars for flex
        Dim ActionColNum, Uplcol, Modicol, chksum, mainrow, lastrow, Flxlast4rows, fixUplcol, fixModicol, fixChksum As Integer
        Dim isFileReallyUploded, format_to_Amount, ifWithColGranual, reconFlxsum, retFormatEx, isReconcileTbl As Boolean
        Dim rowcount, origincol, getQuspart1, forUNDOcolno, sumdelcol, catRowsCount, QueColsCount As Integer
        Dim cpflx, cofld, endrow, cidx, gridIdx, totgsttyp As Integer
        Dim Tgeno, Granular, GranularN, DATFILE_Sect, datFileName, fileListStr, FixedAccForCategory As String
        Dim tmstr, datstr, uploadedCatName, LockedCatStr As String
        Dim ArrynamNonCategory(), ArrySecNonCategory(), catRows(), formatchingColTypes(), QueColsFlx() As String
        Dim strFormatEx(), arrycount(), statusTypeValueRows(), statusTypeCols() As String
        ' -1 is the "column not found" value from GetGSTColnum used throughout. DeleteColNum keeps
        ' the result of the last lookup, which later chooses the wording of the export message.
        Dim QuesNullableFlg As Integer = -2, DeleteColNum As Integer = -1, delval As String = ""
        Dim subtableCategories As String = ""
        Dim grid As AxwingridCAERPV1.Axwingrid = Nothing
        Dim rvobj As String = "", sumc As String = "", tmpstr As String = "", catRowsStr As String = "", gFormulaValue As String = ""

        ' Strips the assessment-year suffix and ".dat" case-insensitively, so the bare name can be
        ' matched against the DATFILE file list. If AssYear held "2023-2024", the suffix would be
        ' "_2324.dat".
        datFileName = Replace(DatFileNm, "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".dat", "", 1, -1, vbTextCompare)
        ' A "_OF" marker is removed as well, so both variants of a file map to the same list
        ' entry.
        datFileName = Replace(datFileName, "_OF", "", 1, -1, vbTextCompare)

        'GET FIXCATEGORY PER 0 KEY ROW FOR THIS FILE
        For cpflx = 0 To msfg1.Rows - 1
            ' Header rows end at the first row whose column 0 holds "+". The scan stops there,
            ' leaving cpflx on that row when no DATFILE entry matches.
            If InStr(1, msfg1.TextMatrix(cpflx, 0), "+") > 0 Then
                Exit For
            End If
            ' Only header rows carrying a DATFILE section in column 27 are examined; their File
            ' argument lists the file names and their Category argument names the category.
            If InStr(1, msfg1.TextMatrix(cpflx, 27), "$%DATFILE$%", vbTextCompare) > 0 Then
                DATFILE_Sect = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(cpflx, 27)), "DATFILE", 0)
                ' Wrapping both the list and the name in backslashes makes the test match whole
                ' names only, so "GSTR1" does not match inside "GSTR1A".
                fileListStr = "\" & getArgColVal("File", DATFILE_Sect) & "\"
                If InStr(1, fileListStr, "\" & datFileName & "\", vbTextCompare) > 0 Then
                    subtableCategories = getArgColVal("Category", DATFILE_Sect)
                    ' An AvoidLock marker sets isFileReallyUploded. This later suppresses the
                    ' UPLD_LCK_CL lock lookup and is also passed on to
                    ' UpdateRefNoBasedonGranularity.
                    If InStr(1, msfg1.TextMatrix(cpflx, 27), "$%AvoidLock$%", vbTextCompare) > 0 Then
                        isFileReallyUploded = True
                    End If
                    Exit For
                End If
            End If
        Next

        Tgeno = ""
        reconFlxsum = False

        ArrynamNonCategory = New String() {""}
        ArrySecNonCategory = New String() {""}
        ' Without either B2B flag, the name list holds a single empty string, and the loops that
        ' read it never run.
        If GetB2BCount Or OtherThanB2B Then
            ArrynamNonCategory = "GSTR1_B2B,GSTR1_Export_NonRecon".Split(","c)
            ArrySecNonCategory = "5.05.01.*.00.00,5.09.06.*.00.00".Split(","c)
            For cidx = LBound(ArrynamNonCategory) To UBound(ArrynamNonCategory)
                ' Names are uppercased because they are compared against the uppercased category
                ' name with "+" appended.
                ArrynamNonCategory(cidx) = ArrynamNonCategory(cidx).Trim().ToUpper()
                ArrySecNonCategory(cidx) = ArrySecNonCategory(cidx).Trim()
            Next
        End If

        If subtableCategories <> "" Then
            ' cpflx moves to the row that searchforcategory returns for the matched category, and
            ' the block is walked from there.
            cpflx = searchforcategory(msfg1, subtableCategories, cpflx, 0, "")

            For cpflx = cpflx To msfg1.Rows - 1
                If InStr(1, msfg1.TextMatrix(cpflx, 0), "+") > 0 Then
                    Exit For
                End If
                ' Rows belong to the category while column 14 equals it. The first row that does
                ' not ends the scan through the Exit For further down, so only a contiguous run is
                ' handled. Column 17 names the category whose detail rows are processed.
                If Trim(msfg1.TextMatrix(cpflx, 14)) = subtableCategories Then
                    uploadedCatName = msfg1.TextMatrix(cpflx, 17)

                    If GetB2BCount = True Then
                        reconFlxsum = False
                        For cidx = LBound(ArrynamNonCategory) To UBound(ArrynamNonCategory)
                            ' Example: a name such as "GSTR1_B2B+Invoices", once uppercased,
                            ' contains "GSTR1_B2B+", so that category is counted.
                            If (uploadedCatName.ToUpper.Contains(ArrynamNonCategory(cidx) & "+")) Then
                                reconFlxsum = True
                                Exit For
                            End If
                        Next
                    Else
                        If OtherThanB2B = True Then
                            reconFlxsum = True
                            ' format_to_Amount is reset for every category in this mode and set
                            ' only for the listed names. In the other modes it keeps its default
                            ' of False.
                            format_to_Amount = False
                            For cidx = LBound(ArrynamNonCategory) To UBound(ArrynamNonCategory)
                                If (uploadedCatName.ToUpper.Contains(ArrynamNonCategory(cidx) & "+")) Then
                                    format_to_Amount = True
                                    Exit For
                                End If
                            Next
                        Else
                            reconFlxsum = True
                        End If
                    End If


                    ' reconFlxsum decides whether this category row is processed at all; in the
                    ' plain mode every row of the block is.
                    If reconFlxsum = True Then      'start loop thru further to get Type

                        If RemoveItems = False Then
                            ' Per-category state is reset here because the same variables carry
                            ' lock and granularity data from one category to the next.
                            fixUplcol = -1
                            fixModicol = -1
                            fixChksum = -1
                            LockedCatStr = ""
                            Granular = ""
                            GranularN = ""
                            arrycount = Nothing
                            strFormatEx = Nothing
                            arrycount = Nothing
                            statusTypeValueRows = Nothing
                            formatchingColTypes = Nothing
                            Uplcol = -1
                            Modicol = -1
                            FixedAccForCategory = ""
                            statusTypeCols = Split("", ",")
                            forUNDOcolno = -1
                            retFormatEx = False

                            For endrow = cpflx + 1 To msfg1.Rows - 1
                                ' Finds the first row whose column 0 names the category. The
                                ' eReturnGen check reads column 35 of the category row cpflx, not
                                ' endrow, so when that value is empty no row qualifies and the
                                ' category is skipped.
                                If UCase(Trim(msfg1.TextMatrix(endrow, 0))) = UCase(Trim(uploadedCatName)) And Not Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(cpflx, 35), "eReturnGen", 0)) = "" Then
                                    ifWithColGranual = False
                                    retFormatEx = False

                                    ' GRANULARITY in column 27 holds one format entry per account
                                    ' group, separated by ";". rowcount keeps the upper bound of
                                    ' that list, or -1 when the list is empty.
                                    If (InStr(1, msfg1.TextMatrix(endrow, 27), "$%GRANULARITY$%", vbTextCompare) > 0) Then
                                        GranularN = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(endrow, 27)), "GRANULARITY", 0)   ' Colname1,formchtyp1,formflxtyp,Format|Colname2,formchtyp1,formflxtyp,Format
                                        arrycount = Split(GranularN, ";")
                                        If GranularN = "" Then
                                            rowcount = -1
                                        Else
                                            rowcount = UBound(arrycount)
                                        End If

                                        ifWithColGranual = True

                                        ' A GLOB_ reference makes the format a global formula.
                                        ' Only the text after its first "]" is kept, or the whole
                                        ' text when there is no "]". The per-row format is then
                                        ' built later through set_granularity.
                                        If (InStr(1, GranularN, "GLOB_", vbTextCompare) > 0) Then
                                            retFormatEx = True
                                            gFormulaValue = GetGlobalConstantValue(arrycount(0), "")
                                            gFormulaValue = Mid(gFormulaValue, InStr(1, gFormulaValue, "]") + 1)
                                        Else
                                            GranularN = arrycount(0) ' we need row1 always incase of more than 1 row bcoz format for all rows are same
                                            strFormatEx = Split(GranularN, ",")
                                            If GranularN = "" Then
                                                QuesNullableFlg = -1
                                            Else
                                                ' QuesNullableFlg is the upper bound of the
                                                ' comma-separated format entry, or -1 for an empty
                                                ' entry, and it travels with strFormatEx into every
                                                ' later call.
                                                QuesNullableFlg = UBound(strFormatEx)
                                            End If
                                        End If


                                        ' Takes the account in column 14 of the first row, from
                                        ' endrow on, whose column 9 is "0".
                                        For cidx = endrow To msfg1.Rows - 1         'to get gstin for this case
                                            If msfg1.TextMatrix(cidx, 9) = "0" Then
                                                Tgeno = Trim(msfg1.TextMatrix(cidx, 14))
                                                Exit For
                                            End If
                                        Next

                                        ' Continues through rows of that same account until one
                                        ' carries "±A±EMPTY±A±" in column 20. The decrement below
                                        ' then makes Flxlast4rows the row just before that marker.
                                        For cidx = cidx To msfg1.Rows - 1
                                            If Trim(msfg1.TextMatrix(cidx, 14)) <> Tgeno Then
                                                Exit For
                                            End If
                                            If InStr(1, msfg1.TextMatrix(cidx, 20), "±A±EMPTY±A±", vbTextCompare) > 0 Then
                                                Flxlast4rows = cidx
                                                Exit For
                                            End If
                                        Next

                                        Flxlast4rows -= 1

                                        ' Column types for the first format entry are set up here
                                        ' only for non-global formats; global ones are rebuilt row
                                        ' by row.
                                        If retFormatEx = False Then
                                            ' Getting ExcelColType and FlxdaxcolType for Formatchinggrid
                                            GetColTypesFormatchingCols(msfg1, strFormatEx, formatchingColTypes, Flxlast4rows, QuesNullableFlg)
                                        End If
                                    End If

                                    ' With a FixCat marker, only rows whose account equals the
                                    ' FixCat value are updated, and the Exit For below skips the
                                    ' general loop for this category. Nothing is updated when
                                    ' JSONSTATUS of the category row is "ER".
                                    If (InStr(1, msfg1.TextMatrix(endrow, 27), "$%FixCat$%", vbTextCompare) > 0) Then
                                        If (UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(cpflx, 35)), "JSONSTATUS", 0))) <> "ER") Then
                                            FixedAccForCategory = Trim(getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(endrow, 27)), "FixCat", 0))
                                            cidx = endrow
                                            Do Until cidx > msfg1.Rows - 1
                                                If UCase(Trim(msfg1.TextMatrix(cidx, 0))) <> UCase(Trim(uploadedCatName)) Then
                                                    Exit Do
                                                Else
                                                    If Trim(msfg1.TextMatrix(cidx, 14)) = FixedAccForCategory Then
                                                        ' Column numbers are looked up on matching rows
                                                        ' until found, then reused, because each lookup runs
                                                        ' only while its value is still -1.
                                                        If fixUplcol = -1 Then fixUplcol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Uploaded", cidx, -1)
                                                        If fixModicol = -1 Then fixModicol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Modified", cidx, -1)
                                                        If fixChksum = -1 Then fixChksum = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "chksum", cidx, -1)
                                                        If Not fixModicol = "-1" And Not fixUplcol = "-1" Then
                                                            ' For a global formula, the format is rebuilt for
                                                            ' every row because set_granularity reads the
                                                            ' current row cidx.
                                                            If retFormatEx = True Then
                                                                GranularN = ""
                                                                GranularN = set_granularity(gFormulaValue, strFormatEx, msfg1, cidx, QuesNullableFlg, False)
                                                                getgrnlrcoltypes(formatchingColTypes, strFormatEx, strFormatEx, strFormatEx, msfg1, cidx, GranularN, "", Flxlast4rows, QuesNullableFlg, QuesNullableFlg)
                                                            End If
                                                            ' Each FixCat row is updated with the fixed
                                                            ' account's Uploaded, Modified and chksum columns.
                                                            UpdateRefNoBasedonGranularity(ifWithColGranual, strFormatEx, cidx, fixUplcol, fixModicol, refno, uploadedCatName, endrow, statusTypeCols, formatchingColTypes, QuesNullableFlg, forUNDOcolno, isFileReallyUploded, GetB2BCount, fixChksum, format_to_Amount)

                                                        End If
                                                    End If
                                                End If
                                                cidx += 1
                                            Loop
                                        End If
                                        Exit For

                                    Else
                                        ' The lock definition sits on the row after endrow and is
                                        ' ignored when the DATFILE entry carried AvoidLock. Like
                                        ' granularity, it is a ";"-list of per-group entries, each
                                        ' a ","-list of columns.
                                        If InStr(1, msfg1.TextMatrix(endrow + 1, 27), "$%UPLD_LCK_CL$%", vbTextCompare) > 0 And isFileReallyUploded = False Then
                                            LockedCatStr = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(endrow + 1, 27)), "UPLD_LCK_CL", 0)   'so lock can be applied by group categories
                                            statusTypeValueRows = Split(LockedCatStr, ";")
                                            If LockedCatStr = "" Then
                                                getQuspart1 = -1
                                            Else
                                                getQuspart1 = UBound(statusTypeValueRows)
                                            End If
                                            ' Entry 0 is loaded as the starting lock set.
                                            ' forUNDOcolno is its upper bound, or -1 when the
                                            ' entry is empty.
                                            statusTypeCols = Split(statusTypeValueRows(0), ",")
                                            If statusTypeValueRows(0) = "" Then
                                                forUNDOcolno = -1
                                            Else
                                                forUNDOcolno = UBound(statusTypeCols)
                                            End If
                                        End If
                                    End If

                                    ' tmstr tracks the current account, so column lookups and
                                    ' format selection rerun only when column 14 changes.
                                    ' sumdelcol counts those changes from 0 and indexes the
                                    ' per-group lists.
                                    tmstr = ""
                                    cidx = endrow
                                    sumdelcol = -1

                                    Do Until cidx > msfg1.Rows - 1  'update actionflxcol for all rows of that cat
                                        If UCase(Trim(msfg1.TextMatrix(cidx, 0))) <> UCase(Trim(uploadedCatName)) Then
                                            Exit Do
                                        Else
                                            ' Only rows with "0" in column 9 are treated as data
                                            ' rows.
                                            If Trim(msfg1.TextMatrix(cidx, 9)) = "0" Then

                                                If (tmstr = "" Or Not tmstr = Trim(msfg1.TextMatrix(cidx, 14))) Then
                                                    sumdelcol += 1
                                                    Uplcol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Uploaded", cidx, -1)
                                                    Modicol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Modified", cidx, -1)
                                                    chksum = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "chksum", cidx, -1)
                                                    tmstr = Trim(msfg1.TextMatrix(cidx, 14))

                                                    If retFormatEx = False Then
                                                        If (Trim(GranularN) <> "") Then

                                                            ' A group index past the list, or a blank entry,
                                                            ' falls back to entry 0. Example: with GranularN
                                                            ' "a,b;;c" the list has entries 0 to 2. Group 1 is
                                                            ' blank and group 3 lies past the end, so both use
                                                            ' "a,b".
                                                            If Not UBound(arrycount) < sumdelcol Then

                                                                If Trim(arrycount(sumdelcol)) <> "" Then
                                                                    strFormatEx = Split(arrycount(sumdelcol), ",")
                                                                    If arrycount(sumdelcol) = "" Then
                                                                        QuesNullableFlg = -1
                                                                    Else
                                                                        QuesNullableFlg = UBound(strFormatEx)
                                                                    End If
                                                                Else
                                                                    strFormatEx = Split(arrycount(0), ",")
                                                                    If arrycount(0) = "" Then
                                                                        QuesNullableFlg = -1
                                                                    Else
                                                                        QuesNullableFlg = UBound(strFormatEx)
                                                                    End If
                                                                End If
                                                            Else
                                                                strFormatEx = Split(arrycount(0), ",")
                                                                If arrycount(0) = "" Then
                                                                    QuesNullableFlg = -1
                                                                Else
                                                                    QuesNullableFlg = UBound(strFormatEx)
                                                                End If
                                                            End If

                                                            GetColTypesFormatchingCols(msfg1, strFormatEx, formatchingColTypes, Flxlast4rows, QuesNullableFlg)

                                                        End If
                                                    Else
                                                        ' Global formulas follow the same fallback, bounded
                                                        ' by rowcount, which holds the list's upper bound
                                                        ' here.
                                                        If IIf(Not rowcount = -2, rowcount, UBound(arrycount)) >= sumdelcol Then
                                                            If Trim(arrycount(sumdelcol)) <> "" Then
                                                                gFormulaValue = GetGlobalConstantValue(arrycount(sumdelcol), "")
                                                            Else
                                                                gFormulaValue = GetGlobalConstantValue(arrycount(0), "")
                                                            End If
                                                        Else
                                                            gFormulaValue = GetGlobalConstantValue(arrycount(0), "")
                                                        End If
                                                        gFormulaValue = Mid(gFormulaValue, InStr(1, gFormulaValue, "]") + 1)
                                                    End If

                                                    ' Lock columns are picked per account group by the
                                                    ' same index-with-fallback rule. With no lock
                                                    ' string, the column list is emptied and
                                                    ' forUNDOcolno is set to -1.
                                                    If Trim(LockedCatStr) <> "" Then
                                                        If Not getQuspart1 < sumdelcol Then
                                                            If Trim(statusTypeValueRows(sumdelcol)) <> "" Then
                                                                statusTypeCols = Split(statusTypeValueRows(sumdelcol), ",")
                                                                If statusTypeValueRows(sumdelcol) = "" Then
                                                                    forUNDOcolno = -1
                                                                Else
                                                                    forUNDOcolno = UBound(statusTypeCols)
                                                                End If
                                                            Else
                                                                statusTypeCols = Split(statusTypeValueRows(0), ",")
                                                                If statusTypeValueRows(0) = "" Then
                                                                    forUNDOcolno = -1
                                                                Else
                                                                    forUNDOcolno = UBound(statusTypeCols)
                                                                End If
                                                            End If
                                                        Else
                                                            statusTypeCols = Split(statusTypeValueRows(0), ",")
                                                            If statusTypeValueRows(0) = "" Then
                                                                forUNDOcolno = -1
                                                            Else
                                                                forUNDOcolno = UBound(statusTypeCols)
                                                            End If
                                                        End If
                                                    Else
                                                        statusTypeCols = Split("", ",")
                                                        forUNDOcolno = -1
                                                    End If

                                                End If

                                                ' A row is updated only when its account has both an
                                                ' Uploaded and a Modified column.
                                                If Not Modicol = "-1" And Not Uplcol = "-1" Then

                                                    ' Rows marked "±A±EMPTY±A±" in column 20 are
                                                    ' skipped.
                                                    If InStr(1, msfg1.TextMatrix(cidx, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then

                                                        If retFormatEx = True Then
                                                            GranularN = ""
                                                            GranularN = set_granularity(gFormulaValue, strFormatEx, msfg1, cidx, QuesNullableFlg, False)
                                                            getgrnlrcoltypes(formatchingColTypes, strFormatEx, strFormatEx, strFormatEx, msfg1, cidx, GranularN, "", Flxlast4rows, QuesNullableFlg, QuesNullableFlg)
                                                        End If

                                                        ' Each qualifying row is handed over with the
                                                        ' columns and formats chosen for its account group,
                                                        ' plus its chksum column and the B2B flags.
                                                        UpdateRefNoBasedonGranularity(ifWithColGranual, strFormatEx, cidx, Uplcol, Modicol, refno, uploadedCatName, endrow, statusTypeCols, formatchingColTypes, QuesNullableFlg, forUNDOcolno, isFileReallyUploded, GetB2BCount, chksum, format_to_Amount)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        cidx += 1
                                    Loop
                                    ' Only the first row that names the category is used as its
                                    ' start, since the whole block has been walked by then.
                                    Exit For
                                End If

                            Next

                        Else
                            ' The removal path examines the same category rows but takes matching
                            ' rows out of msfg1.
                            lastrow = msfg1.Rows - 1
                            For endrow = cpflx + 1 To lastrow
                                If UCase(Trim(msfg1.TextMatrix(endrow, 0))) = UCase(Trim(uploadedCatName)) And Not Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(cpflx, 35), "eReturnGen", 0)) = "" Then

                                    'TO create FLEXGRID B2B
                                    'DAtfolder templates are sorted by refno for this B2B add grid
                                    gridIdx = My.Forms.frmmain.MsfgInter.UBound + 1
                                    ' A new member of the MsfgInter control array on frmmain is
                                    ' loaded past its current upper bound. It is named and given
                                    ' msfg1's column count with no rows, and
                                    ' createblanksubwindow_Flex then lays out the category
                                    ' structure from endrow.
                                    My.Forms.frmmain.MsfgInter.Load(CShort(gridIdx))
                                    My.Forms.frmmain.MsfgInter(gridIdx).Name = getArrayGridname(My.Forms.frmmain.MsfgInter(gridIdx).Name, gridIdx)
                                    grid = My.Forms.frmmain.MsfgInter(gridIdx)
                                    grid.Cols = msfg1.Cols
                                    grid.Rows = 0

                                    createblanksubwindow_Flex(msfg1, grid, endrow, -1, msfg1.TextMatrix(endrow, 0))

                                    grid.Tag = ""
                                    grid.Redraw = False

                                    ' Each created grid index is appended with a leading comma;
                                    ' this list drives export and unloading at the end.
                                    sumc = sumc & "," & CStr(gridIdx)

                                    'Table13 changes start here
                                    isReconcileTbl = False
                                    datstr = ""
                                    ' For a reconcile table, PRSR_ID from the origin string of the
                                    ' row after endrow becomes datstr, which row origins are
                                    ' compared against. Otherwise datstr stays empty.
                                    If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(endrow, 27)), "RECONCILE_TBL", 0))) = "YES" Then
                                        isReconcileTbl = True

                                        If get_origin_str(rvobj, msfg1, endrow + 1, cpflx, False) Then
                                            datstr = UCase(Trim(getArgColVal("PRSR_ID", rvobj)))
                                        End If
                                    End If


                                    'NO chksum for delete rows.
                                    tmstr = ""
                                    cidx = endrow
                                    catRowsStr = ""
                                    Do Until cidx > msfg1.Rows - 1
                                        If UCase(Trim(msfg1.TextMatrix(cidx, 0))) <> UCase(Trim(uploadedCatName)) Then
                                            Exit Do
                                        Else
                                            If Trim(msfg1.TextMatrix(cidx, 9)) = "0" Then

                                                ' On each change of account, the Uploaded, Action,
                                                ' Delete and Origin columns are resolved. A Delete
                                                ' column, when present, replaces Action, and the
                                                ' value that marks removal becomes "YES" instead of
                                                ' "DELETE".
                                                If tmstr = "" Or Not tmstr = Trim(msfg1.TextMatrix(cidx, 14)) Then
                                                    Uplcol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Uploaded", cidx, -1)
                                                    ActionColNum = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Action", cidx, -1)
                                                    DeleteColNum = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Delete", cidx, -1)
                                                    If Not DeleteColNum = -1 Then
                                                        ActionColNum = DeleteColNum
                                                    End If
                                                    delval = If(DeleteColNum <> -1, "YES", "DELETE")
                                                    origincol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(cidx, 14)), "Origin", cidx, -1)
                                                    tmstr = Trim(msfg1.TextMatrix(cidx, 14))
                                                    If Not ActionColNum = -1 Then
                                                        ' mainrow is where this account sits in the
                                                        ' temporary grid, so moved rows are inserted beneath
                                                        ' it. The first row of each account group that has
                                                        ' an action column is recorded for renumbering.
                                                        mainrow = searchforcategory(grid, tmstr, 0, 0, "")
                                                        If catRowsStr = "" Then
                                                            catRowsStr = CStr(cidx)
                                                        Else
                                                            catRowsStr = catRowsStr & "|" & CStr(cidx)
                                                        End If
                                                    End If
                                                End If

                                                ' An account group lacking either column ends the
                                                ' whole category scan through the Exit For below.
                                                If Not ActionColNum = "-1" And Not Uplcol = "-1" Then
                                                    ' The Uploaded cell is tested for refno between "//"
                                                    ' delimiters, with "//" appended to the cell so its
                                                    ' last entry can match. For example, "A//B7" becomes
                                                    ' "A//B7//", which contains "//B7//".
                                                    If InStr(1, Trim(msfg1.TextMatrix(cidx, Uplcol)) & "//", "//" & refno & "//", vbTextCompare) > 0 Then
                                                        If Not origincol = -1 Then tmpstr = UCase(Trim(msfg1.TextMatrix(cidx, origincol))) Else tmpstr = ""
                                                        ' And binds tighter than Or, which gives three
                                                        ' cases. A row whose origin differs from datstr in a
                                                        ' reconcile table moves only when marked with
                                                        ' delval. Such a row elsewhere moves on REJECT or
                                                        ' delval. A row whose origin equals datstr or is
                                                        ' empty also moves on PENDING.
                                                        If Not tmpstr = datstr And isReconcileTbl = True And UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = delval Or Not tmpstr = datstr And isReconcileTbl = False And (UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = "REJECT" Or UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = delval) Or (tmpstr = datstr Or tmpstr = "") And (UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = "REJECT" Or UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = delval Or UCase(Trim(msfg1.TextMatrix(cidx, ActionColNum))) = "PENDING") Then

                                                            ' Rows flagged "ERR" in column 6 are not moved;
                                                            ' their flag is cleared and they stay in msfg1.
                                                            If UCase(Trim(msfg1.TextMatrix(cidx, 6))) <> "ERR" Then
                                                                ' Adding a row and moving it to mainrow inserts it
                                                                ' under the account's row. mainrow then advances, so
                                                                ' the next moved row follows it.
                                                                grid.Rows += 1
                                                                grid.RowPosition(grid.Rows - 1) = mainrow
                                                                If grid.Cols > 0 Then
                                                                    grid.TextMatrix(mainrow, 0) = ""
                                                                End If

                                                                ' Copies columns from 1 up to whichever grid has
                                                                ' fewer columns, after blanking column 0 of the new
                                                                ' row.
                                                                totgsttyp = msfg1.Cols
                                                                For cofld = 1 To grid.Cols - 1
                                                                    If Not cofld < totgsttyp Then
                                                                        Exit For
                                                                    End If
                                                                    grid.TextMatrix(mainrow, cofld) = msfg1.TextMatrix(cidx, cofld)
                                                                Next
                                                                mainrow += 1
                                                                ' grid.Tag records the category name on the first
                                                                ' moved row, so a grid with no moved rows keeps an
                                                                ' empty Tag.
                                                                If grid.Tag = "" Then
                                                                    grid.Tag = Trim(uploadedCatName)
                                                                End If

                                                                ' After RemoveItem the next row slides into cidx.
                                                                ' cidx is therefore stepped back, so that the
                                                                ' increment at the end of the loop revisits that
                                                                ' position.
                                                                msfg1.RemoveItem(cidx)

                                                                lastrow = msfg1.Rows - 1
                                                                cidx = cidx - 1
                                                            Else
                                                                msfg1.TextMatrix(cidx, 6) = ""
                                                            End If

                                                            ' This runs after every matched row, whether the row
                                                            ' was moved or only had its ERR flag cleared.
                                                            setflags_forfile_edit(False)
                                                        End If

                                                    Else
                                                        ' Rows not carrying refno still have an "ERR" flag
                                                        ' in column 6 cleared.
                                                        If UCase(Trim(msfg1.TextMatrix(cidx, 6))) = "ERR" Then

                                                            msfg1.TextMatrix(cidx, 6) = ""


                                                            setflags_forfile_edit(False)

                                                        End If
                                                    End If
                                                Else
                                                    Exit For

                                                End If
                                            End If
                                        End If
                                        cidx += 1
                                    Loop
                                    Exit For
                                End If

                            Next

                            If catRowsStr <> "" Then
                                catRows = Split(catRowsStr, "|")
                                If catRowsStr = "" Then
                                    catRowsCount = -1
                                Else
                                    catRowsCount = UBound(catRows)
                                End If
                                For endrow = LBound(catRows) To catRowsCount
                                    ' Each recorded group row is renumbered when searchforcategory
                                    ' finds its account in the temporary grid at a row above 0.
                                    If searchforcategory(grid, msfg1.TextMatrix(Val(catRows(endrow)), 14), 0, 0, "") > 0 Then
                                        renumber_flex_rows(msfg1, Val(catRows(endrow)), False)
                                    End If
                                Next
                                catRows = Nothing
                            End If

                        End If
                    End If
                Else
                    Exit For
                End If


            Next
        End If
        If Trim(sumc) <> "" Then
            ' Drops the leading comma: ",3,4" becomes "3,4", which gives two grid indices and a
            ' QueColsCount of 1.
            If Mid(sumc, 1, 1) = "," Then
                sumc = Mid(sumc, 2)
            End If
            QueColsFlx = Split(sumc, ",")
            If sumc = "" Then
                QueColsCount = -1
            Else
                QueColsCount = UBound(QueColsFlx)
            End If
            ' When export reports success, message 1748 names the column and value used for
            ' removal. That is Delete/'Yes' when the last lookup found a Delete column, and
            ' Action/'Delete' otherwise.
            If CreateAndExportPRGrid(msfg1, QueColsFlx, QueColsCount) Then
                MsgWelrezo("1748", "ColName|ColVal", If(DeleteColNum <> -1, "Delete|'Yes'", "Action|'Delete'"), "")
            End If
            ' Every temporary grid is unloaded after export, whether or not the export reported
            ' success.
            For cpflx = LBound(QueColsFlx) To QueColsCount
                If QueColsFlx(cpflx) <> "" Then
                    My.Forms.frmmain.MsfgInter.Unload(CShort(QueColsFlx(cpflx)))
                End If
            Next
            QueColsFlx = Nothing
        End If

        ' The granularity arrays are released only when some category actually read a GRANULARITY
        ' entry.
        If ifWithColGranual = True Then
            arrycount = Nothing
            strFormatEx = Nothing
            formatchingColTypes = Nothing
        End If

        statusTypeValueRows = Nothing
        statusTypeCols = Nothing
        Exit Sub

vberror:
        ' Logs the error with refno, the global formula, the granularity text and the DATFILE
        ' section. The error is not raised again, so the caller sees a normal return.
        SpecialErrorMsgLog(Err.Description, "UpdtModifiedColForUploadedRows", "Refno:=" & refno & ",Granular Formula:=" & gFormulaValue & ",Granular Column:= " & GranularN & ",DatfileStr:=" & DATFILE_Sect, Nothing, True, False, False, False, -1)

    End Sub


End Class
