' Walks the category blocks of msfgSrc between StartRow and EndRow and checks each row's key,
' action and ITC cells against settings read from column 27. Rows that pass are gathered into
' msfg_2A, or in PR-grid-only mode into newly loaded MsfgInter grids, and CreateSubwindowFromGrid
' then copies each block into MDIItax.MSFG_GST. Settings are $%KEY$% entries parsed by
' getSpaceColSpecialStringValues; their semicolon lists hold either one entry per category or one
' entry shared by all. Column 6 of msfgSrc is shared state: rows are stamped "ALREADYCHECKED" so
' that later passes skip them. Problems go to msfg_err through AddRowsToErrGrid and make the
' normal-mode result False, while PR-grid-only mode reports through PRCompareError. Without
' granularity, the block is instead sorted or key-checked per category and copied to MSFG_GST in
' one piece.
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Math

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True unless errors were found in normal mode or an exception reached ErrHandler.
    ''' Err_Occ is ByVal, so setting it here changes only the local copy; the caller learns of
    ''' errors through the result, msfg_err and PRCompareError. PRGridIndexes is ByRef and gains
    ''' ",n" for each MsfgInter grid loaded here. ExportPRGridOnly turns off error-grid writes, the
    ''' per-category reset of msfg_2A and the copy into MSFG_GST.
    ''' </summary>
    Public Function XportGST2A_To_2(ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal SubwindowIndexRow2A As Integer, ByVal Err_Occ As Boolean, ByVal msfg_2A As AxwingridCAERPV1.AxWingrid, ByRef msfg_err As AxwingridCAERPV1.AxWingrid, ByRef PRGridIndexes As String, ByVal msfgSrc As AxwingridCAERPV1.AxWingrid, Optional ByVal ExportPRGridOnly As Boolean = False, Optional ByVal GSTRtype As String = "", Optional ByVal Ereturnmode As Byte = 0, Optional ByVal FullPaprreturn As Boolean = True, Optional ByRef PRCompareError As Boolean = False, Optional ByVal isgstr4 As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim cntr, PrsTartrow, parentrowstart, ParentRowEnd As Integer
        Dim func_name As String
        Dim StringArr() As String
        Dim UBstringarr, subwindowstartrow, subwindowendrow As Integer
        Dim ItcColnum, PRUploadColnum, PRchksumColNum As Integer
        ' Column found under the "Delete" header, or -1; when present it takes the place of the
        ' Action column.
        Dim LrColnum As Integer = -1
        Dim PRSupAccColnum As String
        Dim PRGrdReq As Boolean
        Dim ctrst As String = ""
        Dim ActionColnum, processactionColnum As Integer
        Dim firstsrow As Integer
        Dim COLArr() As String

        Dim PRColSeldStr As String = ""
        Dim PRColArr() As String
        Dim PRColUB As Integer
        Dim PRColPartArr() As String
        Dim PRColPartUB As Integer
        Dim PRCheckColTypeArr() As String
        Dim PRTypeArr() As String

        Dim origincolnumArr() As String
        Dim origincolUB As Integer

        Dim TargetArr() As String
        ' Both bounds start at -2 and are set to -1 or a real bound only once the matching list
        ' has been parsed.
        Dim TargeUB As Integer = -2
        Dim PRtargeUB As Integer = -2
        Dim targetcoltypearr() As String

        Dim origincolnum As Integer
        Dim modColNum As Integer

        Dim granularity_cols As String = ""
        Dim granularityColArr() As String
        Dim gra_cols_ub As Integer


        Dim Modify_Recipient As Boolean = False
        Dim Recon_Validation As Boolean
        Dim ManageDuplicate As Boolean
        Dim glob As Boolean = False

        Dim updateglob_cols As String
        Dim globConstvalue As String = "" : Dim PRBlankColValue As String
        Dim blankpartVal As Boolean
        Dim GrpCategory As String = ""
        Dim actionSP As String
        Dim getoutZrowfromdest As Integer
        Dim GstRowsBefore As Integer
        Dim Prmatcheorigincol As String = ""
        Dim PRorgVendorIDName As String = ""
        Dim updt_Grn_ArrayColumns_str As String
        Dim PRColREcAdd As Boolean
        Dim ActionRowAdd As Boolean
        Dim prRowFound As Boolean

        Dim newIndxPRGrid As Integer
        Dim newPrGrid As AxwingridCAERPV1.AxWingrid = Nothing

        Dim SpecialReconcile As Boolean = False
        Dim SpecialReconcileStr As String
        Dim ExecuteSort As Boolean = False
        Dim StrFORSorting As String
        Dim SortArr() As String
        Dim SortUb As Integer
        Dim itemprocesssortcolumnstr As String

        Dim varind, varind2, PrsTartrow1, secondsrow As Integer
        Dim colname As String
        Dim foundrow1 As String = ""
        Dim DupRowArr() As String
        Dim DupRowUB As Integer


        ' The result starts as True and is turned False only at the end or in ErrHandler. msfg_2A
        ' is emptied and given the source's column count, so rows can be copied into it cell for
        ' cell.
        XportGST2A_To_2 = True
        msfg_2A.Clear()
        msfg_2A.Cols = msfgSrc.Cols
        msfg_2A.Rows = 0

        ' Special reconcile mode turns on the action/ITC checks below and the lookup of the
        ' "Supplier's Action" column.
        If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%RECONCILE_TBL$%", vbTextCompare) > 0 Then
            SpecialReconcileStr = getSpaceColSpecialStringValues(Trim(msfgSrc.TextMatrix(StartRow, 27)), "RECONCILE_TBL", 0)
            If UCase(Trim(SpecialReconcileStr)) = "YES" Then
                SpecialReconcile = True
            End If
        End If
        ' -1 means there is no subwindow settings row, so RECON_VLDTN, ManageDuplicate and
        ' AVOIDGRNCHK all stay off.
        If SubwindowIndexRow2A <> -1 Then
            If InStr(1, msfgSrc.TextMatrix(SubwindowIndexRow2A, 27), "RECON_VLDTN", vbTextCompare) > 0 Then
                ' This value is compared exactly, without UCase or Trim, unlike the other YES
                ' flags.
                If getSpaceColSpecialStringValues((Trim(msfgSrc.TextMatrix(SubwindowIndexRow2A, 27))), "RECON_VLDTN", 0) = "YES" Then
                    Recon_Validation = True
                End If
            End If
            If InStr(1, msfgSrc.TextMatrix(SubwindowIndexRow2A, 27), "$%ManageDuplicate$%", vbTextCompare) > 0 Then
                If UCase(Trim(getSpaceColSpecialStringValues((Trim(msfgSrc.TextMatrix(SubwindowIndexRow2A, 27))), "ManageDuplicate", 0))) = "YES" Then
                    ManageDuplicate = True
                End If
            End If
        End If
        ' PRIMARYKEY holds a semicolon list with one entry per category (or one shared entry),
        ' each entry being comma-separated column numbers that may carry "!". For example,
        ' "3,!5;4" gives category 0 the columns "3,!5" and category 1 the column "4".
        If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%PRIMARYKEY$%", vbTextCompare) > 0 Then
            PRColSeldStr = getSpaceColSpecialStringValues(Trim(msfgSrc.TextMatrix(StartRow, 27)), "PRIMARYKEY", 0)
            PRColArr = Split(PRColSeldStr, ";", -1, CompareMethod.Binary)
            ' Split of an empty string still yields one element, so the upper bound is forced to
            ' -1 to keep every loop over the list empty.
            If PRColSeldStr = "" Then
                PRColUB = -1
            Else
                PRColUB = UBound(PRColArr)
            End If
        End If
        ' A GRANULARITY entry switches on Modify_Recipient, which drives category grouping, the
        ' target-column types and the UpdateModifiedCol and Granularity_ActionColChanges calls.
        If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%GRANULARITY$%", vbTextCompare) > 0 Then
            granularity_cols = getSpaceColSpecialStringValues(Trim(msfgSrc.TextMatrix(StartRow, 27)), "GRANULARITY", 0)
            granularityColArr = Split(granularity_cols, ";", -1, CompareMethod.Binary)
            If granularity_cols = "" Then
                gra_cols_ub = -1
            Else
                gra_cols_ub = UBound(granularityColArr)
            End If
            Modify_Recipient = True
            ' Any "GLOB_" entry puts the whole run in glob mode, where the granularity comes from
            ' GetGlobalConstantValue and set_granularity instead of a plain column list.
            If InStr(1, granularity_cols, "GLOB_", vbTextCompare) > 0 Then
                glob = True
            End If
        End If


        ' AVOIDGRNCHK on the subwindow row overrides GRANULARITY and turns granularity handling
        ' off again.
        If SubwindowIndexRow2A <> -1 Then
            'AVOIDGRNCHK
            If (InStr(1, msfgSrc.TextMatrix(SubwindowIndexRow2A, 27), "AVOIDGRNCHK", vbTextCompare) > 0) Then
                Modify_Recipient = False
            End If
        End If
        ' Categories are fetched only when granularity is on. Otherwise GrpCategory stays empty,
        ' UBstringarr becomes -1 and the main loop does not run, leaving the work to the blocks
        ' after it.
        If Modify_Recipient = True Then
            GrpCategory = GetFlexRowCategories(msfgSrc, StartRow, EndRow, "")
        End If
        StringArr = Split(GrpCategory, ";", -1, CompareMethod.Binary)
        If GrpCategory = "" Then
            UBstringarr = -1
        Else
            UBstringarr = UBound(StringArr)
        End If
        ' get_origin_str fills ctrst with a semicolon list of origin settings, again one per
        ' category or one shared. Each is read later for its "1A2A_ID" and "PRSR_ID" values.
        If get_origin_str(ctrst, msfgSrc, StartRow + 1, SubwindowIndexRow2A, False) = True Then
            origincolnumArr = Split(ctrst, ";", -1, CompareMethod.Binary)
            If ctrst = "" Then
                origincolUB = -1
            Else
                origincolUB = UBound(origincolnumArr)
            End If
        End If

        ' PRGRDRQD only matters in PR-grid-only mode: without it, prRowFound is cleared and no
        ' MsfgInter grid is loaded.
        If ExportPRGridOnly Then
            If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%PRGRDRQD$%", vbTextCompare) > 0 Then
                PRSupAccColnum = getSpaceColSpecialStringValues(Trim(msfgSrc.TextMatrix(StartRow, 27)), "PRGRDRQD", 0)
                If UCase(Trim(PRSupAccColnum)) = "YES" Then
                    PRGrdReq = True
                End If
            End If
        End If

        ' Each pass handles one category block: it picks that category's key and granularity
        ' entries, finds the block's rows, validates them, and then builds its MSFG_GST subwindow.
        For cntr = LBound(StringArr) To UBstringarr
            ' In normal mode msfg_2A holds one category at a time, because CreateSubwindowFromGrid
            ' consumes it for each category. In PR-grid-only mode rows keep accumulating across
            ' categories.
            If ExportPRGridOnly = False Then
                msfg_2A.Rows = 0
            End If
            firstsrow = searchforcategory(msfgSrc, StringArr(cntr), StartRow, 0, "")
            ' A list whose length equals the category count is indexed per category; any other
            ' length falls back to its first entry. PRColArr keeps the full list, so overwriting
            ' PRColSeldStr here does not affect later passes.
            If Trim(PRColSeldStr) <> "" Then
                If PRColUB = UBstringarr Then
                    PRColSeldStr = PRColArr(cntr)
                Else
                    PRColSeldStr = PRColArr(0)
                End If

                ' PRColPartArr keeps the "!" marks for CheckPKColNotEmpty, while PRCheckColTypeArr
                ' below holds the bare column numbers. For "3,!5" they are ("3","!5") and
                ' ("3","5").
                PRColPartArr = Split(PRColSeldStr, ",", -1, CompareMethod.Binary)
                If PRColSeldStr = "" Then
                    PRColPartUB = -1
                Else
                    PRColPartUB = UBound(PRColPartArr)
                End If
                PRColSeldStr = Replace(PRColSeldStr, "!", "")
                PRCheckColTypeArr = Split(PRColSeldStr, ",", -1, CompareMethod.Binary)

                If PRColSeldStr = "" Then
                    PRtargeUB = -1
                Else
                    PRtargeUB = UBound(PRCheckColTypeArr)
                End If
            End If
            If Modify_Recipient = True Then
                If glob = True Then
                    If gra_cols_ub = UBstringarr Then
                        globConstvalue = GetGlobalConstantValue(granularityColArr(cntr), "")
                    Else
                        globConstvalue = GetGlobalConstantValue(granularityColArr(0), "")
                    End If

                    updateglob_cols = Mid(globConstvalue, 2, InStr(1, globConstvalue, "]") - 1)
                    ' Only the text after the first "]" is kept as the constant granularity value
                    ' handed to set_granularity, UpdateModifiedCol and the sort calls.
                    globConstvalue = Mid(globConstvalue, InStr(1, globConstvalue, "]") + 1)
                Else
                    ' In non-glob mode the granularity entry is a comma list of column numbers
                    ' that becomes TargetArr, using the same per-category-or-first rule as the
                    ' key.
                    If gra_cols_ub = UBstringarr Then
                        granularity_cols = granularityColArr(cntr)
                    Else
                        granularity_cols = granularityColArr(0)
                    End If
                    TargetArr = Split(granularity_cols, ",", -1, CompareMethod.Binary)

                    If granularity_cols = "" Then
                        TargeUB = -1
                    Else
                        TargeUB = UBound(TargetArr)
                    End If
                End If
            End If

            ' Column numbers are found by header text within this category, and -1 is what the
            ' checks below treat as absent.
            ItcColnum = -1
            modColNum = -1
            origincolnum = -1
            ActionColnum = -1
            processactionColnum = -1
            ItcColnum = GetGSTColnum(msfgSrc, StringArr(cntr), "ITC", StartRow, -1)
            modColNum = GetGSTColnum(msfgSrc, StringArr(cntr), "Modified", StartRow, -1)
            origincolnum = GetGSTColnum(msfgSrc, StringArr(cntr), "Origin", StartRow, -1)
            LrColnum = GetGSTColnum(msfgSrc, StringArr(cntr), "Delete", StartRow, -1)
            ActionColnum = GetGSTColnum(msfgSrc, StringArr(cntr), "Action", StartRow, -1)
            ' When a "Delete" column exists it serves as the action column, and rows pushed by the
            ' duplicate pass are tagged "YES" rather than "DELETE" through actionSP.
            If LrColnum <> -1 Then
                ActionColnum = LrColnum
            End If

            If LrColnum <> -1 Then
                actionSP = "YES"
            Else
                actionSP = "DELETE"
            End If
            If SpecialReconcile = True Then
                processactionColnum = GetGSTColnum(msfgSrc, StringArr(cntr), "Supplier's Action", StartRow, -1)
            End If
            PRUploadColnum = GetGSTColnum(msfgSrc, StringArr(cntr), "Uploaded", StartRow, -1)
            PRchksumColNum = GetGSTColnum(msfgSrc, StringArr(cntr), "chksum", StartRow, -1)
            ' These are the columns rows are sorted by before validation: the key columns plus the
            ' origin column. With no key, it is the origin column number alone, which becomes "-1"
            ' when absent and so skips the sort. For example, key "3,5" and origin 9 give "3,5,9".
            If Trim(PRColSeldStr) = "" Then
                updt_Grn_ArrayColumns_str = origincolnum
            Else
                If origincolnum = -1 Then
                    updt_Grn_ArrayColumns_str = PRColSeldStr
                Else
                    updt_Grn_ArrayColumns_str = PRColSeldStr & "," & origincolnum
                End If
            End If
            ' Prmatcheorigincol is the origin value that marks a row as matched, and
            ' PRorgVendorIDName is passed to CheckPRRowFound and FindCorspndgRowIn_2APR.
            If Trim(ctrst) <> "" Then
                If origincolUB = UBstringarr Then
                    Prmatcheorigincol = getArgColVal("1A2A_ID", origincolnumArr(cntr))
                    PRorgVendorIDName = getArgColVal("PRSR_ID", origincolnumArr(cntr))
                Else
                    Prmatcheorigincol = getArgColVal("1A2A_ID", origincolnumArr(0))
                    PRorgVendorIDName = getArgColVal("PRSR_ID", origincolnumArr(0))
                End If
            End If
            ' Scans down from the category's first row until column 14 stops naming this category.
            ' If every row through EndRow matches, PrsTartrow ends at EndRow + 1.
            For PrsTartrow = firstsrow To EndRow
                If (Trim(msfgSrc.TextMatrix(PrsTartrow, 14)) = StringArr(cntr)) = False Then
                    Exit For
                End If
            Next PrsTartrow
            ' The last row of the block is left out of the data range; its columns 11 and 15 feed
            ' the sort and type calls. For example, if rows 10–14 match, PrsTartrow is 15,
            ' ParentRowEnd is 13 and row 14 supplies those cells. A one-row block would give 9, so
            ' the clamp brings it back to 10.
            ParentRowEnd = PrsTartrow - 2
            If ParentRowEnd < firstsrow Then
                ParentRowEnd = firstsrow
            End If
            ' PRTypeArr gets one type per key column in PRCheckColTypeArr, in the same order.
            If Trim(PRColSeldStr) <> "" Then
                GetColTypesFormatchingCols(msfgSrc, PRCheckColTypeArr, PRTypeArr, ParentRowEnd, PRtargeUB)
            End If
            Dim RowFound As Boolean
            If Modify_Recipient = True Then
                If glob = False Then
                    ' targetcoltypearr must line up with TargetArr. Without a key the types are
                    ' fetched directly; with an identical key list the key types are copied;
                    ' otherwise each target column reuses its key type when it is also a key
                    ' column, and falls back to checkfordatavalidity on the block's last row.
                    If Trim(PRColSeldStr) = "" Then
                        GetColTypesFormatchingCols(msfgSrc, TargetArr, targetcoltypearr, ParentRowEnd, TargeUB)
                    Else
                        If Trim(granularity_cols) = Trim(PRColSeldStr) Then
                            targetcoltypearr = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(PRTypeArr)
                        Else
                            ReDim targetcoltypearr(TargeUB)
                            For varind = LBound(TargetArr) To TargeUB
                                RowFound = False
                                For varind2 = LBound(PRCheckColTypeArr) To PRtargeUB
                                    If TargetArr(varind) = PRCheckColTypeArr(varind2) Then
                                        targetcoltypearr(varind) = PRTypeArr(varind2)
                                        RowFound = True
                                        Exit For
                                    End If
                                Next varind2
                                If RowFound = False Then
                                    targetcoltypearr(varind) = Trim(checkfordatavalidity(Trim(msfgSrc.TextMatrix(ParentRowEnd + 1, 11)), Trim(msfgSrc.TextMatrix(ParentRowEnd + 1, 15)), CShort(TargetArr(varind))))
                                End If
                            Next varind
                        End If
                    End If
                End If
            End If
            ' Without an action (or Delete) column, no validation runs and the category goes
            ' straight to the subwindow step in the Else branch.
            If ActionColnum <> -1 Then
                ' Sorting by key and origin places rows with equal keys next to each other, which
                ' the matching and duplicate passes below rely on.
                If Not (updt_Grn_ArrayColumns_str = "-1") Then
                    Call GST_Reconcile_SortRows(msfgSrc, firstsrow, ParentRowEnd, updt_Grn_ArrayColumns_str, 7, Trim(msfgSrc.TextMatrix(PrsTartrow - 1, 11)), Trim(msfgSrc.TextMatrix(PrsTartrow - 1, 15)), False, False, StartRow, False, Nothing, 0, Nothing, "", False)
                End If
                prRowFound = False
                If (Trim(PRColSeldStr) <> "") Then
                    ' Only the first key column is passed to CheckPRRowFound.
                    prRowFound = CheckPRRowFound(msfgSrc, firstsrow, origincolnum, CShort(PRCheckColTypeArr(0)), StringArr(cntr), ParentRowEnd, PRorgVendorIDName)
                End If
                ' A PR match is kept only when PRGRDRQD is set and the call is in PR-grid-only
                ' mode; otherwise no new grid is created.
                If prRowFound = True Then
                    If Not PRGrdReq Then
                        prRowFound = False
                    End If
                End If

                If ExportPRGridOnly = False Then
                    prRowFound = False
                End If
                ' A new MsfgInter control-array element is loaded at the next index and renamed
                ' through getArrayGridname. Its index is appended to PRGridIndexes, so "" becomes
                ' ",5" and then ",5,6". Redraw is switched off while FindCorspndgRowIn_2APR fills
                ' it.
                If prRowFound = True Then
                    newIndxPRGrid = frmmain.MsfgInter.UBound() + 1
                    frmmain.MsfgInter.Load(newIndxPRGrid)
                    frmmain.MsfgInter(newIndxPRGrid).Name = getArrayGridname(frmmain.MsfgInter(newIndxPRGrid).Name, newIndxPRGrid)
                    newPrGrid = frmmain.MsfgInter(newIndxPRGrid)
                    newPrGrid.Cols = msfgSrc.Cols
                    newPrGrid.Rows = 0
                    PRGridIndexes = PRGridIndexes & "," & newIndxPRGrid
                    newPrGrid.Redraw = False
                End If

                ' The last flag tells UpdateModifiedCol whether the granularity columns form a
                ' contiguous part of the sort-column list. In glob mode the constant value, sort
                ' columns and key are passed instead.
                If Modify_Recipient = True Then
                    If glob = False Then
                        ' This is a comma-bounded substring test. Granularity "3,4" counts as inside
                        ' "3,4,9".
                        If InStr(1, "," & updt_Grn_ArrayColumns_str & ",", "," & granularity_cols & ",", CompareMethod.Binary) > 0 Then
                            Call UpdateModifiedCol(msfgSrc, firstsrow, ParentRowEnd, StartRow, modColNum, TargetArr, PRCheckColTypeArr, msfg_err, targetcoltypearr, PRTypeArr, PRtargeUB, TargeUB, True, ExportPRGridOnly, PRCompareError, "", "", "")
                        Else
                            Call UpdateModifiedCol(msfgSrc, firstsrow, ParentRowEnd, StartRow, modColNum, TargetArr, PRCheckColTypeArr, msfg_err, targetcoltypearr, PRTypeArr, PRtargeUB, TargeUB, False, ExportPRGridOnly, PRCompareError, "", "", "")
                        End If
                    Else
                        Call UpdateModifiedCol(msfgSrc, firstsrow, ParentRowEnd, StartRow, modColNum, TargetArr, PRCheckColTypeArr, msfg_err, targetcoltypearr, PRTypeArr, PRtargeUB, TargeUB, False, ExportPRGridOnly, PRCompareError, globConstvalue, updt_Grn_ArrayColumns_str, PRColSeldStr)
                    End If
                End If

                ' Row validation pass: rows already stamped in column 6 and rows marked EMPTY in
                ' column 20 are skipped.
                For PrsTartrow = firstsrow To ParentRowEnd
                    If Not (msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED") Then
                        PRBlankColValue = ""

                        ' The origin cell is passed along to every AddRowsToErrGrid call for this
                        ' row.
                        If origincolnum <> -1 Then
                            PRBlankColValue = msfgSrc.TextMatrix(PrsTartrow, origincolnum)
                        End If

                        If InStr(1, msfgSrc.TextMatrix(PrsTartrow, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then
                            blankpartVal = True
                            ' Without a key, every row counts as having its key filled.
                            If Trim(PRColSeldStr) <> "" Then
                                blankpartVal = CheckPKColNotEmpty(PRColPartArr, PrsTartrow, msfgSrc, False)
                            End If

                            If blankpartVal = True Then
                                PRColREcAdd = False
                                ' In reconcile or validation mode a blank action is an error, and
                                ' so is "ACCEPT" with a blank ITC cell outside PR-grid-only mode.
                                ' In PR-grid-only mode only the blank action is flagged, through
                                ' PRCompareError.
                                If SpecialReconcile = True Or Recon_Validation = True Then
                                    ActionRowAdd = False

                                    If (Trim(msfgSrc.TextMatrix(PrsTartrow, ActionColnum)) = "") Then
                                        If Not ExportPRGridOnly Then
                                            Call AddRowsToErrGrid(PrsTartrow, PRCheckColTypeArr, PRBlankColValue, "Action Column is Blank", msfg_err, firstsrow, PRtargeUB, False)
                                        End If
                                        If ExportPRGridOnly Then
                                            PRCompareError = True
                                        End If
                                    Else
                                        If ItcColnum <> -1 = True And ExportPRGridOnly = False Then
                                            If (Trim(msfgSrc.TextMatrix(PrsTartrow, ItcColnum)) = "" And UCase(Trim(msfgSrc.TextMatrix(PrsTartrow, ActionColnum))) = "ACCEPT") = True Then
                                                If Not ExportPRGridOnly Then
                                                    Call AddRowsToErrGrid(PrsTartrow, PRCheckColTypeArr, PRBlankColValue, "ITC Column is Blank", msfg_err, firstsrow, PRtargeUB, False)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' And binds tighter than Or here. Rows are taken when
                                    ' Ereturnmode is 0 with FullPaprreturn set, or in PR-grid-only
                                    ' mode; otherwise only when Modified is "YES" or both Uploaded
                                    ' and chksum are blank.
                                    If Ereturnmode = 0 And FullPaprreturn = True Or ExportPRGridOnly Then
                                        ActionRowAdd = True
                                    ElseIf UCase(Trim(msfgSrc.TextMatrix(PrsTartrow, modColNum))) = "YES" Or (Trim(msfgSrc.TextMatrix(PrsTartrow, PRUploadColnum)) = "") And (Trim(msfgSrc.TextMatrix(PrsTartrow, PRchksumColNum)) = "") Then
                                        ActionRowAdd = True
                                    End If
                                    ' Rows with a blank action, or ACCEPT with a blank ITC in
                                    ' normal mode, are stamped checked rather than added. Their
                                    ' error rows were already written above.
                                    If ActionRowAdd = True Then
                                        If Trim(msfgSrc.TextMatrix(PrsTartrow, ActionColnum)) = "" Then
                                            msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED"
                                        Else
                                            If ItcColnum <> -1 = True And ExportPRGridOnly = False Then
                                                If Trim(msfgSrc.TextMatrix(PrsTartrow, ItcColnum)) = "" And UCase(Trim(msfgSrc.TextMatrix(PrsTartrow, ActionColnum))) = "ACCEPT" Then
                                                    msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED"
                                                Else
                                                    PRColREcAdd = True
                                                End If
                                            Else
                                                PRColREcAdd = True
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Outside reconcile mode no action check applies. With
                                    ' Ereturnmode 0 and FullPaprreturn every row is taken; in any
                                    ' other case only modified or not-yet-uploaded rows are.
                                    If Ereturnmode = 0 Then
                                        If FullPaprreturn = True Then
                                            PRColREcAdd = True
                                        Else
                                            If UCase(Trim(msfgSrc.TextMatrix(PrsTartrow, modColNum))) = "YES" Or (Trim(msfgSrc.TextMatrix(PrsTartrow, PRUploadColnum)) = "") And (Trim(msfgSrc.TextMatrix(PrsTartrow, PRchksumColNum)) = "") Then
                                                PRColREcAdd = True
                                            End If
                                        End If
                                    Else
                                        If UCase(Trim(msfgSrc.TextMatrix(PrsTartrow, modColNum))) = "YES" Or (Trim(msfgSrc.TextMatrix(PrsTartrow, PRUploadColnum)) = "") And (Trim(msfgSrc.TextMatrix(PrsTartrow, PRchksumColNum)) = "") Then
                                            PRColREcAdd = True
                                        End If
                                    End If
                                End If
                                ' Keyed rows go through FindCorspndgRowIn_2APR, which writes to
                                ' msfg_2A or to newPrGrid depending on prRowFound. Unkeyed rows
                                ' are appended to msfg_2A as they are.
                                If PRColREcAdd = True Then
                                    If Trim(PRColSeldStr) <> "" Then
                                        ' In glob mode the granularity columns depend on the row,
                                        ' so they and their types are recomputed before each
                                        ' match.
                                        If glob = True Then
                                            granularity_cols = ""
                                            granularity_cols = set_granularity(globConstvalue, TargetArr, msfgSrc, PrsTartrow, TargeUB, False)
                                            getgrnlrcoltypes(targetcoltypearr, TargetArr, PRTypeArr, PRCheckColTypeArr, msfgSrc, PrsTartrow, granularity_cols, PRColSeldStr, ParentRowEnd, TargeUB, PRtargeUB)
                                        End If
                                        FindCorspndgRowIn_2APR(firstsrow, PrsTartrow, origincolnum, ActionColnum, newPrGrid, msfg_2A, prRowFound, PRColSeldStr, PRchksumColNum, ParentRowEnd, PRCheckColTypeArr, msfg_err, Prmatcheorigincol, PRorgVendorIDName, ExportPRGridOnly, msfgSrc, PRUploadColnum, TargetArr, processactionColnum, PRTypeArr, targetcoltypearr, PRtargeUB, TargeUB, ManageDuplicate)
                                    Else
                                        Add2A_PR_RowsTogrid(msfg_2A, PrsTartrow, msfgSrc, -1, "", -1)
                                    End If
                                End If
                            Else
                                ' For a blank key, the error text names every key column using the
                                ' header cells on the row above firstsrow, such as "GSTIN Or
                                ' Invoice No is blank". The row is then stamped so later passes
                                ' ignore it.
                                colname = ""
                                If Trim(PRColSeldStr) <> "" Then

                                    For PrsTartrow1 = LBound(PRCheckColTypeArr) To PRtargeUB
                                        If Trim(colname) = "" Then
                                            colname = msfgSrc.TextMatrix(firstsrow - 1, CInt(PRCheckColTypeArr(PrsTartrow1)))
                                        Else
                                            colname = colname + " Or " + msfgSrc.TextMatrix(firstsrow - 1, CInt(PRCheckColTypeArr(PrsTartrow1)))
                                        End If
                                    Next PrsTartrow1
                                End If
                                If ExportPRGridOnly = False Then
                                    Call AddRowsToErrGrid(PrsTartrow, PRCheckColTypeArr, PRBlankColValue, colname + " is blank", msfg_err, firstsrow, PRtargeUB, False)
                                End If
                                msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED"
                                If ExportPRGridOnly Then
                                    PRCompareError = True
                                End If
                            End If
                        End If
                    End If
                Next PrsTartrow
                ' msfg_err counts as holding errors only beyond its first row. Once Err_Occ is set
                ' it stays set, so later categories also skip the subwindow step.
                If ExportPRGridOnly = False Then
                    If msfg_err.Rows > 1 Then
                        Err_Occ = True
                    End If
                End If

                If Err_Occ = False Then
                    If ExportPRGridOnly = False Then
                        subwindowstartrow = -1
                        subwindowendrow = -1
                        ' The duplicate pass runs only with ManageDuplicate on and an origin
                        ' column present. Around each row whose origin matches, it walks outward
                        ' over the neighbouring rows that CheckMatchedRowFound pairs with it.
                        If ManageDuplicate = True Then
                            If Not (origincolnum = -1) Then
                                For PrsTartrow = firstsrow To ParentRowEnd
                                    If glob = True Then
                                        granularity_cols = ""
                                        granularity_cols = set_granularity(globConstvalue, TargetArr, msfgSrc, PrsTartrow, TargeUB, False)
                                        getgrnlrcoltypes(targetcoltypearr, TargetArr, PRTypeArr, PRCheckColTypeArr, msfgSrc, PrsTartrow, granularity_cols, PRColSeldStr, ParentRowEnd, TargeUB, PRtargeUB)
                                    End If
                                    If IsOriginRowExists(msfgSrc, TargetArr, PrsTartrow, UCase(Trim(Prmatcheorigincol)), origincolnum, targetcoltypearr, TargeUB, firstsrow, ParentRowEnd) Then
                                        ' The backward walk goes up from the row above until the
                                        ' first non-matching row. Matching rows whose origin
                                        ' differs from Prmatcheorigincol and whose chksum is set
                                        ' are added to msfg_2A with ActionColnum and actionSP.
                                        If PrsTartrow > firstsrow Then
                                            For getoutZrowfromdest = (PrsTartrow - 1) To firstsrow Step -1
                                                If CheckMatchedRowFound(TargetArr, PrsTartrow, getoutZrowfromdest, msfgSrc, targetcoltypearr, TargeUB) = True Then
                                                    If Not (UCase(Trim(msfgSrc.TextMatrix(getoutZrowfromdest, origincolnum))) = UCase(Prmatcheorigincol)) And Not (Trim(msfgSrc.TextMatrix(getoutZrowfromdest, PRchksumColNum)) = "") Then
                                                        Add2A_PR_RowsTogrid(msfg_2A, getoutZrowfromdest, msfgSrc, ActionColnum, actionSP, -1)
                                                    End If
                                                Else
                                                    Exit For
                                                End If
                                            Next getoutZrowfromdest
                                        End If
                                        ' The forward walk starts at the row itself and stops at
                                        ' the first non-matching row, leaving that row in
                                        ' getoutZrowfromdest.
                                        If Not (PrsTartrow > ParentRowEnd) Then
                                            For getoutZrowfromdest = PrsTartrow To ParentRowEnd
                                                If CheckMatchedRowFound(TargetArr, PrsTartrow, getoutZrowfromdest, msfgSrc, targetcoltypearr, TargeUB) = True Then
                                                    If Not (UCase(Trim(msfgSrc.TextMatrix(getoutZrowfromdest, origincolnum))) = UCase(Prmatcheorigincol)) And Not (Trim(msfgSrc.TextMatrix(getoutZrowfromdest, PRchksumColNum)) = "") Then
                                                        Add2A_PR_RowsTogrid(msfg_2A, getoutZrowfromdest, msfgSrc, ActionColnum, actionSP, -1)
                                                    End If
                                                Else
                                                    Exit For
                                                End If
                                            Next getoutZrowfromdest
                                        End If
                                        ' Setting the cursor one before the stop row makes Next
                                        ' resume at the first row outside the matched run. For
                                        ' example, a run of rows 12–14 stops at 15, so the cursor
                                        ' becomes 14 and the next row examined is 15.
                                        PrsTartrow = getoutZrowfromdest - 1
                                    End If
                                Next PrsTartrow
                            End If
                        End If

                        ' With several categories, the first call gets True and the next
                        ' category's name, middle calls get False and the next name, and the last
                        ' gets False and "". A single category gets True and "". The row count of
                        ' MSFG_GST is taken before the first call.
                        If UBstringarr > 0 Then
                            If cntr = LBound(StringArr) Then
                                GstRowsBefore = MDIItax.MSFG_GST.Rows
                                CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, True, StringArr(cntr + 1), subwindowstartrow, subwindowendrow)
                            Else
                                If cntr < UBstringarr Then
                                    CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, False, StringArr(cntr + 1), subwindowstartrow, subwindowendrow)
                                Else
                                    CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, False, "", subwindowstartrow, subwindowendrow)
                                End If
                            End If
                        Else
                            GstRowsBefore = MDIItax.MSFG_GST.Rows
                            CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, True, "", subwindowstartrow, subwindowendrow)
                        End If

                        ' The new subwindow rows in MSFG_GST are sorted by granularity only when
                        ' msfg_2A holds more than one row.
                        If msfg_2A.Rows > 1 Then
                            Call GST_Reconcile_SortRows(MDIItax.MSFG_GST, subwindowstartrow, subwindowendrow, granularity_cols, 7, Trim(msfgSrc.TextMatrix(ParentRowEnd + 1, 11)), Trim(msfgSrc.TextMatrix(ParentRowEnd + 1, 15)), False, False, GstRowsBefore, True, Nothing, 0, Nothing, globConstvalue, False)
                        End If

                        ' Action-column changes for the granularity groups are applied to the rows
                        ' just placed in MSFG_GST.
                        If Modify_Recipient = True Then
                            Call Me.Granularity_ActionColChanges(MDIItax.MSFG_GST, subwindowstartrow, subwindowendrow, ActionColnum, StartRow, SpecialReconcile, TargetArr, ExportPRGridOnly, targetcoltypearr, PRCheckColTypeArr, PRtargeUB, TargeUB, GSTRtype, msfg_err, PRchksumColNum, PRUploadColnum, origincolnum, PRorgVendorIDName, processactionColnum, isgstr4, globConstvalue, PRColSeldStr, LrColnum)
                        End If
                    End If
                End If
            Else

                ' Same subwindow sequence as above but without validation, passing -1 for the
                ' subwindow row bounds.
                If UBstringarr > 0 Then
                    If cntr = LBound(StringArr) Then
                        CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, True, StringArr(cntr + 1), -1, -1)
                    Else
                        If cntr < UBstringarr Then
                            CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, False, StringArr(cntr + 1), -1, -1)
                        Else
                            CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, False, "", -1, -1)
                        End If
                    End If
                Else
                    CreateSubwindowFromGrid(msfgSrc, msfg_2A, MDIItax.MSFG_GST, SubwindowIndexRow2A, StringArr(cntr), StartRow, EndRow, firstsrow, ParentRowEnd, True, "", -1, -1)
                End If
            End If
        Next cntr
        ' LRSortCols sorting applies only when there were no categories from granularity and no
        ' key. It sorts each category block of msfgSrc by its own sort-column entry.
        If Trim(GrpCategory) = "" And Trim(PRColSeldStr) = "" Then
            If ExportPRGridOnly = False Then
                If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%LRSortCols$%", vbTextCompare) > 0 Then
                    StrFORSorting = getSpaceColSpecialStringValues(Trim(msfgSrc.TextMatrix(StartRow, 27)), "LRSortCols", 0)
                    GrpCategory = GetFlexRowCategories(msfgSrc, StartRow, EndRow, "")
                    SortArr = Split(StrFORSorting, ";", -1, CompareMethod.Binary)
                    If StrFORSorting = "" Then
                        SortUb = -1
                    Else
                        SortUb = UBound(SortArr)
                    End If
                    StringArr = Split(GrpCategory, ";", -1, CompareMethod.Binary)
                    If GrpCategory = "" Then
                        UBstringarr = -1
                    Else
                        UBstringarr = UBound(StringArr)
                    End If
                    For cntr = LBound(StringArr) To UBstringarr
                        firstsrow = searchforcategory(msfgSrc, StringArr(cntr), StartRow, 0, "")
                        ' The block's range ends at the last row of this category that is not
                        ' marked EMPTY, found by scanning up from EndRow. If none is found, the
                        ' range is just firstsrow.
                        parentrowstart = firstsrow
                        For secondsrow = EndRow To firstsrow Step -1
                            If Trim(msfgSrc.TextMatrix(secondsrow, 14)) = StringArr(cntr) Then
                                If InStr(1, msfgSrc.TextMatrix(secondsrow, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then
                                    parentrowstart = secondsrow
                                    Exit For
                                End If
                            End If
                        Next secondsrow
                        ' Same per-category-or-first rule as the key list: "2;4" with two
                        ' categories sorts the first by column 2 and the second by column 4.
                        If SortUb = UBstringarr Then
                            itemprocesssortcolumnstr = SortArr(cntr)
                        Else
                            itemprocesssortcolumnstr = SortArr(0)
                        End If
                        GST_Reconcile_SortRows(msfgSrc, firstsrow, parentrowstart, itemprocesssortcolumnstr, 7, Trim(msfgSrc.TextMatrix(parentrowstart + 1, 11)), Trim(msfgSrc.TextMatrix(parentrowstart + 1, 15)), False, False, StartRow, True, Nothing, 0, Nothing, "", False)
                        ExecuteSort = True
                        ' Clearing GrpCategory lets the whole-block copy further down run.
                        ' ExecuteSort keeps the key-check block from also running.
                        GrpCategory = ""

                    Next cntr
                End If
            End If
        End If

        ' Key checks without granularity: the main loop never ran in this case, so PRColSeldStr
        ' still holds the full PRIMARYKEY value and is split again here.
        If Modify_Recipient = False And Trim(PRColSeldStr) <> "" And ExecuteSort = False And ExportPRGridOnly = False Then
            GrpCategory = GetFlexRowCategories(msfgSrc, StartRow, EndRow, "")
            StringArr = Split(GrpCategory, ";", -1, CompareMethod.Binary)
            If GrpCategory = "" Then
                UBstringarr = -1
            Else
                UBstringarr = UBound(StringArr)
            End If
            PRColArr = Split(PRColSeldStr, ";", -1, CompareMethod.Binary)
            If PRColSeldStr = "" Then
                PRColUB = -1
            Else
                PRColUB = UBound(PRColArr)
            End If

            For cntr = LBound(StringArr) To UBstringarr
                firstsrow = searchforcategory(msfgSrc, StringArr(cntr), StartRow, 0, "")
                parentrowstart = firstsrow
                For secondsrow = EndRow To firstsrow Step -1
                    If Trim(msfgSrc.TextMatrix(secondsrow, 14)) = StringArr(cntr) Then
                        If InStr(1, msfgSrc.TextMatrix(secondsrow, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then
                            parentrowstart = secondsrow
                            Exit For
                        End If
                    End If
                Next secondsrow
                ' Same per-category entry rule as in the main loop. The "!" marks are kept in
                ' PRColPartArr and removed before sorting, so equal keys end up adjacent for
                ' CheckDuplicateRowFound.
                If PRColUB = UBstringarr Then
                    PRColSeldStr = PRColArr(cntr)
                Else
                    PRColSeldStr = PRColArr(0)
                End If

                PRColPartArr = Split(PRColSeldStr, ",", -1, CompareMethod.Binary)
                If PRColSeldStr = "" Then
                    PRColPartUB = -1
                Else
                    PRColPartUB = UBound(PRColPartArr)
                End If
                PRColSeldStr = Replace(PRColSeldStr, "!", "")
                GST_Reconcile_SortRows(msfgSrc, firstsrow, parentrowstart, PRColSeldStr, 7, Trim(msfgSrc.TextMatrix(parentrowstart + 1, 11)), Trim(msfgSrc.TextMatrix(parentrowstart + 1, 15)), False, False, StartRow, True, Nothing, 0, Nothing, "", False)
                ' The error text joins the key headers from the row above the block with " Or ".
                colname = ""
                PRCheckColTypeArr = Split(PRColSeldStr, ",", -1, CompareMethod.Binary)
                If PRColSeldStr = "" Then
                    PRtargeUB = -1
                Else
                    PRtargeUB = UBound(PRCheckColTypeArr)
                End If
                For PrsTartrow1 = LBound(PRCheckColTypeArr) To PRtargeUB
                    If Trim(colname) = "" Then
                        colname = msfgSrc.TextMatrix(firstsrow - 1, CInt(PRCheckColTypeArr(PrsTartrow1)))
                    Else
                        colname = colname + " Or " + msfgSrc.TextMatrix(firstsrow - 1, CInt(PRCheckColTypeArr(PrsTartrow1)))
                    End If
                Next PrsTartrow1

                ' Each row that is neither checked nor EMPTY is stamped first, then tested for a
                ' blank key and for duplicates within the block.
                For PrsTartrow = firstsrow To parentrowstart
                    If (msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED") = False Then
                        If InStr(1, msfgSrc.TextMatrix(PrsTartrow, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then
                            msfgSrc.TextMatrix(PrsTartrow, 6) = "ALREADYCHECKED"
                            ' The last argument is True when the key has more than one column.
                            If CheckPKColNotEmpty(PRColPartArr, PrsTartrow, msfgSrc, PRColPartUB <> 0) Then
                                ' foundrow1 returns the duplicate rows as a comma list. All of
                                ' them are stamped so that each duplicate group gives only one
                                ' error row.
                                If CheckDuplicateRowFound(PRColSeldStr, PrsTartrow, firstsrow, foundrow1, parentrowstart, msfgSrc) = True Then
                                    Err_Occ = True
                                    Call AddRowsToErrGrid(PrsTartrow, PRCheckColTypeArr, "", "Duplicate Rows Found with Same " + colname + " values", msfg_err, firstsrow, PRtargeUB, False)
                                    DupRowArr = Split(foundrow1, ",", -1, CompareMethod.Binary)
                                    If foundrow1 = "" Then
                                        DupRowUB = -1
                                    Else
                                        DupRowUB = UBound(DupRowArr)
                                    End If
                                    For PrsTartrow1 = LBound(DupRowArr) To DupRowUB
                                        msfgSrc.TextMatrix(CInt(DupRowArr(PrsTartrow1)), 6) = "ALREADYCHECKED"
                                    Next PrsTartrow1
                                    ' After the For, PrsTartrow1 is one past the last index, so
                                    ' the cursor jumps to the last duplicate row. For "17,21" the
                                    ' scan resumes at row 22, skipping rows 18–20.
                                    PrsTartrow = CShort(DupRowArr(PrsTartrow1 - 1))
                                    foundrow1 = ""
                                    Erase DupRowArr
                                End If
                            Else
                                ' A blank key is always an error here, but the error row is
                                ' written only outside PR-grid-only mode, which cannot be on in
                                ' this block.
                                Err_Occ = True
                                If Not ExportPRGridOnly Then
                                    Call AddRowsToErrGrid(PrsTartrow, PRCheckColTypeArr, "", colname + " is blank", msfg_err, firstsrow, PRtargeUB, False)
                                End If
                            End If
                        End If
                    End If
                Next PrsTartrow
                ' The copy to MSFG_GST happens at most once, on the last category, and only if no
                ' error was found by then.
                If Err_Occ = False And cntr = UBstringarr Then
                    CopyRowsFrmSrcToDestGrd(msfgSrc, MDIItax.MSFG_GST, StartRow, EndRow)
                End If
            Next cntr
        End If

        ' When no category grouping is left, the whole StartRow..EndRow block is copied to
        ' MSFG_GST once, provided no error occurred. After the key-check block GrpCategory is not
        ' empty, so this copy does not repeat the one made there.
        If Trim(GrpCategory) = "" And Err_Occ = False And ExportPRGridOnly = False Then
            CopyRowsFrmSrcToDestGrd(msfgSrc, MDIItax.MSFG_GST, StartRow, EndRow)
        End If
        ' In PR-grid-only mode the result stays True unless an exception occurs, and comparison
        ' problems are reported only through PRCompareError.
        If ExportPRGridOnly = False Then
            If (msfg_err.Rows > 1) Or (Err_Occ = True) Then
                XportGST2A_To_2 = False
            End If
        End If

        ' The local arrays are released on the normal exit path; the error path skips this.
        Erase granularityColArr
        Erase TargetArr
        Erase PRColArr
        Erase SortArr
        Erase COLArr
        Erase origincolnumArr
        Erase PRTypeArr
        Erase targetcoltypearr
        Erase StringArr
        Erase PRCheckColTypeArr
        Erase PRColPartArr

        Exit Function
' Any runtime error jumps here from wherever it occurred, leaving grids and stamps as they were at
' that point. The function returns False and logs the error description with its name.
ErrHandler:
        XportGST2A_To_2 = False
        func_name = Err.Description + Space(10) + "XportGST2A_To_2"
        Call msglog(func_name, False, True)
    End Function

End Class
