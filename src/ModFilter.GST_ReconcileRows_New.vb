' Reconciles one block of GST rows in the grid msfg1 by grouping rows that share a sort key in
' column 7, then pairing rows whose Origin equals mmpaycode with rows from the other side. It
' writes pairing ids and codes into column 6, the marker $%M$%1$%M$% into column 35, mismatch
' reasons, cell colours and Action values back into the grid. For assessment year 2022 onward, or
' 2021 annual, a rule grid loaded from GST_Reconciliation.txt drives repeated sort-then-pair
' passes, one pass per rule row. Otherwise whole groups are matched on summed columns, and
' near-pairs on tax rate and invoice number are then found among the leftover rows. Both paths end
' by renumbering and expanding the rows. The globals rowsel and no_rwcl_chg and the grid's Redraw
' are changed while the routine runs and are put back on each exit taken after validation.
Imports wingridCAERPV1
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module ModFilter

    ''' <summary>
    ''' DefaultView only decides whether unpaired marked origin rows are hidden and moved to the end
    ''' in the non-rule path. ReconcileFilterID selects which rule rows may colour cells and write
    ''' reasons; "ALL ROWS" selects every rule row, a sheet id selects one, and "MISMATCH" switches
    ''' to red/blue colouring in the non-rule path. SWClosing suppresses every foreground colour
    ''' change but still lets text be written. pb1 is shown and advanced only when the block has 500
    ''' or more rows.
    ''' </summary>
    Public Sub GST_ReconcileRows_New(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal DefaultView As Boolean = False, Optional ByVal ReconcileFilterID As String = "", Optional ByVal SWClosing As Boolean = False, Optional ByRef pb1 As System.Windows.Forms.ProgressBar = Nothing)
        On Error GoTo ReconcileClkErr
        Dim oldrowsel As Boolean, rowselno As Integer, rowcategory As String
        Dim GSTcolnum As Integer, ActionColnum As Integer, DeleteColnum As Integer, TaxRateColnum As Integer, ItcColnum As Integer
        Dim InvNumColnum As Integer, InvNumInterColnum As Integer, vInvoiceUploadCol As Integer, NumofColsSort As Integer
        Dim GeneralPaycode As String, mmpaycode As String, lastcellHasNoMwordId As String
        Dim l, Cnt0, lastrowIndex, GstRowCnt01 As Integer
        Dim invnumdatecol As String, InvoiceNumcolstr As String, ShowProgressbar As Boolean
        Dim HeadArr() As String, tmparr() As String, colar() As String, arrridArr() As String, ColScoreOrTouchedInfoArr() As String, numbervar1() As String
        Dim TempcolnumArr() As Integer, isoRowDict, ovsRowDict, pairRowDict As Dictionary(Of String, String)
        Dim Flag_DefaultView As Boolean, OldFrow As Integer, ovscoreval As Double, Flag26Alast3ColV As Integer, frmwinhideGrid As winhidegrid
        Dim SheetIdCol, AmountCompareCol, dval, Cnt4, rowidcolwingrid, CellBackColorCol As Integer
        ' The value -2 means no HEADCOMPARE column was found in the rule grid, and the head loops
        ' then fall back to UBound(HeadArr). The value -1 means the HEADCOMPARE parameter is
        ' empty, which makes those loops run zero times.
        Dim Num_Of_ColsforMatch As Integer = -2
        Dim vlReconRowCount, i0, i1, Cnt5, cnt1, arrridUbound, rowarrayubound, Num_Of_ColsforPair, rindx As Integer
        Dim colval, colval1, rc1, firstrowIndex, lastrow2 As Integer, i_Coll As Integer
        Dim CellColorName As String, ColScoreOrTouchedInfo_Str As String, PrevpairingKey As String, IsoGroupid As String, CellValueStr As String
        Dim ScoreDiff As Double, returnflag As Boolean
        Dim RCNoMatchColStr As String, reconcilematchAllColStr As String, TabSortColsStr As String, Num_Of_ColsforNoMatch As Integer, Num_of_TabSummCols As Integer
        Dim CellHasNoMwordflag As Boolean, GroupMatchFlag As Boolean, GroupRedraw As Boolean
        Dim Num_of_origincntarr() As Double, Num_of_repositoriescntarr() As Double
        Dim rowIndex, originrowIndex, blankrowInd, matchfirstrowIndex, matchlastrowIndex, TempLastrowno As Integer

        RCNoMatchColStr = ""
        PrevpairingKey = ""
        GeneralPaycode = ""
        mmpaycode = ""

        ' The current row selection is saved first, because processformula calls below move rowsel
        ' to each row they touch. Every exit taken after validation puts the saved value back.
        rowselno = rowsel
        ' Validation runs before any state is changed, so this early exit needs no restore.
        If frmfbt.sinputvalidations(msfg1) = False Then
            Exit Sub
        End If
        frmfbt.makeinvisible()
        ' Redraw is switched off for the whole run to avoid repainting after each cell write. The
        ' old value is restored on normal exits, while the error handler forces it to True
        ' instead.
        oldrowsel = msfg1.Redraw
        msfg1.Redraw = False
        ' The global no_rwcl_chg is raised to 1 for the duration of the run and reset to 0 on each
        ' later exit, including the error handler.
        no_rwcl_chg = 1

        ' The category string built from all rows is what GetGSTColnum and searchforcategory use
        ' to locate columns and the first data row. The code treats a returned column of -1 as
        ' absent.
        rowcategory = GetFlexRowCategories(msfg1, 0, msfg1.Rows - 1, "")

        GSTcolnum = GetGSTColnum(msfg1, rowcategory, "Origin", -1, -1)
        ActionColnum = GetGSTColnum(msfg1, rowcategory, "Action", -1, -1)
        DeleteColnum = GetGSTColnum(msfg1, rowcategory, "Delete", -1, -1)

        ' When a Delete column exists, it takes the place of the Action column for every Accept,
        ' Reject and Matched write below.
        If DeleteColnum <> -1 Then
            ActionColnum = DeleteColnum
        End If

        TaxRateColnum = GetGSTColnum(msfg1, rowcategory, "Tax Rate(%)", -1, -1)
        ItcColnum = GetGSTColnum(msfg1, rowcategory, "ITC", -1, -1)
        InvNumColnum = GetGSTColnum(msfg1, rowcategory, "Invoice No.", -1, -1)
        InvNumInterColnum = GetGSTColnum(msfg1, rowcategory, "InvoiceNumInter", -1, -1)
        vInvoiceUploadCol = GetGSTColnum(msfg1, rowcategory, "Uploaded", -1, -1)
        ' Column 7 is the group key throughout: rows are grouped by equal, trimmed,
        ' case-insensitive text in this column after each sort.
        NumofColsSort = 7


        ' mmpaycode is the 1A2A_ID argument taken from the origin string, upper-cased and trimmed.
        ' Rows whose Origin column equals it are treated as one side of every pairing, and all
        ' other rows as the other side.
        If get_origin_str(GeneralPaycode, msfg1, 1, -1, False) = True Then
            mmpaycode = UCase(Trim(getArgColVal("1A2A_ID", GeneralPaycode)))
            lastcellHasNoMwordId = UCase(Trim(getArgColVal("PRSR_ID", GeneralPaycode)))
        End If
        ' Cnt0 is the first row of the category. lastrowIndex is found by scanning upward from the
        ' bottom for the last row whose column 14 equals that of Cnt0. Because the scan ends at
        ' Cnt0 itself, lastrowIndex is never below Cnt0. Data rows are then Cnt0 through
        ' lastrowIndex - 1.
        Cnt0 = searchforcategory(msfg1, rowcategory, 0, 1, "")
        For l = msfg1.Rows - 1 To Cnt0 Step -1
            If msfg1.get_TextMatrix(l, 14) = msfg1.get_TextMatrix(Cnt0, 14) Then lastrowIndex = l : Exit For
        Next
        ' A block with fewer than two rows between Cnt0 and lastrowIndex has nothing to reconcile,
        ' so the saved state is restored and the routine returns.
        If lastrowIndex - Cnt0 < 1 Then
            rowsel = rowselno
            no_rwcl_chg = 0
            msfg1.Redraw = oldrowsel

            Exit Sub
        End If

        ReconcileFilterID = UCase(Trim(ReconcileFilterID))

        GstRowCnt01 = lastrowIndex
        ' The blank row found here supplies two strings, from columns 11 and 15. These are passed
        ' unchanged to every sort and to checkfordatavalidity. If no blank row is found, the run
        ' is logged and abandoned with state restored.
        GstRowCnt01 = GSTsearchblankrow(msfg1, lastrowIndex, Cnt0)
        If GstRowCnt01 = -1 Then
            msglog("last blank row not found reconcile      GST_ReconcileRows_New", False, True)
            rowsel = rowselno
            no_rwcl_chg = 0
            msfg1.Redraw = oldrowsel

            Exit Sub
        End If
        invnumdatecol = Trim(msfg1.get_TextMatrix(GstRowCnt01, 11))
        InvoiceNumcolstr = Trim(msfg1.get_TextMatrix(GstRowCnt01, 15))

        ' The progress bar appears only for blocks of 500 or more rows. For 1000 rows, Maximum =
        ' 12 + CShort(1000 * 10 / 1000) = 22. Its width is a quarter of the grid width, and its
        ' Top and Left are half of the grid's position plus size minus the bar's size, computed in
        ' twips.
        If (lastrowIndex - Cnt0 + 1) >= 500 Then
            pb1.Value = 0
            pb1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Width) / 4)
            pb1.Height = VB6.TwipsToPixelsY(400)
            pb1.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfg1.Top) + VB6.PixelsToTwipsY(msfg1.Height) - VB6.PixelsToTwipsY(pb1.Height)) / 2)
            pb1.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(msfg1.Left) + VB6.PixelsToTwipsX(msfg1.Width) - VB6.PixelsToTwipsX(pb1.Width)) / 2)
            ShowProgressbar = True
            pb1.Visible = True
            pb1.BringToFront()
            pb1.Maximum = 12 + CShort(((lastrowIndex - Cnt0 + 1) * 10) / 1000)
            pb1.Value = pb1.Value + 1
        Else
            ShowProgressbar = False
        End If


        HeadArr = Nothing
        ' Two slots hold the OLE colours for a pair: index 0 for the origin-side row and index 1
        ' for the partner row, both filled from the CELLDIFFCOLOR rule column.
        TempcolnumArr = New Integer(1) {}

        ' All three dictionaries are cleared for each group. isoRowDict holds the group's origin
        ' rows and pairRowDict holds rows already paired in this group. ovsRowDict holds rows
        ' whose Mismatch Reason was non-empty or was just written, so their reason can be cleared
        ' if they end up unpaired.
        isoRowDict = New Dictionary(Of String, String)
        ovsRowDict = New Dictionary(Of String, String)
        pairRowDict = New Dictionary(Of String, String)
        ColScoreOrTouchedInfoArr = New String(CSIDL_USERAPPDATA - 1) {}

        ' The rule-driven path is taken for assessment year 2022 onward, or for 2021 when the
        ' period name is ANNUAL. Every other year uses the group-total path in the Else branch.
        If ay_First_part >= 2022 OrElse (ay_First_part = 2021 AndAlso UCase(Trim(gst_get_monthname_or_annual())) = "ANNUAL") Then
            Flag_DefaultView = True
        Else
            Flag_DefaultView = False
        End If

        If Flag_DefaultView Then


            ' The global frow is set to 0 while the rule grid is read and evaluated, then restored
            ' after the With block.
            OldFrow = frow
            frow = 0
            ' The tolerance comes from evaluating the formula named by the
            ' ReconcileDiffIgnoreAmtFormula constant. Val turns a non-numeric result into 0, which
            ' then allows only exact amounts in diffignore mode.
            ovscoreval = Val(get_result_from_formula(msfg1, GetGlobalConstantValue("ReconcileDiffIgnoreAmtFormula", "")))

            ' Both one-sided filter names collapse to ISOLATED, so that they select the rule row
            ' whose SHEETID is isolated. For example, with mmpaycode "4A", the filter "BOOKS ONLY
            ' (NOT IN 4A)" becomes ISOLATED.
            If ReconcileFilterID = mmpaycode & " ONLY (NOT IN BOOKS)" OrElse ReconcileFilterID = "BOOKS ONLY (NOT IN " & mmpaycode & ")" Then
                ReconcileFilterID = "ISOLATED"
            End If
            Flag26Alast3ColV = GetGSTColnum(msfg1, rowcategory, "Mismatch Reason", -1, -1)

            frmwinhideGrid = New winhidegrid
            ' The rule grid is filled from GST_Reconciliation.txt under curdir1\Miscdb. Row 1
            ' holds per-column parameters, row 2 holds column role names, and rows 5 to .Rows - 2
            ' are rule rows handled in order.
            FileReadWrite((curdir1 & "\Miscdb\" & "GST_Reconciliation.txt"), True, CSIDL_ALLUSER_DESKTOP, "", "RA", ColScoreOrTouchedInfoArr, "", frmwinhideGrid, "", "", False, False, "GST_ReconcileRows_New", False, Nothing)

            With frmwinhideGrid

                ' The bar maximum is recomputed from the rule count. For 1000 data rows and a rule
                ' grid of 10 rows: 1 + CShort(1000 * 5 * 2 / 1000) = 11.
                If ShowProgressbar = True Then
                    pb1.Maximum = 1 + CShort(((lastrowIndex - Cnt0 + 1) * (.Rows - 5) * 2) / 1000)
                End If

                ' Header parameters that start with "[" or "S#" are treated as formulas. They are
                ' replaced by their value on msfg1 before any rule row reads them.
                For i1 = 1 To .Cols - 1
                    If Not (Left(LTrim(.get_TextMatrix(1, i1)), 1) <> "[" AndAlso Left(LTrim(.get_TextMatrix(1, i1)), 2) <> "S#") Then
                        .set_TextMatrix(1, i1, get_result_from_formula(msfg1, .get_TextMatrix(1, i1)))
                    End If
                    ' Row 2 roles locate the key rule columns. AMOUNTCOMPARE's parameter is the
                    ' amount column compared between rows, and HEADCOMPARE's parameter is a comma
                    ' list of grid columns whose signs must agree. The loops that colour cells
                    ' walk from HEADCOMPARE down to SHEETID + 1, so they rely on SHEETID lying to
                    ' the left of HEADCOMPARE.
                    If UCase(Trim(.get_TextMatrix(2, i1))) = "SHEETID" Then
                        SheetIdCol = i1
                    ElseIf UCase(Trim(.get_TextMatrix(2, i1))) = "AMOUNTCOMPARE" Then
                        AmountCompareCol = i1
                        dval = CInt(Val(.get_TextMatrix(1, i1)))

                    ElseIf UCase(Trim(.get_TextMatrix(2, i1))) = "HEADCOMPARE" Then
                        Cnt4 = i1
                        HeadArr = Split(.get_TextMatrix(1, i1), ",")
                        If .get_TextMatrix(1, i1) = "" Then
                            Num_Of_ColsforMatch = -1
                        Else
                            Num_Of_ColsforMatch = UBound(HeadArr)
                        End If
                    ElseIf UCase(Trim(.get_TextMatrix(2, i1))) = "RESULTID" Then
                        rowidcolwingrid = i1
                    ElseIf UCase(Trim(.get_TextMatrix(2, i1))) = "CELLDIFFCOLOR" Then
                        CellBackColorCol = i1
                    End If
                Next
                ' The id counter is shared by all rule rows in this run, so ids keep rising across
                ' passes. If the first rule produces three pairs (0001 to 0003), the next rule
                ' starts at 0004.
                vlReconRowCount = 1


                For i0 = 5 To .Rows - 2
                    ' The RESULTID cell is split on "|" into id templates. Template 0 is used for
                    ' the origin row of a pair and template 1 for its partner, and "*" in a
                    ' template is replaced by the four-digit counter.
                    arrridArr = Split(.get_TextMatrix(i0, rowidcolwingrid), "|")
                    If .get_TextMatrix(i0, rowidcolwingrid) = "" Then
                        arrridUbound = -1
                    Else
                        arrridUbound = UBound(arrridArr)
                    End If

                    If .get_TextMatrix(i0, CellBackColorCol) <> "" Then 'Just to Initialize the Array Values to remove previously assigned Values of Cell Back Color Col.
                        For Cnt5 = 0 To 1
                            CellColorName = UCase(Trim(Split(.get_TextMatrix(i0, CellBackColorCol), "|")(Cnt5)))
                            If CellColorName = "BLUE" Then
                                TempcolnumArr(Cnt5) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue)
                            ElseIf CellColorName = "RED" Then
                                TempcolnumArr(Cnt5) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)
                            End If
                        Next
                    End If


                    ' The sort key for this rule row is the comma list of row-1 parameters from
                    ' every PAIRINGKEY column whose cell reads "match" or "sort", in column order.
                    ' Mid strips the leading comma.
                    ColScoreOrTouchedInfo_Str = ""
                    For i1 = 1 To .Cols - 1
                        If UCase(Trim(.get_TextMatrix(2, i1))) = "PAIRINGKEY" Then
                            If .get_TextMatrix(i0, i1) = "match" OrElse .get_TextMatrix(i0, i1) = "sort" Then ColScoreOrTouchedInfo_Str = ColScoreOrTouchedInfo_Str & "," & .get_TextMatrix(1, i1)
                        End If
                    Next
                    ColScoreOrTouchedInfo_Str = Mid(ColScoreOrTouchedInfo_Str, 2)


                    ' A full re-sort, with last argument False, runs when there is no previous key
                    ' or the new key is not a prefix of the previous one. A re-sort with last
                    ' argument True runs when the new key is a shorter prefix, for example "9,10"
                    ' after "9,10,11". An identical key causes no sort, and an empty key never
                    ' sorts.
                    If Not ((PrevpairingKey & ",").StartsWith(ColScoreOrTouchedInfo_Str & ",") AndAlso PrevpairingKey <> "") Then
                        PrevpairingKey = ColScoreOrTouchedInfo_Str
                        If ColScoreOrTouchedInfo_Str <> "" Then
                            GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - 1, PrevpairingKey, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
                        End If
                    Else
                        If PrevpairingKey <> ColScoreOrTouchedInfo_Str Then
                            PrevpairingKey = ColScoreOrTouchedInfo_Str
                            If ColScoreOrTouchedInfo_Str <> "" Then
                                GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - 1, PrevpairingKey, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", True)
                            End If
                        End If
                    End If

                    ' A rule row whose SHEETID is "isolated" does no pairing. Each unmarked row
                    ' gets an id from template 0 (origin) or 1 (other side), and the counter
                    ' advances once per such row.
                    If .get_TextMatrix(i0, SheetIdCol) <> "isolated" Then
                        cnt1 = Cnt0
                        Do While cnt1 < lastrowIndex
                            ' A row starts a group only if its key column is non-empty. On later
                            ' rule rows it must also not yet carry the marker. The first rule row
                            ' (i0 = 5) therefore revisits every row, while later rules work only
                            ' on rows still unpaired.
                            If Not (Trim(msfg1.get_TextMatrix(cnt1, NumofColsSort)) = "" OrElse (i0 <> 5 AndAlso InStr(1, msfg1.get_TextMatrix(cnt1, 35), "$%M$%1$%M$%") <> 0)) Then
                                IsoGroupid = ","
                                firstrowIndex = cnt1
                                isoRowDict.Clear()
                                ovsRowDict.Clear()
                                pairRowDict.Clear()

                                ' The group runs while column 7 matches the first row's value.
                                ' Inside it, origin rows are collected in IsoGroupid as ",r1,r2,".
                                ' Rows with a Mismatch Reason are noted, except marked rows on
                                ' later rule rows.
                                Do While UCase(Trim(msfg1.get_TextMatrix(cnt1, NumofColsSort))) = UCase(Trim(msfg1.get_TextMatrix(firstrowIndex, NumofColsSort)))
                                    If Not (i0 <> 5 AndAlso InStr(1, msfg1.get_TextMatrix(cnt1, 35), "$%M$%1$%M$%") <> 0) Then
                                        If UCase(Trim(msfg1.get_TextMatrix(cnt1, GSTcolnum))) = mmpaycode Then
                                            IsoGroupid = IsoGroupid & cnt1 & ","
                                            isoRowDict.Add(cnt1, cnt1)
                                        End If
                                        If Flag26Alast3ColV <> -1 Then
                                            If msfg1.get_TextMatrix(cnt1, Flag26Alast3ColV) <> "" Then
                                                ovsRowDict.Add(cnt1, cnt1)
                                            End If
                                        End If
                                    End If
                                    ' On the first rule row, every hidden row reached in a group
                                    ' is given the standard row height again.
                                    If i0 = 5 AndAlso msfg1.get_RowHeight(cnt1) = 0 Then msfg1.set_RowHeight(cnt1, rowheight)
                                    cnt1 = cnt1 + 1
                                    If ShowProgressbar = True AndAlso cnt1 Mod 1000 = 0 Then
                                        pb1.Value = pb1.Value + 1
                                    End If
                                Loop
                                ' lastrow2 is the last row of the group, because cnt1 has already
                                ' stepped one past it.
                                lastrow2 = cnt1 - 1

                                ' A group with no origin row, or with only one row, cannot form a
                                ' pair. On the first rule row its rows simply lose any old marker.
                                If IsoGroupid = "," OrElse firstrowIndex = lastrow2 Then
                                    If i0 = 5 Then
                                        For colval1 = firstrowIndex To lastrow2
                                            If InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") > 0 Then
                                                msfg1.set_TextMatrix(colval1, 35, RemoveSpaceColSpecialStringValues(msfg1.get_TextMatrix(colval1, 35), "M"))
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Splitting ",3,5," gives "", "3", "5", "", so UBound is 3 and
                                    ' the rindx loop below runs from 1 to 2, visiting rows 3 and 5
                                    ' and skipping the empty ends.
                                    colar = Split(IsoGroupid, ",")
                                    If IsoGroupid = "" Then
                                        rowarrayubound = -1
                                    Else
                                        rowarrayubound = UBound(colar)
                                    End If
                                    ' The AMOUNTCOMPARE cell holds one or more modes separated by
                                    ' "/", handled in order. Rows paired under an earlier mode
                                    ' stay in pairRowDict, so a later mode only sees what is left.
                                    ' For example, "match/diffignore" tries exact amounts first,
                                    ' then near amounts.
                                    tmparr = Split(.get_TextMatrix(i0, AmountCompareCol), "/")
                                    If .get_TextMatrix(i0, AmountCompareCol) = "" Then
                                        Num_Of_ColsforPair = -1
                                    Else
                                        Num_Of_ColsforPair = UBound(tmparr)
                                    End If

                                    For i_Coll = LBound(tmparr) To Num_Of_ColsforPair
                                        For rindx = LBound(colar) + 1 To rowarrayubound - 1
                                            colval = CInt(Val(colar(rindx)))
                                            ' Each origin row not yet paired searches the group
                                            ' for a partner. Later rule rows skip origin rows that
                                            ' already carry the marker.
                                            If Not (i0 <> 5 AndAlso InStr(1, msfg1.get_TextMatrix(colval, 35), "$%M$%1$%M$%") <> 0) AndAlso Not pairRowDict.ContainsKey(colval) Then
                                                rc1 = -1 : ScoreDiff = -1
                                                For colval1 = firstrowIndex To lastrow2
                                                    ' Candidates are group rows that are not origin
                                                    ' rows, not yet paired, and, on later rule rows, not
                                                    ' marked.
                                                    If Not (isoRowDict.ContainsKey(colval1) OrElse pairRowDict.ContainsKey(colval1)) Then
                                                        If Not (i0 <> 5 AndAlso InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") <> 0) Then
                                                            returnflag = True
                                                            ' When the rule's HEADCOMPARE cell is "match", every
                                                            ' listed head column must have the same sign on both
                                                            ' rows (both greater than 0, or both not). A single
                                                            ' disagreement rejects the candidate.
                                                            If .get_TextMatrix(i0, Cnt4) = "match" Then
                                                                For Cnt5 = 0 To IIf(Num_Of_ColsforMatch <> -2, Num_Of_ColsforMatch, UBound(HeadArr))
                                                                    If ((Val(Replace(msfg1.get_TextMatrix(colval1, CInt(HeadArr(Cnt5))), ",", "")) > 0) <> (Val(Replace(msfg1.get_TextMatrix(colval, CInt(HeadArr(Cnt5))), ",", "")) > 0)) Then returnflag = False : Exit For
                                                                Next
                                                            End If
                                                            If returnflag = True Then
                                                                ' In "match" mode, the first candidate with an equal
                                                                ' amount wins and Exit For ends the search. Other
                                                                ' modes keep the candidate with the smallest
                                                                ' absolute difference, and on ties the earlier row
                                                                ' is kept. For example, with amount 100 and
                                                                ' candidates 98 and 103, row 98 is chosen with
                                                                ' ScoreDiff 2.
                                                                If tmparr(i_Coll) = "match" Then
                                                                    If (Val(Replace(msfg1.get_TextMatrix(colval1, dval), ",", "")) = Val(Replace(msfg1.get_TextMatrix(colval, dval), ",", ""))) Then rc1 = colval1 : Exit For
                                                                Else
                                                                    If (ScoreDiff = -1 OrElse Math.Abs(Val(Replace(msfg1.get_TextMatrix(colval1, dval), ",", "")) - Val(Replace(msfg1.get_TextMatrix(colval, dval), ",", ""))) < ScoreDiff) Then
                                                                        ScoreDiff = Math.Abs(Val(Replace(msfg1.get_TextMatrix(colval1, dval), ",", "")) - Val(Replace(msfg1.get_TextMatrix(colval, dval), ",", "")))
                                                                        ' In diffignore mode, ScoreDiff still drops to the
                                                                        ' best difference seen, but a partner is taken only
                                                                        ' within tolerance. With tolerance 1 and candidates
                                                                        ' 98 then 103, ScoreDiff becomes 2 and is rejected,
                                                                        ' 103 is not below 2, and no pair results.
                                                                        If tmparr(i_Coll) = "diffignore" Then
                                                                            If Val(CStr(ScoreDiff)) <= Val(CStr(ovscoreval)) Then rc1 = colval1
                                                                        Else
                                                                            rc1 = colval1
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next

                                                ' Both rows of the pair are recorded before the
                                                ' group is rewritten, so neither can be chosen again
                                                ' in this group under any mode.
                                                If rc1 <> -1 Then
                                                    pairRowDict.Add(colval, colval)
                                                    pairRowDict.Add(rc1, rc1)
                                                    For colval1 = firstrowIndex To lastrow2
                                                        If colval1 = colval OrElse colval1 = rc1 Then
                                                            ' The marker is added only when absent, so repeated
                                                            ' passes do not stack it.
                                                            If InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") = 0 Then
                                                                msfg1.set_TextMatrix(colval1, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(colval1, 35), "M", "1", 0))
                                                            End If
                                                            ' The new id is written only when it differs, and
                                                            ' each real change is followed by
                                                            ' setflags_forfile_edit(False). For example, a
                                                            ' template "G*" with counter 12 gives "G0012".
                                                            If msfg1.get_TextMatrix(colval1, 6) <> Replace(arrridArr(IIf(colval1 = colval, 0, 1)), "*", VB6.Format(vlReconRowCount, "0000")) Then
                                                                msfg1.set_TextMatrix(colval1, 6, Replace(arrridArr(IIf(colval1 = colval, 0, 1)), "*", VB6.Format(vlReconRowCount, "0000")))
                                                                setflags_forfile_edit(False)
                                                            End If
                                                            CellValueStr = ""
                                                            ' Cells are coloured and a reason written only when
                                                            ' the rule has a CELLDIFFCOLOR value and the filter
                                                            ' is "ALL ROWS" or equals this rule's SHEETID.
                                                            ' Otherwise the Else branch clears the reason and
                                                            ' resets the colours.
                                                            If Not (.get_TextMatrix(i0, CellBackColorCol) = "" OrElse (ReconcileFilterID <> UCase(Trim(.get_TextMatrix(i0, SheetIdCol))) AndAlso ReconcileFilterID <> "ALL ROWS")) Then
                                                                ' The rule columns are walked from HEADCOMPARE down
                                                                ' to SHEETID + 1, and each column whose cell
                                                                ' contains "mismatch" may add to the reason. "Tax"
                                                                ' is assigned rather than appended, while "Invoice
                                                                ' Details" is appended after a comma, so the final
                                                                ' text depends on the order in which the columns are
                                                                ' visited.
                                                                For i1 = Cnt4 To SheetIdCol + 1 Step -1
                                                                    If i1 = Cnt4 Then
                                                                        For Cnt5 = 0 To IIf(Num_Of_ColsforMatch <> -2, Num_Of_ColsforMatch, UBound(HeadArr))
                                                                            ' A head column is flagged when the two rows' signs
                                                                            ' differ. The cell is then painted with this row's
                                                                            ' pair colour; otherwise it is reset to the fixed
                                                                            ' colour 8388608. Each colour is read before it is
                                                                            ' written, and SWClosing skips both.
                                                                            If InStr(1, .get_TextMatrix(i0, i1), "mismatch", vbTextCompare) > 0 AndAlso (Val(Replace(msfg1.get_TextMatrix(colval, CInt(HeadArr(Cnt5))), ",", "")) > 0) <> (Val(Replace(msfg1.get_TextMatrix(rc1, CInt(HeadArr(Cnt5))), ",", "")) > 0) Then
                                                                                If InStr(1, CellValueStr, "Tax", vbTextCompare) = 0 Then
                                                                                    CellValueStr = "Tax"
                                                                                End If
                                                                                If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5))) <> TempcolnumArr(IIf(colval1 = colval, 0, 1)) Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5)), TempcolnumArr(IIf(colval1 = colval, 0, 1)))
                                                                                End If

                                                                            Else
                                                                                If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5))) <> 8388608 Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5)), 8388608)
                                                                                End If
                                                                            End If
                                                                        Next
                                                                    ElseIf i1 = AmountCompareCol Then
                                                                        ' The amount column is flagged only when the
                                                                        ' difference exceeds the tolerance. For example,
                                                                        ' with tolerance 1, amounts 100 and 98 are flagged,
                                                                        ' while 100 and 99.5 are not.
                                                                        If InStr(1, .get_TextMatrix(i0, i1), "mismatch", vbTextCompare) > 0 AndAlso Math.Abs(Val(Replace(msfg1.get_TextMatrix(rc1, dval), ",", "")) - Val(Replace(msfg1.get_TextMatrix(colval, dval), ",", ""))) > Val(CStr(ovscoreval)) Then
                                                                            If InStr(1, CellValueStr, "Tax", vbTextCompare) = 0 Then
                                                                                CellValueStr = "Tax"
                                                                            End If
                                                                            If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, dval, colval1, dval) <> TempcolnumArr(IIf(colval1 = colval, 0, 1)) Then
                                                                                msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, dval, colval1, dval, TempcolnumArr(IIf(colval1 = colval, 0, 1)))
                                                                            End If

                                                                        Else
                                                                            If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, dval, colval1, dval) <> 8388608 Then
                                                                                msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, dval, colval1, dval, 8388608)
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        ' Any other rule column's row-1 parameter is a grid
                                                                        ' column number, compared as raw text between the
                                                                        ' two rows. When that number is the InvoiceNumInter
                                                                        ' column, the colour goes to the Invoice No. column
                                                                        ' instead.
                                                                        If InStr(1, .get_TextMatrix(i0, i1), "mismatch", vbTextCompare) > 0 AndAlso msfg1.get_TextMatrix(colval, CInt(Val(.get_TextMatrix(1, i1)))) <> msfg1.get_TextMatrix(rc1, CInt(Val(.get_TextMatrix(1, i1)))) Then
                                                                            If InStr(1, CellValueStr, "Invoice Details", vbTextCompare) = 0 Then
                                                                                If CellValueStr = "" Then CellValueStr = "Invoice Details" Else CellValueStr = CellValueStr & ", Invoice Details"
                                                                            End If

                                                                            If Val(.get_TextMatrix(1, i1)) = InvNumInterColnum Then
                                                                                If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum) <> TempcolnumArr(IIf(colval1 = colval, 0, 1)) Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum, TempcolnumArr(IIf(colval1 = colval, 0, 1)))
                                                                                End If
                                                                            Else
                                                                                If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1))) <> TempcolnumArr(IIf(colval1 = colval, 0, 1)) Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1)), TempcolnumArr(IIf(colval1 = colval, 0, 1)))
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            If Val(.get_TextMatrix(1, i1)) = InvNumInterColnum Then
                                                                                If SWClosing = False AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum) <> 8388608 Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum, 8388608)
                                                                                End If
                                                                            Else
                                                                                ' The empty-parameter check here guards the CInt
                                                                                ' conversion; the mismatch branch above has no such
                                                                                ' check.
                                                                                If SWClosing = False AndAlso .get_TextMatrix(1, i1) <> "" AndAlso msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1))) <> 8388608 Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1)), 8388608)
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Next
                                                                ' The reason is written only when it changes. The
                                                                ' row is then added to ovsRowDict so that a later
                                                                ' unpaired outcome can clear it.
                                                                If Flag26Alast3ColV <> -1 Then
                                                                    If msfg1.get_TextMatrix(colval1, Flag26Alast3ColV) <> CellValueStr Then
                                                                        msfg1.set_TextMatrix(colval1, Flag26Alast3ColV, CellValueStr)
                                                                        setflags_forfile_edit(False)
                                                                        If Not ovsRowDict.ContainsKey(colval1) Then ovsRowDict.Add(colval1, colval1)
                                                                    End If
                                                                End If

                                                            Else
                                                                If Flag26Alast3ColV <> -1 Then
                                                                    If msfg1.get_TextMatrix(colval1, Flag26Alast3ColV) <> "" Then
                                                                        msfg1.set_TextMatrix(colval1, Flag26Alast3ColV, "")
                                                                        setflags_forfile_edit(False)
                                                                    End If
                                                                End If

                                                                ' Without colouring, every column covered by the
                                                                ' rule gets the fixed colour 8388608 again. This
                                                                ' covers the HEADCOMPARE list, Invoice No. for the
                                                                ' InvoiceNumInter parameter, and each other
                                                                ' parameter column, but only parameters that are
                                                                ' non-empty.
                                                                If SWClosing = False Then
                                                                    For i1 = SheetIdCol + 1 To Cnt4
                                                                        If .get_TextMatrix(1, i1) <> "" Then
                                                                            If i1 = Cnt4 Then
                                                                                For Cnt5 = 0 To IIf(Num_Of_ColsforMatch <> -2, Num_Of_ColsforMatch, UBound(HeadArr))
                                                                                    If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5))) <> 8388608 Then
                                                                                        msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(HeadArr(Cnt5)), colval1, CInt(HeadArr(Cnt5)), 8388608)
                                                                                    End If
                                                                                Next
                                                                            ElseIf Val(.get_TextMatrix(1, i1)) = InvNumInterColnum Then
                                                                                If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum) <> 8388608 Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, InvNumColnum, colval1, InvNumColnum, 8388608)
                                                                                End If
                                                                            Else
                                                                                If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1))) <> 8388608 Then
                                                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, colval1, CInt(.get_TextMatrix(1, i1)), colval1, CInt(.get_TextMatrix(1, i1)), 8388608)
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        Else
                                                            ' Rows in the group that are in no pair of this pass
                                                            ' lose their old marker only on the first pass and the
                                                            ' first mode. Their reason is cleared once they are
                                                            ' unmarked.
                                                            If i0 = 5 AndAlso i_Coll = 0 AndAlso Not pairRowDict.ContainsKey(colval1) AndAlso InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") > 0 Then
                                                                msfg1.set_TextMatrix(colval1, 35, RemoveSpaceColSpecialStringValues(msfg1.get_TextMatrix(colval1, 35), "M"))
                                                            End If
                                                            If InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") = 0 AndAlso Flag26Alast3ColV <> -1 Then
                                                                If msfg1.get_TextMatrix(colval1, Flag26Alast3ColV) <> "" Then
                                                                    msfg1.set_TextMatrix(colval1, Flag26Alast3ColV, "")
                                                                    setflags_forfile_edit(False)
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' The counter advances once per pair, after both
                                                    ' rows have received the same number.
                                                    vlReconRowCount = vlReconRowCount + 1
                                                Else
                                                    ' When no partner is found, the group's unpaired
                                                    ' rows lose their old marker, but only on the first
                                                    ' rule row and first mode. Rows listed in ovsRowDict
                                                    ' lose their reason once they are unmarked.
                                                    For colval1 = firstrowIndex To lastrow2
                                                        If i0 = 5 AndAlso i_Coll = 0 AndAlso Not pairRowDict.ContainsKey(colval1) AndAlso InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") > 0 Then
                                                            msfg1.set_TextMatrix(colval1, 35, RemoveSpaceColSpecialStringValues(msfg1.get_TextMatrix(colval1, 35), "M"))
                                                        End If
                                                        If ovsRowDict.ContainsKey(colval1) AndAlso Flag26Alast3ColV <> -1 Then
                                                            If msfg1.get_TextMatrix(colval1, Flag26Alast3ColV) <> "" AndAlso InStr(1, msfg1.get_TextMatrix(colval1, 35), "$%M$%1$%M$%") = 0 Then
                                                                msfg1.set_TextMatrix(colval1, Flag26Alast3ColV, "")
                                                                setflags_forfile_edit(False)
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    Next
                                End If
                            Else
                                ' A row skipped as a group start because its key is empty or it is
                                ' already marked on a later rule row still advances the scan. On
                                ' the first rule row it is unhidden and unmarked, and its reason
                                ' is cleared if it is left unmarked.
                                If i0 = 5 Then
                                    If msfg1.get_RowHeight(cnt1) = 0 Then msfg1.set_RowHeight(cnt1, rowheight)
                                    If InStr(1, msfg1.get_TextMatrix(cnt1, 35), "$%M$%1$%M$%") > 0 Then
                                        msfg1.set_TextMatrix(cnt1, 35, RemoveSpaceColSpecialStringValues(msfg1.get_TextMatrix(cnt1, 35), "M"))
                                    End If
                                End If
                                If InStr(1, msfg1.get_TextMatrix(cnt1, 35), "$%M$%1$%M$%") = 0 AndAlso Flag26Alast3ColV <> -1 Then
                                    If msfg1.get_TextMatrix(cnt1, Flag26Alast3ColV) <> "" Then
                                        msfg1.set_TextMatrix(cnt1, Flag26Alast3ColV, "")
                                        setflags_forfile_edit(False)
                                    End If
                                End If
                                cnt1 = cnt1 + 1
                                If ShowProgressbar = True AndAlso cnt1 Mod 1000 = 0 Then
                                    pb1.Value = pb1.Value + 1
                                End If
                            End If
                        Loop
                    Else
                        ' Every row still unmarked gets an isolated id: template 0 for origin rows
                        ' and template 1 otherwise, with a fresh number per row. Its reason is
                        ' cleared, its rule columns are reset to colour 8388608 unless SWClosing
                        ' is set, and it is unhidden.
                        For cnt1 = Cnt0 To lastrowIndex - 1
                            If InStr(1, msfg1.get_TextMatrix(cnt1, 35), "$%M$%1$%M$%") = 0 Then
                                If Flag26Alast3ColV <> -1 AndAlso msfg1.get_TextMatrix(cnt1, Flag26Alast3ColV) <> "" Then
                                    msfg1.set_TextMatrix(cnt1, Flag26Alast3ColV, "")
                                    setflags_forfile_edit(False)
                                End If
                                If UCase(Trim(msfg1.get_TextMatrix(cnt1, GSTcolnum))) = mmpaycode Then
                                    If msfg1.get_TextMatrix(cnt1, 6) <> Replace(arrridArr(0), "*", VB6.Format(vlReconRowCount, "0000")) Then
                                        msfg1.set_TextMatrix(cnt1, 6, Replace(arrridArr(0), "*", VB6.Format(vlReconRowCount, "0000")))
                                        setflags_forfile_edit(False)
                                    End If
                                Else
                                    If msfg1.get_TextMatrix(cnt1, 6) <> Replace(arrridArr(1), "*", VB6.Format(vlReconRowCount, "0000")) Then
                                        msfg1.set_TextMatrix(cnt1, 6, Replace(arrridArr(1), "*", VB6.Format(vlReconRowCount, "0000")))
                                        setflags_forfile_edit(False)
                                    End If
                                End If
                                vlReconRowCount = vlReconRowCount + 1
                                If SWClosing = False Then
                                    For i1 = SheetIdCol + 1 To Cnt4
                                        If .get_TextMatrix(1, i1) <> "" Then
                                            If i1 = Cnt4 Then
                                                For Cnt5 = 0 To IIf(Num_Of_ColsforMatch <> -2, Num_Of_ColsforMatch, UBound(HeadArr))
                                                    If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, cnt1, CInt(HeadArr(Cnt5)), cnt1, CInt(HeadArr(Cnt5))) <> 8388608 Then
                                                        msfg1.let_Cell(FlexCellSettings.flexcpForeColor, cnt1, CInt(HeadArr(Cnt5)), cnt1, CInt(HeadArr(Cnt5)), 8388608)
                                                    End If
                                                Next
                                            ElseIf Val(.get_TextMatrix(1, i1)) = InvNumInterColnum Then
                                                If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, cnt1, InvNumColnum, cnt1, InvNumColnum) <> 8388608 Then
                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, cnt1, InvNumColnum, cnt1, InvNumColnum, 8388608)
                                                End If
                                            Else
                                                If msfg1.get_Cell(FlexCellSettings.flexcpForeColor, cnt1, CInt(.get_TextMatrix(1, i1)), cnt1, CInt(.get_TextMatrix(1, i1))) <> 8388608 Then
                                                    msfg1.let_Cell(FlexCellSettings.flexcpForeColor, cnt1, CInt(.get_TextMatrix(1, i1)), cnt1, CInt(.get_TextMatrix(1, i1)), 8388608)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                If msfg1.get_RowHeight(cnt1) = 0 Then msfg1.set_RowHeight(cnt1, rowheight)
                            End If
                            If ShowProgressbar = True AndAlso cnt1 Mod 1000 = 0 Then
                                pb1.Value = pb1.Value + 1
                            End If
                        Next
                    End If
                Next


            End With
            frow = OldFrow
            frmwinhideGrid = Nothing

            ' The array passed to FileReadWrite is emptied here, because the same variable is
            ' reused for other data in the non-rule path.
            Array.Clear(ColScoreOrTouchedInfoArr, 0, ColScoreOrTouchedInfoArr.Length)

        Else
            ' The match columns come from the RECONCILEMATCHALLCOLS value in header cell 0,27.
            ' When the selected frmfbt row carries RCNOMATCH, those columns are removed. For
            ' example, "10,11,12" minus "11" gives ",10,11,12,", then ",10,12,", then "10,12".
            RCNoMatchColStr = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "RECONCILEMATCHALLCOLS", 0)
            If InStr(1, frmfbt.msfg1.get_TextMatrix(rowselsub, 27), "$%RCNOMATCH$%", vbTextCompare) > 0 Then
                reconcilematchAllColStr = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(rowselsub, 27), "RCNOMATCH", 0)
                ColScoreOrTouchedInfoArr = Split(reconcilematchAllColStr, ",")
                If reconcilematchAllColStr = "" Then
                    Num_Of_ColsforNoMatch = -1
                Else
                    Num_Of_ColsforNoMatch = UBound(ColScoreOrTouchedInfoArr)
                End If

                RCNoMatchColStr = "," & RCNoMatchColStr & ","
                For Cnt5 = 0 To Num_Of_ColsforNoMatch
                    RCNoMatchColStr = Replace(RCNoMatchColStr, "," & ColScoreOrTouchedInfoArr(Cnt5) & ",", ",")
                Next
                RCNoMatchColStr = Mid(RCNoMatchColStr, 2)
                RCNoMatchColStr = Mid(RCNoMatchColStr, 1, Len(RCNoMatchColStr) - 1)
                Erase ColScoreOrTouchedInfoArr
            End If

            TabSortColsStr = "," & RCNoMatchColStr & ","
            numbervar1 = Split(RCNoMatchColStr, ",")
            If RCNoMatchColStr = "" Then
                Num_of_TabSummCols = -1
            Else
                Num_of_TabSummCols = UBound(numbervar1)
            End If
            ' Each remaining column gets a type code from checkfordatavalidity. Columns whose code
            ' starts with N, M, K, J, Z or B are dropped from the sort key and summed instead. All
            ' others stay in TabSortColsStr, so groups form on the non-summed columns.
            ColScoreOrTouchedInfoArr = New String(Num_of_TabSummCols) {}

            For Cnt5 = 0 To Num_of_TabSummCols
                ColScoreOrTouchedInfoArr(Cnt5) = Trim(checkfordatavalidity(invnumdatecol, InvoiceNumcolstr, CShort(numbervar1(Cnt5))))
                If Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "N" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "M" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "K" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "J" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "Z" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "B" Then
                    TabSortColsStr = Replace(TabSortColsStr, "," & numbervar1(Cnt5) & ",", ",")
                End If
            Next
            TabSortColsStr = Mid(TabSortColsStr, 2)
            TabSortColsStr = Mid(TabSortColsStr, 1, Len(TabSortColsStr) - 1)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If
            GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - 1, TabSortColsStr, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If

            CellHasNoMwordflag = False
            rowIndex = Cnt0
            ' Each group sums its summed columns separately for origin rows and other rows.
            ' GroupMatchFlag is set only if the group mixes origins. For example, origin amounts
            ' 100 and 50 against an other-side 150 give equal totals.
            Do While rowIndex < lastrowIndex
                If Trim(msfg1.get_TextMatrix(rowIndex, NumofColsSort)) <> "" Then
                    GroupMatchFlag = False
                    Num_of_origincntarr = New Double(Num_of_TabSummCols) {}
                    Num_of_repositoriescntarr = New Double(Num_of_TabSummCols) {}

                    originrowIndex = rowIndex
                    Do While UCase(Trim(msfg1.get_TextMatrix(rowIndex, NumofColsSort))) = UCase(Trim(msfg1.get_TextMatrix(originrowIndex, NumofColsSort)))
                        For Cnt5 = 0 To UBound(ColScoreOrTouchedInfoArr)
                            If Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "N" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "M" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "K" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "J" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "Z" OrElse Left(ColScoreOrTouchedInfoArr(Cnt5), 1) = "B" Then
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) = mmpaycode Then
                                    Num_of_origincntarr(Cnt5) = Num_of_origincntarr(Cnt5) + Val(Replace(msfg1.get_TextMatrix(rowIndex, CInt(numbervar1(Cnt5))), ",", ""))
                                Else
                                    Num_of_repositoriescntarr(Cnt5) = Num_of_repositoriescntarr(Cnt5) + Val(Replace(msfg1.get_TextMatrix(rowIndex, CInt(numbervar1(Cnt5))), ",", ""))
                                End If
                            End If
                        Next

                        If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> UCase(Trim(msfg1.get_TextMatrix(originrowIndex, GSTcolnum))) Then
                            GroupMatchFlag = True
                        End If
                        rowIndex = rowIndex + 1
                    Loop

                    ' rowIndex is stepped back to the group's last row. Both branches below then
                    ' leave it on the next group's first row, the Do Until by incrementing and the
                    ' For loop by ending one past blankrowInd.
                    rowIndex = rowIndex - 1
                    blankrowInd = rowIndex

                    ' A mixed group matches only if every column's two totals are equal after a
                    ' round trip through CStr and Val. Columns that are not summed hold 0 on both
                    ' sides and always agree.
                    If GroupMatchFlag Then
                        For Cnt5 = 0 To UBound(ColScoreOrTouchedInfoArr)
                            If Val(CStr(Num_of_repositoriescntarr(Cnt5))) <> Val(CStr(Num_of_origincntarr(Cnt5))) Then
                                GroupMatchFlag = False
                                Exit For
                            End If
                        Next
                    End If

                    ' In a matched group, every row is marked and coded: 7 for other-side rows and
                    ' 8 for origin rows. GroupMatchFlag is reused per row to mean the Uploaded
                    ' column is present and empty.
                    If GroupMatchFlag Then
                        rowIndex = originrowIndex
                        If Not (ay_First_part < 2022) Then
                            GroupRedraw = msfg1.Redraw
                            msfg1.Redraw = False
                        End If
                        Do Until rowIndex > blankrowInd
                            msfg1.set_TextMatrix(rowIndex, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowIndex, 35), "M", "1", 0))
                            GroupMatchFlag = False
                            If vInvoiceUploadCol <> -1 AndAlso Trim(msfg1.get_TextMatrix(rowIndex, vInvoiceUploadCol)) = "" Then
                                GroupMatchFlag = True
                            End If
                            If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> mmpaycode Then
                                msfg1.set_TextMatrix(rowIndex, 6, "7")
                                ' Rows marked Pending are left alone. For mmpaycode 4A, only rows
                                ' not yet uploaded change: other-side rows with an empty Action
                                ' become Accept, and origin rows become Reject. For other codes,
                                ' other-side rows become Accept and origin rows become Matched.
                                ' Each change reruns processformula on that row and calls
                                ' setflags_forfile_edit.
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) <> "PENDING" Then
                                    If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) <> "ACCEPT" Then
                                        If mmpaycode = "4A" Then
                                            If GroupMatchFlag Then
                                                If Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum)) = "" Then
                                                    msfg1.set_TextMatrix(rowIndex, ActionColnum, "Accept")
                                                    rowsel = rowIndex
                                                    processformula(msfg1, rowsel, True, False, False, False, False, False, "", 0)
                                                    setflags_forfile_edit(False)
                                                End If
                                            End If
                                        Else
                                            msfg1.set_TextMatrix(rowIndex, ActionColnum, "Accept")
                                            rowsel = rowIndex
                                            processformula(msfg1, rowsel, True, False, False, False, False, False, "", 0)
                                            setflags_forfile_edit(False)
                                        End If
                                    End If
                                End If
                            Else
                                msfg1.set_TextMatrix(rowIndex, 6, "8")
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) <> "PENDING" Then
                                    If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) <> "MATCHED" Then
                                        If mmpaycode = "4A" Then
                                            If GroupMatchFlag Then
                                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) <> "REJECT" Then
                                                    msfg1.set_TextMatrix(rowIndex, ActionColnum, "Reject")
                                                    rowsel = rowIndex
                                                    processformula(msfg1, rowsel, True, False, False, False, False, False, "", 0)
                                                    setflags_forfile_edit(False)
                                                End If
                                            End If
                                        Else
                                            msfg1.set_TextMatrix(rowIndex, ActionColnum, "Matched")
                                            rowsel = rowIndex
                                            processformula(msfg1, rowsel, True, False, False, False, False, False, "", 0)
                                            setflags_forfile_edit(False)
                                        End If
                                    End If
                                End If
                            End If
                            If msfg1.get_RowHeight(rowIndex) = 0 Then msfg1.set_RowHeight(rowIndex, rowheight)
                            rowIndex = rowIndex + 1
                            If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                pb1.Value = pb1.Value + 1
                            End If
                        Loop
                        If Not (ay_First_part < 2022) Then
                            msfg1.Redraw = GroupRedraw
                        End If
                    Else
                        If Not (ay_First_part < 2022) Then
                            GroupRedraw = msfg1.Redraw
                            msfg1.Redraw = False
                        End If
                        ' In an unmatched group, rows that were marked lose an automatic Accept,
                        ' with the row's formula rerun, or a Matched. Every row then loses its
                        ' marker and column 6 code and is unhidden.
                        For rowIndex = originrowIndex To blankrowInd
                            If InStr(1, msfg1.get_TextMatrix(rowIndex, 35), "$%M$%1$%M$%", vbTextCompare) > 0 Then
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) = "ACCEPT" Then
                                    msfg1.set_TextMatrix(rowIndex, ActionColnum, "")
                                    rowsel = rowIndex
                                    processformula(msfg1, rowsel, True, False, False, False, False, False, "", 0)
                                    setflags_forfile_edit(False)
                                ElseIf UCase(Trim(msfg1.get_TextMatrix(rowIndex, ActionColnum))) = "MATCHED" Then
                                    msfg1.set_TextMatrix(rowIndex, ActionColnum, "")
                                End If
                            End If
                            msfg1.set_TextMatrix(rowIndex, 35, RemoveSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowIndex, 35), "M"))
                            msfg1.set_TextMatrix(rowIndex, 6, "")
                            If msfg1.get_RowHeight(rowIndex) = 0 Then msfg1.set_RowHeight(rowIndex, rowheight)
                            If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                pb1.Value = pb1.Value + 1
                            End If
                        Next
                        If Not (ay_First_part < 2022) Then
                            msfg1.Redraw = GroupRedraw
                        End If
                        CellHasNoMwordflag = True
                    End If

                    Erase Num_of_origincntarr
                    Erase Num_of_repositoriescntarr

                Else
                    If msfg1.get_RowHeight(rowIndex) = 0 Then msfg1.set_RowHeight(rowIndex, rowheight)
                    rowIndex = rowIndex + 1
                    If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                        pb1.Value = pb1.Value + 1
                    End If
                End If
            Loop

            Erase ColScoreOrTouchedInfoArr
            Erase numbervar1

            ' The rows are re-sorted by TABLESORTCOLS before difference colouring. They are then
            ' sorted on column 6 with the True flag, which brings rows holding the same code
            ' together for the scan below.
            TabSortColsStr = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "TABLESORTCOLS", 0)
            GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - 1, TabSortColsStr, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If

            SetCellForecolor_OnDifference(msfg1, mmpaycode, invnumdatecol, InvoiceNumcolstr, RCNoMatchColStr, IIf(ReconcileFilterID = "MISMATCH", True, False), SWClosing)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If
            GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - 1, 6, 6, invnumdatecol, InvoiceNumcolstr, False, True, 0, False, pb1, 0, Nothing, "", False)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If

            matchfirstrowIndex = -1
            matchlastrowIndex = -1
            ' The span of rows coded "5" at this point is found. If there are none, the tax-rate
            ' and invoice passes are skipped and TempLastrowno stays 0.
            For rowIndex = Cnt0 To lastrowIndex - 1
                If msfg1.get_TextMatrix(rowIndex, 6) = "5" Then
                    matchlastrowIndex = rowIndex
                    If matchfirstrowIndex = -1 Then matchfirstrowIndex = rowIndex
                End If
            Next

            TempLastrowno = 0
            If Not (matchfirstrowIndex = -1 OrElse matchfirstrowIndex > matchlastrowIndex) Then

                ' The 5-span is sorted on the match columns minus the Tax Rate column, so that
                ' rows differing only in rate become neighbours.
                RCNoMatchColStr = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "RECONCILEMATCHALLCOLS", 0)
                reconcilematchAllColStr = Replace("," & RCNoMatchColStr & ",", "," & CStr(TaxRateColnum) & ",", ",")
                reconcilematchAllColStr = Mid(reconcilematchAllColStr, 2)
                reconcilematchAllColStr = Mid(reconcilematchAllColStr, 1, Len(reconcilematchAllColStr) - 1)
                GST_Reconcile_SortRows(msfg1, matchfirstrowIndex, matchlastrowIndex, reconcilematchAllColStr, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
                If ShowProgressbar = True Then
                    pb1.Value = pb1.Value + 1
                End If
                rowIndex = matchfirstrowIndex
                Do Until rowIndex >= matchlastrowIndex
                    ' Two neighbours form a rate pair when they share the group key, differ in tax
                    ' rate and come from different origins. For example, rates 12 and 18 from 4A
                    ' and another origin are both coded "3" and the scan skips two rows. Otherwise
                    ' it moves on one row.
                    If Not (msfg1.get_TextMatrix(rowIndex, NumofColsSort) <> msfg1.get_TextMatrix(rowIndex + 1, NumofColsSort) OrElse Val(msfg1.get_TextMatrix(rowIndex, TaxRateColnum)) = Val(msfg1.get_TextMatrix(rowIndex + 1, TaxRateColnum)) OrElse UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) = UCase(Trim(msfg1.get_TextMatrix(rowIndex + 1, GSTcolnum)))) Then
                        msfg1.set_TextMatrix(rowIndex, 6, "3")
                        msfg1.set_TextMatrix(rowIndex + 1, 6, "3")
                        If SWClosing = False Then
                            ' The Tax Rate cell colour is set through the current-cell properties.
                            ' Under MISMATCH, the non-origin row turns blue and the origin row
                            ' red; otherwise both are set back to black.
                            msfg1.Col = TaxRateColnum
                            If ReconcileFilterID = "MISMATCH" Then

                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> mmpaycode Then
                                    msfg1.Row = rowIndex
                                    msfg1.CellForeColor = System.Drawing.Color.Blue
                                    msfg1.Row = rowIndex + 1
                                    msfg1.CellForeColor = System.Drawing.Color.Red
                                Else
                                    msfg1.Row = rowIndex
                                    msfg1.CellForeColor = System.Drawing.Color.Red
                                    msfg1.Row = rowIndex + 1
                                    msfg1.CellForeColor = System.Drawing.Color.Blue
                                End If
                            Else
                                msfg1.Row = rowIndex
                                If Not msfg1.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                    msfg1.CellForeColor = System.Drawing.Color.Black
                                End If
                                msfg1.Row = rowIndex + 1
                                If Not msfg1.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                    msfg1.CellForeColor = System.Drawing.Color.Black
                                End If
                            End If
                        End If
                        rowIndex = rowIndex + 2
                        If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                            pb1.Value = pb1.Value + 2
                        End If
                    Else
                        rowIndex = rowIndex + 1
                        If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                            pb1.Value = pb1.Value + 1
                        End If
                    End If
                Loop
                ' After re-sorting on column 6, the span is checked again. Only if its last row is
                ' still "5" does an invoice pass run, starting from the first row still coded "5".
                GST_Reconcile_SortRows(msfg1, matchfirstrowIndex, matchlastrowIndex, 6, 6, invnumdatecol, InvoiceNumcolstr, False, True, 0, False, pb1, 0, Nothing, "", False)
                If ShowProgressbar = True Then
                    pb1.Value = pb1.Value + 1
                End If
                If msfg1.get_TextMatrix(matchlastrowIndex, 6) = "5" Then
                    For rowIndex = matchfirstrowIndex To matchlastrowIndex
                        If msfg1.get_TextMatrix(rowIndex, 6) = "5" Then
                            matchfirstrowIndex = rowIndex
                            Exit For
                        End If
                    Next
                    RCNoMatchColStr = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "WOINVMTCH", 0)


                    If RCNoMatchColStr <> "" Then
                        GST_Reconcile_SortRows(msfg1, matchfirstrowIndex, matchlastrowIndex, RCNoMatchColStr, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
                        If ShowProgressbar = True Then
                            pb1.Value = pb1.Value + 1
                        End If
                    End If


                    rowIndex = matchfirstrowIndex
                    Do Until rowIndex > matchlastrowIndex - TempLastrowno
                        ' An invoice pair needs a non-empty WOINVMTCH key, a following row within
                        ' the shrinking bound, the same group key, different invoice numbers and
                        ' different origins. Such rows are coded "4" and their Invoice No. cells
                        ' are coloured as for the tax-rate pass.
                        If Not (RCNoMatchColStr = "" OrElse rowIndex = matchlastrowIndex - TempLastrowno OrElse msfg1.get_TextMatrix(rowIndex, NumofColsSort) <> msfg1.get_TextMatrix(rowIndex + 1, NumofColsSort) OrElse UCase(Trim(msfg1.get_TextMatrix(rowIndex, InvNumColnum))) = UCase(Trim(msfg1.get_TextMatrix(rowIndex + 1, InvNumColnum))) OrElse UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) = UCase(Trim(msfg1.get_TextMatrix(rowIndex + 1, GSTcolnum)))) Then
                            msfg1.set_TextMatrix(rowIndex, 6, "4")
                            msfg1.set_TextMatrix(rowIndex + 1, 6, "4")
                            If SWClosing = False Then
                                msfg1.Col = InvNumColnum
                                If ReconcileFilterID = "MISMATCH" Then

                                    If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> mmpaycode Then
                                        msfg1.Row = rowIndex
                                        msfg1.CellForeColor = System.Drawing.Color.Blue
                                        msfg1.Row = rowIndex + 1
                                        msfg1.CellForeColor = System.Drawing.Color.Red
                                    Else
                                        msfg1.Row = rowIndex
                                        msfg1.CellForeColor = System.Drawing.Color.Red
                                        msfg1.Row = rowIndex + 1
                                        msfg1.CellForeColor = System.Drawing.Color.Blue
                                    End If
                                Else
                                    msfg1.Row = rowIndex
                                    If Not msfg1.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                        msfg1.CellForeColor = System.Drawing.Color.Black
                                    End If
                                    msfg1.Row = rowIndex + 1
                                    If Not msfg1.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                        msfg1.CellForeColor = System.Drawing.Color.Black
                                    End If
                                End If
                            End If
                            rowIndex = rowIndex + 2
                            If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                pb1.Value = pb1.Value + 2
                            End If
                        Else
                            If InStr(1, msfg1.get_TextMatrix(rowIndex, 35), "$%M$%1$%M$%") > 0 Then
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> mmpaycode Then
                                    rowIndex = rowIndex + 1
                                    If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                        pb1.Value = pb1.Value + 1
                                    End If
                                Else
                                    ' With DefaultView, an unpaired marked origin row is given
                                    ' height 0 and moved to the end of the block, so the next row
                                    ' comes up to rowIndex. The loop bound then shrinks by one per
                                    ' such row, counted in TempLastrowno.
                                    If DefaultView Then
                                        msfg1.set_RowHeight(rowIndex, 0)
                                        msfg1.set_RowPosition(rowIndex, lastrowIndex - 1)
                                        TempLastrowno = TempLastrowno + 1
                                        If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                            pb1.Value = pb1.Value + 1
                                        End If
                                    Else
                                        rowIndex = rowIndex + 1
                                        If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                            pb1.Value = pb1.Value + 1
                                        End If
                                    End If
                                End If
                            Else
                                ' Unmarked rows from other origins that found no invoice partner
                                ' are coded "6". Unmarked origin rows keep their code.
                                If UCase(Trim(msfg1.get_TextMatrix(rowIndex, GSTcolnum))) <> mmpaycode Then
                                    msfg1.set_TextMatrix(rowIndex, 6, "6")
                                End If
                                rowIndex = rowIndex + 1
                                If ShowProgressbar = True AndAlso rowIndex Mod 1000 = 0 Then
                                    pb1.Value = pb1.Value + 1
                                End If
                            End If
                        End If
                    Loop
                End If
            End If


            ' The final sort uses column 6 followed by TABLESORTCOLS. Its range is shortened by
            ' TempLastrowno rows, the hidden rows moved to the end of the block.
            GST_Reconcile_SortRows(msfg1, Cnt0, lastrowIndex - TempLastrowno - 1, 6 & "," & TabSortColsStr, NumofColsSort, invnumdatecol, InvoiceNumcolstr, False, False, 0, False, pb1, 0, Nothing, "", False)
            If ShowProgressbar = True Then
                pb1.Value = pb1.Value + 1
            End If
        End If
        ' The rows are renumbered from Cnt0 and any shrunk rows or columns are expanded before the
        ' saved state is restored. The progress bar is filled to its maximum first.
        renumber_flex_rows(msfg1, Cnt0, False)

        If ShowProgressbar = True Then
            pb1.Value = pb1.Maximum
        End If
        ExpandAllShrinkedRowsCols(msfg1)


        rowsel = rowselno
        no_rwcl_chg = 0
        msfg1.Redraw = oldrowsel

        If ShowProgressbar = True Then pb1.Visible = False
        isoRowDict = Nothing
        isoRowDict = Nothing
        Exit Sub
' The error path restores rowsel and no_rwcl_chg, sets Redraw to True and logs the error with the
' routine's name.
ReconcileClkErr:

        rowsel = rowselno
        no_rwcl_chg = 0
        msfg1.Redraw = True
        msglog(Err.Description & Space(10) & "GST_ReconcileRows_New", False, True)
    End Sub

End Module
