' Writes narration text into the profit and loss, balance sheet and schedule grids, and adds or
' removes adjustment-entry amounts on trial balance rows. The narration routines split a narration
' string with GetNarrationStringArr and then either put each piece on its own row or append it to
' an existing description, depending on the narration option. The adjustment routines read the
' "#ADJENTRYAMT$value|" tag kept in column 21 of a trial balance row. They net its CR/DR items
' against the debit (column 8) and credit (column 9) cells, then pass the resulting row to
' filling_msfgroundoff. Every routine logs any runtime error through msglog with its own name and
' returns without raising it.
Imports VB = Microsoft.VisualBasic
Imports Scripting


Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Places narration on the P&amp;L grid. Below-name narration is written while the group is
    ''' being laid out (DontAddAtEnd True); group-end narration is written in a later call with
    ''' DontAddAtEnd False. curr_row is ByVal, so the rows this routine adds or moves to are not
    ''' reported back to the caller.
    ''' </summary>
    Private Sub AddNarrationPL(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal NarrStr As String, ByVal NarrOption As String, ByVal curr_row As Integer, ByVal indentStr As String, ByVal TargetIndex As String, ByVal dest_col As Integer, ByVal flag_Appr As Boolean, ByVal str_HideHead As String, ByVal IsMainGrp As String, Optional ByRef DontAddAtEnd As Boolean = True)
        On Error GoTo ErrHand
        Dim narration_str() As String = Nothing
        Dim i As Integer, indentIndex As Integer, Tempstr As String
        Dim PLTBIndexCol As Integer 'for making index
        ' The description column decides which index column gets the narration marker; any other
        ' column leaves PLTBIndexCol at 0.
        If dest_col = PLDespCol1 Then
            PLTBIndexCol = PLTBIndexCol1
        ElseIf dest_col = PLDespCol2 Then
            PLTBIndexCol = PLTBIndexCol2
        End If

        If NarrStr <> "" Then
            GetNarrationStringArr(Trim(NarrStr), narration_str, NarrOption)
            ' Each option is honoured only in its matching call. Below-name pieces are written
            ' when DontAddAtEnd is True, group-end pieces when it is False, so one narration is
            ' never written twice.
            If (UCase(Trim(NarrOption)) = NarrationOptionBelowName And DontAddAtEnd) Or (UCase(Trim(NarrOption)) = NarrationOptionGrpEnd And Not (DontAddAtEnd)) Then
                For i = 0 To UBound(narration_str)
                    ' Each piece goes on the row after the previous one. A blank row is appended
                    ' only when that row would lie past the grid's end, so rows that already exist
                    ' are reused and overwritten in that column.
                    If curr_row + 1 > msfgDest.Rows - 1 Then
                        msfgDest.AddItem("")
                        curr_row = msfgDest.Rows - 1
                    Else
                        curr_row = curr_row + 1
                    End If
                    msfgDest.set_TextMatrix(curr_row, dest_col, indentStr & narration_str(i))
                    ' The "*N" suffix on the target index marks the row as narration, so it can be
                    ' told apart from the ledger row carrying the same index.
                    msfgDest.set_TextMatrix(curr_row, PLTBIndexCol, Trim(TargetIndex) & "*N")
                    msfgDest.Row = curr_row
                    msfgDest.Col = dest_col
                    msfgDest.CellFontSize = 8
                    msfgDest.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                    msfgDest.ColSel = dest_col
                    msfgDest.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    If flag_Appr Or IsMainGrp = "Y" Then
                        ' The OLE system colour is applied only for approved output or main
                        ' groups; other narration rows keep the grid's current colour.
                        msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                    End If
                Next
            ElseIf UCase(Trim(NarrOption)) = NarrationOptionAlongWithDesc And DontAddAtEnd Then
                ' Along-with-description narration uses only the first split piece, added after
                ' one space to the text already in curr_row.
                msfgDest.set_TextMatrix(curr_row, dest_col, msfgDest.get_TextMatrix(curr_row, dest_col) & Space(1) & narration_str(0))
            End If
        End If
        Exit Sub
' Errors are logged and swallowed, so a failed narration leaves whatever rows were already written
' in place.
ErrHand:
        Tempstr = Err.Description & Space(10) & "AddNarrationPL"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Balance sheet version of the narration placement. Group-end narration for a group that is
    ''' not the last pushes that side's cells down and writes the narration into the vacated row, so
    ''' the narration appears above the content that was at curr_row. Below-name narration, or
    ''' narration for the last group, is written into following rows instead.
    ''' </summary>
    Private Sub AddNarrationBS(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal NarrStr As String, ByVal NarrOption As String, ByVal curr_row As Integer, ByVal indentStr As String, ByVal TargetIndex As String, ByVal dest_col As Integer, ByVal IsMainGrp As String, Optional ByRef DontAddAtEnd As Boolean = True, Optional ByRef LastGroup As Boolean = False)
        On Error GoTo ErrHand
        Dim narration_str() As String = Nothing
        Dim i As Integer, indentIndex As Integer, Tempstr As String
        Dim mainamtcol As Integer, tbindexcol As Integer
        ' The description column selects the side of the sheet: the cell range from dest_col to
        ' mainamtcol moved below, and the index column that gets the "*N" marker.
        If dest_col = BSDespCol1 Then
            mainamtcol = BSMainamtCol1
            tbindexcol = BSTBIndexCol1
        ElseIf dest_col = BSDespCol2 Then
            mainamtcol = BSMainamtCol2
            tbindexcol = BSTBIndexCol2
        End If
        If NarrStr <> "" Then
            GetNarrationStringArr(Trim(NarrStr), narration_str, NarrOption)
            If (UCase(Trim(NarrOption)) = NarrationOptionBelowName And DontAddAtEnd) Or (UCase(Trim(NarrOption)) = NarrationOptionGrpEnd And Not (DontAddAtEnd)) Then
                For i = 0 To UBound(narration_str)
                    ' In this branch the row count is checked on MsfgBS and rows are appended
                    ' there, not on msfgDest.
                    If UCase(Trim(NarrOption)) = NarrationOptionBelowName Or LastGroup Then
                        If curr_row + 1 > msfgBS.Rows - 1 Then
                            MsfgBS.AddItem("")
                            curr_row = MsfgBS.Rows - 1
                        Else
                            curr_row = curr_row + 1
                        End If
                    Else
                        ' Only the columns dest_col through mainamtcol move down one row, so the
                        ' other side of the sheet stays put. The copy overwrites whatever those
                        ' cells held in the row below.
                        If curr_row + 1 > msfgDest.Rows - 1 Then
                            msfgDest.AddItem("")
                            For indentIndex = dest_col To mainamtcol 'shift assets section
                                msfgDest.set_TextMatrix(msfgDest.Rows - 1, indentIndex, msfgDest.get_TextMatrix(curr_row, indentIndex))
                                msfgDest.set_TextMatrix(curr_row, indentIndex, "")
                            Next
                        Else
                            For indentIndex = dest_col To mainamtcol 'shift assets section
                                msfgDest.set_TextMatrix(curr_row + 1, indentIndex, msfgDest.get_TextMatrix(curr_row, indentIndex))
                                msfgDest.set_TextMatrix(curr_row, indentIndex, "")
                            Next
                        End If
                    End If
                    ' Example: group total in row 10 and two group-end pieces. Piece 0 goes to row
                    ' 10 and the total moves to 11; curr_row then becomes 11, so piece 1 lands in
                    ' 11 and the total moves to 12.
                    msfgDest.set_TextMatrix(curr_row, dest_col, indentStr & narration_str(i))
                    msfgDest.set_TextMatrix(curr_row, tbindexcol, Trim(TargetIndex) & "*N")
                    msfgDest.Row = curr_row
                    msfgDest.Col = dest_col
                    msfgDest.CellFontSize = 8
                    If IsMainGrp = "Y" Then
                        msfgDest.Row = curr_row
                        msfgDest.Col = dest_col
                        msfgDest.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                        msfgDest.ColSel = dest_col
                        msfgDest.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                        msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                    End If
                    If UCase(Trim(NarrOption)) = NarrationOptionGrpEnd Then 'to increase curr_row only when string placed below group name
                        curr_row = curr_row + 1
                    End If
                Next
            ElseIf UCase(Trim(NarrOption)) = NarrationOptionAlongWithDesc And DontAddAtEnd Then
                ' Unlike the P&L version, this appends the whole untrimmed narration in
                ' parentheses, not the first split piece, and writes to MsfgBS.
                MsfgBS.set_TextMatrix(curr_row, dest_col, MsfgBS.get_TextMatrix(curr_row, dest_col) & " (" & NarrStr & ")")
            End If
        End If
        Exit Sub
ErrHand:
        Tempstr = Err.Description & Space(10) & "AddNarrationBS"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Inserts group-end narration into the schedule grid above TargetRow. The check uses
    ''' NarrationOption, while NarrOption is only passed on for splitting. GrpNarrRowSch is a row
    ''' number held as a string and is converted implicitly where used.
    ''' </summary>
    Private Sub AddNarrationSChEnd(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal NarrStr As String, ByVal NarrOption As String, ByVal NarrationOption As String, ByVal GrpNarrRowSch As String, ByVal typestr As String, ByVal TargetRow As Integer, ByVal tindex As String, Optional ByRef NoColor As Boolean = False)
        On Error GoTo ErrHand
        Dim narration_str() As String = Nothing
        Dim indentIndex As Integer, i As Integer, Tempstr As String
        If Trim(NarrStr) <> "" And UCase(Trim(NarrationOption)) = NarrationOptionGrpEnd Then
            GetNarrationStringArr(Trim(NarrStr), narration_str, NarrOption)
            For i = 0 To UBound(narration_str)
                ' AddItem with a row index inserts a blank row there, pushing TargetRow and
                ' everything below it down by one.
                msfgDest.AddItem("", TargetRow)
                ' Indent is the group description's length minus its trimmed length, so both
                ' leading and trailing spaces count. A result of 0 is raised to 1, and the loop
                ' adds indentIndex+1 spaces: "   Cash" (3 spaces) gives 4 spaces, and no spaces
                ' gives 2.
                indentIndex = Len(msfgDest.get_TextMatrix(GrpNarrRowSch, SchDespCol)) - Len(Trim(msfgDest.get_TextMatrix(GrpNarrRowSch, SchDespCol)))
                If indentIndex = 0 Then indentIndex = 1
                Do While indentIndex >= 0
                    msfgDest.set_TextMatrix(TargetRow, SchDespCol, msfgDest.get_TextMatrix(TargetRow, SchDespCol) & " ")
                    indentIndex = indentIndex - 1
                Loop
                msfgDest.set_TextMatrix(TargetRow, SchDespCol, msfgDest.get_TextMatrix(TargetRow, SchDespCol) & narration_str(i))
                msfgDest.set_TextMatrix(TargetRow, SchTypeCol, typestr)
                msfgDest.set_TextMatrix(TargetRow, SchTBIndexCol, tindex)
                msfgDest.Row = TargetRow
                msfgDest.Col = SchDespCol
                If Not NoColor Then
                    msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                End If
                msfgDest.CellFontSize = 8
                ' Moving TargetRow on makes the next piece insert below this one, keeping the
                ' pieces in order.
                TargetRow = TargetRow + 1
            Next
        End If
        Exit Sub
ErrHand:
        Tempstr = Err.Description & Space(10) & "AddNarrationSChEnd"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Adds narration below the last row of the schedule grid, which is taken as the heading being
    ''' narrated.
    ''' </summary>
    Private Sub AddNarrationSChBelow(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal NarrStr As String, ByVal NarrOption As String, ByVal typestr As String, ByVal tindex As String, Optional ByVal NoColor As Boolean = False)
        On Error GoTo ErrHand
        Dim narration_str() As String = Nothing
        Dim indentIndex As Integer, i As Integer, Tempstr As String
        If Trim(NarrStr) <> "" And Trim(NarrOption) <> "" Then
            GetNarrationStringArr(Trim(NarrStr), narration_str, NarrOption)
            ' Stores the raw narration text and option in that row's SchOrgNumCol as "#key$value|"
            ' pairs, the same form getArgColVal reads for ADJENTRYAMT. The row index comes from
            ' MsfgSch while the cell is read and written through msfgDest.
            msfgDest.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, msfgDest.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & Trim(NarrStr) & "|#NARROPT$" & Trim(NarrOption) & "|")
            If UCase(Trim(NarrOption)) = NarrationOptionBelowName Then
                For i = 0 To UBound(narration_str)
                    msfgDest.AddItem("")
                    ' Each AddItem grows Rows by one, so Rows-2-i points at the same heading row
                    ' on every pass. The indent therefore follows the heading, not the previous
                    ' narration line, using the same plus-one spacing as AddNarrationSChEnd.
                    indentIndex = Len(msfgDest.get_TextMatrix(msfgDest.Rows - 2 - i, SchDespCol)) - Len(Trim(msfgDest.get_TextMatrix(msfgDest.Rows - 2 - i, SchDespCol)))
                    If indentIndex = 0 Then indentIndex = 1
                    Do While indentIndex >= 0
                        msfgDest.set_TextMatrix(msfgDest.Rows - 1, SchDespCol, msfgDest.get_TextMatrix(msfgDest.Rows - 1, SchDespCol) & " ")
                        indentIndex = indentIndex - 1
                    Loop
                    msfgDest.set_TextMatrix(msfgDest.Rows - 1, SchDespCol, msfgDest.get_TextMatrix(msfgDest.Rows - 1, SchDespCol) & narration_str(i))
                    msfgDest.set_TextMatrix(msfgDest.Rows - 1, SchTypeCol, typestr)
                    msfgDest.set_TextMatrix(msfgDest.Rows - 1, SchTBIndexCol, tindex)
                    If Not NoColor Then
                        msfgDest.Row = msfgDest.Rows - 1
                        msfgDest.Col = SchDespCol
                        msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                    End If
                    msfgDest.Row = msfgDest.Rows - 1
                    msfgDest.Col = SchDespCol
                    msfgDest.CellFontSize = 8
                Next
            ElseIf UCase(Trim(NarrOption)) = NarrationOptionAlongWithDesc Then
                ' Along-with-description narration appends the first piece directly, with no
                ' separating space.
                msfgDest.set_TextMatrix(msfgDest.Rows - 1, SchDespCol, msfgDest.get_TextMatrix(msfgDest.Rows - 1, SchDespCol) & narration_str(0))
            End If
        End If
        Exit Sub
ErrHand:
        Tempstr = Err.Description & Space(10) & "AddNarrationSChBelow"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Returns the first row from start_row to EndRow whose column 4, after trimming, matches
    ''' LedgerName from its fourth character on, ignoring case. It returns -1 when no row matches or
    ''' an error occurs.
    ''' </summary>
    Private Function GetPlRowForCurrentLedger(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef LedgerName As String, ByRef start_row As Integer, ByRef EndRow As Integer) As Integer
        On Error GoTo ErrHand
        Dim j As Integer
        Dim Row As Integer = -1
        For j = start_row To EndRow
            ' Example: a cell "  xy Sales" trims to "xy Sales", and Mid from 4 yields "SALES",
            ' which matches a LedgerName of "sales".
            If UCase(Trim(LedgerName)) = VB.Mid(UCase(Trim(MsfgTbCurGrid.get_TextMatrix(j, 4))), 4) Then
                Return j
            End If
        Next
        Return Row
ErrHand:
        Dim Tempstr As String = Err.Description & Space(10) & "GetPlRowForCurrentLedger"
        Call msglog(Tempstr, False, True)
        Return Row
    End Function

    ''' <summary>
    ''' Undoes every adjustment-entry amount on the grid, row by row. When anything was reversed, it
    ''' runs the round-off step once over the rows collected meanwhile.
    ''' </summary>
    Private Sub ReverseAdjEntryEffect(ByRef Msfgtbcurgrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHand
        Dim i As Integer, adjEntry As String
        Dim AdjEntryPresent As Boolean
        ' Rows before 8 are never examined.
        For i = 8 To (Msfgtbcurgrid.Rows - 1)
            adjEntry = getArgColVal(ADJENTRYAMT, Msfgtbcurgrid.get_TextMatrix(i, 21)) ' hide the prvious entries for aj amt formula
            If adjEntry <> "" Then
                ReverseAdjEntryToCurRow(Msfgtbcurgrid, i)
                AdjEntryPresent = True
            End If
        Next
        ' ReverseAdjEntryToCurRow fills msfgroundoff for each reversed item. trial_msfgroundoff
        ' processes that batch once, and emptying the grid afterwards stops the rows from being
        ' counted again by a later pass.
        If AdjEntryPresent Then
            Call trial_msfgroundoff(Msfgtbcurgrid, False, False)
            Me.msfgroundoff.Rows = 0
        End If
        Exit Sub
ErrHand:
        Dim Tempstr As String
        Tempstr = Err.Description & Space(10) & "ReverseAdjEntryEffect"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Removes the adjustment tag from one row and subtracts each of its items from the row's
    ''' debit/credit balance. This is the inverse of AddAdjustmentEntryAmtToTBRow.
    ''' </summary>
    Private Sub ReverseAdjEntryToCurRow(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef Cur_row As Integer)
        On Error GoTo ErrHand
        Dim adjEntry As String, ArrPrevAdjEntry() As String
        Dim i As Integer, ur As Integer, ar As Integer
        Dim Debit_credit As String, amount As String, amounttypestring As String
        Dim Allvalue As String, DRCR As String, amt As Integer
        Dim NatureIndex As Integer

        adjEntry = getArgColVal(ADJENTRYAMT, MsfgTbCurGrid.get_TextMatrix(Cur_row, 21)) ' hide the prvious entries for aj amt formula
        If adjEntry <> "" Then
            ' Removing the "#ADJENTRYAMT$value|" tag first means a second reversal of the same row
            ' finds nothing to undo.
            MsfgTbCurGrid.set_TextMatrix(Cur_row, 21, Replace(MsfgTbCurGrid.get_TextMatrix(Cur_row, 21), "#" & ADJENTRYAMT & "$" & adjEntry & "|", ""))
            ArrPrevAdjEntry = Split(adjEntry, "/")
            If adjEntry = "" Then
                ur = -1
            Else
                ur = UBound(ArrPrevAdjEntry)
            End If
            For ar = 0 To ur
                If Trim(ArrPrevAdjEntry(ar)) <> "" Then
                    ' Each "/"-separated item is read from after its first "?" (the whole item if
                    ' there is none). Its first two characters give CR or DR, and the rest is the
                    ' amount.
                    adjEntry = VB.Mid(ArrPrevAdjEntry(ar), InStr(1, ArrPrevAdjEntry(ar), "?") + 1)
                    amounttypestring = VB.Mid(adjEntry, 1, 2)
                    amount = VB.Mid(adjEntry, 3)
                    ' For CR the net is credit minus debit; for DR it is debit minus credit. The
                    ' item's amount is then subtracted from the side it was added to. Any other
                    ' code keeps the column pair from the previous item.
                    Select Case amounttypestring
                        Case "CR"
                            NatureIndex = 8
                            amt = 9  'crcol
                        Case "DR"
                            NatureIndex = 9
                            amt = 8  'drcol
                    End Select
                    ' Example, CR item of 500: credit 2000 and no debit gives 2000-0-500 = 1500,
                    ' which stays as credit 1500. Credit 300 gives -200, which becomes debit 200
                    ' with the sign stripped and credit blank. A net of exactly 0 is written to
                    ' the opposite column.
                    Allvalue = val_clear_coma(MsfgTbCurGrid.get_TextMatrix(Cur_row, amt)) - val_clear_coma(MsfgTbCurGrid.get_TextMatrix(Cur_row, NatureIndex))
                    Allvalue = CDbl(Allvalue) - Val(val_clear_coma(amount))
                    If Val(Allvalue) > 0 Then
                        MsfgTbCurGrid.set_TextMatrix(Cur_row, NatureIndex, "")
                        MsfgTbCurGrid.set_TextMatrix(Cur_row, amt, CheckForDecimal(Allvalue, False, ""))
                    Else
                        MsfgTbCurGrid.set_TextMatrix(Cur_row, NatureIndex, CheckForDecimal(Replace(Allvalue, "-", ""), False, ""))
                        MsfgTbCurGrid.set_TextMatrix(Cur_row, amt, "")
                    End If
                    ' The nature in column 20 is re-derived after each item because the balance
                    ' may have switched sides.
                    find_nature(MsfgTbCurGrid.get_TextMatrix(Cur_row, 20), Cur_row, MsfgTbCurGrid)
                    Call filling_msfgroundoff(MsfgTbCurGrid.get_TextMatrix(Cur_row, 8), MsfgTbCurGrid.get_TextMatrix(Cur_row, 9), MsfgTbCurGrid.get_TextMatrix(Cur_row, 11), True, False)
                End If
            Next
        End If
        Exit Sub
ErrHand:
        Dim Tempstr As String
        Tempstr = Err.Description & Space(10) & "ReverseAdjEntryToCurRow"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Applies a row's tagged adjustment items to its debit/credit balance, leaving the tag in
    ''' place so the items can later be reversed.
    ''' </summary>
    Private Sub AddAdjustmentEntryAmtToTBRow(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef TB_Row As Integer)
        On Error GoTo ErrHand
        Dim EffectiveAmt As String
        Dim adjEntry As String

        adjEntry = getArgColVal(ADJENTRYAMT, MsfgTbCurGrid.get_TextMatrix(TB_Row, 21))
        EffectiveAmt = GetEffectiveAmt(adjEntry)
        ' Credits count positive and debits negative. Example: debit 1000 with items "a?CR300"
        ' gives 300 + 0 - 1000 = -700, so debit shows 700 and credit is blank. A total of 0 goes
        ' to the debit column.
        EffectiveAmt = EffectiveAmt + val_clear_coma(MsfgTbCurGrid.get_TextMatrix(TB_Row, 9)) - val_clear_coma(MsfgTbCurGrid.get_TextMatrix(TB_Row, 8))
        If Val(EffectiveAmt) > 0 Then
            MsfgTbCurGrid.set_TextMatrix(TB_Row, 8, "")
            MsfgTbCurGrid.set_TextMatrix(TB_Row, 9, CheckForDecimal(EffectiveAmt, False, ""))
        Else
            MsfgTbCurGrid.set_TextMatrix(TB_Row, 8, CheckForDecimal(Replace(EffectiveAmt, "-", ""), False, ""))
            MsfgTbCurGrid.set_TextMatrix(TB_Row, 9, "")
        End If
        Call filling_msfgroundoff(MsfgTbCurGrid.get_TextMatrix(TB_Row, 8), MsfgTbCurGrid.get_TextMatrix(TB_Row, 9), MsfgTbCurGrid.get_TextMatrix(TB_Row, 11), True, False)
        Exit Sub
ErrHand:
        Dim Tempstr As String
        Tempstr = Err.Description & Space(10) & "AddAdjustmentEntryAmtToTBRow"
        Call msglog(Tempstr, False, True)
    End Sub

    ''' <summary>
    ''' Sums the "/"-separated adjustment items into one signed amount, with DR items negative and
    ''' all others positive. For example, "a?CR1000/b?DR250" returns "750".
    ''' </summary>
    Private Function GetEffectiveAmt(ByRef AmtStr As String) As String
        On Error GoTo ErrHand
        Dim Arr() As String, ar As Integer, ur As Integer
        Dim Allvalue As Double
        Dim DRCR As String, amt As String, amounttypestring As String

        Arr = Split(AmtStr, "/")
        ' An empty string returns "0" without looping. Blank items between slashes are skipped.
        If AmtStr = "" Then
            ur = -1
        Else
            ur = UBound(Arr)
        End If

        For ar = 0 To ur
            If Trim(Arr(ar)) <> "" Then
                ' Text after the first "?" is the item itself; without a "?", InStr gives 0 and
                ' the whole item is used.
                Dim trc As String = VB.Mid(Arr(ar), InStr(1, Arr(ar), "?") + 1)
                amounttypestring = VB.Mid(trc, 1, 2)
                amt = VB.Mid(trc, 3)
                Select Case amounttypestring
                    Case "DR"
                        amt = "-" & amt
                End Select
                Allvalue = Allvalue + val_clear_coma(amt)
            End If
        Next
        Return CStr(Allvalue)
' An error here is logged, and the function then ends without a Return, so the caller receives
' Nothing.
ErrHand:
        Dim Tempstr As String = Err.Description & Space(10) & "GetEffectiveAmt"
        Call msglog(Tempstr, False, True)
    End Function
    ''' <summary>
    ''' Checks that every ledger named in the closing entries exists in the trial balance grid.
    ''' Names equal to PLApprEntryAccountNameInAdjEntry are left out. It returns False at the first
    ''' ledger not found, and also after a logged error, since the function then ends without a
    ''' Return.
    ''' </summary>
    Private Function CheckIfAdjEntryLedgersExists(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHand
        Dim destledgername As String, orgledgername As String
        Dim i As Integer, j As Integer, difinpaddrow As Integer, k As Integer

        ' A row with text in column 2 starts an entry. That row and the rows after it belong to
        ' the entry while their column 1 equals the start row's column 2 and column 9 is "E".
        For i = 8 To Me.msfgClosingEntry.Rows - 1             'closing entries passed entry wise only
            If Trim(Me.msfgClosingEntry.get_TextMatrix(i, 2)) <> "" Then
                difinpaddrow = i
                For j = i To msfgClosingEntry.Rows - 1
                    If Trim(Me.msfgClosingEntry.get_TextMatrix(j, 1)) = Trim(Me.msfgClosingEntry.get_TextMatrix(difinpaddrow, 2)) And Trim(Me.msfgClosingEntry.get_TextMatrix(j, 9)) = "E" Then
                        k = j 'row signalising end of closing entry
                        destledgername = Me.msfgClosingEntry.get_TextMatrix(j, 6)
                        orgledgername = Me.msfgClosingEntry.get_TextMatrix(j, 4)
                        ' The destination ledger (column 6) and the origin ledger (column 4) are
                        ' each checked separately. A blank name is skipped, and
                        ' GetLedgerRowNumInTB returning -1 means not found.
                        If Trim(destledgername) <> "" And Trim(destledgername) <> Trim(PLApprEntryAccountNameInAdjEntry) Then
                            If GetLedgerRowNumInTB(MsfgTbCurGrid, destledgername, j, 6) = -1 Then
                                Return False
                            End If
                        End If
                        If Trim(orgledgername) <> "" And Trim(orgledgername) <> Trim(PLApprEntryAccountNameInAdjEntry) Then
                            If GetLedgerRowNumInTB(MsfgTbCurGrid, orgledgername, j, 4) = -1 Then
                                Return False
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' Next then adds 1, so the row that ended the run is examined as a possible new start.
                If j > i Then i = j - 1
            End If
        Next
        ' Reached only when every named ledger in every entry was found.
        Return True
ErrHand:
        Dim Tempstr As String = Err.Description & Space(10) & "CheckIfAdjEntryLedgersExists"
        Call msglog(Tempstr, False, True)
    End Function

End Class
