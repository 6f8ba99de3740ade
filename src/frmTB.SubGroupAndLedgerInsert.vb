' Edits the frmTB account grid in three ways: it removes rules-grid rows by a FromAY/ToAY range,
' inserts sub-group and ledger rows beneath a source row, and swaps an account's debit and credit
' sides. Rows are related through column 11, a dotted index whose dot count gives the level, and
' column 18, where "Y" marks a group that owns the rows below it. New rows come from the TOInsert
' and ToInsertLedger helpers; the caller then renames the new row in columns 4 and 6 and strips a
' marker from the argument string in column 21. A new ledger can then be filled with amounts
' computed from a formula. Errors are not raised: each routine logs them through msglog with its
' own name.
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Filters functions"

#Region "Narration Filter"

    ''' <summary>
    ''' Removes every data row between headrow and EndRow whose FromAY/ToAY bounds do not accept
    ''' ay_First_part.
    ''' </summary>
    Public Sub FilterRulesgridBasedOnAY(ByRef msfg_rules As AxwingridCAERPV1.Axwingrid, ByVal headrow As Integer, ByVal EndRow As Integer)
        On Error GoTo ErrHandler
        Dim NewColFromAYRule As String
        Dim NewColToAYRule As String
        Dim i As Integer
        Dim FilterOut As Boolean
        ' getcolnum finds the columns by header text in headrow; if either comes back -1, the grid
        ' is left untouched.
        NewColFromAYRule = getcolnum("FromAY", msfg_rules, headrow, "", False)
        NewColToAYRule = getcolnum("ToAY", msfg_rules, headrow, "", False)

        If NewColFromAYRule <> -1 And NewColToAYRule <> -1 Then
            ' Walks bottom-up so each RemoveItem only shifts rows already visited; headrow and
            ' EndRow themselves are never tested.
            For i = EndRow - 1 To headrow + 1 Step -1
                ' FilterOut True means the row is kept; a row still False at the end is removed.
                FilterOut = False
                ' With both bounds filled, the row is kept only if the FromAY check and the ToAY
                ' check both pass.
                If Trim(msfg_rules.TextMatrix(i, NewColFromAYRule)) <> "" And Trim(msfg_rules.TextMatrix(i, NewColToAYRule)) <> "" Then

                    If check_condition_cdbl(ay_First_part, Trim(msfg_rules.TextMatrix(i, NewColFromAYRule)), "GREATERTHANANDEQUAL") _
                           AndAlso check_condition_cdbl(ay_First_part, Trim(msfg_rules.TextMatrix(i, NewColToAYRule)), "LESSERTHANANDEQUAL") Then
                        FilterOut = True
                    End If

                Else
                    ' With one bound filled, only that bound's check decides.
                    If Trim(msfg_rules.TextMatrix(i, NewColFromAYRule)) <> "" Then
                        If check_condition_cdbl(ay_First_part, Trim(msfg_rules.TextMatrix(i, NewColFromAYRule)), "GREATERTHANANDEQUAL") Then
                            FilterOut = True
                        End If
                    ElseIf Trim(msfg_rules.TextMatrix(i, NewColToAYRule)) <> "" Then
                        If check_condition_cdbl(ay_First_part, Trim(msfg_rules.TextMatrix(i, NewColToAYRule)), "LESSERTHANANDEQUAL") Then
                            FilterOut = True
                        End If
                    Else
                        ' A row with neither bound filled is kept.
                        FilterOut = True
                    End If
                End If


                If FilterOut = False Then
                    msfg_rules.RemoveItem(i)
                End If
            Next i
        End If


        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FilterRulesgridBasedOnAY", False, True)

    End Sub
#End Region

#Region "Insert New Sub Group/Ledger"
    Private Sub InsertNewSubGrp(ByVal msfgTB As AxwingridCAERPV1.Axwingrid, ByVal SrcRow As Integer, ByVal Grpname As String, ByVal Arguments As String)
        On Error GoTo ErrHandler
        Dim FindRow As Integer
        Dim i As Integer
        Dim AcNo As String
        Dim AcLevel As Integer

        ' At the group-end position the anchor is the last direct child anywhere below; otherwise
        ' only the row right under SrcRow is tested.
        If getArgColVal("POSITION", Arguments) = NarrationOptionGrpEnd Then
            AcNo = Trim(msfgTB.TextMatrix(SrcRow, 11))
            AcLevel = Len(AcNo) - Len(Replace(AcNo, ".", ""))
            FindRow = -1
            ' There is no Exit For, so FindRow ends as the last matching row, not the first.
            For i = SrcRow + 1 To msfgTB.Rows - 1
                If Mid(Trim(msfgTB.TextMatrix(i, 11)), 1, Len(AcNo) + 1) = AcNo & "." And Len(Trim(msfgTB.TextMatrix(i, 11))) - Len(Replace(Trim(msfgTB.TextMatrix(i, 11)), ".", "")) = AcLevel + 1 Then
                    FindRow = i
                End If
            Next i
            If FindRow <> -1 Then
                msfgTB.Row = FindRow
                ' A child that is itself a group ("Y" in column 18) gets a group insert; a plain
                ' child gets a sub-group insert. Each helper is called with True for
                ' AvoidDesignChange.
                If Trim(msfgTB.TextMatrix(FindRow, 18)) = "Y" Then
                    FindRow = TOInsertGroupB(msfgTB, True)
                Else
                    FindRow = TOInsertSubGroupB(msfgTB, True)
                End If
            Else
                ' With no child found, SrcRow itself is the anchor.
                msfgTB.Row = SrcRow
                FindRow = TOInsertSubGroupB(msfgTB, True)
            End If
        Else
            AcNo = Trim(msfgTB.TextMatrix(SrcRow, 11))
            AcLevel = Len(AcNo) - Len(Replace(AcNo, ".", ""))
            FindRow = -1
            ' Only SrcRow + 1 is checked in this branch.
            i = SrcRow + 1
            If Mid(Trim(msfgTB.TextMatrix(i, 11)), 1, Len(AcNo) + 1) = AcNo & "." And Len(Trim(msfgTB.TextMatrix(i, 11))) - Len(Replace(Trim(msfgTB.TextMatrix(i, 11)), ".", "")) = AcLevel + 1 Then
                FindRow = i
            End If
            If FindRow <> -1 Then
                msfgTB.Row = FindRow
                If Trim(msfgTB.TextMatrix(FindRow, 18)) = "Y" Then
                    FindRow = TOInsertGroupA(msfgTB, True)
                Else
                    FindRow = TOInsertSubGroupB(msfgTB, True)
                End If
            Else
                msfgTB.Row = SrcRow
                FindRow = TOInsertSubGroupB(msfgTB, True)
            End If
        End If

        ' The helpers return the new row. A return of 8 or less, including the 0 from
        ' TOInsertGroupA when it inserts nothing, skips the renaming.
        If FindRow > 8 Then
            ' Keeps the text up to and including the first "-" and appends the name, so "      -
            ' Old" becomes "      - Sales". With no "-", InStr gives 0 and the cell becomes just
            ' Grpname.
            msfgTB.TextMatrix(FindRow, 6) = Mid(msfgTB.TextMatrix(FindRow, 6), 1, InStr(1, msfgTB.TextMatrix(FindRow, 6), "-")) & Grpname
            msfgTB.TextMatrix(FindRow, 4) = Grpname
            msfgTB.TextMatrix(FindRow, 21) = Replace(msfgTB.TextMatrix(FindRow, 21), "#BLNKGRPLDGR$YES|", "")
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "InsertNewSubGrp", False, True)
    End Sub
    ''' <summary>
    ''' Inserts a ledger under SrcRow, names it and, when formula is given, fills one debit/credit
    ''' column pair. A "/" in formula splits it in two: the part before fills column 8 or 9, and the
    ''' part after fills column 1 or 2.
    ''' </summary>
    Private Sub InsertNewSubLdgr(ByVal msfgTB As AxwingridCAERPV1.Axwingrid, ByVal SrcRow As Integer, ByVal Grpname As String, ByVal formula As String, ByVal SrcAcountNature As String, Optional ByRef Arguments As String = "", Optional ByRef ForFixedAsset As Boolean = False)
        Dim formulaOth As String
        Dim MainGrpTotFormula As Integer
        Dim LessGrpTotFormula As Integer
        Dim OldColMainGrpTot As Integer
        Dim NewColMainGrpTot As Integer
        Dim OldColLessGrpTot As Integer
        Dim ResultVal As String
        Dim valOth As String
        Dim TypCol As Integer
        Dim AcRow As Integer
        Dim FoundVal As Boolean
        On Error GoTo ErrHandler

        msfgTB.Row = SrcRow
        ToInsertLedger(msfgTB, False)
        ' The new ledger is taken to be the row directly below SrcRow, so later writes go there.
        SrcRow = SrcRow + 1


        ' A formula with neither token is evaluated directly. ForFixedAsset is ByRef, so the
        ' caller sees it set, and a value passed in as True skips the token path as well.
        If Trim(formula) <> "" And InStr(1, formula, "[MAINGRPTOT(") = 0 And InStr(1, formula, "[LESSGRPTOT(") = 0 Then
            ForFixedAsset = True
        End If

        If SrcRow > 8 Then
            msfgTB.TextMatrix(SrcRow, 6) = Mid(msfgTB.TextMatrix(SrcRow, 6), 1, InStr(1, msfgTB.TextMatrix(SrcRow, 6), "-")) & Grpname
            msfgTB.TextMatrix(SrcRow, 4) = Grpname
            msfgTB.TextMatrix(SrcRow, 21) = Replace(msfgTB.TextMatrix(SrcRow, 21), "#BLNKGRPLDGR$YES|", "")

            ' With SPLINDX in Arguments, the column 21 of the row found by FindIndexInTB replaces
            ' the new row's column 21 wholesale.
            If InStr(1, Arguments, "SPLINDX") > 0 Then
                Dim temp As String
                temp = String.Empty
                Dim SPLINDX As Integer = FindIndexInTB(msfgTB, temp, Arguments)
                If SPLINDX <> -1 Then msfgTB.TextMatrix(SrcRow, 21) = msfgTB.TextMatrix(SPLINDX, 21)
            End If

            If Trim(formula) <> "" Then
                If ForFixedAsset Then
                    ' Splits at the first "/": "A+B/C" gives formula "A+B" and formulaOth "C".
                    ' Without a "/", both evaluate the same text.
                    If InStr(1, formula, "/") > 0 Then
                        formulaOth = Mid(formula, InStr(1, formula, "/") + 1)
                        formula = Mid(formula, 1, InStr(1, formula, "/") - 1)
                    Else
                        formulaOth = formula
                    End If

                    Dim NvTemp As String
                    NvTemp = UCase(Trim(getArgColVal("FILLINCOL", Arguments)))
                    ' DR sends the results to columns 8 and 1, CR to columns 9 and 2.
                    If NvTemp = "DR" Then
                        TypCol = 8
                        OldColMainGrpTot = 9
                        NewColMainGrpTot = 1
                        OldColLessGrpTot = 2
                    ElseIf NvTemp = "CR" Then
                        TypCol = 9
                        OldColMainGrpTot = 8
                        NewColMainGrpTot = 2
                        OldColLessGrpTot = 1
                    End If

                    ResultVal = get_result_from_formula(msfgTB, formula)
                    valOth = get_result_from_formula(msfgTB, formulaOth)
                    ' Unless the decimal setting is "YES", the primary value is rounded half up
                    ' with Int(x + 0.5) and reformatted: 1234.5 gives 1235 and -2.5 gives -2.
                    ' valOth is rounded the same way in every case and stored unformatted.
                    If getTBDecimal_SettingVal() <> "YES" Then
                        ResultVal = ModFilter.currformat(CStr(Int(modFunction.val_clear_coma(ResultVal) + 0.5)), True, "", False, False)
                    End If
                    valOth = Int(modFunction.val_clear_coma(valOth) + 0.5)

                    msfgTB.TextMatrix(SrcRow, TypCol) = ResultVal
                    msfgTB.TextMatrix(SrcRow, NewColMainGrpTot) = valOth
                Else
                    If InStr(1, formula, "/") > 0 Then
                        formulaOth = Mid(formula, InStr(1, formula, "/") + 1)
                        formula = Mid(formula, 1, InStr(1, formula, "/") - 1)
                    Else
                        formulaOth = formula
                    End If

                    ' Each token is replaced by a net amount read from the named account's row
                    ' before the formula is evaluated.
                    MainGrpTotFormula = InStr(1, formula, "[MAINGRPTOT(")
                    Dim MainGrpAcName As String
                    If MainGrpTotFormula > 0 Then
                    ' The account name is the text between the "(" after the token and the next
                    ' ")": "[MAINGRPTOT(Plant)]" gives "Plant".
                    MainGrpAcName = Mid(formula, InStr(MainGrpTotFormula, formula, "(") + 1)
                    MainGrpAcName = Mid(MainGrpAcName, 1, InStr(1, MainGrpAcName, ")") - 1)
                    AcRow = GetAcountRow(msfgTB, MainGrpAcName, "", "", False, False)
                    If AcRow <> -1 Then
                        Dim NvTemp As String
                        ' MAINGRPTOTCOL picks which columns are read from the account row; it is
                        ' separate from FILLINCOL, which picks where results go.
                        NvTemp = UCase(Trim(getArgColVal("MAINGRPTOTCOL", Arguments)))
                        If NvTemp = "DR" Then
                            TypCol = 8
                            OldColMainGrpTot = 9
                            NewColMainGrpTot = 1
                            OldColLessGrpTot = 2
                        ElseIf NvTemp = "CR" Then
                            TypCol = 9
                            OldColMainGrpTot = 8
                            NewColMainGrpTot = 2
                            OldColLessGrpTot = 1
                        End If
                        ' Net of the account row. With DR, column 8 "5,000" minus column 9 "1,200"
                        ' gives 3800, and column 1 minus column 2 gives valOth. Commas are
                        ' stripped before Val.
                        ResultVal = Val(Replace(Trim(msfgTB.TextMatrix(AcRow, TypCol)), ",", "")) - Val(Replace(Trim(msfgTB.TextMatrix(AcRow, OldColMainGrpTot)), ",", ""))
                        valOth = Val(Replace(Trim(msfgTB.TextMatrix(AcRow, NewColMainGrpTot)), ",", "")) - Val(Replace(Trim(msfgTB.TextMatrix(AcRow, OldColLessGrpTot)), ",", ""))
                        FoundVal = True
                    Else
                        ' An account that is not found substitutes 0 and does not set FoundVal.
                        ResultVal = "0"
                        valOth = "0"
                    End If
                    ' Replaces only the first occurrence, compared as text without case. The name
                    ' is read from formula, so formulaOth changes only if it holds the same token.
                    formula = Replace$(formula, "[MAINGRPTOT(" & MainGrpAcName & ")]", ResultVal, 1, , 1)
                    formulaOth = Replace$(formulaOth, "[MAINGRPTOT(" & MainGrpAcName & ")]", valOth, 1, , 1)
                    End If

                    ' Searched after the MAINGRPTOT replacement, and only the first LESSGRPTOT
                    ' token is resolved.
                    LessGrpTotFormula = InStr(1, formula, "[LESSGRPTOT(")
                    If LessGrpTotFormula > 0 Then
                        MainGrpAcName = Mid(formula, InStr(LessGrpTotFormula, formula, "(") + 1)
                        MainGrpAcName = Mid(MainGrpAcName, 1, InStr(1, MainGrpAcName, ")") - 1)
                        AcRow = GetAcountRow(msfgTB, MainGrpAcName, "", "", False, False)
                        If AcRow <> -1 Then
                            Dim NvTemp As String
                            NvTemp = UCase(Trim(getArgColVal("LESSGRPTOTCOL", Arguments)))
                            If NvTemp = "DR" Then
                                TypCol = 8
                                OldColMainGrpTot = 9
                                NewColMainGrpTot = 1
                                OldColLessGrpTot = 2
                            ElseIf NvTemp = "CR" Then
                                TypCol = 9
                                OldColMainGrpTot = 8
                                NewColMainGrpTot = 2
                                OldColLessGrpTot = 1
                            End If
                            ' Same net as above but negated, so 3800 becomes -3800 in the
                            ' expression.
                            ResultVal = (Val(Replace(Trim(msfgTB.TextMatrix(AcRow, TypCol)), ",", "")) - Val(Replace(Trim(msfgTB.TextMatrix(AcRow, OldColMainGrpTot)), ",", ""))) * -1
                            valOth = (Val(Replace(Trim(msfgTB.TextMatrix(AcRow, NewColMainGrpTot)), ",", "")) - Val(Replace(Trim(msfgTB.TextMatrix(AcRow, OldColLessGrpTot)), ",", ""))) * -1
                            FoundVal = True
                        Else
                            ResultVal = "0"
                            valOth = "0"
                        End If
                        formula = Replace$(formula, "[LESSGRPTOT(" & MainGrpAcName & ")]", ResultVal, 1, , 1)
                        formulaOth = Replace$(formulaOth, "[LESSGRPTOT(" & MainGrpAcName & ")]", valOth, 1, , 1)
                    End If

                    ' Amounts are written only if at least one referenced account was found;
                    ' otherwise the new ledger keeps whatever the insert left.
                    If FoundVal Then
                        Dim NvTemp As String
                        ' The output columns are chosen again from FILLINCOL, independent of the
                        ' columns read for the tokens.
                        NvTemp = UCase(Trim(getArgColVal("FILLINCOL", Arguments)))
                        If NvTemp = "DR" Then
                            TypCol = 8
                            OldColMainGrpTot = 9
                            NewColMainGrpTot = 1
                            OldColLessGrpTot = 2
                        ElseIf NvTemp = "CR" Then
                            TypCol = 9
                            OldColMainGrpTot = 8
                            NewColMainGrpTot = 2
                            OldColLessGrpTot = 1
                        End If
                        ResultVal = get_result_from_formula(msfgTB, formula)
                        valOth = get_result_from_formula(msfgTB, formulaOth)

                        If getTBDecimal_SettingVal() <> "YES" Then
                            ResultVal = ModFilter.currformat(CStr(Int(modFunction.val_clear_coma(ResultVal) + 0.5)), True, "", False, False)
                        End If
                        valOth = Int(modFunction.val_clear_coma(valOth) + 0.5)

                        msfgTB.TextMatrix(SrcRow, TypCol) = ResultVal
                        msfgTB.TextMatrix(SrcRow, NewColMainGrpTot) = valOth
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "InsertNewSubLdgr", False, True)

    End Sub

    ''' <summary>
    ''' Inserts a group row at the level of the current row's group and returns its row, or 0 when
    ''' nothing is inserted. The reference row is the current row if it is a group ("Y" in column
    ''' 18), or its parent from GetParentRowTrailBal if it is "N". Any other value leaves NewIndex
    ''' empty.
    ''' </summary>
    Private Function TOInsertGroupA(ByVal msfgTB As AxwingridCAERPV1.Axwingrid, Optional ByRef AvoidDesignChange As Boolean = False) As Integer
        Dim AcRow As Integer
        On Error GoTo ErrHandler
        Dim AcLevel As Integer
        Dim OldCol As Integer
        Dim NewName As String
        Dim NewIndex As String = ""
        Dim Prefix As String

        If msfgTB.TextMatrix(msfgTB.Row, 18) = "Y" Then
            AcRow = msfgTB.Row
            NewIndex = msfgTB.TextMatrix(AcRow, 11)
        ElseIf msfgTB.TextMatrix(msfgTB.Row, 18) = "N" Then
            AcRow = GetParentRowTrailBal(msfgTB, msfgTB.Row, False)
            NewIndex = msfgTB.TextMatrix(AcRow, 11)
        End If

        ' A top-level index with no dot gets no insert. "1.2.3" becomes the pattern "1.2.*", which
        ' GetNewIndex turns into an index at that level.
        If InStr(1, NewIndex, ".") > 0 Then
            NewIndex = Mid(NewIndex, 1, InStrRev(NewIndex, ".")) & "*"
            NewIndex = GetNewIndex(msfgTB, NewIndex, 11, AcRow, -1)
            NewName = CheckMovePossible(msfgTB, NewIndex, "", False, AcRow)
            ' A blank index, or a blank name from CheckMovePossible, ends the call with 0.
            If Trim(NewIndex) = "" Or Trim(NewName) = "" Then
                Exit Function
            End If
            AcLevel = Len(NewIndex) - Len(Replace(NewIndex, ".", ""))
            ' The indent is three spaces per dot, then "- ": "1.2.4" gives six spaces and "- ".
            ' InsertNewSubGrp relies on that "-" when it renames the row.
            Prefix = Space(3 * AcLevel) & "- "
            OldCol = msfgTB.Col
            InsertRowAndFillDetailsInTB(msfgTB, AcRow, Prefix, NewName, NewIndex, False, AvoidDesignChange)
            ' When design changes are allowed, the column is stepped away and back, then the row
            ' and focus go to AcRow.
            If Not AvoidDesignChange Then
                msfgTB.Col = OldCol + 1
                msfgTB.Col = OldCol
                msfgTB.Row = AcRow
                msfgTB.Focus()
            End If
            ' Returns AcRow as it stands after InsertRowAndFillDetailsInTB.
            Return AcRow
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "TOInsertGroupA", False, True)
    End Function
#End Region

#Region "NegateAcount"
    ''' <summary>
    ''' Swaps the two sides of SrcRow, column 8 with 9 and column 1 with 2, and records NEGATE=YES
    ''' in column 21. Running it twice restores the amounts.
    ''' </summary>
    Private Sub NegateAcount(ByVal msfgTB As AxwingridCAERPV1.Axwingrid, ByVal SrcRow As Integer, Optional ByRef Arguments As String = "")
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim grp As String
        Dim temp As String
        temp = msfgTB.TextMatrix(SrcRow, 9)
        msfgTB.TextMatrix(SrcRow, 9) = msfgTB.TextMatrix(SrcRow, 8)
        msfgTB.TextMatrix(SrcRow, 8) = temp
        temp = msfgTB.TextMatrix(SrcRow, 2)
        msfgTB.TextMatrix(SrcRow, 2) = msfgTB.TextMatrix(SrcRow, 1)
        msfgTB.TextMatrix(SrcRow, 1) = temp
        AddToArgCol("NEGATE", "YES", msfgTB, SrcRow, 21, False)
        If msfgTB.TextMatrix(SrcRow, 18) = "Y" Then
            grp = Trim(msfgTB.TextMatrix(SrcRow, 11))
            For i = SrcRow + 1 To msfgTB.Rows - 1
                If InStr(1, msfgTB.TextMatrix(i, 11), grp & ".") > 0 Then
                    temp = msfgTB.TextMatrix(i, 9)
                    msfgTB.TextMatrix(i, 9) = msfgTB.TextMatrix(i, 8)
                    msfgTB.TextMatrix(i, 8) = temp
                    temp = msfgTB.TextMatrix(i, 2)
                    msfgTB.TextMatrix(i, 2) = msfgTB.TextMatrix(i, 1)
                    msfgTB.TextMatrix(i, 1) = temp
                    AddToArgCol("NEGATE", "YES", msfgTB, i, 21, False)
                Else
                    Exit For
                End If
            Next i
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "NegateAcount", False, True)
    End Sub
#End Region

#End Region

End Class
