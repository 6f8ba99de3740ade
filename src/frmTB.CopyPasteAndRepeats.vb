' Supports copying one trial-balance row's parent mapping onto other selected rows, checks an
' imported account grid for duplicate and reserved names, sets a row's nature letter from its
' amounts, and empties or closes the trial-balance form. TB_copy fills the shared copyrow and
' copiedString fields, and TB_paste does nothing until copiedString is non-empty. TB_paste then
' drives frmTBMap's tree double-click handler once for each eligible selected row. find_repeat
' sorts msfgmainsdf by name and back again, sets the shared entry_REPEAT flag and empties
' MSFgTrialBal whenever it rejects the data. parent_treeMatch compares a row's dotted index in
' column 11 against the saved grid GrdTrBalMain(0), one ancestor level at a time.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when both dotted indexes have the same nonzero depth and every prefix
    ''' pair, found in its own grid, has equal column 4 text. For example, "1.2" against "1.5"
    ''' compares the rows for "1" and "1", then the rows for "1.2" and "1.5".
    ''' </summary>
    Private Function parent_treeMatch(ByRef iRow As Object, ByRef SavedRow As Object) As Boolean
        On Error GoTo ErrHandler


        Dim Level, savedLevel, bRow, mainRow As Integer
        Dim treeItem As String = MSFgTrialBal.TextMatrix(iRow, 11)

        Dim bFound, sFound As Integer
        Dim dblbars, balbars As Integer
        Dim SearchItem, savedSearch As String
        Dim savedItem As String = MDIItax.GrdTrBalMain(0).TextMatrix(SavedRow, 11)

        ' The depth is the count of dots: "1.2.3" is 5 characters long and 3 without dots, so its
        ' level is 2.
        dblbars = Len(treeItem)
        SearchItem = Replace(treeItem, ".", "")
        balbars = Len(SearchItem)
        Level = dblbars - balbars

        dblbars = Len(savedItem)
        SearchItem = Replace(savedItem, ".", "")
        balbars = Len(SearchItem)
        savedLevel = dblbars - balbars

        ' Items at different depths never match, and a top-level item with no dot is never
        ' matched.
        If Not Level = savedLevel Then Return 0

        If Level = 0 Or savedLevel = 0 Then Return 0

        ' dblbars tracks the next dot in treeItem and balbars the next dot in savedItem. When
        ' InStr returns 0, the whole string is used, so the last pass compares the full items.
        ' InStr never returns a negative value, so the loop ends through the balbars = 0 exit, and
        ' equal depths make both strings run out of dots on the same pass.
        dblbars = InStr(1, treeItem, ".")
        balbars = 0
        While Not dblbars < 0
            SearchItem = If(dblbars <> 0, Mid(treeItem, 1, dblbars - 1), Mid(treeItem, 1, Len(treeItem)))

            balbars = InStr(balbars + 1, savedItem, ".")
            savedSearch = If(balbars <> 0, Mid(savedItem, 1, balbars - 1), Mid(savedItem, 1, Len(savedItem)))

            ' The working grid is searched bottom-up and the saved grid top-down, both from row 8,
            ' and the first trimmed hit is used.
            For bRow = MSFgTrialBal.Rows - 1 To 8 Step -1
                If SearchItem = VB.Trim(MSFgTrialBal.TextMatrix(bRow, 11)) Then
                    bFound = 1
                    Exit For
                End If
            Next

            If bFound = 0 Then Return 0
            For mainRow = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
                If savedSearch = VB.Trim(MDIItax.GrdTrBalMain(0).TextMatrix(mainRow, 11)) Then sFound = 1 : Exit For
            Next

            If sFound = 0 Then Return 0

            ' A prefix pair matches when column 4 is equal, ignoring case and surrounding spaces.
            If Not UCase(VB.Trim(MSFgTrialBal.TextMatrix(bRow, 4))) = UCase(VB.Trim(MDIItax.GrdTrBalMain(0).TextMatrix(mainRow, 4))) Then Return 0
            ' Both flags are reset so that the next prefix's search starts as not found.
            bFound = 0 : sFound = 0
            If balbars = 0 Then Exit While
            dblbars = InStr(dblbars + 1, treeItem, ".")
        End While

        ' This line is reached only when every level matched, and 1 converts to True. After an
        ' error is logged, the function returns its default, False.
        Return 1

ErrHandler:
        msglog(Err.Description & Space(10) & "parent_treeMatch", False, True)
    End Function
    ''' <summary>
    ''' Only rows whose column 18 is neither "H" nor blank and whose column 11 passes IsNormalIndex
    ''' can be copied.
    ''' </summary>
    Private Function TB_copy(ByRef str_copy As String) As Boolean
        On Error GoTo ErrHandler

        If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) <> "H" And MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) <> "" Then


            If IsNormalIndex(VB.Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11))) Then

                ' A row whose column 15 contains " | " is refused, and any earlier copy is
                ' cleared, so a later TB_paste does nothing.
                If InStr(1, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 15), " | ") = 0 Then
                    'formated string to copy is set here

                    copyrow = MSFgTrialBal.Row
                    ' The "$" prefix keeps copiedString non-empty even when str_copy is empty, and
                    ' TB_paste uses a non-empty copiedString as its test that something was
                    ' copied.
                    copiedString = "$" & str_copy
                    Return 1
                Else
                    copiedString = ""
                    Return 0
                End If

            End If

        End If

        ' Rows that fail the type or index test return False and leave copiedString unchanged.
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "TB_copy", False, True)
    End Function
    ''' <summary>
    ''' This applies the copied row's mapping to each qualifying row in the current selection and
    ''' returns True once the loop finishes, even if no row qualified.
    ''' </summary>
    Private Function TB_paste() As Boolean
        On Error GoTo ErrHandler
        Dim k, j, StartRow, EndRow As Integer
        Dim parent_name, kStr As String
        Dim colorstr As String = ""
        Dim findCol As Short

        If copiedString = "" Then Exit Function

        kStr = copiedString


        ' Row and RowSel can be either end of the selection, so they are ordered before the loop.
        If MSFgTrialBal.Row > MSFgTrialBal.RowSel Then
            StartRow = MSFgTrialBal.RowSel
            EndRow = MSFgTrialBal.Row
        Else
            StartRow = MSFgTrialBal.Row
            EndRow = MSFgTrialBal.RowSel
        End If

        MSFgTrialBal.Col = 10
        ' The tree column to search is read from the tree's row 1 and converted implicitly under
        ' Option Strict Off.
        findCol = frmTBMap.MSFgTree.TextMatrix(1, 6)

        ' The parent is read now from the live grid, so copyrow must still refer to the row that
        ' was copied.
        parent_name = MSFgTrialBal.TextMatrix(copyrow, 15)


        If parent_name <> "" Then


            ' The first tree row whose upper-cased, trimmed text equals parent_name is selected,
            ' and it stays current for every handler call below.
            For k = 0 To frmTBMap.MSFgTree.Rows - 1

                If parent_name = UCase(VB.Trim(frmTBMap.MSFgTree.TextMatrix(k, findCol))) Then

                    frmTBMap.MSFgTree.Row = k

                    Exit For

                End If

            Next

        End If

        kStr = Mid(kStr, 2) 'delemiting
        For j = StartRow To EndRow

            If IsNormalIndex(VB.Trim(MSFgTrialBal.TextMatrix(j, 11))) Then

                ' Hidden rows, with height 0, are skipped, and the same type, index and " | "
                ' filters as TB_copy apply.
                If MSFgTrialBal.RowHeight(j) > 0 Then
                    If Not (MSFgTrialBal.TextMatrix(j, 18) = "H" Or MSFgTrialBal.TextMatrix(j, 18) = "") Then
                        If InStr(1, MSFgTrialBal.TextMatrix(j, 15), " | ") = 0 Then
                            MSFgTrialBal.Row = j
                            frmTBMap.MSFgTree.Col = CInt(Val(frmTBMap.MSFgTree.TextMatrix(1, 4)))

                            ' Rows already showing the same parent are left alone. For the other
                            ' rows, the handler runs with MSFgTrialBal.Row set to j and the tree
                            ' row chosen above as the current positions.
                            If parent_name <> UCase(VB.Trim(MSFgTrialBal.TextMatrix(j, 15))) Then
                                frmTBMap.MSFgTree_DblClick(Nothing, New System.EventArgs())
                            End If
                            ' This collects each distinct first character of the row indexes into
                            ' a "|" list; rows "A.1", "A.2" and "B.1" give "A|B|".
                            If Not InStr(1, colorstr, Mid(MSFgTrialBal.TextMatrix(j, 11), 1, 1)) > 0 Then colorstr = colorstr & Mid(MSFgTrialBal.TextMatrix(j, 11), 1, 1) & "|"
                        End If
                    End If
                End If
            End If
        Next
        TB_paste = 1
        ' The list is consumed from the front, so colorUnlinked_event is called once for each
        ' collected character: first "A", then "B".
        While InStr(1, colorstr, "|") > 0
            Dim strColor As String = Mid(colorstr, 1, InStr(1, colorstr, "|") - 1)
            colorstr = Mid(colorstr, InStr(1, colorstr, "|") + 1)
            colorUnlinked_event(strColor, False)
        End While
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "TB_paste", False, True)
    End Function

    ''' <summary>
    ''' The function returns a comma list of repeated ledger names that carry amounts. It marks
    ''' same-name rows in repeat_col with "R", rejects a Closing Stock row that has an amount,
    ''' checks Opening Stock and Current Assets, and may split the first Capital Account row.
    ''' </summary>
    Private Function find_repeat(ByRef master_start As Integer, ByRef master_end As Integer, ByVal namecol As Integer, ByVal repeat_col As Integer, ByVal grpType As Integer, Optional ByVal subledgercol As Integer = 0, Optional ByVal parentcol As Integer = 0, Optional ByVal reservedname_col As Integer = 0) As String
        On Error GoTo ErrHandler

        find_repeat = ""

        Dim arr() As String : Dim c, k, i As Integer : Dim J As Byte
        Dim matchCount As Integer
        Dim accout_Finallist As String

        ' The extra column stores each row's original number so that the order can be restored
        ' after the name sort.
        msfgmainsdf.Cols = msfgmainsdf.Cols + 1

        For k = master_start To master_end
            msfgmainsdf.TextMatrix(k, msfgmainsdf.Cols - 1) = k
        Next

        'ALLOTS NUMBER TO ITSELF


        msfgmainsdf.Row = master_start
        msfgmainsdf.Col = namecol : msfgmainsdf.ColSel = namecol
        msfgmainsdf.RowSel = master_end
        msfgmainsdf.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending


        ' After sorting, equal names sit next to each other, so the inner loop stops at the first
        ' different name. Rows already marked "R" are skipped.
        For k = master_start To master_end
            'For repeat or group
            If VB.Trim(msfgmainsdf.TextMatrix(k, repeat_col)) = "" Then


                For c = k + 1 To master_end

                    If UCase(msfgmainsdf.TextMatrix(k, namecol)) = UCase(msfgmainsdf.TextMatrix(c, namecol)) Then

                        ' A duplicate is reported only when both rows are "LED" and the name has a
                        ' numeric column 8 or 9 amount in MSFgTrialBal. i = -1 marks a hit,
                        ' because a normal loop exit leaves i at Rows.
                        If UCase(msfgmainsdf.TextMatrix(k, grpType)) = "LED" And UCase(msfgmainsdf.TextMatrix(c, grpType)) = "LED" Then

                            For i = 8 To MSFgTrialBal.Rows - 1

                                If UCase(VB.Trim(msfgmainsdf.TextMatrix(k, namecol))) = UCase(VB.Trim(MSFgTrialBal.TextMatrix(i, 6))) Then
                                    If IsNumeric(VB.Trim(MSFgTrialBal.TextMatrix(i, 8))) Or IsNumeric(VB.Trim(MSFgTrialBal.TextMatrix(i, 9))) Then
                                        i = -1 : Exit For
                                    End If
                                End If

                            Next

                            If i = -1 Then
                                entry_REPEAT = True
                                find_repeat = find_repeat & ", " & msfgmainsdf.TextMatrix(c, namecol)
                            End If
                        End If

                        ' Every same-name pair is marked "R", whether or not it was reported.
                        msfgmainsdf.TextMatrix(k, repeat_col) = "R"
                        msfgmainsdf.TextMatrix(c, repeat_col) = "R"

                    Else

                        Exit For

                    End If

                Next

            End If

        Next

        'Sort Back To its original
        msfgmainsdf.Row = master_start
        msfgmainsdf.Col = msfgmainsdf.Cols - 1 : msfgmainsdf.ColSel = msfgmainsdf.Cols - 1
        msfgmainsdf.RowSel = master_end
        ' A numeric sort on the stored row numbers restores the original order, and then the extra
        ' column is removed.
        msfgmainsdf.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        msfgmainsdf.Cols = msfgmainsdf.Cols - 1

        ReDim arr(0) : accout_Finallist = ""

        ' This reads the shared flag, which this function sets but never clears. Mid(..., 3) drops
        ' the leading ", ", so ", Cash, Bank" becomes "Cash, Bank" and raises message 349, while a
        ' single name raises 350.
        If entry_REPEAT = True Then
            find_repeat = Mid(find_repeat, 3)
            If InStr(1, find_repeat, ",") > 0 Then
                MsgWelrezo("349", "find_repeat", find_repeat, "")
            Else
                MsgWelrezo("350", "find_repeat", find_repeat, "")
            End If

            MSFgTrialBal.Rows = 0
            Exit Function
        End If
        ' With one reserved name, UBound is 0, so the first name match makes matchCount exceed it
        ' and ends the scan. Only the first Closing Stock row is examined.
        arr(0) = "Closing Stock"
        For i = 8 To MSFgTrialBal.Rows - 1
            For c = 0 To UBound(arr)
                If VB.Trim(UCase(MSFgTrialBal.TextMatrix(i, 6))) = VB.Trim(UCase(arr(c))) Then

                    If IsNumeric(VB.Trim(MSFgTrialBal.TextMatrix(i, 8))) Or IsNumeric(VB.Trim(MSFgTrialBal.TextMatrix(i, 9))) Then
                        If VB.Trim(accout_Finallist) = "" Then
                            accout_Finallist = "'" & arr(c) & "'"
                        Else

                            accout_Finallist = accout_Finallist & ", " & "'" & arr(c) & "'"
                        End If

                    End If


                    matchCount = matchCount + 1
                    Exit For

                End If
            Next

            If matchCount > UBound(arr) Then Exit For
        Next

        ' If a reserved name carries an amount, the function aborts with message 351, and its
        ' return value is still "".
        If accout_Finallist <> "" Then

            entry_REPEAT = True
            frapb.Visible = False
            MsgWelrezo("351", "retAccounts", accout_Finallist, "")

            MSFgTrialBal.Rows = 0
            Exit Function

        End If


        If subledgercol <> 0 Then ''DuplicateLedger Entry

            For k = master_start To master_end

                ' Opening Stock under a parent other than Current Assets may appear once in
                ' MSFgTrialBal. A second row aborts with message 1927.
                If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, namecol))) = "OPENING STOCK" Then
                    If VB.Trim(msfgmainsdf.TextMatrix(k, repeat_col)) = "R" Then
                        If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, parentcol))) <> "CURRENT ASSETS" Then

                            J = 0

                            For i = 8 To MSFgTrialBal.Rows - 1

                                If "OPENING STOCK" = UCase(VB.Trim(MSFgTrialBal.TextMatrix(i, 6))) Then

                                    J = J + 1
                                    If J = 2 Then
                                        MsgWelrezo("1927", "", "", "")
                                        entry_REPEAT = True
                                        frapb.Visible = False
                                        MSFgTrialBal.Rows = 0
                                        Exit Function
                                    End If
                                End If

                            Next


                        End If
                    End If
                End If

                ' A Current Assets row marked as subledger "YES" aborts with message 1928.
                If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, namecol))) = "CURRENT ASSETS" Then
                    If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, subledgercol))) = "YES" Then
                        MsgWelrezo("1928", "", "", "")  'OPENING STOCK DUPLICACY
                        entry_REPEAT = True
                        frapb.Visible = False
                        MSFgTrialBal.Rows = 0
                        Exit Function
                    End If
                End If


            Next


            ' Only the first Capital Account row is examined; Exit Do follows it whatever its
            ' subledger value is.
            k = master_start
            Do Until k > master_end
                If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, namecol))) = "CAPITAL ACCOUNT" Then
                    If VB.Trim(UCase(msfgmainsdf.TextMatrix(k, subledgercol))) = "YES" Then
                        ' AddItem pushes the original row down to k + 1, and its cells are copied
                        ' up. Row k becomes a non-subledger group, and row k + 1 becomes its
                        ' child. master_end is ByRef, so the caller sees the extended range, and k
                        ' skips past the inserted row.
                        msfgmainsdf.AddItem("", k)
                        master_end = master_end + 1
                        For c = 0 To msfgmainsdf.Cols - 1
                            msfgmainsdf.TextMatrix(k, c) = msfgmainsdf.TextMatrix(k + 1, c)

                        Next
                        msfgmainsdf.TextMatrix(k, subledgercol) = "NO"
                        msfgmainsdf.TextMatrix(k, grpType) = "grp"
                        msfgmainsdf.TextMatrix(k, repeat_col) = "R"
                        msfgmainsdf.TextMatrix(k + 1, parentcol) = msfgmainsdf.TextMatrix(k, namecol)
                        msfgmainsdf.TextMatrix(k + 1, reservedname_col) = ""
                        msfgmainsdf.TextMatrix(k + 1, repeat_col) = "R"
                        k = k + 1
                        i = 8
                        ' The first Capital Account row in MSFgTrialBal gets a copy inserted above
                        ' it with the name and both amounts. The copy is flagged "Y" in column 18
                        ' and the original "N".
                        Do Until i > MSFgTrialBal.Rows - 1
                            If VB.Trim(UCase(MSFgTrialBal.TextMatrix(i, 6))) = "CAPITAL ACCOUNT" Then

                                MSFgTrialBal.AddItem("", i)
                                MSFgTrialBal.TextMatrix(i, 6) = MSFgTrialBal.TextMatrix(i + 1, 6)
                                MSFgTrialBal.TextMatrix(i, 9) = MSFgTrialBal.TextMatrix(i + 1, 9)
                                MSFgTrialBal.TextMatrix(i, 8) = MSFgTrialBal.TextMatrix(i + 1, 8)
                                MSFgTrialBal.TextMatrix(i, 18) = "Y"
                                MSFgTrialBal.TextMatrix(i + 1, 18) = "N"
                                Exit Do
                            End If
                            i = i + 1
                        Loop
                    End If

                    Exit Do

                End If

                k = k + 1
            Loop

        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "find_repeat", False, True)
    End Function

    ''' <summary>
    ''' This writes a nature letter into column 20 of row j and always returns Nothing.
    ''' </summary>
    Private Function find_nature(ByVal nature_group As String, ByVal j As Integer, ByRef msfgMain As AxwingridCAERPV1.Axwingrid) As Object
        On Error GoTo ErrHandler

        find_nature = Nothing
        nature_group = UCase(nature_group)
        ' When both amounts are blank, the group's nature is stored unchanged.
        If VB.Trim(msfgMain.TextMatrix(j, 8)) = "" And VB.Trim(msfgMain.TextMatrix(j, 9)) = "" Then msfgMain.TextMatrix(j, 20) = nature_group : Exit Function
        nature_group = UCase(nature_group)
        ' For "N" rows, the nature is kept when its own side has a nonzero amount (column 8 for A
        ' and E, column 9 for L and I); otherwise A becomes L, E becomes I, and the reverse.
        ' Commas are removed because Val stops at the first comma: with nature "A", column 8 "0"
        ' and column 9 "1,500", column 20 becomes "L".
        If msfgMain.TextMatrix(j, 18) = "N" Then

            If nature_group = "A" Or nature_group = "E" Then
                If Not Val(Replace(msfgMain.TextMatrix(j, 8), ",", "")) = 0 Then
                    msfgMain.TextMatrix(j, 20) = nature_group
                Else
                    If nature_group = "A" Then msfgMain.TextMatrix(j, 20) = "L" Else If nature_group = "E" Then msfgMain.TextMatrix(j, 20) = "I"
                End If

            ElseIf nature_group = "L" Or nature_group = "I" Then
                If Not Val(Replace(msfgMain.TextMatrix(j, 9), ",", "")) = 0 Then
                    msfgMain.TextMatrix(j, 20) = nature_group
                Else
                    If nature_group = "L" Then msfgMain.TextMatrix(j, 20) = "A" Else If nature_group = "I" Then msfgMain.TextMatrix(j, 20) = "E"
                End If
            End If
        ElseIf msfgMain.TextMatrix(j, 18) = "Y" Then
            ' For "Y" rows, the larger amount decides: "A" with 200 against 500 becomes "L". Equal
            ' amounts, or a nature already on the larger side, leave column 20 as it was.
            If Val(Replace(msfgMain.TextMatrix(j, 9), ",", "")) > Val(Replace(msfgMain.TextMatrix(j, 8), ",", "")) Then
                If nature_group = "A" Then msfgMain.TextMatrix(j, 20) = "L" Else If nature_group = "E" Then msfgMain.TextMatrix(j, 20) = "I"
            ElseIf Val(Replace(msfgMain.TextMatrix(j, 9), ",", "")) < Val(Replace(msfgMain.TextMatrix(j, 8), ",", "")) Then
                If nature_group = "L" Then msfgMain.TextMatrix(j, 20) = "A" Else If nature_group = "I" Then msfgMain.TextMatrix(j, 20) = "E"
            End If

        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "find_nature", False, True)
    End Function

    ''' <summary>
    ''' This clears the linked cells on frmmain.msfg1 and empties the working grids, and the saved
    ''' grids too unless DltSavedGrd is False. It then closes the form unless dontUnload is True.
    ''' </summary>
    Private Sub delTrialBal(Optional ByRef dontUnload As Boolean = False, Optional ByRef dontDltAdjEntry As Boolean = False, Optional ByRef DltSavedGrd As Boolean = True)
        On Error GoTo ErrHandler


        frmmain.msfg1.TextMatrix(1, 15) = "" '  for reverse cal / consolidation
        frmmain.msfg1.TextMatrix(1, 19) = ""
        frmmain.msfg1.TextMatrix(1, 20) = ""
        frmmain.msfg1.TextMatrix(1, 27) = ""
        frmmain.msfg1.TextMatrix(5, 9) = "" '      flexiLedg
        frmmain.msfg1.TextMatrix(5, 12) = ""

        ' Clear empties the cell contents, and setting Rows to 0 removes the rows.
        MSFgTrialBal.Clear() : MSFgTrialBal.Rows = 0
        MsfgClosingEntry.Clear() : MsfgClosingEntry.Rows = 0
        ' Statements after a colon belong to the single-line If, so both saved grids are emptied
        ' only together.
        If DltSavedGrd Then MDIItax.GrdTrBalMain(0).Rows = 0 : MDIItax.GrdTrBalMain(1).Rows = 0
        If Not dontUnload Then
            ' AvoidfrmActivated is held at 1 only while Me.Select() may run, for other code that
            ' reads it.
            AvoidfrmActivated = 1
            If Not IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "delTrialBal", False, True)
    End Sub

End Class
