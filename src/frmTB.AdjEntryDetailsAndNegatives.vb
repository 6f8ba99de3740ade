' Helpers for the trial balance form. One routine finds the trial balance grid row that matches a
' closing-entry ledger. Another records adjustment entry references inside the tagged argument
' text of column 21. Two routines rearrange schedule and balance sheet/P&L grids when an account
' turns negative or positive again. Rows are marked with "#NAME$value|" argument tags read back
' through getArgColVal. A negative account is tagged LESS, and a "#SUBTOTAL$POSITIVE|" row
' separates the positive accounts from the Less block and holds their net total from
' calcTotalLess. Every routine logs runtime errors through msglog with its own name instead of
' raising them.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the first grid row from row 8 down whose column 4 equals LedgerName
    ''' (case-insensitive) and whose column 18 is "N", or -1 if none matches. LedgerName is ByRef,
    ''' so any suffix trimmed below also changes the caller's variable. If an error occurs, the
    ''' handler logs it and the function returns 0, not -1.
    ''' </summary>
    Private Function GetLedgerRowNumInTB(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef LedgerName As String, ByVal rown As Integer, ByVal colm As Integer) As Integer
        On Error GoTo ErrorHandler

        Dim SchOfIndxVal As String = ""

        ' Column 6 of the closing-entry grid pairs with column 12 for its schedule index; every
        ' other column pairs with column 11.
        If colm = 6 Then
            If Trim(MsfgClosingEntry.TextMatrix(rown, 12)) <> "" Then
                ' Cuts the name just before its last " (" group, e.g. "Cash (A1)": "(" is at 6, so
                ' Mid keeps 4 characters, "Cash". A name without "(" gives a negative length, and
                ' Mid raises an error that goes to the handler.
                LedgerName = Mid(LedgerName, 1, InStrRev(LedgerName, "(") - 2)
                SchOfIndxVal = Trim(MsfgClosingEntry.TextMatrix(rown, 12))
            End If
        Else
            If Trim(MsfgClosingEntry.TextMatrix(rown, 11)) <> "" Then
                LedgerName = Mid(LedgerName, 1, InStrRev(LedgerName, "(") - 2)
                SchOfIndxVal = Trim(MsfgClosingEntry.TextMatrix(rown, 11))
            End If
        End If

        Dim r, j As Integer
        j = -1



        ' Rows 0 to 7 are never examined, so a ledger placed there is not found.
        For r = 8 To MsfgTbCurGrid.Rows - 1
            If UCase(Trim(MsfgTbCurGrid.TextMatrix(r, 4))) = UCase((LedgerName)) And UCase(Trim(MsfgTbCurGrid.TextMatrix(r, 18))) = "N" Then
                ' With a schedule index, column 11 must start with it; this is a prefix test, so
                ' "A1" also matches "A10".
                If SchOfIndxVal = "" Or (InStr(1, Trim(MsfgTbCurGrid.TextMatrix(r, 11)), SchOfIndxVal) = 1) Then
                    ' Without a schedule index, rows whose column 21 carries an "#ALTNAME$" tag
                    ' are skipped. With an index, those rows are accepted.
                    If (SchOfIndxVal <> "" Or InStr(1, Trim(MsfgTbCurGrid.TextMatrix(r, 21)), "#ALTNAME$", vbTextCompare) = 0) Then
                        j = r
                        Exit For
                    End If
                End If
            End If
        Next

        GetLedgerRowNumInTB = j
        Exit Function

ErrorHandler:
        Call msglog(Err.Description & Space(10) & "GetLedgerRowNumInTB", False, True)
    End Function

    ''' <summary>
    ''' Appends one "/row?col_strAmount" reference to the ADJENTRYAMT argument of a trial balance
    ''' row. Example: a stored value "/3?D100" with AdjEntryRowNum 5, col_str "C" and Adj_Amt "50"
    ''' becomes "/3?D100/5?C50". An empty stored value gives a result that starts with "/".
    ''' </summary>
    Private Sub AddAdjEntryDetailsToTBGrid(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef col_str As String, ByRef TB_Row As Integer, ByRef Adj_Amt As String, ByRef AdjEntryRowNum As Integer)
        On Error GoTo ErrorHandler
        Dim strModifiedTbRowAdjDESC As String
        strModifiedTbRowAdjDESC = getArgColVal(ADJENTRYAMT, MsfgTbCurGrid.TextMatrix(TB_Row, 21))

        ' Removes only the first occurrence of the old tag, so the rebuilt tag below is not stored
        ' twice.
        MsfgTbCurGrid.TextMatrix(TB_Row, 21) = Replace$(MsfgTbCurGrid.TextMatrix(TB_Row, 21), "#ADJENTRYAMT$" & strModifiedTbRowAdjDESC & "|", "", 1)

        strModifiedTbRowAdjDESC = strModifiedTbRowAdjDESC & "/" & CStr(AdjEntryRowNum) & "?" & col_str & Adj_Amt
        strModifiedTbRowAdjDESC = "#" & ADJENTRYAMT & "$" & strModifiedTbRowAdjDESC & "|"
        ' The rebuilt tag is placed in front of the remaining arguments rather than where the old
        ' one was.
        MsfgTbCurGrid.TextMatrix(TB_Row, 21) = strModifiedTbRowAdjDESC & MsfgTbCurGrid.TextMatrix(TB_Row, 21)
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "AddAdjEntryDetailsToTBGrid", False, True)
    End Sub

	Private Sub cmdadjclose_Click()
      On Error GoTo ErrorHandler
        ' All the work is done by cmdadjclose_Click_Event, called with True.
        cmdadjclose_Click_Event(True)
    Exit Sub
ErrorHandler:
     Call msglog(Err.Description & Space(10) & "cmdadjclose_Click", False, True)
    End Sub

    ''' <summary>
    ''' Places a schedule row on the correct side of its parent's Less block. A non-negative value
    ''' is shifted above the first LESS row, after any positive subtotal. A negative value is tagged
    ''' LESS, its amounts are sign-flipped and its caption is relabelled. Afterwards the positive
    ''' subtotal is found or created and recalculated.
    ''' </summary>
    Public Function HandleNegativeAccountInSCHL(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal dest_col As Integer, ByVal amtCol As Integer, ByVal PrevAmtCol As Integer, ByVal curr_row As Integer, ByVal str_value As String, ByVal TargetType As String, ByVal parentRow As Integer, ByVal typestr As String, ByVal MainIndex As String) As Boolean
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim row_to_add As Integer
        Dim total_row As Integer
        'Handle negative Schedule A/B/E  case
        '**************************************
        For i = curr_row To 0 Step -1
            ' Walks upward past rows whose index contains "*" (narration or total rows) so that
            ' curr_row lands on the account row itself. Example: starting at 10, with "*" on rows
            ' 10 and 9 but not 8, curr_row ends at 8.
            If InStr(1, msfgDest.TextMatrix(i, SchTBIndexCol), "*") > 0 Then
                curr_row = curr_row - 1
            Else
                Exit For
            End If
        Next

        Dim row As Integer
        row = -1
        Dim j As Integer

        ' The first LESS=YES row below the parent marks the top of the negative block; the value
        ' stays -1 when there is none.
        For j = parentRow + 1 To msfgDest.Rows - 1
            If UCase(getArgColVal("LESS", Trim(msfgDest.TextMatrix(j, SchOrgNumCol)))) = "YES" Then
                row = j
                Exit For
            End If
        Next
        ' Zero counts as positive. A positive row is moved only when a Less block exists to move
        ' it above.
        If (Me.GetNegetiveAmt(str_value, True) >= 0) Then
            If row > 0 Then
                ' A positive subtotal directly above the Less block already exists, so the row is
                ' shifted down to that subtotal's position.
                If (UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(row - 1, SchOrgNumCol))))) = "POSITIVE" Then
                    Call shiftValsDownSch(msfgDest, curr_row, row - 1)
                Else
                    'Add Total row for positive
                    '*********************************
                    Dim Narr_RowsCount As Integer, k As Integer
                    ' Counts the rows between the parent and the Less block, excluding narration
                    ' rows and adding one. Example: parentRow 4, row 9 and one narration row in 5
                    ' to 8 gives 9-4-1+1=5, so a subtotal is inserted.
                    Narr_RowsCount = row - parentRow - NarrRowsCount(msfgDest, SchTBIndexCol, parentRow + 1, row - 1) + 1
                    If Narr_RowsCount > 2 Then
                        ' The blank row goes in at the Less block's index, pushing the block down
                        ' one. The saved row and curr_row are incremented to keep pointing at the
                        ' same data.
                        msfgDest.AddItem("", row)
                        row = row + 1
                        curr_row = curr_row + 1
                        msfgDest.TextMatrix(row - 1, SchOrgNumCol) = "#SUBTOTAL$POSITIVE|"
                        msfgDest.TextMatrix(row - 1, SchTBIndexCol) = MainIndex & "*T"
                        msfgDest.TextMatrix(row - 1, SchTypeCol) = typestr
                    End If

                    total_row = -1
                    ' The subtotal is searched for again because it may or may not have been
                    ' inserted just above.
                    For k = parentRow + 1 To msfgDest.Rows - 1
                        If UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(k, SchOrgNumCol)))) = "POSITIVE" Then
                            total_row = k
                            Exit For
                        End If
                    Next
                    'END: Add Total row for positive
                    '********************************

                    If total_row = -1 Then
                        ' With no subtotal, the row is shifted to the first LESS row's position.
                        row_to_add = row
                        Call shiftValsDownSch(msfgDest, curr_row, row_to_add)
                    Else
                        Call shiftValsDownSch(msfgDest, curr_row, total_row)
                    End If

                End If
            End If  '  '*  If row > 0 Then
        Else
            ' Negative branch: the row is tagged LESS, and both the current and previous amounts
            ' are sign-flipped and reformatted through CheckForDecimal and GetNegetiveAmt.
            msfgDest.TextMatrix(curr_row, SchOrgNumCol) = msfgDest.TextMatrix(curr_row, SchOrgNumCol) & "#LESS$YES|"
            msfgDest.TextMatrix(curr_row, amtCol) = Val(CheckForDecimal(msfgDest.TextMatrix(curr_row, amtCol), True, "")) * -1
            msfgDest.TextMatrix(curr_row, amtCol) = CheckForDecimal(msfgDest.TextMatrix(curr_row, amtCol), False, "")
            msfgDest.TextMatrix(curr_row, PrevAmtCol) = Val(GetNegetiveAmt(msfgDest.TextMatrix(curr_row, PrevAmtCol), True)) * -1
            msfgDest.TextMatrix(curr_row, PrevAmtCol) = GetNegetiveAmt(msfgDest.TextMatrix(curr_row, PrevAmtCol), False)

            ' The first negative row gets a "Less: " caption after its existing leading spaces,
            ' e.g. "    Rent" becomes "    Less: Rent". Later negative rows are indented 8 spaces
            ' under that caption instead.
            If row = -1 Then
                msfgDest.TextMatrix(curr_row, dest_col) = Space(Len(msfgDest.TextMatrix(curr_row, dest_col)) - Len(VB.LTrim(msfgDest.TextMatrix(curr_row, dest_col)))) & "Less: " & Trim(msfgDest.TextMatrix(curr_row, dest_col))
            Else
                msfgDest.TextMatrix(curr_row, dest_col) = Space(8) & msfgDest.TextMatrix(curr_row, dest_col)
            End If
            ' Every following row whose index contains "*N" is indented 8 spaces as well, to the
            ' end of the grid.
            For j = curr_row + 1 To msfgDest.Rows - 1
                If InStr(1, msfgDest.TextMatrix(j, SchTBIndexCol), "*N") > 0 Then
                    msfgDest.TextMatrix(j, dest_col) = Space(8) & msfgDest.TextMatrix(j, dest_col)
                End If
            Next
        End If

        ' Both searches are repeated because the insertions and shifts above change row indices.
        total_row = -1
        For j = parentRow + 1 To msfgDest.Rows - 1
            If (UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(j, SchOrgNumCol)))) = "POSITIVE") Then
                total_row = j
                Exit For
            End If
        Next


        row = -1
        For j = parentRow + 1 To msfgDest.Rows - 1
            If UCase(getArgColVal("LESS", Trim(msfgDest.TextMatrix(j, SchOrgNumCol)))) = "YES" Then
                row = j
                Exit For
            End If
        Next
        If total_row <> -1 Then
            ' The subtotal becomes calcTotalLess over every row from just below the parent to just
            ' above the subtotal, then is reformatted.
            msfgDest.TextMatrix(total_row, amtCol) = calcTotalLess(msfgDest, amtCol, parentRow + 1, total_row - 1)
            msfgDest.TextMatrix(total_row, amtCol) = CheckForDecimal(msfgDest.TextMatrix(total_row, amtCol), False, "")
        Else
            If row <> -1 Then
                Dim Narr_RowsCount As Integer
                ' Same count as above but without the extra one. Example: parentRow 4, row 9 and
                ' one narration row gives 4, so a subtotal is inserted.
                Narr_RowsCount = row - parentRow - NarrRowsCount(msfgDest, SchTBIndexCol, parentRow + 1, row - 1)
                If Narr_RowsCount > 2 Then
                    msfgDest.AddItem("", row)
                    row = row + 1

                    msfgDest.TextMatrix(row - 1, SchOrgNumCol) = "#SUBTOTAL$POSITIVE|"
                    msfgDest.TextMatrix(row - 1, SchTBIndexCol) = MainIndex & "*T"
                    msfgDest.TextMatrix(row - 1, SchTypeCol) = typestr

                    For j = parentRow + 1 To msfgDest.Rows - 1
                        If UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(j, SchOrgNumCol)))) = "POSITIVE" Then
                            total_row = j
                            Exit For
                        End If
                    Next

                    ' total_row is taken from the search just run over the newly inserted row.
                    msfgDest.TextMatrix(total_row, amtCol) = calcTotalLess(msfgDest, amtCol, parentRow + 1, total_row - 1)
                    msfgDest.TextMatrix(total_row, amtCol) = CheckForDecimal(msfgDest.TextMatrix(total_row, amtCol), False, "")
                End If
            End If
        End If
        Exit Function

ErrorHandler:
        Call msglog(Err.Description & Space(10) & "HandleNegativeAccountInSCHL", False, True)
    End Function
    ''' <summary>
    ''' Applies the same Less-block handling to a balance sheet or P&amp;L grid. These grids hold
    ''' two side-by-side column sets, and dest_col selects which set's amount, index and argument
    ''' columns are used. The block is bounded by the account's group total row instead of a parent
    ''' row.
    ''' </summary>
    Public Function HandleNegativeAccountInBSPL(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal dest_col As Integer, ByVal curr_row As Integer, ByVal str_value As String, ByVal TargetType As String, ByVal MainIndex As String) As Boolean
        On Error GoTo ErrorHandler

        Dim amtCol, SchCol, MainAmtCol As Integer
        Dim total_row As Integer
        Dim tbIdxCol As Integer
        Dim PrevAmtCol As Integer
        Dim orgDescriptionCol As Integer
        Dim PrefixcName As Integer
        Dim ArgumentColoumn As Integer

        ' If dest_col matches neither description column of the chosen type, every column variable
        ' stays 0.
        If TargetType = "PL" Then
            If dest_col = PLDespCol1 Then
                SchCol = PLSchCol1
                amtCol = PLAmtCol1
                MainAmtCol = PLMainamtCol1
                PrevAmtCol = PLPrevAmtCol1
                tbIdxCol = PLTBIndexCol1
                orgDescriptionCol = PLOrgSchCol1
                PrefixcName = PLPrefixCol1
                ArgumentColoumn = PLArgCol1
            ElseIf dest_col = PLDespCol2 Then
                SchCol = PLSchCol2
                amtCol = PLAmtCol2
                MainAmtCol = PLMainamtCol2
                PrevAmtCol = PLPrevAmtCol2
                tbIdxCol = PLTBIndexCol2
                orgDescriptionCol = PLOrgSchCol2
                PrefixcName = PLPrefixCol2
                ArgumentColoumn = PLArgCol2
            End If
        ElseIf TargetType = "BS" Then
            If dest_col = BSDespCol1 Then
                SchCol = BSSchCol1
                amtCol = BSAmtCol1
                MainAmtCol = BSMainamtCol1
                PrevAmtCol = BSPrevAmtCol1
                tbIdxCol = BSTBIndexCol1
                orgDescriptionCol = BSOrgSchCol1
                ArgumentColoumn = BSArgCol1
                PrefixcName = BSOrgSchCol1
            ElseIf dest_col = BSDespCol2 Then
                SchCol = BSSchCol2
                amtCol = BSAmtCol2
                MainAmtCol = BSMainamtCol2
                PrevAmtCol = BSPrevAmtCol2
                tbIdxCol = BSTBIndexCol2
                orgDescriptionCol = BSOrgSchCol2
                ArgumentColoumn = BSArgCol2
                PrefixcName = BSOrgSchCol2
            End If
        End If

        '* Handle Negative Balance Sheet and P/L Accounts.
        '************************************************
        Dim row_grp As Integer
        ' The header row found here is the upper limit of the upward search for the group total
        ' row.
        row_grp = getrownum("header", 0, msfgDest, 1)

        'Find the row number of total row.
        '********************************************************************
        Dim total_grp_row As Integer
        total_grp_row = -1

        Dim j As Integer
        For j = curr_row - 1 To row_grp + 1 Step -1
            ' The group total row is the nearest row above whose index plus "." equals the current
            ' index up to its last dot. Example: "3.2.5" gives "3.2.", which matches a row indexed
            ' "3.2". If none matches, the value stays -1 and later scans start at row 0.
            If Trim(msfgDest.TextMatrix(j, tbIdxCol)) & "." = Mid(Trim(msfgDest.TextMatrix(curr_row, tbIdxCol)), 1, InStrRev(Trim(msfgDest.TextMatrix(curr_row, tbIdxCol)), ".")) Then
                total_grp_row = j
                Exit For
            End If
        Next
        'End:Find the row number of total row.
        '********************************************************************

        '*Moving Row Down if Value is Negative
        '*****************************************
        Dim row As Integer
        row = -1

        For j = total_grp_row + 1 To msfgDest.Rows - 1
            If UCase(getArgColVal("LESS", Trim(msfgDest.TextMatrix(j, ArgumentColoumn)))) = "YES" Then
                row = j
                Exit For
            End If
        Next
        'Total Row for this balance does exists, moving row down.
        If (Me.GetNegetiveAmt(str_value, True) >= 0) Then
            If row > 0 Then
                If (UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(row - 1, ArgumentColoumn))))) = "POSITIVE" Then
                    Call shiftValsDownBSPL(msfgDest, curr_row, dest_col, row - 1, TargetType)
                Else
                    Dim Narr_RowsCount As Integer
                    ' Same count as the schedule version. Example: group row 2, Less row 8 and no
                    ' narration rows gives 8-2-0+1=7, so AddTotalRow is called.
                    Narr_RowsCount = row - total_grp_row - NarrRowsCount(msfgDest, tbIdxCol, total_grp_row + 1, row - 1) + 1
                    If Narr_RowsCount > 2 Then
                        AddTotalRow(msfgDest, curr_row, dest_col, row, "POSITIVE", TargetType, MainIndex)
                    End If
                    Dim k As Integer
                    total_row = -1
                    For k = total_grp_row + 1 To msfgDest.Rows - 1
                        If UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(k, ArgumentColoumn)))) = "POSITIVE" Then
                            total_row = k
                            Exit For
                        End If
                    Next
                    'END: Add Total row for positive
                    '********************************

                    If total_row = -1 Then
                        Call shiftValsDownBSPL(msfgDest, curr_row, dest_col, row, TargetType)
                    Else
                        Call shiftValsDownBSPL(msfgDest, curr_row, dest_col, total_row, TargetType)
                    End If

                End If
            End If
        Else
            '*  End of Main shifting to Total row
            msfgDest.TextMatrix(curr_row, ArgumentColoumn) = msfgDest.TextMatrix(curr_row, ArgumentColoumn) & "#LESS$YES|"
            ' The amount text is multiplied directly, so non-numeric text raises an error. Unlike
            ' the schedule version, neither amount is reformatted here.
            msfgDest.TextMatrix(curr_row, amtCol) = msfgDest.TextMatrix(curr_row, amtCol) * -1
            msfgDest.TextMatrix(curr_row, PrevAmtCol) = Val(msfgDest.TextMatrix(curr_row, PrevAmtCol)) * -1

            If row = -1 Then
                ' Keeps the original leading indentation and puts "Less: " in front of the trimmed
                ' caption.
                msfgDest.TextMatrix(curr_row, dest_col) = VB.Space(Len(msfgDest.TextMatrix(curr_row, dest_col)) - Len(VB.LTrim(msfgDest.TextMatrix(curr_row, dest_col)))) & "Less: " & Trim(msfgDest.TextMatrix(curr_row, dest_col))
            Else
                msfgDest.TextMatrix(curr_row, dest_col) = Space(8) & msfgDest.TextMatrix(curr_row, dest_col)
            End If
            For j = curr_row + 1 To msfgDest.Rows - 1
                If InStr(1, msfgDest.TextMatrix(j, tbIdxCol), "*N") > 0 Then
                    msfgDest.TextMatrix(j, dest_col) = Space(8) & msfgDest.TextMatrix(j, dest_col)
                End If
            Next
        End If

        total_row = -1
        For j = total_grp_row + 1 To msfgDest.Rows - 1
            If (UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(j, ArgumentColoumn)))) = "POSITIVE") Then
                total_row = j
                Exit For
            End If
        Next


        row = -1
        For j = total_grp_row + 1 To msfgDest.Rows - 1
            If (UCase(getArgColVal("LESS", Trim(msfgDest.TextMatrix(j, ArgumentColoumn)))) = "YES") Then
                row = j
                Exit For
            End If
        Next
        If total_row <> -1 Then
            ' The subtotal holds calcTotalLess over the rows between the group total row and the
            ' subtotal, and is left unformatted.
            msfgDest.TextMatrix(total_row, amtCol) = calcTotalLess(msfgDest, amtCol, total_grp_row + 1, total_row - 1)
        Else
            If row <> -1 Then
                Dim Narr_RowsCount As Integer
                Narr_RowsCount = row - total_grp_row - NarrRowsCount(msfgDest, tbIdxCol, total_grp_row + 1, row - 1)
                ' Threshold without the extra one. AddTotalRow receives the first LESS row both as
                ' the current row and as the insert position.
                If Narr_RowsCount > 2 Then
                    'Adding Total Row For Positive.
                    Call AddTotalRow(msfgDest, row, dest_col, row, "POSITIVE", TargetType, MainIndex)
                    'Finding row number of Total Row
                    Dim k As Integer
                    ' The subtotal's index is looked up again after AddTotalRow, because the
                    ' insertion moves the rows below it.
                    For k = total_grp_row + 1 To msfgDest.Rows - 1
                        If UCase(getArgColVal("SUBTOTAL", Trim(msfgDest.TextMatrix(k, ArgumentColoumn)))) = "POSITIVE" Then
                            total_row = k
                            Exit For
                        End If
                    Next

                    'Net Value of Account.
                    msfgDest.TextMatrix(total_row, amtCol) = calcTotalLess(msfgDest, amtCol, total_grp_row + 1, total_row - 1)
                End If
            End If
        End If

        Exit Function

ErrorHandler:
        Call msglog(Err.Description & Space(10) & "HandleNegativeAccountInBSPL", False, True)
    End Function

End Class
