' Supports the trial balance form's grids: it hides zero-valued rows, finds a row by text, numbers
' a profit and loss adjustment block, totals a ledger's balance across the trial balance and
' closing entry grids, and lays out an adjustment entry grid. Amounts sit in columns 8 and 9, the
' dotted adjustment number in column 11, the nature letter in column 20 and an argument string in
' column 21. Data rows begin at row 8. Each routine logs its errors through modFunction.msglog
' instead of raising them, so the caller carries on with partial results.
Option Strict Off
Option Explicit On


Imports AxwingridCAERPV1.wingridCAERPV1
Imports ADODB
Imports TelvaNix.modTreeView
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Collapses a row to zero height only when its column 21 arguments say HIDEIFZERO is YES, both
    ''' amount columns are blank, and previous-year values are not both visible and filled in
    ''' columns 1 or 2. Every other case restores the shared rowheight, so calling it again after a
    ''' value appears shows the row again.
    ''' </summary>
    Private Sub HideRow(ByRef msfGrid As AxwingridCAERPV1.Axwingrid, ByVal row_num As Integer)
        On Error GoTo errHandler
        Dim sargskey As String
        sargskey = "HIDEIFZERO"

        If UCase(getArgColVal(sargskey, msfGrid.TextMatrix(row_num, 21))) = "YES" Then
            If Trim(msfGrid.TextMatrix(row_num, 8)) = "" And Trim(msfGrid.TextMatrix(row_num, 9)) = "" Then
                If ISPrevYrValuesVisible() = True And (Trim(msfGrid.TextMatrix(row_num, 1)) <> "" Or Trim(msfGrid.TextMatrix(row_num, 2)) <> "") Then
                    msfGrid.RowHeight(row_num) = rowheight
                Else
                    msfGrid.RowHeight(row_num) = 0
                End If
            Else
                msfGrid.RowHeight(row_num) = rowheight
            End If
        Else
            msfGrid.RowHeight(row_num) = rowheight
        End If
        Exit Sub

' On error the row keeps its current height and the message is logged with the routine tag.
errHandler:
        sargskey = Err.Description & Space(10) & "rowhide"
        Call modFunction.msglog(sargskey)
    End Sub
    ''' <summary>
    ''' Scans from start_row to End_row inclusive and compares trimmed text without regard to case,
    ''' so "cash" matches " CASH ". It returns the first matching row, or -1 when nothing matches,
    ''' the range is empty or a row is out of range.
    ''' </summary>
    Private Function SearchGrid_GetRowNum(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef col_num As Integer, ByRef search_str As String, ByRef start_row As Integer, ByRef End_row As Integer) As Integer
        On Error GoTo errHandler
        Dim row_counter As Integer
        Dim ret_val As Integer
        ret_val = -1
        For row_counter = start_row To End_row
            If UCase(Trim(msfgMain.TextMatrix(row_counter, col_num))) = UCase(Trim(search_str)) Then
                SearchGrid_GetRowNum = row_counter
                Exit Function
            End If
        Next
        SearchGrid_GetRowNum = ret_val
        Exit Function
errHandler:
        Dim l_sargsKey As String
        l_sargsKey = Err.Description & Space(10) & "SearchGrid_GetRowNum"
        Call modFunction.msglog(l_sargsKey)
        SearchGrid_GetRowNum = ret_val
    End Function
    ''' <summary>
    ''' Numbers the block whose header is PL_row and whose child rows run from PL_row + 1 to PL_end.
    ''' The header gets a new top-level number of the chosen nature, and each child gets that number
    ''' plus a running suffix.
    ''' </summary>
    Private Sub AdjPLAdd(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef PL_row As Integer, ByRef PL_end As Integer)
        On Error GoTo errHandler
        Dim LastAdjEntryNo As String
        Dim row_counter As Integer
        Dim intLastAdjEntryNo As String
        Dim strAccountNature As String
        Dim dbtotDebit As Double
        Dim dbtotCredit As Double
        Dim NaturewiseAdjNo As String
        Dim strNature_abb As String
        LastAdjEntryNo = ""
        ' Column 9 is summed as debit and column 8 as credit after stripping commas; Val turns
        ' blank cells into 0.
        For row_counter = PL_row + 1 To PL_end
            dbtotDebit = dbtotDebit + Val(val_clear_coma(MsfgTbCurGrid.TextMatrix(row_counter, 9)))
            dbtotCredit = dbtotCredit + Val(val_clear_coma(MsfgTbCurGrid.TextMatrix(row_counter, 8)))
        Next
        ' A tie goes to income, so an empty block or equal totals pick "I" with nature 5.
        If dbtotDebit >= dbtotCredit Then
            strNature_abb = "I"
            strAccountNature = "5"
        Else
            strNature_abb = "E"
            strAccountNature = "6"
        End If
        ' Collects the highest existing top-level number of the same nature, and stops at the
        ' first row whose column 11 fails IsNormalIndex.
        For row_counter = 8 To MsfgTbCurGrid.Rows - 1
            If IsNormalIndex(Trim((MsfgTbCurGrid.TextMatrix(row_counter, 11)))) Then
                If UCase(Trim(MsfgTbCurGrid.TextMatrix(row_counter, 20))) = UCase(strNature_abb) Then
                    ' Counting dots by the length difference keeps only two-part numbers such as
                    ' "5.3". "5.3.1" has two dots and is skipped, and the part after the dot is
                    ' compared with Val.
                    If Len(Trim(MsfgTbCurGrid.TextMatrix(row_counter, 11))) - Len(Replace(Trim(MsfgTbCurGrid.TextMatrix(row_counter, 11)), ".", "")) = 1 Then
                        intLastAdjEntryNo = Mid(Trim(MsfgTbCurGrid.TextMatrix(row_counter, 11)), InStr(1, Trim(MsfgTbCurGrid.TextMatrix(row_counter, 11)), ".") + 1)
                        If Val(intLastAdjEntryNo) > Val(LastAdjEntryNo) Then
                            LastAdjEntryNo = intLastAdjEntryNo
                        End If
                    End If
                End If
            Else
                Exit For
            End If
        Next
        MsfgTbCurGrid.TextMatrix(PL_row, 20) = strNature_abb
        ' If the highest number found is "5.3", the header becomes "5.4". If none is found,
        ' Val("") is 0 and the header becomes "5.1".
        LastAdjEntryNo = CStr(Val(LastAdjEntryNo) + 1)
        MsfgTbCurGrid.TextMatrix(PL_row, 11) = strAccountNature & "." & LastAdjEntryNo
        NaturewiseAdjNo = MsfgTbCurGrid.TextMatrix(PL_row, 11)
        ' Column 26 is filled only while it is visible, with the column 4 name of the parent row
        ' that GetParentRow finds.
        If MsfgTbCurGrid.ColWidth(26) > 0 Then
            LoadParentGrid = 1
            MsfgTbCurGrid.TextMatrix(PL_row, 26) = MsfgTbCurGrid.TextMatrix(GetParentRow(MsfgTbCurGrid, PL_row, 8), 4)
        End If
        ' Children are renumbered from 1 on every call, giving "5.4.1", "5.4.2" and so on, and
        ' find_nature gets the header's nature letter.
        LastAdjEntryNo = ""
        For row_counter = PL_row + 1 To PL_end
            LastAdjEntryNo = CStr(Val(LastAdjEntryNo) + 1)
            MsfgTbCurGrid.TextMatrix(row_counter, 11) = NaturewiseAdjNo & "." & LastAdjEntryNo
            Call find_nature(strNature_abb, row_counter, MsfgTbCurGrid)
            If MsfgTbCurGrid.ColWidth(26) > 0 Then
                LoadParentGrid = 1
                MsfgTbCurGrid.TextMatrix(row_counter, 26) = MsfgTbCurGrid.TextMatrix(GetParentRow(MsfgTbCurGrid, row_counter, 8), 4)
            End If
        Next
        Exit Sub
errHandler:
        Dim l_sargsKey As String
        l_sargsKey = Err.Description & Space(10) & "AdjPLAdd"
        Call modFunction.msglog(l_sargsKey)
    End Sub
    ''' <summary>
    ''' Builds a running balance in LedgerName, a string that is read back through Val: column 9 is
    ''' added and column 8 subtracted. Each cell first passes through frmmain.evalrs via txtdummy,
    ''' so expressions become numbers. FoundFlg is only ever set to True here, and the trial balance
    ''' loop stops once it is True, so callers should pass it in as False.
    ''' </summary>
    Private Function ReturnTotalAmount(ByRef TempLengerName As String, ByRef FoundFlg As Boolean) As Double
        On Error GoTo errHandler
        Dim s As String
        Dim i As Integer
        Dim row_num As Integer
        Dim LedgerName As String
        Dim AdjNo As String
        Dim strEffectiveAmt As String
        LedgerName = ""
        AdjNo = ""
        If TempLengerName = PLApprEntryAccountNameInAdjEntry Then
            FoundFlg = True
            row_num = GetRowWithReservename("Profit & Loss A/c", -1, False)
            If row_num <> -1 Then
                If Trim(MSFgTrialBal.TextMatrix(row_num, 8)) <> "" Then
                    frmmain.txtdummy.Text = MSFgTrialBal.TextMatrix(row_num, 8)
                    frmmain.evalrs(frmmain.txtdummy)
                    LedgerName = Val(LedgerName) - Val(frmmain.txtdummy.Text)
                End If
                If Trim(MSFgTrialBal.TextMatrix(row_num, 9)) <> "" Then
                    frmmain.txtdummy.Text = MSFgTrialBal.TextMatrix(row_num, 9)
                    frmmain.evalrs(frmmain.txtdummy)
                    LedgerName = Val(LedgerName) + Val(frmmain.txtdummy.Text)
                End If

                ' Subtracts the effective adjustment amount of the profit and loss row and of each
                ' following row inside its number. Appending "." means "5.4" matches "5.4" and
                ' "5.4.2" but not "5.41", and the first row outside the number ends the loop.
                s = MSFgTrialBal.TextMatrix(row_num, 11)
                For i = row_num To MSFgTrialBal.Rows - 1
                    If Mid(MSFgTrialBal.TextMatrix(i, 11) & ".", 1, Len(s) + 1) = s & "." Then
                        strEffectiveAmt = GetEffectiveAmt((getArgColVal(ADJENTRYAMT, MSFgTrialBal.TextMatrix(i, 21))))
                        LedgerName = Val(LedgerName) - Val(strEffectiveAmt)
                    Else
                        Exit For
                    End If
                Next
            End If
        Else

            ' When the current closing entry cell has an adjustment number beside it, the " (...)"
            ' suffix is cut from the name, so "Rent (5.2)" becomes "Rent". A name with no "("
            ' gives Mid a negative length, which raises an error and goes to the handler.
            If MsfgClosingEntry.Col = 6 Then
                If Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, 12)) <> "" Then
                    TempLengerName = Mid(TempLengerName, 1, InStrRev(TempLengerName, "(") - 2)
                    AdjNo = Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, 12))
                End If
            Else
                If Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, 11)) <> "" Then
                    TempLengerName = Mid(TempLengerName, 1, InStrRev(TempLengerName, "(") - 2)
                    AdjNo = Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, 11))
                End If
            End If
            For i = 8 To MSFgTrialBal.Rows - 1
                If UCase(Trim(MSFgTrialBal.TextMatrix(i, 4))) = UCase(Trim(TempLengerName)) Then
                    ' With an adjustment number, a row must start its column 11 with that number.
                    ' Without one, rows tagged "#ALTNAME$" in column 21 are skipped.
                    If AdjNo = "" Or InStr(1, Trim(MSFgTrialBal.TextMatrix(i, 11)), AdjNo) = 1 Then
                        If AdjNo <> "" Or InStr(1, Trim(MSFgTrialBal.TextMatrix(i, 21)), "#ALTNAME$", CompareMethod.Text) = 0 Then
                            If Trim(MSFgTrialBal.TextMatrix(i, 8)) <> "" Then
                                frmmain.txtdummy.Text = MSFgTrialBal.TextMatrix(i, 8)
                                frmmain.evalrs(frmmain.txtdummy)
                                LedgerName = Val(LedgerName) - Val(frmmain.txtdummy.Text)
                                FoundFlg = True
                            End If
                            If Trim(MSFgTrialBal.TextMatrix(i, 9)) <> "" Then
                                frmmain.txtdummy.Text = MSFgTrialBal.TextMatrix(i, 9)
                                frmmain.evalrs(frmmain.txtdummy)
                                LedgerName = Val(LedgerName) + Val(frmmain.txtdummy.Text)
                                FoundFlg = True
                            End If
                            strEffectiveAmt = GetEffectiveAmt(getArgColVal(ADJENTRYAMT, MSFgTrialBal.TextMatrix(i, 21)))
                            LedgerName = Val(LedgerName) - Val(strEffectiveAmt)
                        End If
                    End If
                End If
                ' The search ends at the first matching row that has an amount. A match with both
                ' amount cells blank only subtracts its adjustment amount, and the scan goes on.
                If FoundFlg = True Then Exit For
            Next
        End If
        ' In both branches, closing entry rows whose column 6 equals the current cell add their
        ' column 7, and rows whose column 4 equals it subtract their column 5.
        For i = 8 To MsfgClosingEntry.Rows - 1
            If UCase(Trim(MsfgClosingEntry.TextMatrix(i, 6))) = UCase(Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, MsfgClosingEntry.Col))) Then
                If Trim(MsfgClosingEntry.TextMatrix(i, 7)) <> "" Then
                    frmmain.txtdummy.Text = MsfgClosingEntry.TextMatrix(i, 7)
                    frmmain.evalrs(frmmain.txtdummy)
                    LedgerName = Val(LedgerName) + Val(frmmain.txtdummy.Text)
                End If
            End If
            If UCase(Trim(MsfgClosingEntry.TextMatrix(i, 4))) = UCase(Trim(MsfgClosingEntry.TextMatrix(MsfgClosingEntry.Row, MsfgClosingEntry.Col))) Then
                If Trim(MsfgClosingEntry.TextMatrix(i, 5)) <> "" Then
                    frmmain.txtdummy.Text = MsfgClosingEntry.TextMatrix(i, 5)
                    frmmain.evalrs(frmmain.txtdummy)
                    LedgerName = Val(LedgerName) - Val(frmmain.txtdummy.Text)
                End If
            End If
        Next
        ReturnTotalAmount = Val(LedgerName)

        Exit Function

' The result is assigned only on the success path, so an error makes the function return 0.
errHandler:
        Dim l_sargsKey As String
        l_sargsKey = Err.Description & Space(10) & "ReturnTotalAmount"
        Call modFunction.msglog(l_sargsKey)
    End Function
    ''' <summary>
    ''' Forces 13 columns and hides column 8 and rows 1 to 7, leaving row 0 as the single fixed
    ''' header. Each column's alignment is read from the text values stored in row 7, which still
    ''' hold data after those rows are hidden. The fixed area then takes the normal cell colours and
    ''' gridlines.
    ''' </summary>
    Private Sub LoadAdjEntrySetting(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandle
        Dim row_counter As Integer
        msfgMain.Cols = 13
        ProcessHideFormula_NonTB(msfgMain, 2)
        SetAdjustmentEntryColumn(msfgMain)
        msfgMain.ColWidth(8) = 0
        For row_counter = 0 To 7
            msfgMain.RowHeight(row_counter) = 0
        Next
        msfgMain.RowHeight(0) = rowheight
        For row_counter = 0 To msfgMain.Cols - 1
            msfgMain.ColAlignment(row_counter) = Val(msfgMain.TextMatrix(7, row_counter))
        Next
        msfgMain.FixedRows = 1
        msfgMain.BackColorFixed = msfgMain.CtlBackColor
        msfgMain.GridLinesFixed = msfgMain.GridLines
        msfgMain.GridColorFixed = System.Drawing.ColorTranslator.FromOle(&HC0C0C0)
        Exit Sub
ErrHandle:
        Dim l_sargsKey As String
        l_sargsKey = Err.Description & Space(10) & "LoadAdjEntrySetting"
        Call modFunction.msglog(l_sargsKey)
    End Sub
End Class
