' Builds the profit and loss statement in the MsfgPL grid from the format rows that sit between
' the "rowDesc" row and the "Header" row, appending the generated statement rows after them. In
' vertical mode every line goes into one set of description and amount columns. In horizontal mode
' rows marked DR fill the left-hand columns and rows marked CR fill the right-hand columns. Format
' rows without a formula pull matching trial balance lines through PL_search_TB, formula rows turn
' the running totals from PL_total into current and previous year amounts, and each format row is
' hidden once used. Heading and title rows are then inserted above the header row, and the search
' result is returned.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the searchItem value set through PL_search_TB, and NegAmount is passed on to it
    ''' unchanged. Any runtime error jumps to Generr, which logs it and exits, so the caller gets 0
    ''' if the failure came before the result was assigned.
    ''' </summary>
    Private Function PL_Preparation(ByRef NegAmount As Boolean) As Integer
        'Purpose To Create P&L (based on formula contained in FS Format)
        On Error GoTo Generr
        Dim ans As String
        Dim k As Integer, i As Integer, row As Integer, searchItem As Integer, j As Integer
        Dim CYPOS As Double
        Dim PYPOS As Double
        Dim CYNEG As Double
        Dim PYNEG As Double
        Dim DescCol As Integer, TBIndexCol As Integer, Rows As Integer, EndRow As Integer, MainAmtCol As Integer, PrevAmtCol As Integer
        Dim result As Boolean
        Dim currow As Integer
        Dim a As String
        Dim NewRow As Boolean
        Dim NewRow2 As Boolean, PrevDescription2 As String, PrevDescription As String
        Dim PYAMOUNT As String, cyamount As String, TotalAmount As String
        Dim CheckFoundorNot As Byte, ColWidth As Integer
        Dim CheckAddItem As Boolean
        Dim CurDesc As String, dim1Local As String
        Dim X As String
        Dim L As Integer, m As Integer
        Dim sel As Integer
        Dim Bal As Integer
        Dim n As Boolean
        Dim AcCode As String
        Dim border As String
        Dim tbVertical As Boolean
        a = ""
        X = ""
        PrevDescription = ""
        PrevDescription2 = ""
        ' The layout is fixed once here, and every later branch, including the heading text and
        ' the scale row, depends on tbVertical.
        If IsTBvertical() = True Then
            tbVertical = True
        End If
        If tbVertical = False Then
            ' The trading check with arguments 6 and 3 runs only for the horizontal layout.
            Call CheckForTrading(6, 3)
        End If
        ' NewRow2 starts True so the first group is handled as new. Each search in the group that
        ' returns False clears it, and in horizontal mode it is set back to True after every
        ' second TOTAL row.
        NewRow2 = True
        L = 0
        Dim TotalCount As Integer = 0
        '================================================================================
        'Code implementing vertical formatting for PL starts here!
        '================================================================================
        If tbVertical = True Then
            ' Format rows are the rows strictly between the "rowDesc" row and this header row.
            ' Generated rows are always appended after them, so the loop index k keeps pointing at
            ' format rows while the grid grows.
            row = getrownum("Header", 0, MsfgPL, 1)
            ' The "Colwidth" lookup result is passed with the header row to set_col_width after
            ' the two extra columns have been added.
            ColWidth = getrownum("Colwidth", 0, MsfgPL, 1)
            MsfgPL.Row = row
            MsfgPL.Col = PLAmtCol1
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgPL.Col = PLMainamtCol1
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            ' Two scratch columns are appended: m holds each format row's current year result and
            ' sel its previous year result. VALOF( references in later formulas can read them, and
            ' they are removed again after the loop.
            MsfgPL.Cols = MsfgPL.Cols + 2
            m = MsfgPL.Cols - 2
            sel = MsfgPL.Cols - 1
            set_col_width(MsfgPL, row, ColWidth)
            currow = getrownum("rowDesc", 0, MsfgPL, 1)
            Bal = getcolnum("Formula", MsfgPL, currow, "", False)
            For k = currow + 1 To row - 1
                ' Vertical mode always writes to the side-1 description, amount, argument and
                ' previous-year columns. The variable a holds the argument column index as text
                ' and is converted with CShort where an integer is required.
                DescCol = PLDespCol1
                MainAmtCol = PLMainamtCol1
                a = PLArgCol1
                TBIndexCol = PLTBIndexCol1
                PrevAmtCol = PLPrevAmtCol1
                'Code for merged heading
                If Trim$(MsfgPL.get_TextMatrix(k, 4)) = "H" Then
                    MsfgPL.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MsfgPL.AddItem("")
                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, DescCol, MsfgPL.get_TextMatrix(k, 1))
                    MsfgPL.Row = MsfgPL.Rows - 1
                    MsfgPL.Col = 0
                    MsfgPL.RowSel = MsfgPL.Rows - 1
                    MsfgPL.ColSel = MsfgPL.Cols - 1
                    MsfgPL.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                    MsfgPL.CellFontBold = True
                Else
                    ' An empty formula column means this is an account line, so trial balance
                    ' entries are searched for instead of a value being computed.
                    If Trim$(MsfgPL.get_TextMatrix(k, 7)) = "" Then
                        L = 0
                        NewRow = False

                        ans = Trim$(MsfgPL.get_TextMatrix(k, 1))
                        PrevDescription = Trim$(MsfgPL.get_TextMatrix(k, 3))
                        ' A change in the group text in column 3 (ignoring case) starts a new
                        ' group. Rows and EndRow are reset to the current row count, so the
                        ' group's output starts at the next appended row.
                        If UCase(Trim$(PrevDescription2)) <> UCase(Trim$(PrevDescription)) Then
                            NewRow2 = True
                            Rows = MsfgPL.Rows
                            EndRow = MsfgPL.Rows
                            PrevDescription2 = PrevDescription
                        End If
                        ' PL_search_TB fills the grid for this line. A False result clears
                        ' NewRow2, which later makes the formula row total the group's rows and
                        ' skips the duplicate checks.
                        result = PL_search_TB(ans, DescCol, searchItem, k, 4, Rows, EndRow, PrevDescription, 2, row, X, 6, NegAmount)
                        If Not result Then
                            NewRow2 = False
                        End If
                    Else
                        ' The totals are zeroed for every formula row. They are refilled from the
                        ' group's output rows only when a search cleared NewRow2, so a group whose
                        ' searches all returned True computes with zero totals.
                        CYNEG = 0
                        CYPOS = 0
                        PYNEG = 0
                        PYPOS = 0
                        If Not NewRow2 Then
                            Call PL_total(Rows, EndRow, CYPOS, CYNEG, PYPOS, PYNEG)
                        End If

                        ' Column 7 must hold "current\previous": the text before the first
                        ' backslash is the current year formula and the text after it is the
                        ' previous year formula.
                        cyamount = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), 1, InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") - 1)
                        PYAMOUNT = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") + 1)

                        ' TOT() is the sum of both totals. For example, CYPOS 500 and CYNEG -200
                        ' make TotalAmount "300", so TOT() becomes 300 and TOTN() becomes -300.
                        TotalAmount = CYNEG + CYPOS

                        cyamount = Replace$(cyamount, "TOT()", TotalAmount)
                        cyamount = Replace$(cyamount, "TOTN()", Val(TotalAmount) * -1)

                        ' VALOF( is resolved against column 3 of the format rows in range and the
                        ' scratch column m. Only rows above the current one have had amounts
                        ' stored there, so a formula can refer only to earlier format rows.
                        If InStr(1, cyamount, "VALOF(", vbTextCompare) > 0 Then
                            Call ReplaceValOfFunction(cyamount, 3, m, MsfgPL, currow + 1, row - 1)
                        End If

                        ' get_result_from_formula evaluates only text that contains a bracket.
                        ' Anything else is kept as it stands, for example a plain number.
                        If InStr(1, cyamount, "[") Then
                            cyamount = get_result_from_formula(MsfgPL, cyamount)
                        End If

                        Dim LNetAmount As Double
                        LNetAmount = PYNEG + PYPOS
                        PYAMOUNT = Replace$(PYAMOUNT, "TOT()", LNetAmount)
                        PYAMOUNT = Replace$(PYAMOUNT, "TOTN()", -1 * LNetAmount)

                        ' The current year result is stored before the previous year formula is
                        ' evaluated, so later format rows can use it through VALOF(.
                        MsfgPL.set_TextMatrix(k, m, cyamount)

                        ' Previous year VALOF( references read from the sel column, which keeps
                        ' them separate from the current year results in m.
                        If InStr(1, PYAMOUNT, "VALOF(", vbTextCompare) > 0 Then
                            Call ReplaceValOfFunction(PYAMOUNT, 3, sel, MsfgPL, currow + 1, row - 1)
                        End If

                        If InStr(1, PYAMOUNT, "[") Then
                            PYAMOUNT = get_result_from_formula(MsfgPL, PYAMOUNT)
                        End If

                        MsfgPL.set_TextMatrix(k, sel, PYAMOUNT)
                        n = False

                        ' Duplicate handling runs only while the group is still flagged new. With
                        ' DONTDELETE, trailing empty rows are trimmed. Otherwise PL_check decides
                        ' whether the row is dropped; n = True means nothing is written.
                        If NewRow2 Then
                            dim1Local = "DONTDELETE"
                            If getArgColVal(dim1Local, MsfgPL.get_TextMatrix(k, 6)) = TrueVal Then
                                n = False
                                'Duplicate rows should be removed only if they have all the column values blank.
                                For i = MsfgPL.Rows - 1 To Rows Step -1
                                    Dim rowValNotBlank As Integer = -1
                                    'Initialize it with -1 -- meaning we haven't found a non-blank value in this row.
                                    For j = 0 To MsfgPL.Cols - 1
                                        If Trim$(MsfgPL.get_TextMatrix(i, j)) <> "" Then
                                            'We have a non-blank value in the current row - exit this loop
                                            rowValNotBlank = i
                                            Exit For
                                        End If
                                    Next
                                    'We have the highest row with ALL blank values
                                    If rowValNotBlank = -1 Then
                                        MsfgPL.RemoveItem(i)
                                    Else
                                        'We have found a row with values -- hence, exit the loop.
                                        Exit For
                                    End If
                                Next
                            Else
                                n = PL_check(Rows, EndRow, PrevDescription, 3, 1, k, 6, 2, row, tbVertical)
                            End If
                        End If

                        ' If the last grid row already has content, a new empty row is appended.
                        ' An existing empty last row is reused, so the total never overwrites an
                        ' account line.
                        If Not n Then
                            CheckFoundorNot = 0
                            For j = 0 To MsfgPL.Cols - 1
                                If Trim$(MsfgPL.get_TextMatrix(MsfgPL.Rows - 1, j)) <> "" Then
                                    CheckFoundorNot = 1
                                    Exit For
                                End If
                            Next

                            If CheckFoundorNot = 1 Then
                                MsfgPL.AddItem("")
                            End If

                            ' With DELETEPREVIOUS, the row above the new slot is removed unless
                            ' its argument column carries DONTDELETE. In that case the new slot is
                            ' removed instead and n becomes True, so the total is not written at
                            ' all.
                            If NewRow2 Then
                                dim1Local = "DELETEPREVIOUS"
                                If getArgColVal(dim1Local, MsfgPL.get_TextMatrix(k, 6)) = TrueVal Then
                                    dim1Local = "DONTDELETE"
                                    If getArgColVal(dim1Local, MsfgPL.get_TextMatrix(MsfgPL.Rows - 2, a)) = TrueVal Then
                                        MsfgPL.RemoveItem(MsfgPL.Rows - 1)
                                        n = True
                                    Else
                                        MsfgPL.RemoveItem(MsfgPL.Rows - 2)
                                    End If
                                End If
                            End If

                            If Not n Then
                                CurDesc = (MsfgPL.get_TextMatrix(k, 1))
                                ' A description that starts with "[" is itself a formula. CURTOT()
                                ' and PYTOT() take the numeric values of the amounts just
                                ' computed, and any text after a backslash in the result is stored
                                ' as ChangeDesc in the format row's column 6.
                                If Mid$(Trim$(CurDesc), 1, 1) = "[" Then
                                    CurDesc = Replace$(CurDesc, "CURTOT()", Val(cyamount))
                                    CurDesc = Replace$(CurDesc, "PYTOT()", Val(PYAMOUNT))
                                    CurDesc = get_result_from_formula(MsfgPL, CurDesc)
                                    AcCode = ""
                                    If InStr(1, Trim$(CurDesc), "\") > 0 Then
                                        AcCode = Mid$(Trim$(CurDesc), InStr(1, Trim$(CurDesc), "\") + 1)
                                        CurDesc = Mid$(Trim$(CurDesc), 1, InStr(1, Trim$(CurDesc), "\") - 1)
                                    End If
                                    If AcCode <> "" Then
                                        dim1Local = "ChangeDesc"
                                        AddToArgCol(dim1Local, AcCode, MsfgPL, k, 6, False)
                                    End If
                                End If

                                ' The evaluated description replaces the text in the format row
                                ' and is then copied to the output row, together with both
                                ' amounts.
                                MsfgPL.set_TextMatrix(k, 1, CurDesc)
                                MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, DescCol, MsfgPL.get_TextMatrix(k, 1))
                                MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, MainAmtCol, cyamount)
                                MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, PrevAmtCol, PYAMOUNT)
                                PYPOS = 0
                                PYNEG = 0
                                dim1Local = "DONTDELETE"
                                ' A DONTDELETE flag on the format row is copied to the output
                                ' row's argument column. Later DELETEPREVIOUS checks read it from
                                ' there, on the row just above.
                                If getArgColVal(dim1Local, MsfgPL.get_TextMatrix(k, 6)) = TrueVal Then
                                    AddToArgCol("DONTDELETE", TrueVal, MsfgPL, MsfgPL.Rows - 1, CShort(a), False)
                                End If
                                MsfgPL.set_TextMatrix(k, m, cyamount)
                                ' Borders and total tags are applied only to non-zero current year
                                ' amounts. The BORDER option is wrapped in commas so whole words
                                ' are matched: the value "TOP,BOTTOM" becomes ",TOP,BOTTOM," and
                                ' matches both tests.
                                If Val(cyamount) <> 0 Then
                                    border = ","
                                    border = border & getArgColVal("BORDER", MsfgPL.get_TextMatrix(k, 6)) & ","
                                    MsfgPL.Col = MainAmtCol
                                    MsfgPL.Row = MsfgPL.Rows - 1
                                    MsfgPL.CellFontBold = True
                                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                    MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                                    ' BOTTOM underlines the amount cell of the new row. TOP puts
                                    ' the same underline on the row above, which draws a line over
                                    ' this amount.
                                    If InStr(1, border, ",BOTTOM,") > 0 Then
                                        MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                    End If
                                    If InStr(1, border, ",TOP,") > 0 Then
                                        MsfgPL.Row = MsfgPL.Rows - 2
                                        MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                        MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                    End If
                                    dim1Local = OptGrdPrevYrView
                                    ' The previous year column is bold and underlined the same way
                                    ' only when the previous year view option is "YES".
                                    If UCase(Trim$(GetOptionsGridValue(dim1Local))) = "YES" Then
                                        MsfgPL.Col = PrevAmtCol
                                        MsfgPL.Row = MsfgPL.Rows - 1
                                        MsfgPL.CellFontBold = True
                                        MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                        MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                                        If InStr(1, border, ",BOTTOM,") > 0 Then
                                            MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                        End If
                                        If InStr(1, border, ",TOP,") > 0 Then
                                            MsfgPL.Row = MsfgPL.Rows - 2
                                            MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                            MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                        End If
                                    End If
                                    ' With both borders, the new row is tagged as a group end
                                    ' total in its main amount column. Otherwise the row above is
                                    ' tagged as a "GRP" total, but only if it has no TOTAL tag
                                    ' yet.
                                    If InStr(1, border, ",TOP,") > 0 And InStr(1, border, ",BOTTOM,") > 0 Then
                                        AddToArgCol("TOTAL", NarrationOptionGrpEnd, MsfgPL, MsfgPL.Rows - 1, CShort(a), False)
                                        AddToArgCol("TOTALCOLUMN", CStr(MainAmtCol), MsfgPL, MsfgPL.Rows - 1, CShort(a), False)
                                    Else
                                        dim1Local = "TOTAL"
                                        If getArgColVal(dim1Local, MsfgPL.get_TextMatrix(MsfgPL.Rows - 2, a)) = "" Then
                                            AddToArgCol("TOTAL", "GRP", MsfgPL, MsfgPL.Rows - 2, CShort(a), False)
                                            AddToArgCol("TOTALCOLUMN", CStr(MainAmtCol), MsfgPL, MsfgPL.Rows - 2, CShort(a), False)
                                        End If
                                    End If
                                End If

                                TotalCount = 0
                                ' The whole new output row, from column 0 to the last column, is
                                ' selected and shaded.
                                MsfgPL.Row = MsfgPL.Rows - 1
                                MsfgPL.RowSel = MsfgPL.Rows - 1
                                MsfgPL.Col = 0
                                MsfgPL.ColSel = MsfgPL.Cols - 1

                                MsfgPL.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                                MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                            End If
                        End If
                    End If
                End If
                ' Every format row is hidden after it is processed, whatever branch it took, so
                ' only generated rows stay visible.
                MsfgPL.set_RowHeight(k, 0)
            Next k
            ' The scratch columns are dropped, and the per-row results stored in them go with
            ' them. They are needed only during the loop above.
            MsfgPL.Cols = MsfgPL.Cols - 2
            '================================================================================
            'Code implementing vertical formatting for PL ends here!
            '================================================================================
        Else
            ' Horizontal mode has two sides, so both amount columns and both main amount columns
            ' of the header row are right-aligned.
            row = getrownum("header", 0, MsfgPL, 1)
            MsfgPL.Row = row
            MsfgPL.Col = PLAmtCol1
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgPL.Col = PLAmtCol2
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgPL.Col = PLMainamtCol1
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgPL.Col = PLMainamtCol2
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter

            MsfgPL.set_ColAlignment(PLDespCol1, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            MsfgPL.set_ColAlignment(PLDespCol2, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)

            currow = getrownum("rowDesc", 0, MsfgPL, 1)
            ' The prefix option picks the lookup variant used for ColWidth. A value other than
            ' "YES" or "NO" leaves ColWidth at 0.
            If UCase(GetOptionsGridValue(OptGrdPrefixPL)) = "YES" Then
                ColWidth = getrownum("Colwidth", 0, MsfgPL, 1)
            ElseIf UCase(GetOptionsGridValue(OptGrdPrefixPL)) = "NO" Then
                ColWidth = getrownum("Colwidth", 0, MsfgPL, 2)
            End If
            Call set_col_width(MsfgPL, row, ColWidth)
            For k = currow + 1 To row - 1
                ' DR selects the left-side columns and CR the right-side columns. Any other value
                ' keeps the side chosen for the previous format row.
                If UCase(Trim$(MsfgPL.get_TextMatrix(k, 2))) = "DR" Then
                    DescCol = PLDespCol1
                    MainAmtCol = PLMainamtCol1
                    a = PLArgCol1
                    TBIndexCol = PLTBIndexCol1
                    PrevAmtCol = PLPrevAmtCol1
                ElseIf UCase(Trim$(MsfgPL.get_TextMatrix(k, 2))) = "CR" Then
                    DescCol = PLDespCol2
                    MainAmtCol = PLMainamtCol2
                    a = PLArgCol2
                    TBIndexCol = PLTBIndexCol2
                    PrevAmtCol = PLPrevAmtCol2
                End If

                If Trim$(MsfgPL.get_TextMatrix(k, 7)) = "" Then
                    L = 0
                    NewRow = False

                    ans = Trim$(MsfgPL.get_TextMatrix(k, 1))
                    PrevDescription = Trim$(MsfgPL.get_TextMatrix(k, 3))
                    result = PL_search_TB(ans, DescCol, searchItem, k, 4, Rows, EndRow, PrevDescription, 2, row, X, 6, NegAmount)
                    If Not result Then
                        NewRow2 = False
                    End If
                Else
                    CheckAddItem = False
                    Call PL_total(Rows, EndRow, CYPOS, CYNEG, PYPOS, PYNEG)
                    ' CheckAddItem keeps a row whose current year totals are both zero but which
                    ' has a positive previous year total. For example, CYPOS 0, CYNEG 0 and PYPOS
                    ' 1200 still produce a row, so comparative figures are not lost.
                    If Val(CYPOS) = 0 And Val(CYNEG) = 0 And (Val(PYPOS) > 0 Or Val(PYNEG) > 0) Then
                        CheckAddItem = True
                    End If
                    ' Rows whose group text contains "TOTAL" are side totals and are handled in
                    ' the Else branch below. All other formula rows are group subtotals.
                    If InStr(1, UCase(Trim$(MsfgPL.get_TextMatrix(k, 3))), "TOTAL", vbTextCompare) = 0 Then
                        If UCase(Trim$(MsfgPL.get_TextMatrix(k, 3))) = UCase(PrevDescription) Then
                            ' Same group as the previous lines: the formula is split at the
                            ' backslash, and everything from the last "##" onward is cut off. For
                            ' example, "abc##xyz" keeps "abc".
                            cyamount = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), 1, InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") - 1)
                            PYAMOUNT = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") + 1)
                            cyamount = Mid(cyamount, 1, InStrRev(cyamount, "##") - 1)
                            ' DRT() becomes the positive total and CRT() the negative total. With
                            ' CYPOS 750 and CYNEG 250, "[DRT()-CRT()]" becomes "[750-250]" before
                            ' it is evaluated.
                            cyamount = Replace$(cyamount, "DRT()", CYPOS)
                            cyamount = Replace$(cyamount, "CRT()", CYNEG)

                            PYAMOUNT = Mid(PYAMOUNT, 1, InStrRev(PYAMOUNT, "##") - 1)
                            PYAMOUNT = Replace$(PYAMOUNT, "DRT()", PYPOS)
                            PYAMOUNT = Replace$(PYAMOUNT, "CRT()", PYNEG)
                            ' Both years are evaluated only when the current year formula contains
                            ' a bracket, and the row is added only if the result is non-zero or
                            ' CheckAddItem is set.
                            If InStr(1, cyamount, "[") Then
                                cyamount = get_result_from_formula(MsfgPL, cyamount)
                                PYAMOUNT = get_result_from_formula(MsfgPL, PYAMOUNT)
                                If Val(cyamount) <> 0 Or CheckAddItem = True Then
                                    MsfgPL.AddItem("")
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, DescCol, MsfgPL.get_TextMatrix(k, 1))
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, MainAmtCol, cyamount)
                                    ' The argument column stores options as "#KEY$VALUE" entries.
                                    ' This one marks the row with C/D set to YES, and EndRow is
                                    ' extended to include the new row.
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, a, "#C/D$YES")
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, PrevAmtCol, PYAMOUNT)
                                    EndRow = EndRow + 1
                                    NewRow = True
                                End If
                                ' PrefixPL receives the updated range, so it covers the subtotal
                                ' row just added.
                                Call PrefixPL(Rows, EndRow)
                            End If
                        Else
                            ' A new group begins. An EndRow extension left over from a previous
                            ' subtotal is undone, and the totals are recomputed only when a range
                            ' is known; 0 for Rows or EndRow means no range.
                            If UCase(Trim$(MsfgPL.get_TextMatrix(k, 3))) <> UCase(PrevDescription) Then
                                If NewRow Then
                                    EndRow = EndRow - 1
                                End If
                                CYNEG = 0
                                CYPOS = 0
                                PYNEG = 0
                                PYPOS = 0
                                If Rows <> 0 And EndRow <> 0 Then
                                    CheckAddItem = False
                                    Call PL_total(Rows, EndRow, CYPOS, CYNEG, PYPOS, PYNEG)
                                    If Val(CYPOS) = 0 And Val(CYNEG) = 0 And (Val(PYPOS) > 0 Or Val(PYNEG) > 0) Then
                                        CheckAddItem = True
                                    End If
                                End If
                                cyamount = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), 1, InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") - 1)
                                PYAMOUNT = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") + 1)
                                cyamount = Mid(cyamount, 1, InStrRev(cyamount, "##") - 1)
                                cyamount = Replace$(cyamount, "DRT()", CYPOS)
                                cyamount = Replace$(cyamount, "CRT()", CYNEG)

                                PYAMOUNT = Mid(PYAMOUNT, 1, InStrRev(PYAMOUNT, "##") - 1)
                                PYAMOUNT = Replace$(PYAMOUNT, "DRT()", PYPOS)
                                PYAMOUNT = Replace$(PYAMOUNT, "CRT()", PYNEG)
                                If InStr(1, cyamount, "[") Then
                                    cyamount = get_result_from_formula(MsfgPL, cyamount)
                                    PYAMOUNT = get_result_from_formula(MsfgPL, PYAMOUNT)
                                    If Val(cyamount) <> 0 Or CheckAddItem = True Then
                                        MsfgPL.AddItem("")
                                        MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, DescCol, MsfgPL.get_TextMatrix(k, 1))
                                        MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, MainAmtCol, cyamount)
                                        MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, PrevAmtCol, PYAMOUNT)

                                        ' After the group's heading row is added, Rows points at
                                        ' it, L = 1 records this, and PrevDescription switches to
                                        ' the new group so later rows in it take the same-group
                                        ' path.
                                        Rows = MsfgPL.Rows - 1
                                        L = 1
                                        NewRow = False
                                        CYNEG = 0
                                        CYPOS = 0
                                        PYNEG = 0
                                        PYPOS = 0

                                        PrevDescription = MsfgPL.get_TextMatrix(k, 3)
                                        Rows = MsfgPL.Rows - 1
                                    Else
                                        ' If nothing was added, L = 1 clears the range. Otherwise
                                        ' the range is extended, or moved to the last row when one
                                        ' is already known.
                                        If L = 1 Then
                                            Rows = 0
                                            EndRow = 0
                                        Else
                                            If NewRow = True Then
                                                EndRow = EndRow + 1
                                            Else
                                                If Rows <> 0 And EndRow <> 0 Then
                                                    Rows = MsfgPL.Rows - 1
                                                    EndRow = MsfgPL.Rows - 1
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        n = False
                        If NewRow2 Then
                            ' The PL_check duplicate test is skipped for groups named exactly "P &
                            ' L" or "TRADING" (the latter ignoring case).
                            If Not (PrevDescription = "P & L" Or UCase(Trim$(PrevDescription)) = "TRADING") Then
                                n = PL_check(Rows, EndRow, PrevDescription, 3, 1, k, 6, 2, row, tbVertical)
                            End If
                        End If
                        ' TotalCount counts TOTAL rows. After two of them, one per side, the block
                        ' at the end of the loop closes the pair.
                        TotalCount = TotalCount + 1

                        If Not n Then
                            cyamount = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), 1, InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") - 1)
                            PYAMOUNT = Mid$(Trim$(MsfgPL.get_TextMatrix(k, 7)), InStr(1, Trim$(MsfgPL.get_TextMatrix(k, 7)), "\") + 1)

                            'Replace the keywords in the formula by the actual computation value.
                            cyamount = Mid(cyamount, 1, InStrRev(cyamount, "##") - 1)
                            cyamount = Replace$(cyamount, "DRT()", CYPOS)
                            cyamount = Replace$(cyamount, "CRT()", CYNEG)

                            PYAMOUNT = Mid(PYAMOUNT, 1, InStrRev(PYAMOUNT, "##") - 1)
                            PYAMOUNT = Replace$(PYAMOUNT, "DRT()", PYPOS)
                            PYAMOUNT = Replace$(PYAMOUNT, "CRT()", PYNEG)

                            If InStr(1, cyamount, "[") Then
                                cyamount = get_result_from_formula(MsfgPL, cyamount)
                                PYAMOUNT = get_result_from_formula(MsfgPL, PYAMOUNT)
                            End If

                            ' A DR total always starts a new row when it is shown.
                            If UCase(Trim$(MsfgPL.get_TextMatrix(k, 2))) = "DR" Then
                                If Val(cyamount) > 0 Or CheckAddItem = True Then
                                    MsfgPL.AddItem("")
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, MainAmtCol, cyamount)
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, PrevAmtCol, PYAMOUNT)
                                End If
                            ElseIf UCase(Trim$(MsfgPL.get_TextMatrix(k, 2))) = "CR" Then
                                If Val(cyamount) > 0 Or CheckAddItem = True Then
                                    ' A CR total gets its own row only when CYPOS is 0. Otherwise
                                    ' it is written into the current last row, beside the DR
                                    ' figure.
                                    If CYPOS = 0 Then
                                        MsfgPL.AddItem("")
                                    End If
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, MainAmtCol, cyamount)
                                    MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, PrevAmtCol, PYAMOUNT)
                                End If
                            End If
                            ' The TOTAL END tag and the amount column index are appended to the
                            ' existing argument text, for example "#TOTAL$END|#TOTALCOLUMN$3|"
                            ' when MainAmtCol is 3.
                            MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, a, MsfgPL.get_TextMatrix(MsfgPL.Rows - 1, a) & "#TOTAL$END|" & "#TOTALCOLUMN$" & MainAmtCol & "|")
                            ' When either amount is positive, the total cell is bold and
                            ' underlined, and the row above is underlined too, so the figure is
                            ' boxed by lines. The previous year column follows only if that view
                            ' option is "YES".
                            If Val(cyamount) > 0 Or Val(PYAMOUNT) > 0 Then
                                MsfgPL.Col = MainAmtCol
                                MsfgPL.Row = MsfgPL.Rows - 1
                                MsfgPL.CellFontBold = True
                                MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                                MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                MsfgPL.Row = MsfgPL.Rows - 2
                                MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                dim1Local = OptGrdPrevYrView
                                If UCase(Trim$(GetOptionsGridValue(dim1Local))) = "YES" Then
                                    MsfgPL.Col = PrevAmtCol
                                    MsfgPL.Row = MsfgPL.Rows - 1
                                    MsfgPL.CellFontBold = True
                                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                    MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                                    MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                    MsfgPL.Row = MsfgPL.Rows - 2
                                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                    MsfgPL.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                End If
                            End If
                        End If
                    End If
                End If
                MsfgPL.set_RowHeight(k, 0)
                ' After the second TOTAL row, the last row is shaded, NewRow2 is set for the next
                ' section, and an empty separator row is added unless PL_check marked this row as
                ' a duplicate.
                If TotalCount = 2 Then
                    NewRow2 = True
                    TotalCount = 0
                    MsfgPL.Row = MsfgPL.Rows - 1
                    MsfgPL.RowSel = MsfgPL.Rows - 1
                    MsfgPL.Col = 0
                    MsfgPL.ColSel = MsfgPL.Cols - 1

                    MsfgPL.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    MsfgPL.CellForeColor = ColorTranslator.FromOle(&H80000008)
                    If n = False Then
                        MsfgPL.AddItem("")
                    End If
                End If
            Next k
        End If
        'Removing empty rows from the PL GRID if any at the end.
        n = True
        ' Only the single last row is checked: it is removed if every cell is blank, and earlier
        ' blank rows stay.
        For k = 0 To MsfgPL.Cols - 1
            If Trim$(MsfgPL.get_TextMatrix(MsfgPL.Rows - 1, k)) <> "" Then
                n = False
                Exit For
            End If
        Next
        If n = True Then
            MsfgPL.Rows = MsfgPL.Rows - 1
        End If

        ' The return value is set here, so an error in the heading steps below still returns
        ' searchItem.
        PL_Preparation = searchItem
        MsfgPL.MergeCells = 1

        ' Only PL_search_TB receives X, so any text in it comes from there. Its last character is
        ' dropped before the text is used in the title.
        If X <> "" Then
            X = Mid$(X, 1, Len(X) - 1)
        End If
        'the heading part
        ans = GetOptionsGridValue(OptGrdPLHeading)

        ' The vertical layout ignores X and uses its own heading option. The horizontal layout
        ' joins X and the P&L heading with " and ", skipping the joiner when X is empty.
        If tbVertical = True Then
            X = GetOptionsGridValue(OptGrdPLVerticalHeading) & " for the year ended 31st March " & ay_First_part
        ElseIf ans <> "" Then
            If X <> "" Then
                X = X & Space(1) & "and" & Space(1)
            End If
            X = X & ans
            X = X & " for the year ended 31st March " & ay_First_part
        Else
            X = X & " for the year ended 31st March " & ay_First_part
        End If

        ' A new row is inserted at the header position, pushing the header row down. Every column
        ' gets the same heading text, and blanks become a space, so set_MergeRow can join the
        ' whole row into one centred cell.
        MsfgPL.AddItem("", row)
        For k = 0 To MsfgPL.Cols - 1
            MsfgPL.set_TextMatrix(row, k, getHeadingValue())
            If Trim$(MsfgPL.get_TextMatrix(row, k)) = "" Then
                MsfgPL.set_TextMatrix(row, k, Space(1))
            End If
            MsfgPL.Row = row
            MsfgPL.Col = k

            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        Next

        MsfgPL.set_MergeRow(row, True)
        MsfgPL.Row = row
        MsfgPL.Col = 0

        MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MsfgPL.set_RowHeight(row, 400)
        ' The title row goes directly below the heading and uses the same fill-every-column method
        ' so it also merges into one cell.
        row = row + 1

        MsfgPL.AddItem("", row)
        For k = 0 To MsfgPL.Cols - 1
            MsfgPL.set_TextMatrix(row, k, X)
            MsfgPL.Row = row
            MsfgPL.Col = k
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        Next

        MsfgPL.set_MergeRow(row, True)
        MsfgPL.Row = row
        MsfgPL.Col = 0
        MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MsfgPL.set_RowHeight(row, 400)
        'PL header section end

        SetAppearenceBsPL(MsfgPL, row, "P&L", row + 3, tbVertical)

        'Added line of code for displaying amount in Scale
        If tbVertical = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then

            ' Reached only in vertical mode when ay_First_part compares at or above the threshold
            ' as text and select_status matches the listed type. A bold, right-aligned, bracketed
            ' scale row is then inserted directly below the title.
            row = row + 1
            MsfgPL.AddItem("", row)
            For k = 0 To MsfgPL.Cols - 1
                MsfgPL.set_TextMatrix(row, k, "(" & getScaleFactorString() & ")")
                MsfgPL.Row = row
                MsfgPL.Col = k
                MsfgPL.CellFontBold = True
                MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            Next

            MsfgPL.set_MergeRow(row, True)
            MsfgPL.Row = row
            MsfgPL.Col = 0
            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgPL.set_RowHeight(row, 400)
        End If


        Exit Function
Generr:
        ' The error text is logged together with the procedure name. Grid changes made before the
        ' error are left in place.
        msglog(Err.Description & Space(10) & "PL_Preparation", False, True)
    End Function
End Class
