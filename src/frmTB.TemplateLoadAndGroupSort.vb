' Loads a saved or default trial balance template into MSFgTrialBal, moves one row to a new place
' in the dotted index hierarchy, and sorts the children of a group heading. LoadTrailBalTemplate
' checks the template header, reads the rows into msfgtemp, copies them into the main grid by
' column caption, then rebuilds totals, the tree and the mappings. parent_for_sort builds the Sort
' menu caption, and mnuSortGroup_Click reads the heading name back from it. When the group holds
' subgroups, mnuSortGroup_Click reorders its direct children by calling TrailBalPasteRow once per
' misplaced child, setting the shared ShiftRow and ShiftIndex first. Every routine saves
' ExitRowColChange, sets it True while the grid is rebuilt, and puts the saved value back on the
' normal exit.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DefaultTB skips the header checks and the confirmation and takes the copy path that filters
    ''' by BS type and status. DeleteTB clears the current trial balance first. For_import leaves
    ''' out appearance, mapping and showing the grid, and ForImrtXl leaves out default mapping,
    ''' blank ledgers and the view-all refresh.
    ''' </summary>
    Private Sub LoadTrailBalTemplate(ByRef TempFileName As String, Optional ByRef DefaultTB As Boolean = False, Optional ByRef ForImrtXl As Boolean = False, Optional ByRef For_import As Boolean = False, Optional ByRef DeleteTB As Boolean = False)

        On Error GoTo ErrHand

        Dim ExitFlag As Boolean
        ' The caller's value is saved so every exit, including ErrHand, can restore it after
        ' row/col change handling has been suppressed.
        ExitFlag = ExitRowColChange
        ExitRowColChange = True
        Dim i As Integer
        Dim NoOfCol As Integer
        Dim ColName As String
        Dim str1 As String
        Dim str2 As String
        Dim Header(39) As String
        Dim colindex As Integer

        Dim FileSuccess As Boolean
        Dim m As Integer
        Dim iRow As Integer
        Dim col As Integer

        If DefaultTB = False Then

            ' Reads only the template header into Header. A False result means the file could not
            ' be read as a template, and that leads to message 388.
            FileSuccess = modTB.FileReadWrite(TempFileName, True, 39, "Welrezo TB Template", "R", Header, "", Nothing, "0", "", False, False, "LoadTrailBalTemplate", False, Nothing)
            If FileSuccess Then
                ' The template must match the current assessment year and status, and its version
                ' must not be higher than Fileversion_Info. Each failed check shows its own
                ' message and returns before the grids are touched.
                If Header(2) <> filemodule.AssYear Then
                    MsgWelrezo("385", "", "", "")
                    ExitRowColChange = ExitFlag
                    Exit Sub
                End If
                If Header(4) <> CurStatus_Char Then
                    MsgWelrezo("386", "", "", "")
                    ExitRowColChange = ExitFlag
                    Exit Sub
                End If
                If Header(8) > Fileversion_Info Then
                    MsgWelrezo("387", "", "", "")
                    ExitRowColChange = ExitFlag
                    Exit Sub
                End If

            Else
                MsgWelrezo("388", "", "", "")
                ExitRowColChange = ExitFlag
                Exit Sub
            End If

            ' The user confirms here, and answering No leaves the grids untouched because nothing
            ' has been cleared yet.
            If MsgWelrezo("389", "", "", "") = MsgBoxResult.No Then
                ExitRowColChange = ExitFlag
                Exit Sub
            End If

        End If
        If DeleteTB = True Then delTrialBal(True, False, True)

        MSFgTrialBal.Visible = False
        ' Marks the prepare form's grid cell so that the trial balance is treated as manual rather
        ' than Tally-sourced.
        My.Forms.frmmain.msfg1.TextMatrix(1, 15) = "#MANUALTB$YES|" 'on the prepare form
        TallyTB = False
        SetTallyManualTBCaption()
        MSFgTrialBal.Rows = 0
        MsfgClosingEntry.Rows = 0
        'LOAD THE STRUCTURE OF THE TRIAL BALANCE AND THEN LOAD IT FROM FILE
        msfgtemp.Rows = 0
        msfgtemp.Cols = 0
        LoadMSFgTrialBal(MSFgTrialBal, True, True)
        ' The "RA" read loads the template rows into msfgtemp. Rows that do not apply to the
        ' assessment year are then removed by FilterRulesgridBasedOnAY.
        modTB.FileReadWrite(TempFileName, True, 39, "", "RA", Header, "", msfgtemp, "", "", False, False, "LoadTrailBalTemplate1", False, Nothing) 'reads the data in template file into ms grid
        FilterRulesgridBasedOnAY(msfgtemp, 0, msfgtemp.Rows - 1)

        MSFgTrialBal.Visible = False
        str1 = "Status"
        ' m is the Status column of msfgtemp, and only the default-template branch uses it.
        m = ModProcessFormula.getcolnum(str1, msfgtemp, 0, "", False)

        If DefaultTB = False Then
            processTemplateExtradetails(msfgtemp)
            ' After the first row is removed, row 0 holds the column captions that the loops below
            ' match against.
            msfgtemp.RemoveItem(0)
            ' Counts the leading non-blank captions and stops at the first blank one, so columns
            ' after a gap are ignored.
            For i = 0 To msfgtemp.Cols - 1
                If Trim(msfgtemp.TextMatrix(0, i)) <> "" Then
                    NoOfCol = NoOfCol + 1
                Else
                    Exit For
                End If
            Next
            For iRow = 1 To msfgtemp.Rows - 1
                ' A "LASTROW" marker in column 0 ends the copy, and rows after it are never
                ' loaded.
                If msfgtemp.TextMatrix(iRow, 0) <> "LASTROW" Then
                    MSFgTrialBal.AddItem("")

                    For i = 0 To NoOfCol - 1
                        ColName = UCase(Trim(msfgtemp.TextMatrix(0, i)))
                        ' Columns are matched by caption, ignoring case and spaces, so template
                        ' columns may come in any order. A template column with no matching grid
                        ' caption is dropped.
                        For colindex = 0 To MSFgTrialBal.Cols - 1
                            If UCase(Trim(MSFgTrialBal.TextMatrix(0, colindex))) = ColName Then
                                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, colindex) = msfgtemp.TextMatrix(iRow, i)
                                Exit For
                            End If

                        Next
                    Next
                Else
                    Exit For
                End If

            Next
        Else
            col = ModProcessFormula.getcolnum("BSType", msfgtemp, 0, "", False)
            str2 = getCurBStype()
            removeNonApplicableRows("", str2, msfgtemp)
            ' Copying starts at row 8, as in the other loops here, which treat rows from 8 on as
            ' data rows.
            For iRow = 8 To msfgtemp.Rows - 1
                ' A row is taken when its status is "%" or a comma list that contains
                ' CurStatus_Char, ignoring case. For example, status "I,F" with CurStatus_Char "F"
                ' gives ",I,F,", which contains ",F,".
                If msfgtemp.TextMatrix(iRow, m) = "%" Or InStr(1, "," & Trim(msfgtemp.TextMatrix(iRow, m)) & ",", "," & CurStatus_Char & ",", CompareMethod.Text) > 0 Then
                    MSFgTrialBal.AddItem("")
                    For i = 0 To MSFgTrialBal.Cols - 1
                        ' Copies by position, so the default template's columns must line up with
                        ' MSFgTrialBal's columns.
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, i) = msfgtemp.TextMatrix(iRow, i)
                    Next
                End If
            Next
            CopyReservedNameToMapReservedName(MSFgTrialBal)
        End If

        ' These captions are set after the copy, so whatever the template held in these header
        ' cells is replaced.
        MSFgTrialBal.TextMatrix(0, 1) = "Previous Year (Dr)"
        MSFgTrialBal.TextMatrix(0, 2) = "Previous Year (Cr)"
        modTB.UpdateTreeView(MSFgTrialBal, 8, 0, False)

        trailbal_total(MSFgTrialBal, False)

        AddSpecialIndexRows_TB(False)

        If DefaultTB = False Then LoadResNameFromNum(-1)
        MSFgTrialBal.Col = 10


        If For_import = False Then
            setMapValue_All_Indx()
            trailbal_appearence(0, False)
            If ForImrtXl = False Then
                DefaultMaping()
            End If
        End If

        mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap

        If For_import = False Then
            If ForImrtXl = False Then
                InsertBlankLedger()
                mnuviewall_Click()
                ' Gives column 4's header the caption of column 6 once view-all has run.
                MSFgTrialBal.TextMatrix(0, 4) = MSFgTrialBal.TextMatrix(0, 6)
                hide_DifferenceInTrialBalance_row(MSFgTrialBal)
            End If
            setFocusToTop()
            MSFgTrialBal.Visible = True
        End If

        ExitRowColChange = ExitFlag
        Exit Sub
' ExitRowColChange is put back before the error is logged, so the flag is left as it was.
ErrHand:
        ExitRowColChange = ExitFlag
        msglog(Err.Description & Space(10) & "LoadTrailBalTemplete", False, True)
    End Sub
    ''' <summary>
    ''' The row is moved to a new index that GetNewIndex finds under the parent pattern built below.
    ''' newindex returns "" when no index is found or CheckMovePossible refuses the move.
    ''' </summary>
    Private Sub TrailBalPasteRow(ByVal FromRow As Integer, ByVal ToRow As Integer, ByRef TempPaste As String, ByRef newindex As String, ByRef msgflag As Boolean, Optional ByRef BringAllCols As Boolean = False, Optional ByRef msfgTB2 As AxwingridCAERPV1.Axwingrid = Nothing)
        '    Pastes the current cell at current row of msflexgrid
        '    FromRow gives the pasting row
        '    ToRow gives the row to which its to be copied
        '    TempPaste gives the type of Paste "DOWN"/"UP"

        On Error GoTo ErrHand
        Dim emp As Integer
        Dim PRow As Integer
        Dim OldIndex As String
        Dim ErrMessage As String
        Dim BlnkGrpLdgr As String

        Dim msfgTB As AxwingridCAERPV1.Axwingrid
        If msfgTB2 Is Nothing Then
            msfgTB = MSFgTrialBal
        Else
            msfgTB = msfgTB2
        End If
        Dim parentIndex As String
        Dim MsgAdjIndx As Boolean

        OldIndex = msfgTB.TextMatrix(ToRow, 11)
        Dim exitflag As Boolean = ExitRowColChange
        ' Precondition: the caller must have set ShiftIndex to FromRow's index, otherwise nothing
        ' is moved.
        If ShiftIndex <> msfgTB.TextMatrix(FromRow, 11) Then
            Exit Sub
        End If
        ' Refuses to paste a row onto itself or one of its descendants. The appended "." stops a
        ' false match: with ShiftIndex "3.2", target "3.2.1" gives "3.2." and is refused, while
        ' "3.21" gives "3.21" and is allowed.
        If ShiftIndex & "." = Mid(OldIndex & ".", 1, Len(ShiftIndex) + 1) Then Exit Sub

        ExitRowColChange = True
        'PRow = the row to which paste would be done

        BlnkGrpLdgr = msfgTB.TextMatrix(FromRow, 15)
        ' A row whose column 18 is not "N" is treated as a group. Pasting UP takes the target's
        ' parent pattern at the target row, so "4.3.2" gives "4.3.*", and an undotted "4" gives
        ' "4*".
        If msfgTB.TextMatrix(FromRow, 18) <> "N" Then
            If TempPaste = "UP" Then
                parentIndex = msfgTB.TextMatrix(ToRow, 11)
                If InStr(1, parentIndex, ".") > 0 Then
                    parentIndex = Mid(parentIndex, 1, InStrRev(parentIndex, "."))
                End If
                parentIndex = parentIndex & "*"
                PRow = ToRow
            Else
                ' Going DOWN onto a group makes the row its first child, so "4.3" gives "4.3.*"
                ' one row below. Going DOWN onto an "N" row makes it a sibling in the target's
                ' parent group.
                If msfgTB.TextMatrix(ToRow, 18) <> "N" Then 'increase the length Index normal
                    parentIndex = msfgTB.TextMatrix(ToRow, 11) & ".*"
                    PRow = ToRow + 1
                Else 'decrease the index length
                    parentIndex = msfgTB.TextMatrix(ToRow, 11)
                    parentIndex = Mid(parentIndex, 1, InStrRev(parentIndex, "."))
                    parentIndex = parentIndex & "*"
                    PRow = ToRow
                End If
            End If
        Else
            ' For an "N" source row, pasting UP onto a group keeps the parent prefix with no "*".
            ' Pasting onto an "N" row uses the target's parent pattern and sets PRow from the
            ' direction.
            If msfgTB.TextMatrix(ToRow, 18) <> "N" Then 'increase the length Index normal
                If TempPaste = "UP" Then
                    parentIndex = msfgTB.TextMatrix(ToRow, 11)
                    If InStr(1, parentIndex, ".") > 0 Then
                        parentIndex = Mid(parentIndex, 1, InStrRev(parentIndex, "."))
                    End If
                    PRow = ToRow
                Else
                    parentIndex = msfgTB.TextMatrix(ToRow, 11) & ".*"
                    PRow = ToRow + 1
                End If
            Else
                parentIndex = msfgTB.TextMatrix(ToRow, 11)
                parentIndex = Mid(parentIndex, 1, InStrRev(parentIndex, "."))
                parentIndex = parentIndex & "*"

                If TempPaste = "UP" Then
                    PRow = ToRow
                Else
                    PRow = ToRow + 1
                End If
            End If
        End If

        'LOOKING FOR A DESIRED INDEX BASED ON CONDITIONS OF PASTE
        newindex = GetNewIndex(msfgTB, parentIndex, 11, PRow, -1)
        'REQUIRED INDEX WAS NOT FOUND
        If newindex = "" Then Exit Sub
        ReturnIndexIfSameGroup(msfgTB.TextMatrix(FromRow, 11), newindex)

        OldIndex = msfgTB.TextMatrix(FromRow, 11)
        If InStr(1, OldIndex, ".") > 0 Then OldIndex = Mid(OldIndex, 1, InStr(1, OldIndex, ".") - 1)
        parentIndex = newindex
        If InStr(1, parentIndex, ".") > 0 Then parentIndex = Mid(parentIndex, 1, InStr(1, parentIndex, ".") - 1)
        ' CheckMovePossible is given column 20 of the source row. A non-blank return means the
        ' move may go ahead, and that text is passed on to MoveRowInGrid.
        ErrMessage = CheckMovePossible(msfgTB, newindex, (msfgTB.TextMatrix(FromRow, 20)), msgflag, ToRow)

        ' If the row keeps its index, there is nothing to recompute, so the round-off and total
        ' steps are skipped.
        If ShiftIndex = newindex Then MsgAdjIndx = True

        If Trim(ErrMessage) <> "" Then
            'IF MOVE IS PERMISSIBLE THEN SHIFT ALL CELLS TO RIGHT AND OPEN A ROW AT
            'POSITION FROMROW=TOROW  FILL IT WITH SHIFTED VALUES
            MoveRowInGrid(FromRow, PRow, newindex, ErrMessage, MsgAdjIndx, BringAllCols, msfgTB)
        Else
            newindex = ""
            Exit Sub
        End If

        ' The "Difference in Trial Balance" row at index 9.4 also skips the recompute.
        If UCase(Trim(msfgTB.TextMatrix(PRow, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(msfgTB.TextMatrix(PRow, 11)) = "9.4" Then
            MsgAdjIndx = True
        End If

        If MsgAdjIndx = False Then
            msfgroundoff.Cols = 2
            msfgroundoff.Rows = 0

            ' Round-off is refilled for both the new and the old group, so both sets of totals
            ' reflect the move.
            filling_msfgroundoff(0, 0, newindex, True, False)
            filling_msfgroundoff(0, 0, ShiftIndex, True, False)
            trial_msfgroundoff(msfgTB, RoundOffToRs, False)
            trial_msfgroundoff(msfgTB, RoundOffToRs, True)
            trailbal_total(msfgTB, False)
            OldTotalYRCH(msfgTB)

            ' Do the following only if MSFGTrialBal is being updated.
            If UCase(Trim(getgridname(msfgTB))) = UCase(Trim("MSFgTrialBal")) Then
                setMapValue_thisIndx((frmTBMap.MSFgTree), msfgTB, -1, "", BlnkGrpLdgr)
            End If

            ' Columns 8 and 9 are put back into the no-decimal form that later processing expects.
            For emp = 8 To msfgTB.Rows - 1
                'these values are prcsed without decimal point
                msfgTB.TextMatrix(emp, 8) = CheckForDecimal((msfgTB.TextMatrix(emp, 8)), False, "")
                msfgTB.TextMatrix(emp, 9) = CheckForDecimal((msfgTB.TextMatrix(emp, 9)), False, "")
            Next
        End If
        ExitRowColChange = exitflag
        Exit Sub
ErrHand:

        msglog(Err.Description & Space(10) & "TrailBalPasteRow", False, True)

    End Sub
    ''' <summary>
    ''' The rows sorted are those under the heading named in the Sort menu caption, which
    ''' parent_for_sort builds from the current row.
    ''' </summary>
    Private Sub mnuSortGroup_Click()
        ' this sub is to sort the group after adjusting entries are passed
        ' the response of the flex grid control on sorting is being very slow
        ' hence this sub works in place of default mnuSort option in the
        ' context menu
        '
        On Error GoTo ErrHand
        Dim RowTmp As Integer
        Dim Prev_tmp As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim str As Integer
        Dim subCount As Integer

        Dim s As String

        Dim length_par_index As Integer
        Dim length_curr_index As Integer
        Dim sub_index_len As Integer
        Dim rownew As Integer
        Dim parent_cell_name As String
        Dim indexOfheading As Integer
        Dim BlnkGrpFlag As Boolean
        Dim curRow As Integer
        Dim srcRow As Integer
        Dim exitflag As Boolean = ExitRowColChange
        Dim row As Integer
        Dim Rowsel As Integer
        Dim col As Integer
        Dim colsel As Integer
        ExitRowColChange = True
        row = MSFgTrialBal.Row
        Rowsel = MSFgTrialBal.RowSel
        col = MSFgTrialBal.Col
        colsel = MSFgTrialBal.ColSel
        MSFgTrialBal.Visible = False
        ' The menu shows the remove caption when blank group ledgers are present.
        ' InsertBlankLedger is called now, and BlnkGrpFlag makes the same call happen again after
        ' sorting.
        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap Then
            BlnkGrpFlag = True
            InsertBlankLedger()
        End If

        ' The caption is "S&ort " followed by the name with "&" doubled. Mid from 6 drops "S&ort",
        ' Trim drops the space, and Replace undoes the doubling, so "S&ort Cash && Bank" gives
        ' "Cash & Bank".
        s = Trim(Mid(mnuTbEditArray(menu_index(mnuTbEditArray, "SORT")).Text, 6)) ' exclude heading from parentheading
        s = Replace(s, "&&", "&")

        ' Scans upward from the current row for a heading (column 18 "Y" or "H") with that name.
        ' indexOfheading stays 0 if none is found.
        For i = MSFgTrialBal.Row To 8 Step -1 'the row from which sort is selected
            If Trim(MSFgTrialBal.TextMatrix(i, 4)) = s And (Trim(MSFgTrialBal.TextMatrix(i, 18)) = "Y" Or Trim(MSFgTrialBal.TextMatrix(i, 18)) = "H") Then
                indexOfheading = i
                Exit For
            End If
        Next
        'parent heading obtained
        MsfgSch.Rows = 0
        MsfgSch.Cols = 2

        If modTB.IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(indexOfheading, 11))) Then
            parent_cell_name = Trim(MSFgTrialBal.TextMatrix(indexOfheading, 11))
            rownew = indexOfheading + 1

            length_par_index = Len(parent_cell_name)
            sub_index_len = Len(Replace(parent_cell_name, ".", "")) ' gives number of "."s in par_cell_name
            ' str is the heading's dot count. For "2.1", the length is 3 and the length without
            ' dots is 2, so there is 1 dot.
            str = length_par_index - sub_index_len

            'the search is limited to those indexes having indenting one level greater than that of current cell
            'i.e. the search is within a group
            For j = rownew To MSFgTrialBal.Rows - 1
                length_curr_index = Len(Trim(MSFgTrialBal.TextMatrix(j, 11)))
                sub_index_len = Len(Replace(Trim(MSFgTrialBal.TextMatrix(j, 11)), ".", "")) ' gives number of "."s in curr cell

                k = length_curr_index - sub_index_len 'number of "." in index string

                ' Rows with more dots than the heading belong to the group. The first row with as
                ' many or fewer dots ends it.
                If k > str Then
                    ' Prev_tmp records that the group contains a subgroup heading, which a plain
                    ' grid sort would separate from its children.
                    If Trim(MSFgTrialBal.TextMatrix(j, 18)) = "Y" Then Prev_tmp = True

                    ' Blank group ledgers are left out, so RowTmp ends up as the last non-blank
                    ' row of the group.
                    If ModProcessFormula.getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(j, 21)) <> "YES" Then
                        RowTmp = j
                        'as it is between parent and child index we store it
                        If k = str + 1 Then
                            MsfgSch.AddItem("")

                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, 0) = MSFgTrialBal.TextMatrix(j, 4)
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, 1) = MSFgTrialBal.TextMatrix(j, 11)

                        End If
                    End If
                Else
                    Exit For
                End If
            Next
            ' At least two rows are needed before there is anything to sort.
            If rownew < RowTmp Then

                ' Without subgroups, the grid's own sort works on column 4 across rows rownew to
                ' RowTmp, ascending and ignoring case.
                If Prev_tmp = False Then
                    MSFgTrialBal.Row = rownew
                    MSFgTrialBal.Col = 4
                    MSFgTrialBal.ColSel = 4
                    MSFgTrialBal.RowSel = RowTmp

                    MSFgTrialBal.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending

                Else
                    'sort msfgsch

                    MsfgSch.Row = 0
                    MsfgSch.Col = 0
                    MsfgSch.ColSel = 0
                    MsfgSch.RowSel = MsfgSch.Rows - 1

                    ' With subgroups, the sorted MsfgSch list becomes the target order. Each child
                    ' is then moved, together with its rows, by index paste rather than by the
                    ' grid sort.
                    MsfgSch.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending
                    length_par_index = 0
                    sub_index_len = 0
                    subCount = 0
                    For k = 0 To MsfgSch.Rows - 1
                        subCount = 0
                        s = Trim(MsfgSch.TextMatrix(k, 0))
                        parent_cell_name = Trim(MsfgSch.TextMatrix(k, 1))
                        For curRow = rownew To RowTmp
                            length_par_index = Len(Trim(MSFgTrialBal.TextMatrix(curRow, 11)))
                            sub_index_len = Len(Replace(Trim(MSFgTrialBal.TextMatrix(curRow, 11)), ".", "")) ' gives number of "."s in par_cell_name
                            length_curr_index = length_par_index - sub_index_len

                            If length_curr_index = str + 1 Then
                                subCount = subCount + 1
                                'GET THE EXACT MSFGSCH ROW AND TAKE IT TO ROWTEMP
                                If k + 1 = subCount Then

                                    If Not (Trim(MSFgTrialBal.TextMatrix(curRow, 4)) = s) And Not (Trim(MSFgTrialBal.TextMatrix(curRow, 11)) = parent_cell_name) Then
                                        For srcRow = rownew To RowTmp
                                            If Trim(MSFgTrialBal.TextMatrix(srcRow, 4)) = s And Trim(MSFgTrialBal.TextMatrix(srcRow, 11)) = parent_cell_name Then
                                                ' ShiftRow and ShiftIndex are the precondition that
                                                ' TrailBalPasteRow checks against its FromRow.
                                                ShiftRow = srcRow
                                                ShiftIndex = Trim(MSFgTrialBal.TextMatrix(srcRow, 11))
                                                Exit For
                                            End If
                                        Next

                                        TrailBalPasteRow(srcRow, curRow, "UP", "", False, False, Nothing)
                                        Exit For
                                    Else
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If

        End If
        If BlnkGrpFlag = True Then
            InsertBlankLedger()
        End If
        ' The saved selection is restored only if that row still exists after the rows have
        ' changed.
        If row <= MSFgTrialBal.Rows - 1 Then 'this will be true in case select all then delete tb is slected
            MSFgTrialBal.Row = row
            MSFgTrialBal.RowSel = Rowsel
            MSFgTrialBal.Col = col
            MSFgTrialBal.ColSel = colsel
        End If
        MSFgTrialBal.Visible = True
        MSFgTrialBal.Focus()
        ExitRowColChange = exitflag
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "mnuSortGroup_Click", False, True)

    End Sub
    ''' <summary>
    ''' Builds the Sort menu caption from the current row's group, or from the parent group for an
    ''' "N" row. Blank group ledgers give the bare "S&amp;ort ". "&amp;" is doubled so the menu
    ''' shows it as a literal character and not as an access key.
    ''' </summary>
    Private Function parent_for_sort(ByVal parentIndex As String, ByVal curr_row As Integer) As String
        Dim length_par_index As Integer
        Dim sub_index_len As Integer
        Dim parentrow As Integer

        On Error GoTo ErrHand
        length_par_index = Len(parentIndex)
        sub_index_len = Len(Replace(parentIndex, ".", "")) ' gives number of "."s in par_cell_name

        If MSFgTrialBal.TextMatrix(curr_row, 18) <> "N" Then
            If ModProcessFormula.getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(curr_row, 21)) = "YES" Then
                Return "S&ort "
            Else
                Return "S&ort " & Trim(Replace(MSFgTrialBal.TextMatrix(curr_row, 4), "&", "&&"))
            End If
        Else
            parentrow = ModProcessFormula.GetParentRow(MSFgTrialBal, curr_row, 8)
            If ModProcessFormula.getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(parentrow, 21)) = "YES" Then
                Return "S&ort "
            Else
                Return "S&ort " & Trim(Replace(MSFgTrialBal.TextMatrix(parentrow, 4), "&", "&&"))
            End If
        End If

ErrHand:
        msglog(Err.Description & Space(10) & "mnuSortGroup_Click", False, True)

    End Function
End Class
