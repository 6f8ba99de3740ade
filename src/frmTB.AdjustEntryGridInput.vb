' Drives keyboard entry in the trial-balance adjustment-entry grid. For the current cell it
' decides whether to open the input text box, clears cells on delete, moves to the next cell,
' fills the ledger pick list and keeps a blank entry line in each voucher. Header rows 3 and 4 of
' the grid hold per-column flag tokens separated by "#", and column 9 of each data row marks it
' "E" for an entry line or "N" for a narration line. AdjustEntryGridInputEvent stores the current
' cell in the form-level oldrow and oldcol, and LoadTrialBalList later reads oldrow to find the
' voucher whose ledgers it leaves out. Each method traps errors and passes the description and a
' label to msglog instead of raising.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes an edit or delete on the current cell by the column flags in header rows 3 and 4 and
    ''' the row type in column 9. A column with nothing in row 4 is not editable, and the call then
    ''' does nothing.
    ''' </summary>
    Private Sub AdjustEntryGridInputEvent(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox, ByRef DeleteFlg As Boolean)
        On Error GoTo ERR1
        Dim IsFirstElement As Boolean
        oldrow = msfgMain.Row
        oldcol = msfgMain.Col
        If Not msfgMain.get_TextMatrix(4, oldcol) = "" Then
            If msfgMain.get_TextMatrix(oldrow, 9) = "E" Then
                ' Wrapping both sides in "#" makes the test match whole tokens only. A row-4 value
                ' of "F#N" becomes "#F#N#", which contains both "#F#" and "#N#", while "FN" would
                ' match neither. "F" columns are editable only on the voucher's first row, as
                ' judged by IsThisFirstRowElement for the voucher in column 1.
                If InStr(1, "#" & msfgMain.get_TextMatrix(4, oldcol) & "#", "#F#") > 0 Then
                    IsFirstElement = IsThisFirstRowElement(msfgMain, oldrow, msfgMain.get_TextMatrix(oldrow, 1), 0)
                Else
                    IsFirstElement = True
                End If
                If IsFirstElement Then
                    ' "L" columns are list-driven. On delete, the cell and its companion column
                    ' (11 for column 4, 12 for any other) are blanked. The text box is then placed
                    ' and its TextChanged handler is fired by hand with AdjListTextEvent set, so
                    ' the pick list refreshes at once.
                    If InStr(1, "#" & msfgMain.get_TextMatrix(3, oldcol) & "#", "#L#") > 0 Then
                        If DeleteFlg Then
                            msfgMain.set_TextMatrix(oldrow, oldcol, "")
                        End If
                        If DeleteFlg Then
                            If oldcol = 4 Then
                                msfgMain.set_TextMatrix(oldrow, 11, "")
                            Else
                                msfgMain.set_TextMatrix(oldrow, 12, "")
                            End If
                        End If
                        AdjListTextEvent = True
                        AdjustEntryPlaceTextBox(msfgMain, txtinput, AdjLostFocusFlg, DeleteFlg)
                        txtAdjentry_TextChanged(Me.txtAdjentry, New System.EventArgs())
                    Else
                        If InStr(1, "#" & msfgMain.get_TextMatrix(4, oldcol) & "#", "#N#") > 0 Then
                            ' Columns 5 and 7 may only be filled once the column to their left
                            ' holds a value. For example, editing column 7 while column 6 is blank
                            ' shows the message with title argument "364" and moves the cursor
                            ' back to column 6. After a successful placement, MsfgClosingEntry's
                            ' Tag becomes "prompt".
                            If oldcol = 7 Or oldcol = 5 Then
                                If Not msfgMain.get_TextMatrix(oldrow, oldcol - 1) = "" Then
                                    AdjustEntryPlaceTextBox(msfgMain, txtinput, AdjLostFocusFlg, DeleteFlg)
                                    Me.MsfgClosingEntry.Tag = "prompt"

                                Else
                                    Dim MsgTitle As String = ""
                                    Dim MsgDesc1 As String = ""
                                    Dim MsgDesc2 As String = ""
                                    Dim MsgReason As String = ""
                                    MsgTitle = "364"
                                    MsgWelrezo(MsgTitle, MsgDesc1, MsgDesc2, MsgReason)
                                    msfgMain.Col = oldcol - 1
                                    msfgMain.Focus()
                                End If
                            Else
                                AdjustEntryPlaceTextBox(msfgMain, txtinput, AdjLostFocusFlg, DeleteFlg)
                            End If
                        Else
                            ' "D" columns open the text box with no further checks. A column with
                            ' none of the L, N or D flags does nothing here.
                            If InStr(1, "#" & msfgMain.get_TextMatrix(4, oldcol) & "#", "#D#") > 0 Then
                                AdjustEntryPlaceTextBox(msfgMain, txtinput, AdjLostFocusFlg, DeleteFlg)
                            End If

                        End If
                    End If
                End If
            ElseIf msfgMain.get_TextMatrix(oldrow, 9) = "N" Then
                ' On a narration row, columns 4 to 7 act as one field, so the cursor snaps to
                ' column 4. If the content is the placeholder "Narration " (with a trailing space)
                ' or blank, all four cells are cleared before editing starts.
                If oldcol >= 4 And oldcol <= 7 Then
                    oldcol = 4
                    msfgMain.Col = oldcol
                    If msfgMain.get_TextMatrix(oldrow, oldcol) = "Narration " Or Trim(msfgMain.get_TextMatrix(oldrow, oldcol)) = "" Then
                        msfgMain.set_TextMatrix(oldrow, 4, "")
                        msfgMain.set_TextMatrix(oldrow, 5, "")
                        msfgMain.set_TextMatrix(oldrow, 6, "")
                        msfgMain.set_TextMatrix(oldrow, 7, "")
                    End If
                    AdjustEntryPlaceTextBox(msfgMain, txtinput, AdjLostFocusFlg, DeleteFlg)
                End If
            End If
        End If

        Exit Sub
ERR1:
        Dim ErrDesc As String
        ErrDesc = Err.Description & Space(10) & "AdjustEntryGridInputEvent"
        Call msglog(ErrDesc, False, True)

    End Sub


    ''' <summary>
    ''' Fills the pick list with ledger names from MSFgTrialBal not yet used in the current voucher,
    ''' optionally filtered by the typed prefix tempStr. It tags each item through ItemData, then
    ''' places and sizes lstAdjentry under the current grid cell.
    ''' </summary>
    Private Sub LoadTrialBalList(ByRef lstview As WinListBox, ByRef TempType As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByVal tempStr As String = "")
        On Error GoTo ERR1
        Dim TempIndex() As String
        Dim i As Integer
        Dim AddedFlg As Byte
        Dim MatchFlg, ANLFlg, blnTBveritcal As Boolean
        Dim lastLedgername As String
        Dim len1 As Integer
        Dim tempColVal As String
        Dim AryBoundCount As Integer

        lastLedgername = ""

        ' Copying the grid cell's font into PicTB lets txtsettings measure name widths in the font
        ' that will be drawn. len1 then ends up as the widest candidate name.
        PicTB.Font = VB6.FontChangeBold(PicTB.Font, msfgMain.CellFontBold)
        PicTB.Font = VB6.FontChangeItalic(PicTB.Font, msfgMain.CellFontItalic)
        PicTB.Font = VB6.FontChangeSize(PicTB.Font, msfgMain.CellFontSize)
        PicTB.Font = VB6.FontChangeName(PicTB.Font, msfgMain.CellFontName)


        lstview.Items.Clear()
        lstview.ResetText()

        lstAdjentry.Visible = False
        ' TempIndex receives the names LedgerAlreadyFound reports for the voucher in column 1 of
        ' oldrow. Any trial-balance row matching one of them is left out.
        Call LedgerAlreadyFound(msfgMain.get_TextMatrix(oldrow, 1), TempIndex, msfgMain, "")
        ' Scanning starts at row 8. Rows flagged BLNKGRPLDGR=YES in their column-21 arguments, or
        ' whose column-11 index fails IsNormalIndex, are skipped.
        For i = 8 To MSFgTrialBal.Rows - 1
            AddedFlg = 0
            MatchFlg = False

            If Not getArgColVal("BLNKGRPLDGR", MSFgTrialBal.get_TextMatrix(i, 21)) = "YES" And IsNormalIndex(Trim(MSFgTrialBal.get_TextMatrix(i, 11))) Then
                If MSFgTrialBal.get_TextMatrix(i, 18) = "N" Then
                    For AryBoundCount = 0 To UBound(TempIndex)
                        ' When column 21 carries an ALTNAME argument, that name is compared
                        ' instead of column 4, trimmed and case-insensitively.
                        If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                            If UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(i, 21))))) = UCase(Trim(TempIndex(AryBoundCount))) Then
                                MatchFlg = True
                            End If
                        Else
                            If UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 4))) = UCase(Trim(TempIndex(AryBoundCount))) Then
                                MatchFlg = True
                            End If
                        End If
                    Next

                    ' The first profit-and-loss row reached stands for the whole P&L block. It
                    ' adds the single PLApprEntryAccountNameInAdjEntry item and remembers its
                    ' column-11 index. Later rows whose index starts with that text count as
                    ' matched, so with a remembered index of "05" a row indexed "0503" is hidden.
                    If Not ANLFlg Then
                        If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(i, 11), i, False) Then
                            ANLFlg = True

                            If IsTBvertical() Then
                                blnTBveritcal = True
                            End If


                            If Trim(tempStr) <> "" Then

                                ' The filter is a case-insensitive prefix test, so tempStr "ca"
                                ' keeps "Cash" but drops "Bank".
                                If UCase(Mid(GetResNamePLApp(), 1, Len(tempStr))) = UCase(tempStr) Then
                                    lstview.Items.Add(PLApprEntryAccountNameInAdjEntry)
                                    AddedFlg = 1
                                End If

                            Else

                                lstview.Items.Add(PLApprEntryAccountNameInAdjEntry)
                                AddedFlg = 1

                            End If
                            lastLedgername = Trim(MSFgTrialBal.get_TextMatrix(i, 11))

                        End If
                    End If

                    If ANLFlg And Not lastLedgername = "" Then

                        If Strings.Left(Trim(MSFgTrialBal.get_TextMatrix(i, 11)), Len(lastLedgername)) = lastLedgername Then
                            MatchFlg = True
                        End If
                    End If
                    If Not MatchFlg Then
                        ' len1 tracks the widest unmatched name, measured whether or not it passes
                        ' the prefix filter.
                        If len1 < txtsettings(MSFgTrialBal.get_TextMatrix(i, 4), PicTB, False, True) Then
                            len1 = txtsettings(MSFgTrialBal.get_TextMatrix(i, 4), PicTB, False, True)
                        End If

                        ' AddedFlg 2 marks an item added under its ALTNAME, so the stock tagging
                        ' below runs for it. Plain names use 1.
                        If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                            tempColVal = getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(i, 21)))
                            If Trim(tempStr) <> "" Then
                                If UCase(Mid(Trim(tempColVal), 1, Len(tempStr))) = UCase(tempStr) Then
                                    lstview.Items.Add(tempColVal)
                                    AddedFlg = 2
                                End If
                            Else
                                lstview.Items.Add(tempColVal)
                                AddedFlg = 2
                            End If
                        Else
                            If Trim(tempStr) <> "" Then
                                If UCase(Mid(Trim(MSFgTrialBal.get_TextMatrix(i, 4)), 1, Len(tempStr))) = UCase(tempStr) Then
                                    lstview.Items.Add(MSFgTrialBal.get_TextMatrix(i, 4))
                                    AddedFlg = 1
                                End If
                            Else
                                lstview.Items.Add(MSFgTrialBal.get_TextMatrix(i, 4))
                                AddedFlg = 1
                            End If
                        End If
                    End If
                Else

                    ' Rows with column 18 "Y" are considered only until the P&L block is found, or
                    ' throughout in vertical layout. In vertical layout the P&L item is never
                    ' added here, but ANLFlg and lastLedgername are still set.
                    If MSFgTrialBal.get_TextMatrix(i, 18) = "Y" Then

                        If (Not ANLFlg) Or (blnTBveritcal) Then
                            If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(i, 11), i, False) Then
                                For AryBoundCount = 0 To UBound(TempIndex)
                                    If UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 4))) = UCase(Trim(TempIndex(AryBoundCount))) Then
                                        MatchFlg = True
                                    End If
                                Next
                                If Not MatchFlg Then
                                    If Trim(tempStr) <> "" Then
                                        If UCase(Mid(GetResNamePLApp(), 1, Len(tempStr))) = UCase(tempStr) Then
                                            If Not blnTBveritcal Then
                                                lstview.Items.Add(PLApprEntryAccountNameInAdjEntry)
                                                AddedFlg = 1
                                            End If
                                        End If
                                    Else

                                        If Not blnTBveritcal Then
                                            lstview.Items.Add(PLApprEntryAccountNameInAdjEntry)
                                            AddedFlg = 1
                                        End If
                                    End If

                                End If
                                ANLFlg = True
                                lastLedgername = Trim(MSFgTrialBal.get_TextMatrix(i, 11))

                            End If
                        End If
                    End If
                End If
            End If
            ' ItemData records the kind of item just added. Ordinary ledgers and the P&L entry get
            ' 0. ALTNAME items whose column-21 text contains one of the stock resource names get 1
            ' to 5. The tests run in a fixed order and the first hit wins, so text containing both
            ' the manufacturing opening-stock name and the plain opening-stock name gets 4.
            If AddedFlg > 0 Then
                If AddedFlg = 2 Then
                    If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), sOpStkManuACresName, CompareMethod.Text) > 0 Then
                        VB6.SetItemData(lstview, lstview.Items.Count - 1, 4)
                    ElseIf InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), sClStkManuACResName, CompareMethod.Text) > 0 Then
                        VB6.SetItemData(lstview, lstview.Items.Count - 1, 5)
                    ElseIf InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), sOpStkresName, CompareMethod.Text) > 0 Then
                        VB6.SetItemData(lstview, lstview.Items.Count - 1, 1)
                    ElseIf InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), sClStkResName, CompareMethod.Text) > 0 Then
                        VB6.SetItemData(lstview, lstview.Items.Count - 1, 2)
                    ElseIf InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 21)), sStkResName, CompareMethod.Text) > 0 Then
                        VB6.SetItemData(lstview, lstview.Items.Count - 1, 3)
                    End If
                Else
                    VB6.SetItemData(lstview, lstview.Items.Count - 1, 0)
                End If
            End If
        Next
        ' If no P&L row appeared in the loop, the P&L entry is still appended. The exceptions are
        ' when the typed prefix does not match GetResNamePLApp or the voucher already uses that
        ' name.
        If Not ANLFlg Then
            If Trim(tempStr) <> "" Then
                If UCase(Mid(GetResNamePLApp(), 1, Len(tempStr))) <> UCase(tempStr) Then
                    ANLFlg = True
                End If
            End If
            For AryBoundCount = 0 To UBound(TempIndex)
                If UCase(Trim(TempIndex(AryBoundCount))) = UCase(GetResNamePLApp()) Then
                    ANLFlg = True
                End If
            Next

            If Not ANLFlg Then
                lstview.Items.Add(PLApprEntryAccountNameInAdjEntry)
                VB6.SetItemData(lstview, lstview.Items.Count - 1, 0)
            End If
        End If
        ' The list's top-left is placed at the current cell's bottom-left. It is computed in
        ' twips, because the grid's pixel position is converted to twips before CellTop, CellLeft
        ' and CellHeight are added, and then converted back to pixels.
        If lstAdjentry.Items.Count > 0 Then

            lstAdjentry.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfgMain.Top) + msfgMain.CellTop + msfgMain.CellHeight)
            lstAdjentry.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)

            ' Width is the larger of len1 and the cell width.
            If len1 > msfgMain.CellWidth Then
                lstAdjentry.Width = VB6.TwipsToPixelsX(len1)
            Else
                lstAdjentry.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth)
            End If
            ' Height steps by item count. One item gets 700 twips; 2 to 8 items get 300 twips each
            ' (5 items give 1500); 9 to 14 get 270 each; 15 or more are capped at 4000 twips.
            If lstAdjentry.Items.Count < 2 Then
                lstAdjentry.Height = VB6.TwipsToPixelsY(700)
            Else
                If lstAdjentry.Items.Count < 9 Then
                    lstAdjentry.Height = lstAdjentry.Items.Count * VB6.TwipsToPixelsY(300)
                Else
                    If lstAdjentry.Items.Count < 15 Then
                        lstAdjentry.Height = lstAdjentry.Items.Count * VB6.TwipsToPixelsY(270)
                    Else
                        lstAdjentry.Height = VB6.TwipsToPixelsY(4000)
                    End If
                End If
            End If

            ' The first item is selected and the list takes focus, so arrow keys and Enter act on
            ' it right away.
            lstAdjentry.Visible = True
            lstAdjentry.BringToFront()
            lstAdjentry.Focus()
            lstAdjentry.SetSelected(0, True)
        Else
            lstAdjentry.Visible = False
        End If


        Exit Sub
ERR1:
        Dim ErrDesc As String
        ErrDesc = Err.Description & Space(10) & "LoadLedgerToList"
        Call msglog(ErrDesc, False, True)
    End Sub
    ''' <summary>
    ''' Moves the cursor after a cell is committed. On an entry row with an "N" column, it shows the
    ''' narration and jumps to the side given by the voucher totals; otherwise it advances one
    ''' column. It then resolves the target row and ensures a blank line. It is skipped while
    ''' AdjMouseDown is set, so a mouse click's own placement stands.
    ''' </summary>
    Private Sub AdjustEntryNextInputEvent(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, ByVal TempCol As Integer, Optional ByRef AdjCurIndex As String = "")
        On Error GoTo ERR1
        If AdjMouseDown Then
            Exit Sub
        End If
        Dim tmpStr1, tmpStr2 As String
        tmpStr1 = ""
        tmpStr2 = ""
        ' AdjExitRowColChange is forced True while rows and columns are moved here. It is set back
        ' to the caller's value before AdjustEntryEmptyVochRow runs.
        Dim tempExitRowColChangeFlg As Boolean = AdjExitRowColChange
        AdjExitRowColChange = True
        ' The voucher number is read from column 8 of the starting row before TempRow can be
        ' reassigned.
        Dim VchNo As String = msfgMain.get_TextMatrix(TempRow, 8)
        If Trim(AdjCurIndex) <> "" Then
            TempRow = GetAdjustEntryRowNumber(msfgMain, TempRow, AdjCurIndex)
        End If
        If msfgMain.get_TextMatrix(TempRow, 9) = "E" Then
            If InStr(1, "#" & msfgMain.get_TextMatrix(4, TempCol) & "#", "#N#") > 0 Then
                Call GetTotalRow(msfgMain, TempRow, tmpStr1, tmpStr2)
                Call ShowNarration(msfgMain, TempRow)
                ' Val compares the two totals GetTotalRow returns. With "500" and "300" the cursor
                ' goes to column 6; with "300" and "500", to column 4. Equal totals also pick
                ' column 4 and set TempRow to 0, which below makes the target the row after the
                ' one GetAdjustEntryRowNumber gives.
                If Val(tmpStr1) > Val(tmpStr2) Then
                    msfgMain.Col = 6
                ElseIf Val(tmpStr1) < Val(tmpStr2) Then
                    msfgMain.Col = 4
                Else
                    msfgMain.Col = 4
                    TempRow = 0
                End If
            Else
                ' Past the last column, the cursor falls back to column 6.
                If TempCol < msfgMain.Cols - 1 Then
                    msfgMain.Col = TempCol + 1
                Else
                    msfgMain.Col = 6
                End If
            End If
        End If
        ' A non-empty AdjCurIndex is consumed and cleared here, so it drives the row lookup only
        ' once per call.
        If Trim(AdjCurIndex) <> "" Then
            TempRow = GetAdjustEntryRowNumber(msfgMain, TempRow, AdjCurIndex)
            AdjCurIndex = ""
        Else
            If TempRow <> 0 Then
                TempRow = GetAdjustEntryRowNumber(msfgMain, TempRow, VchNo)
            Else
                TempRow = GetAdjustEntryRowNumber(msfgMain, TempRow, VchNo) + 1
            End If
        End If
        AdjExitRowColChange = tempExitRowColChangeFlg
        AdjustEntryEmptyVochRow(msfgMain, VchNo, TempRow, msfgMain.Col)
        msfgMain.Row = TempRow
        msfgMain.Focus()

        Exit Sub
ERR1:
        Dim ErrDesc As String
        ErrDesc = Err.Description & Space(10) & "AdjustEntryNextInputEvent"
        Call msglog(ErrDesc, False, True)
    End Sub


    ''' <summary>
    ''' Makes sure the voucher at TempRow has a blank "E" line, meaning columns 4 and 6 are both
    ''' empty. If none exists, one is inserted after its last filled entry line.
    ''' </summary>
    Private Sub AdjustEntryCheckEmptyRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer)
        On Error GoTo ERR1

        Dim EmptyRowFlg As Boolean
        Dim i, FirstEmptyRow As Integer

        ' A non-numeric or out-of-range column-1 value makes CShort raise. The call then ends
        ' through the error handler without adding a row.
        Dim VchNo As Integer = CShort(msfgMain.get_TextMatrix(TempRow, 1))

        FirstEmptyRow = TempRow

        ' The downward scan stops at the first row of another voucher; rows with a blank column 1
        ' are passed over. FirstEmptyRow tracks the last filled "E" row seen, which is where a new
        ' row goes after.
        For i = TempRow To msfgMain.Rows - 1
            If Not msfgMain.get_TextMatrix(i, 1) = "" Then
                If VchNo = CDbl(msfgMain.get_TextMatrix(i, 1)) Then
                    If msfgMain.get_TextMatrix(i, 9) = "E" Then
                        If msfgMain.get_TextMatrix(i, 4) = "" And msfgMain.get_TextMatrix(i, 6) = "" Then
                            EmptyRowFlg = True
                            Exit For
                        Else

                            FirstEmptyRow = i

                        End If
                    End If
                Else
                    Exit For
                End If
            End If
        Next

        If Not EmptyRowFlg Then
            ' Rows above TempRow, back to row 8, are checked the same way in case the blank line
            ' sits earlier in the voucher.
            For i = TempRow - 1 To 8 Step -1
                If Not msfgMain.get_TextMatrix(i, 1) = "" Then
                    If VchNo = CDbl(msfgMain.get_TextMatrix(i, 1)) Then
                        If msfgMain.get_TextMatrix(i, 9) = "E" Then
                            If msfgMain.get_TextMatrix(i, 4) = "" And msfgMain.get_TextMatrix(i, 6) = "" Then
                                EmptyRowFlg = True
                                Exit For
                            End If
                        End If
                    Else
                        Exit For
                    End If
                End If
            Next
        End If

        ' Example: TempRow 10, with filled entry rows 10 and 11 and another voucher at 12, leaves
        ' FirstEmptyRow at 11, so the new row is created at 12.
        If Not EmptyRowFlg Then
            FirstEmptyRow = FirstEmptyRow + 1
            Call CreateNewAdjustEntryRow(msfgMain, FirstEmptyRow, "E", VchNo)
        End If

        Exit Sub
ERR1:
        Dim ErrDesc As String
        ErrDesc = Err.Description & Space(10) & "AdjustEntryCheckEmptyRow"
        Call msglog(ErrDesc, False, True)
    End Sub

End Class
