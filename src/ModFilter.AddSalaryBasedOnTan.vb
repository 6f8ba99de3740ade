' Collapses the rows between StrtRow and EndRow of msfgtemp into MsfgTdsSalaryGrd, one output row
' per TAN value, optionally split further by quarter and by section, summing the amount columns
' named under AddColVal in RulesGrdArg. Columns are found by header text through getcolnum or
' getcolnum_with_log, and modTB.CheckConditionForm26As decides against Conditionstr which rows
' count. When Ais_export is 0, StrtRow is the only header, rows need a non-blank serial cell, and
' section codes 194IA/194IB are rewritten in the source first. When Ais_export is above 0, label
' rows inside the range set the source column positions for the rows below them, and the label of
' the first counted row becomes the output header.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModFilter
	
	Public Sub AddSalaryBasedOnTan(ByRef StrtRow As Integer, ByRef EndRow As Integer, ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByRef Conditionstr As String, ByRef MsfgTdsSalaryGrd As AxwingridCAERPV1.Axwingrid, ByVal RulesGrdArg As String)
		
        ' Any runtime error, such as CDate on a quarter cell that is not a date, jumps to the log
        ' line at the end and leaves MsfgTdsSalaryGrd with whatever rows were built so far.
        On Error GoTo AddSalaryBasedOnTan_Error
		
		Dim RowAmt As Double
		Dim ArgColArr() As String
		Dim ArgUbound As Integer
		Dim ArgnumArr() As String
		Dim ArgnumArr1() As String
		Dim ArgColArr1() As String
		Dim ExtraColsReqd() As String
		Dim ExtraColsReqd1() As String
		Dim ExtraUbound As Integer
		Dim IsPrinted As Boolean
		Dim ISNEEDTOSAVEGRID As Boolean
		Dim NameCol As Integer
		Dim Namecol26AS As Integer
		Dim TempQ2 As Integer
		Dim withsameCol As Boolean
		Dim LabelRow As Integer
		Dim RowNo As Integer
		Dim IsNewLabel As Boolean
		Dim TempIRow As Integer
		Dim TempI As Integer
		Dim ColNo As Integer
		Dim QuarterBased As Integer
		Dim TempQ As Integer
		Dim IsHeaderCopied As Boolean
		Dim SectionCol As Integer
		Dim SectionCol26AS As Integer
		Dim SectionVal As String = ""
		Dim SlnoCol As Integer
		Dim Ctr As Integer
		Dim TanCol As Integer
		Dim TanCol26AS As Integer
        Dim STColHeaderName As String
        Dim Argument As String
        Dim CellText As String
        Dim TotalAmt As Double
        IsNewLabel = False
        ' Starts the output as a single header row as wide as the source, copied from StrtRow; in
        ' the Ais_export mode this header is replaced once the first row passes the condition.
        MsfgTdsSalaryGrd.Rows = 1
        MsfgTdsSalaryGrd.Cols = msfgtemp.Cols
        For RowNo = 0 To MsfgTdsSalaryGrd.Cols - 1
            MsfgTdsSalaryGrd.set_TextMatrix(0, RowNo, msfgtemp.get_TextMatrix(StrtRow, RowNo))
        Next
        ' QuarterBased stays -1 when the rule has no QuarterBased entry, and -1 turns quarter
        ' grouping off everywhere below; SectionCol follows the same convention.
        QuarterBased = -1
        If getArgColVal("QuarterBased", RulesGrdArg) <> "" Then
            If Ais_export > 0 Then
                QuarterBased = getcolnum_with_log(getArgColVal("QuarterBased", RulesGrdArg), msfgtemp, StrtRow, "", False)
            Else
                QuarterBased = getcolnum(getArgColVal("QuarterBased", RulesGrdArg), msfgtemp, StrtRow, "", True)
            End If
        End If
        SectionCol = -1
        If getArgColVal("SectionCol", RulesGrdArg) <> "" Then
            If Ais_export > 0 Then
                SectionCol = getcolnum_with_log(getArgColVal("SectionCol", RulesGrdArg), msfgtemp, StrtRow, "", False)
            Else
                SectionCol = getcolnum(getArgColVal("SectionCol", RulesGrdArg), msfgtemp, StrtRow, "", True)
            End If
        End If
        ' Only rows tagged ID=PARTA in column 0 are touched, comparing trimmed upper-case text,
        ' and the source grid itself is changed, so grouping and the copied section values later
        ' see 194I(a) or 194I(b).
        If Ais_export = 0 Then
            If Not SectionCol = -1 Then
                For RowNo = StrtRow + 1 To EndRow
                    If UCase(Trim(msfgtemp.get_TextMatrix(RowNo, 0))) = "ID=PARTA" Then
                        If UCase(Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol))) = "194IA" Then
                            msfgtemp.set_TextMatrix(RowNo, SectionCol, "194I(a)")
                        Else
                            If UCase(Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol))) = "194IB" Then
                                msfgtemp.set_TextMatrix(RowNo, SectionCol, "194I(b)")
                            End If
                        End If
                    End If
                Next
            End If
        End If
        If Ais_export = 0 Then
            ' In this mode the TAN, name and serial columns are looked up without checking whether
            ' the rule names them; the Ais_export mode resolves them per label row instead.
            TanCol = getcolnum(getArgColVal("TANCOL", RulesGrdArg), msfgtemp, StrtRow, "", True)
            NameCol = getcolnum(getArgColVal("NAMECOL", RulesGrdArg), msfgtemp, StrtRow, "", True)
            SlnoCol = getcolnum(getArgColVal("SLNOCOL", RulesGrdArg), msfgtemp, StrtRow, "", True)
        End If
        Erase ArgnumArr, ArgnumArr1, ArgColArr1, ExtraColsReqd, ExtraColsReqd1
        Argument = getArgColVal("AddColVal", RulesGrdArg)
        ArgColArr = Split(Argument, ",")
        ' Split of an empty string returns one empty element, so the upper bound is forced to -1
        ' to keep the loop below from looking up a column with a blank name.
        If (Argument = "") Then
            ArgUbound = -1
        Else
            ArgUbound = UBound(ArgColArr)
        End If
        For TempI = LBound(ArgColArr) To ArgUbound
            ReDim Preserve ArgnumArr(TempI)
            If Ais_export > 0 Then
                ArgnumArr(TempI) = getcolnum_with_log(ArgColArr(TempI), msfgtemp, StrtRow, "", False)
            Else
                ArgnumArr(TempI) = getcolnum(ArgColArr(TempI), msfgtemp, StrtRow, "", True)
            End If
        Next
        ' Extra columns are copied, not summed, and exist only in the Ais_export mode; ExtraUbound
        ' stays 0 otherwise but is never read then.
        If Ais_export > 0 Then
            Argument = ""
            Argument = getArgColVal("extracolsreqd", RulesGrdArg)
            ArgColArr1 = Split(Argument, ",")
            If (Argument = "") Then
                ExtraUbound = -1
            Else
                ExtraUbound = UBound(ArgColArr1)
            End If
            For TempI = LBound(ArgColArr1) To ExtraUbound
                ReDim Preserve ExtraColsReqd(TempI)
                ExtraColsReqd(TempI) = getcolnum_with_log(ArgColArr1(TempI), msfgtemp, StrtRow, "", False)
            Next
            Argument = ""
        End If
        ' The Ais_export mode starts at StrtRow itself because label rows are found inside the
        ' range, while the other mode skips StrtRow as its header.
        For RowNo = IIf(Ais_export > 0, StrtRow, StrtRow + 1) To EndRow
            ISNEEDTOSAVEGRID = False
            IsPrinted = False
            If Ais_export > 0 Then
                IsPrinted = True
            Else
                ' Rows with a blank serial cell are skipped entirely in this mode.
                If Trim(msfgtemp.get_TextMatrix(RowNo, SlnoCol)) <> "" Then
                    IsPrinted = True
                End If
            End If
            If IsPrinted Then
                If Ais_export > 0 Then
                    ' A row whose column 3 holds the marker text columnLabel is a label row; it is
                    ' remembered and flags that the column positions must be looked up again, and
                    ' it is never itself summed.
                    If InStr(1, Trim(msfgtemp.get_TextMatrix(RowNo, 3)), "].l1.columnLabel[", CompareMethod.Text) > 0 Then
                        LabelRow = RowNo
                        IsNewLabel = True
                    Else
                        ' The condition is evaluated with the current label row as context;
                        ' LabelRow is 0 until a label row has been seen.
                        ISNEEDTOSAVEGRID = modTB.CheckConditionForm26As(msfgtemp, Conditionstr, RowNo, LabelRow)
                        If ISNEEDTOSAVEGRID Then
                            ' Source positions are re-resolved lazily, on the first counted row
                            ' under a new label, so each block of rows may have its own column
                            ' order; the …1 arrays, TempQ, SectionCol26AS, TanCol26AS and
                            ' Namecol26AS hold source positions.
                            If IsNewLabel Then
                                IsNewLabel = False
                                Erase ArgnumArr1
                                For TempI = LBound(ArgColArr) To ArgUbound
                                    ReDim Preserve ArgnumArr1(TempI)
                                    ArgnumArr1(TempI) = getcolnum_with_log(ArgColArr(TempI), msfgtemp, LabelRow, "", False)
                                Next
                                Erase ExtraColsReqd1
                                For TempI = LBound(ArgColArr1) To ExtraUbound
                                    ReDim Preserve ExtraColsReqd1(TempI)
                                    ExtraColsReqd1(TempI) = getcolnum_with_log(ArgColArr1(TempI), msfgtemp, LabelRow, "", False)
                                Next
                                TempQ = -1
                                If getArgColVal("QuarterBased", RulesGrdArg) <> "" Then
                                    TempQ = getcolnum_with_log(getArgColVal("QuarterBased", RulesGrdArg), msfgtemp, LabelRow, "", False)
                                End If
                                SectionCol26AS = -1
                                If getArgColVal("SectionCol", RulesGrdArg) <> "" Then
                                    SectionCol26AS = getcolnum_with_log(getArgColVal("SectionCol", RulesGrdArg), msfgtemp, LabelRow, "", False)
                                End If
                                TanCol26AS = getcolnum_with_log(getArgColVal("TANCOL", RulesGrdArg), msfgtemp, LabelRow, "", False)
                                Namecol26AS = getcolnum_with_log(getArgColVal("NAMECOL", RulesGrdArg), msfgtemp, LabelRow, "", False)
                            End If
                            ' The first counted row in the whole range fixes the output layout:
                            ' its label row becomes the header, and ArgnumArr, ExtraColsReqd,
                            ' QuarterBased, SectionCol, TanCol and NameCol are then re-resolved as
                            ' positions in the output grid, row 0.
                            If Not IsHeaderCopied Then
                                IsHeaderCopied = True
                                ' Zero rows and columns first, so nothing from the provisional
                                ' StrtRow header remains before the label is copied in.
                                MsfgTdsSalaryGrd.Rows = 0
                                MsfgTdsSalaryGrd.Cols = 0
                                MsfgTdsSalaryGrd.Rows = 1
                                MsfgTdsSalaryGrd.Cols = msfgtemp.Cols
                                For ColNo = 0 To MsfgTdsSalaryGrd.Cols - 1
                                    MsfgTdsSalaryGrd.set_TextMatrix(0, ColNo, msfgtemp.get_TextMatrix(LabelRow, ColNo))
                                Next
                                Erase ArgnumArr
                                For TempI = LBound(ArgColArr) To ArgUbound
                                    ReDim Preserve ArgnumArr(TempI)
                                    ArgnumArr(TempI) = getcolnum_with_log(ArgColArr(TempI), MsfgTdsSalaryGrd, 0, "", False)
                                Next
                                Erase ExtraColsReqd
                                For TempI = LBound(ArgColArr1) To ExtraUbound
                                    ReDim Preserve ExtraColsReqd(TempI)
                                    ExtraColsReqd(TempI) = getcolnum_with_log(ArgColArr1(TempI), MsfgTdsSalaryGrd, 0, "", False)
                                Next
                                QuarterBased = -1
                                If getArgColVal("QuarterBased", RulesGrdArg) <> "" Then
                                    QuarterBased = getcolnum_with_log(getArgColVal("QuarterBased", RulesGrdArg), MsfgTdsSalaryGrd, 0, "", False)
                                End If
                                SectionCol = -1
                                If getArgColVal("SectionCol", RulesGrdArg) <> "" Then
                                    SectionCol = getcolnum_with_log(getArgColVal("SectionCol", RulesGrdArg), MsfgTdsSalaryGrd, 0, "", False)
                                End If
                                TanCol = getcolnum_with_log(getArgColVal("TANCOL", RulesGrdArg), MsfgTdsSalaryGrd, 0, "", False)
                                NameCol = getcolnum_with_log(getArgColVal("NAMECOL", RulesGrdArg), MsfgTdsSalaryGrd, 0, "", False)
                            End If
                        End If
                    End If
                Else
                    ' Outside the Ais_export mode there is no label row, so -1 is passed as the
                    ' context row.
                    ISNEEDTOSAVEGRID = modTB.CheckConditionForm26As(msfgtemp, Conditionstr, RowNo, -1)
                End If
                If ISNEEDTOSAVEGRID Then
                    If Ais_export > 0 Then
                        CellText = msfgtemp.get_TextMatrix(RowNo, TanCol26AS)
                    Else
                        CellText = msfgtemp.get_TextMatrix(RowNo, TanCol)
                    End If
                    ' The key is the trimmed TAN text; output TANs are stored trimmed too, so the
                    ' exact comparison below is not thrown off by padding.
                    STColHeaderName = Trim(CellText)
                    withsameCol = False
                    If Ais_export > 0 Then
                        If Not SectionCol26AS = -1 Then
                            SectionVal = Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol26AS))
                        End If
                        If Not TempQ = -1 Then
                            ' Ctr is only set when a quarter column exists and is only compared
                            ' under the same condition, so a value left from an earlier row is
                            ' never used.
                            Ctr = Getquarter(CDate(msfgtemp.get_TextMatrix(RowNo, TempQ)))
                        End If
                    Else
                        If Not SectionCol = -1 Then
                            SectionVal = Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol))
                        End If
                        If Not QuarterBased = -1 Then
                            Ctr = Getquarter(CDate(msfgtemp.get_TextMatrix(RowNo, QuarterBased)))
                        End If
                    End If
                    ' Row 0 is the header, so the search for an existing group starts at 1.
                    For TempIRow = 1 To MsfgTdsSalaryGrd.Rows - 1
                        If STColHeaderName = MsfgTdsSalaryGrd.get_TextMatrix(TempIRow, TanCol) Then
                            withsameCol = True
                            ' The output row holds the date text of the first source row in its
                            ' group, so both sides are reduced to a quarter before comparing; two
                            ' dates in the same quarter merge.
                            If Not QuarterBased = -1 Then
                                withsameCol = False
                                TempQ2 = Getquarter(CDate(MsfgTdsSalaryGrd.get_TextMatrix(TempIRow, QuarterBased)))
                                If TempQ2 = Ctr Then
                                    withsameCol = True
                                End If
                            End If
                            ' Section values must match exactly after trimming, with case kept;
                            ' both sides are trimmed when stored.
                            If withsameCol And Not SectionCol = -1 Then
                                withsameCol = False
                                If SectionVal = MsfgTdsSalaryGrd.get_TextMatrix(TempIRow, SectionCol) Then
                                    withsameCol = True
                                End If
                            End If
                            If withsameCol Then
                                ' Adds each amount into the matched row; for example 1500 already
                                ' stored plus a source cell of 250 writes 1750.
                                For TempI = LBound(ArgnumArr) To UBound(ArgnumArr)
                                    TotalAmt = Val(MsfgTdsSalaryGrd.get_TextMatrix(TempIRow, CInt(ArgnumArr(TempI))))
                                    If Ais_export > 0 Then
                                        ' Source amounts whose Val is zero or negative add
                                        ' nothing; otherwise the whole cell is converted with
                                        ' CDbl.
                                        If Val(msfgtemp.get_TextMatrix(RowNo, CInt(ArgnumArr1(TempI)))) > 0 Then
                                            RowAmt = CDbl(msfgtemp.get_TextMatrix(RowNo, CInt(ArgnumArr1(TempI))))
                                        Else
                                            RowAmt = 0
                                        End If
                                    Else
                                        RowAmt = Val(msfgtemp.get_TextMatrix(RowNo, CInt(ArgnumArr(TempI))))
                                    End If
                                    TotalAmt = TotalAmt + Val(CStr(RowAmt))
                                    MsfgTdsSalaryGrd.set_TextMatrix(TempIRow, CInt(ArgnumArr(TempI)), CStr(TotalAmt))
                                Next
                                ' Stops at the first match; since a new row is only added when
                                ' nothing matches, each TAN/quarter/section key has at most one
                                ' output row.
                                Exit For
                            End If
                        End If
                    Next
                    ' Also taken for the very first counted row, because the search loop does not
                    ' run on a header-only grid and withsameCol keeps its False.
                    If Not withsameCol Then
                        MsfgTdsSalaryGrd.AddItem("")
                        If Ais_export > 0 Then
                            CellText = msfgtemp.get_TextMatrix(RowNo, TanCol26AS)
                        Else
                            CellText = msfgtemp.get_TextMatrix(RowNo, TanCol)
                        End If
                        MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, TanCol, Trim(CellText))
                        ' The first row of a group seeds its amounts; in the Ais_export mode
                        ' commas are removed and negatives become 0, so 1,250 is stored as 1250
                        ' and -40 as 0.
                        For TempI = LBound(ArgnumArr) To UBound(ArgnumArr)
                            If Ais_export > 0 Then
                                CellText = msfgtemp.get_TextMatrix(RowNo, CInt(ArgnumArr1(TempI)))
                                CellText = Replace(CellText, ",", "")
                                ' As when merging, amounts that are not positive count as 0.
                                If Val(CellText) < 0 Then CellText = "0"
                            Else
                                CellText = msfgtemp.get_TextMatrix(RowNo, CInt(ArgnumArr(TempI)))
                            End If
                            ' Val turns non-numeric text into 0, so every amount cell in the
                            ' output holds a plain number.
                            MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, CInt(ArgnumArr(TempI)), CStr(Val(CellText)))
                        Next
                        If Ais_export > 0 Then
                            If Not ExtraUbound = -1 Then
                                ' Extra columns keep the text of the first source row in the group
                                ' only, with commas removed; later merged rows do not change them.
                                For TempI = LBound(ExtraColsReqd) To UBound(ExtraColsReqd)
                                    If Ais_export > 0 Then
                                        CellText = msfgtemp.get_TextMatrix(RowNo, CInt(ExtraColsReqd1(TempI)))
                                        CellText = Replace(CellText, ",", "")
                                    Else
                                        CellText = msfgtemp.get_TextMatrix(RowNo, CInt(ExtraColsReqd(TempI)))
                                    End If
                                    MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, CInt(ExtraColsReqd(TempI)), CellText)
                                Next
                            End If
                        End If
                        If Ais_export > 0 Then
                            CellText = msfgtemp.get_TextMatrix(RowNo, Namecol26AS)
                        Else
                            CellText = msfgtemp.get_TextMatrix(RowNo, NameCol)
                        End If
                        ' Name, quarter and section are written only when a group is created, so
                        ' later rows in the group never overwrite them.
                        MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, NameCol, Trim(CellText))
                        If Ais_export = 0 Then
                            ' Every new output row gets the serial value 1 rather than a running
                            ' count.
                            MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, SlnoCol, "1")
                        End If
                        If Ais_export > 0 Then
                            If Not TempQ = -1 Then
                                ' The raw trimmed date text is stored, not the quarter number;
                                ' later rows are grouped by recomputing the quarter from it.
                                MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, QuarterBased, Trim(msfgtemp.get_TextMatrix(RowNo, TempQ)))
                            End If
                            If Not SectionCol26AS = -1 Then
                                MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, SectionCol, Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol26AS)))
                            End If
                        Else
                            If Not QuarterBased = -1 Then
                                MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, QuarterBased, Trim(msfgtemp.get_TextMatrix(RowNo, QuarterBased)))
                            End If
                            If Not SectionCol = -1 Then
                                MsfgTdsSalaryGrd.set_TextMatrix(MsfgTdsSalaryGrd.Rows - 1, SectionCol, Trim(msfgtemp.get_TextMatrix(RowNo, SectionCol)))
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Erase ArgColArr
        Erase ArgnumArr
        Erase ArgnumArr1
        If Ais_export > 0 Then
            Erase ArgColArr1
            Erase ExtraColsReqd
            Erase ExtraColsReqd1
        End If
        Exit Sub
AddSalaryBasedOnTan_Error: 
        ' The log text is the error description, ten spaces, then the routine name.
        modFunction.msglog(Err.Description & Space(10) & "AddSalaryBasedOnTan", False, True)
    End Sub
End Module
