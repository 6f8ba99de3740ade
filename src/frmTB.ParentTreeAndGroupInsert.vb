' Builds and places account rows in the trial balance grid MSFgTrialBal from rows of the main grid
' MDIItax.GrdTrBalMain(0). Column 11 of both grids holds a dotted position index such as "3.2.1",
' and column 18 holds the row kind: "H" for a heading, "Y" for a group and "N" for a ledger.
' CreateParentTree finds or creates a row's parent chain, recursing upward and adding headings
' through adding_heading. It then inserts the new row through TOInsertSubGroupB or TOInsertGroupB,
' which use GetParentRowTrailBal and GetNextIndexRow to find positions. SpecialRowsYRCH separately
' fills the amount columns of the "9.1" and "9.2" rows.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
    '~~~ Function to check the parent recursively. It will add the parent if it is not present.
    Private Function CreateParentTree(ByRef CurrRow As Integer, ByVal StckParent As String) As Integer
        On Error GoTo ErrHandler
        Dim TempParent As String
        Dim Parent As String
        Dim ParentName As String
        Dim GroupNature As String
        Dim ParentFound As Boolean
        Dim i As Integer
        Dim SRow As Integer
        Dim MainRow As Integer
        Dim FoundAt As Integer
        Dim PrntRowTemp As Integer
        Dim MoveToRow As Integer
        'For code at last
        Dim CallFromPrnt As Boolean

        ' Returns the MSFgTrialBal row that now holds the copy of source row CurrRow, creating
        ' missing parents first. On error it logs and returns 0, the Integer default. Because
        ' CurrRow is ByRef, the increment below is also seen by the caller.
        Parent = ""
        ParentName = ""
        GroupNature = ""
        CallFromPrnt = False

        ' For an index such as "4.2.7", the parent index is "4.2", cut at the last dot.
        If InStr(1, Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 11)), ".") <> 0 Then
            TempParent = Mid$(Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 11)), 1, InStrRev(Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 11)), ".") - 1)
        Else
            ' An index with no dot is itself the top-level heading, so it is its own parent. The
            ' increment lets the backward scan below start on this very row.
            CallFromPrnt = True
            TempParent = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 11))
            CurrRow = CurrRow + 1
        End If
        ' Scans the source grid upward from the row above, stopping at data row 8, for the parent.
        ' It reads the parent's name from column 4 and its key from column 19, and remembers the
        ' parent's row for recursion.
        For MainRow = CurrRow - 1 To 8 Step -1
            If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(MainRow, 11)) = TempParent Then
                ParentName = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(MainRow, 4))
                Parent = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(MainRow, 19))
                PrntRowTemp = MainRow
                Exit For
            End If
        Next

        ' A parent index with a dot is a group ("Y"). A dotless one is a heading ("H").
        ParentFound = False
        If InStr(1, TempParent, ".") > 0 Then
            GroupNature = "Y"
        ElseIf InStr(1, TempParent, ".") = 0 Then
            GroupNature = "H"
        End If

        ' A group is matched by its column 19 key when one exists, otherwise by name. When
        ' StckParent is given, a name match also needs an index that starts with StckParent. This
        ' keeps equal names under different branches apart.
        If GroupNature <> "H" Then
            For SRow = 8 To MSFgTrialBal.Rows - 1
                If Trim(Parent) <> "" And UCase(Trim(Parent)) = UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 19))) And UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 18))) = GroupNature Then
                    ParentFound = True
                    Exit For
                ElseIf UCase(Trim(ParentName)) = UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 4))) And UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 18))) = GroupNature Then
                    If StckParent <> "" Then
                        If InStr(1, Trim(MSFgTrialBal.TextMatrix(SRow, 11)), StckParent) = 1 Then
                            ParentFound = True
                            Exit For
                        End If
                    Else
                        ParentFound = True
                        Exit For
                    End If
                End If
            Next SRow
        Else
            ' Headings are matched by their exact index alone.
            For SRow = 8 To MSFgTrialBal.Rows - 1
                If UCase(Trim(TempParent)) = UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 11))) And UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 18))) = GroupNature Then
                    ParentFound = True
                    Exit For
                End If
            Next SRow
        End If
        '~~~ Last level stacking issue.

        If Not ParentFound Then
            ' A missing group is built first by recursing on its own source row. The returned row
            ' becomes the anchor for the insert below.
            If GroupNature <> "H" Then
                ' The recursion walks up one dot level per call until it reaches a parent that
                ' exists or a heading that is created.
                SRow = CreateParentTree(PrntRowTemp, StckParent)
            ElseIf GroupNature = "H" Then
                ' Creates the heading, then searches again. Only if this row was itself a heading
                ' is the found row returned directly, without inserting a child.
                adding_heading("ALIE", False, TempParent)
                For SRow = 8 To MSFgTrialBal.Rows - 1
                    '~~~ First we check groups.
                    If Trim(Parent) <> "" And UCase(Trim(Parent)) = UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 19))) And UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 18))) = GroupNature Then
                        ParentFound = True
                        Exit For
                        '~~~ Now if group is not found, we check for Ledger.
                    ElseIf UCase(Trim(ParentName)) = UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 4))) And UCase(Trim(MSFgTrialBal.TextMatrix(SRow, 18))) = GroupNature Then
                        If StckParent <> "" Then
                            If InStr(1, Trim(MSFgTrialBal.TextMatrix(SRow, 11)), StckParent) = 1 Then
                                ParentFound = True
                                Exit For
                            End If
                        Else
                            ParentFound = True
                            Exit For
                        End If
                    End If
                Next
                If CallFromPrnt Then
                    'Code for exiting.

                    Return SRow
                End If
            End If
        End If

        '~~~ If parent is not present.
        If GroupNature = "Y" Then
            ' TOInsertSubGroupB works from the grid's current row, so Row must be set to the
            ' parent before the call.
            MSFgTrialBal.Row = SRow
            FoundAt = TOInsertSubGroupB(MSFgTrialBal)
            FindMoveRow(FoundAt, MoveToRow)
        ElseIf GroupNature = "H" Then
            '~~~ Checking whether any group is already present.
            If InStr(1, Trim(MSFgTrialBal.TextMatrix(SRow + 1, 11)), TempParent) = 1 Then
                ' If the heading already has a child whose index starts with the heading's index,
                ' the new group is inserted relative to that child. After a ledger it goes in at
                ' the ledger's level. After a group it goes after that group's whole subtree.
                MSFgTrialBal.Row = SRow + 1
                '~~~ Then we add the group. But if the Ledger is present, it will add one more group.
                If UCase(Trim(MSFgTrialBal.TextMatrix(SRow + 1, 18))) = "N" Then
                    FoundAt = TOInsertSubGroupB(MSFgTrialBal)
                    FindMoveRow(FoundAt, MoveToRow)
                ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(SRow + 1, 18))) = "Y" Then
                    FoundAt = TOInsertGroupB(MSFgTrialBal)
                    FindMoveRow(FoundAt, MoveToRow)
                End If
            Else
                '~~~  This part was originally used for when the heading is not created. As we are now creating a heading and then a group
                '~~~  for that this else part is less likely to get used.
                '~~~  This will add the group into the lowest level.
                MSFgTrialBal.AddItem("", SRow + 1)
                ' The heading has no child yet, so the group is added directly below it as the
                ' first child, e.g. heading "5" gives "5.1".
                MSFgTrialBal.TextMatrix(SRow + 1, 11) = TempParent & ".1"
                MSFgTrialBal.TextMatrix(SRow + 1, 18) = "Y"
                GroupNature = getGrpNature(TempParent)
                MSFgTrialBal.TextMatrix(SRow + 1, 20) = GroupNature
                FoundAt = SRow + 1
                FindMoveRow(FoundAt, MoveToRow)
            End If
        End If

        ' Clears the blank-group marker that GetParentRowTrailBal may have added to the argument
        ' column.
        MSFgTrialBal.TextMatrix(FoundAt, 21) = Replace(MSFgTrialBal.TextMatrix(FoundAt, 21), "#BLNKGRPLDGR$YES|", "")

        ' Copies source values into the new row. Only blank cells are filled, except columns 4 and
        ' 6, which are filled even when set. Column 4 is overwritten, column 6 is appended to,
        ' column 21 is rebuilt by RestoreArgColFromGrdTrialBalMain, and columns 10 and 23 are
        ' handled after the loop.
        For i = 0 To MSFgTrialBal.Cols - 1
            'To prevent Sr. No., Name of the A/c, Group/Ledger Flag, Net Mvt Col
            If i <> 1 And i <> 2 And i <> 8 And i <> 9 Then
                If Trim(MSFgTrialBal.TextMatrix(FoundAt, i)) = "" Or i = 6 Or i = 4 Then
                    If i = 4 Then
                        MSFgTrialBal.TextMatrix(FoundAt, i) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, i))
                    ElseIf i = 21 Then
                        RestoreArgColFromGrdTrialBalMain(CurrRow, FoundAt)
                    ElseIf i = 10 Or i = 23 Then
                    Else
                        MSFgTrialBal.TextMatrix(FoundAt, i) = MSFgTrialBal.TextMatrix(FoundAt, i) & Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, i))
                    End If
                End If
            End If
        Next

        ' Column 23 takes the source column 10 when that is set, plus "#DEFAULT$YES|" if the
        ' source column 21 holds that tag in any case. Otherwise it takes the source column 23.
        If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 10)) <> "" Then
            MSFgTrialBal.TextMatrix(FoundAt, 23) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 10))
            If InStr(1, MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 21), "#DEFAULT$YES|", CompareMethod.Text) > 0 Then
                MSFgTrialBal.TextMatrix(FoundAt, 23) = MSFgTrialBal.TextMatrix(FoundAt, 23) & "#DEFAULT$YES|"
            End If
        ElseIf Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 23)) <> "" Then
            MSFgTrialBal.TextMatrix(FoundAt, 23) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(CurrRow, 23))
        End If

        '~~~ Must be added at last.
        If MoveToRow > 0 Then
            ' The move comes last so that the cell writes above go to FoundAt before the row
            ' changes position. The returned row is the final position.
            MSFgTrialBal.RowPosition(FoundAt) = MoveToRow
            FoundAt = MoveToRow
        End If

        Return FoundAt

ErrHandler:
        msglog(Err.Description & Space(10) & "CreateParentTree", False, True)
    End Function

    '~~~ Code copied from frmTBMain.vb
    Private Function TOInsertSubGroupB(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, Optional ByVal AvoidMsg As Boolean = False) As Integer
        ' Inserts a new subgroup relative to the current Row and returns its row, or 0 when no
        ' index can be made.
        On Error GoTo ErrHandler
        Dim indexWord As String
        Dim parentIndex As String
        Dim IndexNumber As Integer
        Dim indent As String
        Dim curCol As Integer
        Dim indexWord1 As String
        Dim strRowIndex As Integer

        parentIndex = ""

        ' For a group or heading, the new row is a child: its pattern is "idx.*" and it is placed
        ' just below the current row.
        If msfgTB.TextMatrix(msfgTB.Row, 18) = "Y" Or msfgTB.TextMatrix(msfgTB.Row, 18) = "H" Then
            indexWord = msfgTB.TextMatrix(msfgTB.Row, 11) & ".*"
            parentIndex = CheckMovePossible(msfgTB, msfgTB.TextMatrix(msfgTB.Row, 11), "", False, (msfgTB.Row))
            IndexNumber = msfgTB.Row + 1
            indexWord = GetNewIndex(msfgTB, indexWord, 11, IndexNumber, -1)
        ElseIf msfgTB.TextMatrix(msfgTB.Row, 18) = "N" Then
            ' For a ledger, the parent row is used to check the move. The new row is a sibling:
            ' ledger "3.2.4" gives the pattern "3.2.*".
            IndexNumber = GetParentRowTrailBal(msfgTB, msfgTB.Row, False)
            parentIndex = CheckMovePossible(msfgTB, msfgTB.TextMatrix(IndexNumber, 11), "", False, IndexNumber)

            IndexNumber = msfgTB.Row
            indexWord1 = msfgTB.TextMatrix(IndexNumber, 11)
            indexWord = Mid(indexWord1, 1, InStrRev(indexWord1, ".")) & "*"
            IndexNumber = IndexNumber + 1
            indexWord = GetNewIndex(msfgTB, indexWord, 11, IndexNumber, -1)
        End If

        ' An empty index or parent result stops the insert and shows message 353 unless AvoidMsg
        ' is set. An unknown kind in column 18 also ends here.
        If Trim(indexWord) = "" Or Trim(parentIndex) = "" Then
            If Not AvoidMsg Then MsgWelrezo("353", "Ledger", "Sub-group", "")
            Exit Function
        End If

        '======================================
        '     inserting a new record
        '======================================
        strRowIndex = Len(indexWord) - Len(Replace(indexWord, ".", ""))
        ' The indent is three spaces per dot plus "- ". For "3.2.5", two dots give six spaces and
        ' then "- ".
        indent = Space(3 * strRowIndex)
        indent = indent & "- "
        curCol = msfgTB.Col

        ' Col is restored after the insert, and Row is left on the new row, so callers can read it
        ' from either the return value or Row.
        InsertRowAndFillDetailsInTB(msfgTB, IndexNumber, indent, parentIndex, indexWord, False, False)

        msfgTB.Col = curCol
        msfgTB.Row = IndexNumber

        Return IndexNumber

ErrHandler:
        msglog(Err.Description & Space(10) & "TOInsertSubGroupB", False, True)
    End Function

    '~~~ Following function copied from ProfitandLoss.vb that is specific to TB.
    Private Function GetParentRowTrailBal(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, ByRef WriteParentInfo As Boolean) As Integer
        ' Returns the row of TempRow's parent, or -1 if none is found. It returns 0 when the row's
        ' index is empty or on error.
        On Error GoTo ErrHandler
        Dim intRow As Integer
        Dim intParentRow As String
        Dim Index As String
        Dim ExitRowColChangeTmp As Boolean

        ' ExitRowColChange is set to True for the duration of the call and restored to its earlier
        ' value on every exit path, including the error handler.
        ExitRowColChangeTmp = ExitRowColChange

        ExitRowColChange = True

        intParentRow = -1

        Index = MSFgTrialBal.TextMatrix(TempRow, 11)

        If Trim(Index) = "" Then
            ExitRowColChange = ExitRowColChangeTmp
            Exit Function
        End If

        ' Cuts the index at its last dot: "2.3.1" gives "2.3".
        Index = Mid(Index, 1, InStrRev(Index, ".") - 1)

        '~~~ find whether the parent row
        For intRow = TempRow To 8 Step -1
            If MSFgTrialBal.TextMatrix(intRow, 18) = "H" Then
                intParentRow = intRow
                Exit For
            ElseIf Index = MSFgTrialBal.TextMatrix(intRow, 11) Then
                intParentRow = intRow
                Exit For
            End If
        Next intRow

        '~~~ code added to display the group func at the begining of the ledger name column.
        If WriteParentInfo Then
            ' Only with WriteParentInfo, and when the parent has no BLNKGRPLDGR=YES argument, the
            ' row is labelled "Group [name]" or "Ledger [name]" in column 4. Column 6 gets column
            ' 3 followed by the label. The marker is appended only once.
            If intParentRow <> -1 Then
                If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(intParentRow, 21)) <> "YES" Then
                    If MSFgTrialBal.TextMatrix(TempRow, 18) = "Y" Then
                        MSFgTrialBal.TextMatrix(TempRow, 6) = MSFgTrialBal.TextMatrix(TempRow, 3) & "Group [" & MSFgTrialBal.TextMatrix(intParentRow, 4) & "]"
                        MSFgTrialBal.TextMatrix(TempRow, 4) = "Group [" & MSFgTrialBal.TextMatrix(intParentRow, 4) & "]"
                        If InStr(1, MSFgTrialBal.TextMatrix(TempRow, 21), "#BLNKGRPLDGR$YES|") = 0 Then
                            MSFgTrialBal.TextMatrix(TempRow, 21) = MSFgTrialBal.TextMatrix(TempRow, 21) & "#BLNKGRPLDGR$YES|"
                        End If
                    ElseIf MSFgTrialBal.TextMatrix(TempRow, 18) = "N" Then
                        MSFgTrialBal.TextMatrix(TempRow, 6) = MSFgTrialBal.TextMatrix(TempRow, 3) & "Ledger [" & MSFgTrialBal.TextMatrix(intParentRow, 4) & "]"
                        MSFgTrialBal.TextMatrix(TempRow, 4) = "Ledger [" & MSFgTrialBal.TextMatrix(intParentRow, 4) & "]"
                        If InStr(1, MSFgTrialBal.TextMatrix(TempRow, 21), "#BLNKGRPLDGR$YES|") = 0 Then
                            MSFgTrialBal.TextMatrix(TempRow, 21) = MSFgTrialBal.TextMatrix(TempRow, 21) & "#BLNKGRPLDGR$YES|"
                        End If
                    End If
                End If
            End If
            ' Greys columns 4 through 6 of the row by filling the selected range, then resets
            ' FillStyle to single so later colour changes touch one cell.
            With MSFgTrialBal
                .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                .Col = 6
                .Row = TempRow
                .ColSel = 4
                .CellForeColor = System.Drawing.ColorTranslator.FromOle(RGB(150, 150, 150))
                .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
            End With
        End If
        ' A heading found before an exact index match counts as the parent, since the scan stops
        ' at the first "H" row going upward.
        GetParentRowTrailBal = CShort(intParentRow)
        ExitRowColChange = ExitRowColChangeTmp
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetParentRowTrailBal", False, True)
        ExitRowColChange = ExitRowColChangeTmp
    End Function

    '~~~ Code copied from frmTBMain.vb
    Private Function TOInsertGroupB(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, Optional ByVal AvoidMsg As Boolean = False) As Integer
        ' Inserts a new group at the same level as the current group, or as the parent of the
        ' current ledger, after that group's subtree. Returns 0 when it does not insert.
        On Error GoTo ErrHandler
        Dim indexWord As String
        Dim parentIndex As String
        Dim indexNumber As Integer
        Dim strRowIndex As Integer
        Dim indent As String
        Dim curCol As Integer

        parentIndex = ""
        indexWord = ""

        ' The base row is the current group itself, or the parent group of a ledger.
        If msfgTB.TextMatrix(msfgTB.Row, 18) = "Y" Then
            indexNumber = msfgTB.Row
            indexWord = msfgTB.TextMatrix(indexNumber, 11)
        ElseIf msfgTB.TextMatrix(msfgTB.Row, 18) = "N" Then
            indexNumber = GetParentRowTrailBal(msfgTB, msfgTB.Row, False)
            indexWord = msfgTB.TextMatrix(indexNumber, 11)
        End If

        ' A dotless base (a heading) has no sibling level. It shows message 357 unless AvoidMsg is
        ' set.
        If InStr(1, indexWord, ".") > 0 Then
            indexWord = Mid(indexWord, 1, InStrRev(indexWord, ".")) & "*"
            indexWord = GetNewIndex(msfgTB, indexWord, 11, indexNumber, -1)
            parentIndex = CheckMovePossible(msfgTB, indexWord, "", False, indexNumber)

            If Trim(indexWord) = "" Or Trim(parentIndex) = "" Then
                MsgWelrezo("353", "Ledger", "Ledger", "")
                Exit Function
            End If

            strRowIndex = Len(indexWord) - Len(Replace(indexWord, ".", ""))

            '======================================
            '     inserting a new record
            '======================================
            indent = Space(3 * strRowIndex)
            indent = indent & "- "

            ' The new sibling goes after every descendant of the base, so the subtree stays
            ' contiguous.
            indexNumber = GetNextIndexRow(msfgTB, indexNumber)
            curCol = msfgTB.Col

            InsertRowAndFillDetailsInTB(msfgTB, indexNumber, indent, parentIndex, indexWord, False, False)

            ' Col is set to the next column and back, so the grid registers a column change while
            ' ending on the original column.
            msfgTB.Col = curCol + 1
            msfgTB.Col = curCol
            msfgTB.Row = indexNumber
        Else
            If Not AvoidMsg Then MsgWelrezo("357", "", "", "")
            Exit Function
        End If

        Return indexNumber

ErrHandler:
        msglog(Err.Description & Space(10) & "TOInsertGroupB", False, True)
    End Function

    '~~~ Code copied from frmTBMain.vb
    Private Function GetNextIndexRow(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, ByRef RowNumber As Integer) As Integer
        On Error GoTo ErrHandler

        Dim Index As Integer
        Dim TempIndex As String
        Dim ParentIndex As String

        ' The trailing dot keeps "4.2" from matching "4.20".
        ParentIndex = MSFgTrialBal.TextMatrix(RowNumber, 11) & "."

        For Index = RowNumber + 1 To MSFgTrialBal.Rows - 1
            TempIndex = MSFgTrialBal.TextMatrix(Index, 11)
            If ParentIndex <> Mid$(TempIndex, 1, Len(ParentIndex)) Then
                Return Index
            End If
        Next Index

        ' If the subtree runs to the last row, no row qualifies and 0 is returned.
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "GetNextIndexRow", False, True)
    End Function

    '~~~ Code kept separate from SpecialRowsYRCH in frmTBMain.vb as we do not want this property to be shared.
    Private Sub SpecialRowsYRCH(ByRef specialflag As Boolean, Optional ByRef FromDeprVC As Boolean = False)
        ' Fills amount columns for the rows under index "9", matching each source row to the
        ' MSFgTrialBal row with the same index.
        On Error GoTo ErrHandler

        Dim str_spl_row As String
        Dim Val_Depr As Double
        Dim StrDepr As String
        Dim ii As Integer
        Dim Ind_word As String

        Dim K As Integer
        Dim Y As Integer

        Y = 0

        ' Scans the source grid from the bottom up. The "9" rows are expected to form one block at
        ' the end.
        For K = MDIItax.GrdTrBalMain(0).Rows - 1 To 8 Step -1
            ' Any index starting with the character "9" counts here.
            If InStr(1, Trim(MDIItax.GrdTrBalMain(0).TextMatrix(K, 11)), "9") = 1 Then
                Y = Y + 1
                '~~~ Finding the Index matching with the Indexword from the Grid
                str_spl_row = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(K, 11))
                For ii = MSFgTrialBal.Rows - 1 To 8 Step -1
                    If Trim(MSFgTrialBal.TextMatrix(ii, 11)) = Trim(str_spl_row) Then
                        Ind_word = Trim(str_spl_row)
                        If Ind_word = "9" & ".1" Then
                            If specialflag = False Then
                                ' The depreciation is computed when ay_First_part is below 2020,
                                ' or from 2021 for any select_status other than "DOMESTIC
                                ' COMPANY". A year of exactly 2020 meets neither condition.
                                If ay_First_part < 2020 Or (ay_First_part >= 2021 And select_status <> "DOMESTIC COMPANY") Then
                                    'OPENING SUM RELATED TO ACCUMULATED DEPRECIATION IN PREVIOUS AY
                                    Val_Depr = CDbl(GetNegetiveAmt(MSFgTrialBal.TextMatrix(ii, 2), True))
                                    'DEPRECIATION CALCULATION
                                    Val_Depr = Val_Depr + CalcDepreciationYRCH() - AccumDeprOnDisposedAssets()
                                    ' The total is the opening amount from column 2, plus
                                    ' CalcDepreciationYRCH, minus AccumDeprOnDisposedAssets. A
                                    ' result of zero or less leaves column 9 blank.
                                    If Val_Depr > 0 Then
                                        StrDepr = CheckForDecimal(CStr(Val_Depr), False, "")
                                        '~~~ Depreciation for open block for a particular rate
                                        MSFgTrialBal.TextMatrix(ii, 9) = StrDepr
                                    Else
                                        MSFgTrialBal.TextMatrix(ii, 9) = ""
                                    End If
                                End If
                                ' When called with FromDeprVC, processing stops after row "9.1",
                                ' as long as specialflag is False.
                                If FromDeprVC Then Exit Sub
                            End If       'If specialflag = False Then
                        ElseIf Ind_word = "9" & ".2" Then
                            ' Row "9.2" copies columns 1 and 2 into columns 8 and 9.
                            If FromDeprVC = False Then
                                MSFgTrialBal.TextMatrix(ii, 8) = MSFgTrialBal.TextMatrix(ii, 1)
                                MSFgTrialBal.TextMatrix(ii, 9) = MSFgTrialBal.TextMatrix(ii, 2)
                            End If
                        End If
                        Exit For
                    End If
                Next ii
            Else
                ' The first non-"9" row after the block ends the scan. Rows with no "9" index
                ' reached before the block are skipped, since Y is still zero.
                If Y > 0 Then Exit Sub 'LOOP CAN BE TERMINATED NOW
            End If
        Next K

        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "SpecialRowsYRCH", False, True)
    End Sub
End Class
