' Handles mouse and keyboard events for the adjustment-entry grid of frmTB and reorganises its
' voucher rows. Data rows start at row 8: column 1 holds the voucher number, column 3 the date,
' columns 4 and 6 the ledger names, and column 9 the row type ("E", "N" or "BLANK", where a BLANK
' row ends a voucher's block). The handlers open the cell editor through AdjustEntryGridInputEvent
' and then either call EditAdjustmentEntry at once or set AdjTotalLedger, so that the next
' row/column change calls it instead. The sort, move and renumber routines rewrite whole voucher
' blocks in place, and every routine logs errors through msglog rather than raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.DateTime

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the editor for the current cell. When the list is showing or the text box has lost
    ''' focus, the edit is deferred by setting AdjTotalLedger, which AdjustmentEntryRowColChange
    ''' later picks up.
    ''' </summary>
    Private Sub AdjustmentEntryDblClick(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Err
        AdjustEntryGridInputEvent(msfgMain, txtAdjentry, False)
        If lstAdjentry.Visible = True Or AdjLostFocusFlg = True Then
            AdjTotalLedger = True
        Else
            EditAdjustmentEntry(msfgMain, True)
        End If
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "AdjustmentEntryDblClick", False, True)
    End Sub

    ''' <summary>
    ''' Only acts in columns that have a heading in row 4. F2 and Delete must first pass
    ''' UnlockWithMsg. Any handled key leaves AdjTotalLedger set, so the following row/column change
    ''' calls EditAdjustmentEntry.
    ''' </summary>
    Private Sub AdjustmentEntryKeyDown(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempKeyCode As Integer, ByRef TempShift As Integer)
        On Error GoTo Err
        ' Resets x_cord, which AdjustmentEntryMouseDown sets to a twip position. -1 marks input
        ' that came from the keyboard.
        x_cord = -1
        If Trim(msfgMain.get_TextMatrix(4, msfgMain.Col)) <> "" Then
            If TempKeyCode = System.Windows.Forms.Keys.F2 Or TempKeyCode = System.Windows.Forms.Keys.Delete Then
                If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
            End If
            Select Case TempKeyCode
                Case System.Windows.Forms.Keys.F2
                    AdjustEntryGridInputEvent(msfgMain, txtAdjentry, False)
                Case System.Windows.Forms.Keys.Delete
                    ' Delete on an E row is refused for a ledger cell (column 4 or 6) whose next
                    ' column already has text. On an N row it is allowed only in columns 4 to 7.
                    ' Any other row type ignores it.
                    If msfgMain.get_TextMatrix(msfgMain.Row, 9) = "E" Then
                        If msfgMain.Col = 4 Or msfgMain.Col = 6 Then
                            If msfgMain.get_TextMatrix(msfgMain.Row, msfgMain.Col + 1) <> "" Then
                                MsgWelrezo("365", "", "", "") '<------365 = Cannot Delete Entry As Narration Details Are Entered Against It.
                                msfgMain.Focus()
                                Exit Sub
                            End If
                        End If
                    ElseIf msfgMain.get_TextMatrix(msfgMain.Row, 9) = "N" Then
                        If msfgMain.Col < 4 Or msfgMain.Col > 7 Then Exit Sub
                    Else
                        Exit Sub
                    End If
                    ' Saves the cell's value before the editor is opened in delete mode, so the
                    ' old value is still known after the cell is cleared.
                    oldval = msfgMain.get_TextMatrix(msfgMain.Row, msfgMain.Col)
                    AdjustEntryGridInputEvent(msfgMain, txtAdjentry, True)
                Case System.Windows.Forms.Keys.Enter
                    AdjustEntryNextInputEvent(msfgMain, msfgMain.Row, msfgMain.Col, "")
            End Select
            AdjTotalLedger = True
        End If
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "AdjustmentEntryKeyDown", False, True)
    End Sub

    ''' <summary>
    ''' Turns a typed character into an edit. Return, Escape and codes 3 and 22 fall through the
    ''' first Case and do nothing.
    ''' </summary>
    Private Sub AdjustmentEntryKeyPress(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempKeyAscii As Integer)
        On Error GoTo Err
        x_cord = -1
        Select Case TempKeyAscii
            Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Escape, 3, 22
            Case Else
                If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
                AdjustEntryGridInputEvent(msfgMain, txtAdjentry, False)
                If txtAdjentry.Visible = True Then
                    ' The character that opened the editor is sent again so it lands in the text
                    ' box. The braces make SendKeys-style syntax treat it literally, even for
                    ' characters such as + or %.
                    SendKeysNew("{" & Chr(TempKeyAscii) & "}", False)
                End If
                If lstAdjentry.Visible = True Or AdjLostFocusFlg = True Then
                    AdjTotalLedger = True
                Else
                    EditAdjustmentEntry(msfgMain, True)
                End If
        End Select
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "AdjustmentEntryKeyPress", False, True)
    End Sub

    ''' <summary>
    ''' AdjMouseDown stays True while this handler runs, and x_cord records the click in twips
    ''' relative to the form (mouse X plus the grid's Left).
    ''' </summary>
    Private Sub AdjustmentEntryMouseDown(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempButton As Integer, ByRef TempShift As Integer, ByRef TempX As Single, ByRef TempY As Single)
        On Error GoTo Err
        AdjMouseDown = True
        ' The clicked cell is read first and restored after the leave handler and makeinvisible
        ' run, so the clicked cell ends up selected whatever those calls do to Row and Col.
        Dim r As String = msfgMain.MouseRow
        Dim C As String = msfgMain.MouseCol
        If AdjListTextEvent = True Then AdjListTextEvent = False
        If AdjLostFocusFlg = True Then txtAdjentry_Leave(txtAdjentry, New System.EventArgs())
        AdjTotalLedger = False
        x_cord = (VB6.PixelsToTwipsX(TempX)) + (VB6.PixelsToTwipsX(msfgMain.Left))
        makeinvisible()
        msfgMain.Row = r
        msfgMain.Col = C
        If TempButton = VB6.MouseButtonConstants.RightButton Then
            If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub

            ' The popup menu only appears for data rows, from row 8 up to but not including the
            ' last grid row.
            If Not msfgMain.MouseRow < 8 Then
                If msfgMain.MouseRow < msfgMain.Rows - 1 Then
                    msfgMain.Row = msfgMain.MouseRow
                    msfgMain.Col = msfgMain.MouseCol
                    ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnuadjEntry, False)
                End If
            End If
        End If
        AdjMouseDown = False
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "AdjustmentEntryMouseDown", False, True)
    End Sub

    ''' <summary>
    ''' Runs on every selection change. It shows the running balance of the ledger in the selected
    ''' cell, performs any deferred edit, and moves the selection off BLANK rows in the direction of
    ''' travel.
    ''' </summary>
    Private Sub AdjustmentEntryRowColChange(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        Dim flag As Boolean
        On Error GoTo Err
        Dim tAmount As Double
        Dim LastCol As Integer
        Dim lastrow As Integer = prevrow
        LastCol = prevcol
        If msfgMain.get_TextMatrix(msfgMain.Row, 9) = "E" Then
            If msfgMain.Col = 4 Or msfgMain.Col = 6 Then
                lblAmountCr.Text = ""
                lblAmountDr.Text = ""
                If Trim(msfgMain.get_TextMatrix(msfgMain.Row, msfgMain.Col)) <> "" Then
                    ' ReturnTotalAmount sets flag through ByRef. The labels are filled only when
                    ' it reports success.
                    tAmount = ReturnTotalAmount(msfgMain.get_TextMatrix(msfgMain.Row, msfgMain.Col), flag)
                    If flag = True Then
                        ' Label text treats & as a mnemonic prefix, so the name has each & doubled
                        ' to display literally.
                        lblAmountDr.Text = VB.Replace(msfgMain.get_TextMatrix(msfgMain.Row, msfgMain.Col), "&", "&&")
                        If Val(CStr(tAmount)) > 0 Then
                            ' The sign picks the side. For example, a tAmount of -250 is negated
                            ' and shown as 250 followed by Dr, a positive amount gets Cr, and zero
                            ' gets no suffix.
                            lblAmountCr.Text = "Cur Bal:" & CheckForDecimal(tAmount, False, "") & " Cr "
                        ElseIf Val(CStr(tAmount)) < 0 Then
                            tAmount = -tAmount
                            lblAmountCr.Text = "Cur Bal: " & CheckForDecimal(tAmount, False, "") & " Dr "
                        Else
                            lblAmountCr.Text = "Cur Bal: " & CheckForDecimal(tAmount, False, "")
                        End If
                    End If
                End If
            End If
        End If
        If AdjTotalLedger = True And AdjLostFocusFlg = False Then
            AdjTotalLedger = False
            EditAdjustmentEntry(msfgMain, True)
        End If
        ' Re-entrancy guard. Setting msfgMain.Row below raises this event again, and the nested
        ' call returns after the balance and edit steps without scanning or updating prevrow.
        If AdjExitRowColChange = True Then Exit Sub
        AdjExitRowColChange = True
        If msfgMain.get_TextMatrix(msfgMain.Row, 9) = "BLANK" Then
            ' Moving down, the scan goes forward to the first row that is visible (height not
            ' zero) and not BLANK. For example, with prevrow 10, a click on BLANK row 11, row 12
            ' hidden and row 13 an E row, the selection lands on 13.
            If lastrow < msfgMain.Row Then
                lastrow = msfgMain.Row + 1
                Do While lastrow < msfgMain.Rows
                    If msfgMain.get_RowHeight(lastrow) <> 0 Then
                        If msfgMain.get_TextMatrix(lastrow, 9) <> "BLANK" Then Exit Do
                    End If
                    lastrow = lastrow + 1
                Loop
            ElseIf lastrow > msfgMain.Row Then
                lastrow = msfgMain.Row - 1
                ' Moving up, the scan stops at row 8 without testing it, so row 8 is the lowest
                ' row the selection can reach.
                Do While lastrow > 8
                    If msfgMain.get_RowHeight(lastrow) <> 0 Then
                        If msfgMain.get_TextMatrix(lastrow, 9) <> "BLANK" Then Exit Do
                    End If
                    lastrow = lastrow - 1
                Loop
            End If
            If lastrow < msfgMain.Rows Then
                msfgMain.Row = lastrow
            Else
                lastrow = lastrow - 1
                Do While lastrow > 8
                    If msfgMain.get_RowHeight(lastrow) <> 0 Then
                        If msfgMain.get_TextMatrix(lastrow, 9) <> "BLANK" Then Exit Do
                    End If
                    lastrow = lastrow - 1
                Loop
                If lastrow < msfgMain.Rows Then
                    msfgMain.Row = lastrow
                End If
            End If
        End If
        AdjExitRowColChange = False
        ' These values record where this change ended, so the next call can tell whether the
        ' selection moved up or down.
        prevrow = msfgMain.Row
        prevcol = msfgMain.Col
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "AdjustmentEntryRowColChange", False, True)
    End Sub

    ''' <summary>
    ''' Reorders voucher blocks by date, and by voucher number within a date. It collects one date
    ''' per dated row (skipping TOTAL), sorts them, gathers each date's voucher numbers into Arr2
    ''' and sorts that slice, then moves blocks to row 8 from the last entry of Arr2 backwards.
    ''' </summary>
    Private Sub SortVoucherDateAdjustEntry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Err
        Dim Row As Integer
        Dim col As Integer
        Dim ArrIndex As Integer
        Dim tempvalue As String
        Dim tempDate As String = ""
        Dim arr() As String = Nothing
        ReDim Preserve arr(ArrIndex)
        For Row = 8 To msfgMain.Rows - 1
            If Trim(msfgMain.get_TextMatrix(Row, 3)) <> "" And UCase(Trim(msfgMain.get_TextMatrix(Row, 3))) <> "TOTAL" Then
                ReDim Preserve arr(ArrIndex)
                arr(ArrIndex) = msfgMain.get_TextMatrix(Row, 3)
                ArrIndex = ArrIndex + 1
            End If
        Next
        ' With fewer than two dates the grid order is kept.
        If ArrIndex >= 2 Then
            QuickSort(arr, 0, ArrIndex - 1, "DATE")
        End If
        ArrIndex = 0
        Dim Arr2() As String
        For col = 0 To UBound(arr)
            For Row = 8 To msfgMain.Rows - 1
                If Trim(msfgMain.get_TextMatrix(Row, 3)) <> "" Then
                    If msfgMain.get_TextMatrix(Row, 3) = arr(col) Then
                        ' Sorted duplicate dates sit next to each other in arr, and tempDate makes
                        ' each date gather its rows only once.
                        If tempDate <> arr(col) Then
                            ReDim Preserve Arr2(ArrIndex)
                            Arr2(ArrIndex) = Val(msfgMain.get_TextMatrix(Row, 1))
                            ArrIndex = ArrIndex + 1
                        End If
                    End If
                End If
            Next
            tempDate = arr(col)
            ' col counts the rows with an earlier date, because arr holds one entry per row. So
            ' Arr2(col) to Arr2(ArrIndex-1) are exactly this date's voucher numbers, and only that
            ' slice is sorted.
            If (ArrIndex - col) >= 2 Then
                QuickSort(Arr2, col, ArrIndex - 1, "")
            End If
        Next
        tempvalue = ""
        ' Each block is moved to row 8 in turn, starting from the last entry, so Arr2(0) ends up
        ' on top. For example, Arr2 = {5,7,2} moves 2, then 7, then 5, leaving the order 5, 7, 2.
        ' tempvalue stops the same number from being moved twice in a row.
        For ArrIndex = UBound(Arr2) To 0 Step -1
            For Row = 8 To msfgMain.Rows - 1
                If Arr2(ArrIndex) = Val(msfgMain.get_TextMatrix(Row, 1)) Then
                    If Val(msfgMain.get_TextMatrix(Row, 1)) <> Val(tempvalue) Then
                        tempvalue = Val(msfgMain.get_TextMatrix(Row, 1))
                        MoveAdjustEntryVoucherNo(msfgMain, Row, 8)
                        Exit For
                    End If
                End If
            Next
        Next
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "SortVoucherDateAdjustEntry", False, True)
    End Sub

    ''' <summary>
    ''' Moves the block of rows for FromRow's voucher so that it starts where ToRow's block starts.
    ''' First, both rows are walked up to the first row of their block.
    ''' </summary>
    Private Sub MoveAdjustEntryVoucherNo(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef FromRow As Integer, ByRef ToRow As Integer)
        On Error GoTo Err
        Dim NewRow As Integer
        Dim ReturnValue As Boolean
        Dim flag As Boolean
        Dim FromVoucherNo As Integer = Val(msfgMain.get_TextMatrix(FromRow, 1))
        Dim ToVoucherNo As Integer = Val(msfgMain.get_TextMatrix(ToRow, 1))
        Dim NewToRow As Integer
        Dim NewFromRow As Integer
        Dim cols As Integer
        If FromVoucherNo <= 0 Then Exit Sub
        If FromVoucherNo = ToVoucherNo Then Exit Sub
        NewToRow = ToRow
        For NewRow = ToRow To 8 Step -1
            If ToVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(NewRow, 1)) Then
                NewToRow = NewRow
            Else
                Exit For
            End If
        Next
        NewFromRow = FromRow
        For NewRow = FromRow To 8 Step -1
            If FromVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(NewRow, 1)) Then
                NewFromRow = NewRow
            Else
                Exit For
            End If
        Next
        If FromVoucherNo = ToVoucherNo Then Exit Sub
        NewRow = NewFromRow
        ' Each source row is copied into a newly created row at NewToRow and then removed. NewRow
        ' is left unchanged so that it examines the next source row, which has shifted into its
        ' place.
        Do While NewRow < msfgMain.Rows
            If FromVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(NewRow, 1)) Then
                If msfgMain.get_TextMatrix(NewRow, 9) = "E" Then
                    CreateNewAdjustEntryRow(msfgMain, NewToRow, "E", FromVoucherNo)
                    ReturnValue = True
                ElseIf msfgMain.get_TextMatrix(NewRow, 9) = "N" Then
                    CreateNewAdjustEntryRow(msfgMain, NewToRow, "N", FromVoucherNo)
                    ReturnValue = True
                ElseIf msfgMain.get_TextMatrix(NewRow, 9) = "BLANK" Then
                    CreateNewAdjustEntryRow(msfgMain, NewToRow, "BLANK", FromVoucherNo)
                    ReturnValue = True
                    flag = True
                Else
                    ' A row of any other type is only removed. When the target lies below, that
                    ' removal shifts the target up by one.
                    If FromRow < ToRow Then
                        NewToRow = NewToRow - 1
                    End If
                End If
                If ReturnValue = True Then
                    ReturnValue = False
                    ' Moving up, the inserted row sits above the source and pushes it down one, so
                    ' the copy reads NewRow+1, and NewToRow advances to keep the block in order.
                    ' Moving down, removing the source above the target shifts the filled row up,
                    ' so the next insert at the same NewToRow follows it.
                    If FromRow > ToRow Then
                        NewRow = NewRow + 1
                        For cols = 0 To msfgMain.Cols - 1
                            msfgMain.set_TextMatrix(NewToRow, cols, msfgMain.get_TextMatrix(NewRow, cols))
                        Next
                        NewToRow = NewToRow + 1
                    ElseIf FromRow < ToRow Then
                        For cols = 0 To msfgMain.Cols - 1
                            msfgMain.set_TextMatrix(NewToRow, cols, msfgMain.get_TextMatrix(NewRow, cols))
                        Next
                    End If
                End If
                msfgMain.RemoveItem(NewRow)
                NewRow = NewRow - 1
                ' A BLANK row ends the block, so the move stops once it has been copied. For
                ' example, an E row at 12 and a BLANK row at 13 moved to row 8 become rows 8 and
                ' 9.
                If flag = True Then Exit Sub
            Else
                Exit Sub
            End If
            NewRow = NewRow + 1
        Loop
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "MoveAdjustEntryVoucherNo", False, True)
    End Sub

    ''' <summary>
    ''' Renumbers a voucher block from FromVNo to ToVNo. On return, the ByRef TempRow holds the
    ''' block's last row.
    ''' </summary>
    Private Sub ChangeVoucherNo(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempRow As Integer, ByRef FromVNo As Integer, ByRef ToVNo As Integer)
        On Error GoTo Err
        Dim j As Integer
        Dim tmpStr As String
        If FromVNo = ToVNo Then Exit Sub
        ' The upward walk finds the block start and stops at a BLANK row that has the same number,
        ' because that row closes an earlier block.
        For j = TempRow To 8 Step -1
            If FromVNo <> Val(msfgMain.get_TextMatrix(j, 1)) Then
                Exit For
            End If
            If msfgMain.get_TextMatrix(j, 9) = "BLANK" Then Exit For
            TempRow = j
        Next
        For j = TempRow To msfgMain.Rows - 1
            If FromVNo <> Val(msfgMain.get_TextMatrix(j, 1)) Then Exit For
            TempRow = j
            msfgMain.set_TextMatrix(j, 1, ToVNo)
            If msfgMain.get_TextMatrix(j, 2) <> "" Then
                msfgMain.set_TextMatrix(j, 2, ToVNo)
            End If
            tmpStr = msfgMain.get_TextMatrix(j, 8)
            ' Only the part of column 8 before the first "." is replaced. For example, "4.2"
            ' renumbered to 9 becomes "9.2".
            If Trim(tmpStr) <> "" Then msfgMain.set_TextMatrix(j, 8, ToVNo & Mid(tmpStr, InStr(1, tmpStr, ".")))

        Next
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "ChangeVoucherNo", False, True)
    End Sub

    ''' <summary>
    ''' Returns True if FindVochNo appears in column 1 of any data row. It searches down from
    ''' TempRow and then up to row 8, so the whole range from row 8 to the last row is covered. It
    ''' returns False when there is no match or when an error is logged.
    ''' </summary>
    Private Function CheckForSameVoucherNo(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempRow As Integer, ByRef FindVochNo As Integer) As Boolean
        On Error GoTo Err
        Dim j As Integer
        Dim initialvalue As Integer
        initialvalue = Val(msfgMain.get_TextMatrix(TempRow, 1))
        If initialvalue = FindVochNo Then
            CheckForSameVoucherNo = True
            Exit Function
        End If
        For j = TempRow To msfgMain.Rows - 1
            If FindVochNo = Val(msfgMain.get_TextMatrix(j, 1)) Then
                CheckForSameVoucherNo = True
                Exit For
            End If
        Next
        For j = TempRow To 8 Step -1
            If FindVochNo = Val(msfgMain.get_TextMatrix(j, 1)) Then
                CheckForSameVoucherNo = True
                Exit For
            End If
        Next
        Exit Function
Err:
        msglog(Err.Description & Space(10) & "CheckForSameVoucherNo", False, True)
    End Function

    ''' <summary>
    ''' Rebuilds MsfgLedgerNotFound from scratch, starting with zero rows and five columns. It also
    ''' clears AdjTotalLedger, so no deferred edit fires while the ledger cells are checked.
    ''' </summary>
    Private Sub LedgerNotFoundAdjustEntry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Err
        Dim V As Integer
        AdjTotalLedger = False
        MsfgLedgerNotFound.Rows = 0
        MsfgLedgerNotFound.Cols = 5
        For V = 8 To msfgMain.Rows - 1
            If msfgMain.get_TextMatrix(V, 9) = "E" Then
                If Trim(msfgMain.get_TextMatrix(V, 4)) <> "" Then
                    ' Entries against the account named in PLApprEntryAccountNameInAdjEntry are
                    ' never reported. The comparison ignores case.
                    If UCase(Trim(msfgMain.get_TextMatrix(V, 4))) <> UCase(PLApprEntryAccountNameInAdjEntry) Then
                        If CheckForSameString(msfgMain.get_TextMatrix(V, 4), 4, "N", 0, msfgMain.get_TextMatrix(V, 11)) = -1 Then
                            ' A ledger name that CheckForSameString does not find (it returns -1)
                            ' is listed once. CheckForLedgerName checks the name together with its
                            ' column-8 text against columns 0 and 2 of the list before a row is
                            ' added, and the grid cell is marked red.
                            If CheckForLedgerName(MsfgLedgerNotFound, msfgMain.get_TextMatrix(V, 4) & "," & msfgMain.get_TextMatrix(V, 8), 0 & "," & 2, 0) = False Then
                                MsfgLedgerNotFound.Rows = MsfgLedgerNotFound.Rows + 1
                                MsfgLedgerNotFound.set_TextMatrix(MsfgLedgerNotFound.Rows - 1, 0, msfgMain.get_TextMatrix(V, 4))
                                MsfgLedgerNotFound.set_TextMatrix(MsfgLedgerNotFound.Rows - 1, 2, msfgMain.get_TextMatrix(V, 10))
                                AdjustEntryAppearnce(msfgMain, V, False, "RED|" & 4)
                            End If
                        End If
                    End If
                End If
                If Trim(msfgMain.get_TextMatrix(V, 6)) <> "" Then
                    If UCase(Trim(msfgMain.get_TextMatrix(V, 6))) <> UCase(PLApprEntryAccountNameInAdjEntry) Then
                        ' The same check as for column 4, applied to the ledger in column 6, using
                        ' column 12 in place of column 11.
                        If CheckForSameString(msfgMain.get_TextMatrix(V, 6), 4, "N", 0, msfgMain.get_TextMatrix(V, 12)) = -1 Then
                            If CheckForLedgerName(MsfgLedgerNotFound, msfgMain.get_TextMatrix(V, 6) & "," & msfgMain.get_TextMatrix(V, 8), 0 & "," & 2, 0) = False Then
                                MsfgLedgerNotFound.Rows = MsfgLedgerNotFound.Rows + 1
                                MsfgLedgerNotFound.set_TextMatrix(MsfgLedgerNotFound.Rows - 1, 0, msfgMain.get_TextMatrix(V, 6))
                                MsfgLedgerNotFound.set_TextMatrix(MsfgLedgerNotFound.Rows - 1, 2, msfgMain.get_TextMatrix(V, 10))
                                AdjustEntryAppearnce(msfgMain, V, False, "RED|" & 6)
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "LedgerNotFoundAdjustEntry", False, True)
    End Sub

#Region "ADJUSTMENT VAR AND NEW"
#End Region

End Class
