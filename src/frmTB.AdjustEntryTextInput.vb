' Edits cells of the adjustment-entry grid through a floating text box and builds that grid.
' TextChanged sizes the box to its cell and either filters the ledger list or trims and
' capitalises the text. KeyDown and KeyPress move focus between box, list and grid and filter
' keystrokes by column type. Leave checks the text and commits it to the cell at oldrow/oldcol,
' then hides the box. The menu handler points MsfgAdjEntry at MsfgClosingEntry, builds it on first
' use from a design file whose hidden header rows hold the per-column metadata the handlers read,
' and keeps an empty voucher ready.
Imports VB = Microsoft.VisualBasic
Imports TelvaNix.modFunction
Imports TelvaNix.ModFilter
Imports TelvaNix.filemodule
Imports TelvaNix.modTB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form


    Private Sub txtAdjentry_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAdjentry.TextChanged
        On Error GoTo PROC_ERR

        ' Skips all work while the form is filling controls, so text set in code does not resize
        ' the box, query the list or reformat text.
        If filemodule.IsInitializing Then Exit Sub
        ' The right-hand side is the twips left between the box's left edge and the cell's right
        ' edge: cell width minus the box's offset from the cell's left. If the width txtsettings
        ' reports for the trimmed text is larger, the box grows past the cell to show all of it.
        If txtsettings(Trim(txtAdjentry.Text), pictooltip, False, True) > MsfgAdjEntry.CellWidth - (VB6.PixelsToTwipsX(txtAdjentry.Left) - (VB6.PixelsToTwipsX(MsfgAdjEntry.Left) + MsfgAdjEntry.CellLeft)) Then
            txtAdjentry.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtAdjentry.Text), pictooltip, False, True))
        Else
            ' Text that fits shrinks a box that was widened earlier back to the cell's right edge.
            If VB6.PixelsToTwipsX(txtAdjentry.Width) > MsfgAdjEntry.CellWidth - (VB6.PixelsToTwipsX(txtAdjentry.Left) - (VB6.PixelsToTwipsX(MsfgAdjEntry.Left) + MsfgAdjEntry.CellLeft)) Then
                txtAdjentry.Width = VB6.TwipsToPixelsX(MsfgAdjEntry.CellWidth - (VB6.PixelsToTwipsX(txtAdjentry.Left) - (VB6.PixelsToTwipsX(MsfgAdjEntry.Left) + MsfgAdjEntry.CellLeft)))
            End If
        End If
        Dim tempdisplaystr As String
        Dim currow As Integer
        ' In list mode each change reloads lstAdjentry with ledger names filtered by the typed
        ' text. This happens only in entry rows (column 9 "E") whose column flags in row 3 include
        ' L.
        If AdjListTextEvent = True Then
            tempdisplaystr = txtAdjentry.Text
            If MsfgAdjEntry.TextMatrix(oldrow, 9) = "E" Then
                ' The value is wrapped in "#" so that only a whole L flag matches. For example
                ' "A#L" becomes "#A#L#" and matches, but "LL" does not.
                If InStr(1, "#" & MsfgAdjEntry.TextMatrix(3, oldcol) & "#", "#L#") > 0 Then

                    LoadTrialBalList(lstAdjentry, "LEDGER", MsfgAdjEntry, tempdisplaystr)

                End If
            End If
        Else
            If InStr(1, txtAdjentry.Text, ".") Then
                ' For numeric columns this keeps at most two decimals. For "12.345", Mid from the
                ' dot gives ".345", whose length 4 is over 3, so the text is cut to its first 5
                ' characters, "12.34", and the caret goes to the end.
                If Len(Mid(txtAdjentry.Text, InStr(1, txtAdjentry.Text, "."))) > 3 And MsfgClosingEntry.TextMatrix(4, oldcol) = "N" Then
                    txtAdjentry.Text = Mid(txtAdjentry.Text, 1, InStr(1, txtAdjentry.Text, ".") + 2)
                    txtAdjentry.SelectionStart = Len(txtAdjentry.Text)
                End If
            End If
            currow = txtAdjentry.SelectionStart
            ' A caret at 1 means exactly one character sits before it, normally the first one
            ' typed. That first letter is capitalised, and the caret is put back because setting
            ' Text moves it.
            If currow = 1 Then
                If Len(txtAdjentry.Text) <> 0 Then
                    If Mid(txtAdjentry.Text, 1, 1) <> " " Then
                        txtAdjentry.Text = makestartupper(txtAdjentry.Text)
                        txtAdjentry.SelectionStart = currow
                    End If
                End If
            End If
        End If
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "txtAdjentry_Change", False, True)
    End Sub

    Private Sub txtAdjentry_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtAdjentry.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim ShiftKeyAlsOrjust As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo PROC_ERR
        ' Enter leaves list mode and returns focus to the grid, which ends the edit through the
        ' Leave handler.
        If KeyCode = System.Windows.Forms.Keys.Enter Then 'ENTER KEY
            If AdjListTextEvent = True Then
                lstAdjentry.Visible = False
                AdjListTextEvent = False
            End If
            MsfgAdjEntry.Focus()
        End If
        ' Down moves into the ledger list only in an entry-row ledger column, and only while the
        ' list is shown.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            'down key
            If MsfgAdjEntry.TextMatrix(oldrow, 9) = "E" And InStr(1, "#" & MsfgAdjEntry.TextMatrix(3, oldcol) & "#", "#L#") > 0 Then
                If lstAdjentry.Visible = True Then
                    lstAdjentry.Focus()
                End If
            End If
        End If
        ' A zero key code stops the keystroke from reaching the box.
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "txtAdjentry_KeyDown", False, True)
    End Sub
    Private Sub txtAdjentry_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAdjentry.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo PROC_ERR
        ' The Escape code is compared with the character code, and both share the same value.
        ' Escape closes the list and returns focus to the grid.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then 'Escape Key
            If AdjListTextEvent = True Then
                lstAdjentry.Visible = False
                AdjListTextEvent = False
            End If
            MsfgAdjEntry.Focus()
        End If


        ' Key codes 39 and 37 and Backspace skip the per-type checks, so they are never blocked
        ' here.
        If Not KeyAscii = 39 And Not KeyAscii = 37 And Not KeyAscii = System.Windows.Forms.Keys.Back Then
            If MsfgAdjEntry.TextMatrix(oldrow, 9) = "E" Then
                ' Row 4 of a column holds its type flags: N is numeric, D is a date, A is an
                ' account. Any check that rejects a key sets KeyAscii to 0.
                If InStr(1, "#" & MsfgAdjEntry.TextMatrix(4, oldcol) & "#", "#N#") > 0 Then
                    If CheckMaxLimitTb(txtAdjentry, KeyAscii, RoundOffToRs) = False Then KeyAscii = 0
                ElseIf InStr(1, "#" & MsfgAdjEntry.TextMatrix(4, oldcol) & "#", "#D#") > 0 Then
                    keypress_date_validations(txtAdjentry, KeyAscii)
                ElseIf InStr(1, "#" & MsfgAdjEntry.TextMatrix(3, oldcol) & "#", "#L#") > 0 Then

                    ' The down key is handled in txtAdjentry_KeyDown.

                End If
            ElseIf MsfgAdjEntry.TextMatrix(oldrow, 9) = "N" Then

            End If
        End If

        GoTo EventExitSub
PROC_ERR:
        msglog(Err.Description & Space(10) & "txtAdjentry_KeyPress", False, True)
' Also reached after an error, so the possibly changed KeyAscii is always written back. Zero marks
' the key handled, which drops the character.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtAdjentry_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAdjentry.Leave
        Dim MsgStr As String
        Dim tempval As String
        Dim MouseButton As Boolean
        On Error GoTo PROC_ERR

        ' Runs only when AdjLostFocusFlg is set and the ledger list is not open. Clearing the flag
        ' first makes each edit commit once.
        If Not AdjLostFocusFlg = True Then
            Exit Sub
        End If

        If AdjListTextEvent = True Then
            Exit Sub
        End If

        AdjLostFocusFlg = False
        ' Removes line breaks so that a multi-line paste cannot put them into the cell.
        txtAdjentry.Text = Replace(txtAdjentry.Text, vbCrLf, "")

        'Please Don't Delete all Reference
        MouseButton = AdjMouseDown
        ' AdjMouseDown is held clear while the commit runs and then restored, so code triggered by
        ' the commit sees no pending click.
        AdjMouseDown = False

        If MsfgAdjEntry.TextMatrix(4, oldcol) <> "" Then
            If MsfgAdjEntry.TextMatrix(oldrow, 9) = "E" Then
                If InStr(1, "#" & MsfgAdjEntry.TextMatrix(4, oldcol) & "#", "#N#") > 0 Then 'if it is numeric
                    ' Val turns non-numeric text into 0, so text such as "abc" follows the zero
                    ' branch below.
                    tempval = Val(txtAdjentry.Text)
                    ' Column 2 holds the voucher number. A new number is applied only when no
                    ' other row uses it. A duplicate shows message 362 only if it differs from the
                    ' cell's current number, so re-entering the same number is silent. CShort
                    ' raises an error above 32767, which PROC_ERR logs.
                    If oldcol = 2 Then
                        If tempval = "0" Then
                            MsgWelrezo("361", "", "", "")
                            'cannot be zero
                        Else
                            If Not CheckForSameVoucherNo(MsfgAdjEntry, oldrow, CShort(tempval)) Then
                                ChangeVoucherNo(MsfgAdjEntry, oldrow, Val(MsfgAdjEntry.TextMatrix(oldrow, oldcol)), Val(tempval))
                            Else
                                If CShort(Val(MsfgAdjEntry.TextMatrix(oldrow, oldcol))) <> CShort(Val(tempval)) Then MsgWelrezo("362", "", "", "")
                                'Voucher No. already Exists; pls Change Voucher No.
                            End If
                        End If
                    Else
                        ' When the formatted amount differs from the cell,
                        ' frmmain.MSFG1.TextMatrix(5, 12) is set to "XITR". A zero amount empties
                        ' the cell rather than storing 0.
                        If Not MsfgAdjEntry.TextMatrix(oldrow, oldcol) = CheckForDecimal(tempval, False, "") Then
                            frmmain.MSFG1.TextMatrix(5, 12) = "XITR"
                        End If
                        If Not tempval = "0" Then
                            MsfgAdjEntry.TextMatrix(oldrow, oldcol) = CheckForDecimal(tempval, False, "")
                        Else
                            MsfgAdjEntry.TextMatrix(oldrow, oldcol) = ""
                        End If
                    End If
                    ' Moves input to the next cell after a numeric commit. A blank date does not
                    ' advance, because its call sits inside the non-blank branch.
                    AdjustEntryNextInputEvent(MsfgAdjEntry, oldrow, oldcol, "")
                ElseIf InStr(1, "#" & MsfgAdjEntry.TextMatrix(4, oldcol) & "#", "#D#") > 0 Then 'if it is date type
                    If Trim(txtAdjentry.Text) <> "" Then
                        MsfgAdjEntry.TextMatrix(oldrow, oldcol) = datevalidity(txtAdjentry.Text, 0, 0)
                        If Trim(MsfgAdjEntry.TextMatrix(oldrow, oldcol)) = "" Then
                            ' An invalid date falls back to 31 March of the year before the first
                            ' hyphen of AssYear. For AssYear "2019-20" that is
                            ' datevalidity("31-03-2019").
                            MsfgAdjEntry.TextMatrix(oldrow, oldcol) = datevalidity("31-03-" & Mid(AssYear, 1, InStr(1, AssYear, "-") - 1), 0, 0)
                        End If
                        AdjustEntryNextInputEvent(MsfgAdjEntry, oldrow, oldcol, "")
                    End If
                ElseIf InStr(1, "#" & MsfgAdjEntry.TextMatrix(4, oldcol) & "#", "#A#") > 0 Then
                    ' Account names are checked against MSFgTrialBal only in columns 4 and 6. A
                    ' blank name, or one equal to PLApprEntryAccountNameInAdjEntry ignoring case
                    ' and spaces, skips the check. A name not found shows message 363.
                    If Not Trim(txtAdjentry.Text) = "" And Not UCase(Trim(txtAdjentry.Text)) = UCase(Trim(PLApprEntryAccountNameInAdjEntry)) Then
                        If oldcol = 6 Or oldcol = 4 Then
                            If GetLedgerRowNumInTB(MSFgTrialBal, Trim(txtAdjentry.Text), oldrow, oldcol) = -1 Then
                                MsgWelrezo("363", "txtAdj", txtAdjentry.Text, "")
                                ' Accountname not found
                            End If
                        End If
                    End If
                End If
            ElseIf MsfgAdjEntry.TextMatrix(oldrow, 9) = "N" Then
                ' A narration row spans columns 4 to 7, so the same text goes into all four. Blank
                ' text puts back the "Narration " placeholder before the row's look is refreshed.
                If Trim(txtAdjentry.Text) = "" Then
                    MsfgAdjEntry.TextMatrix(oldrow, 4) = "Narration "
                    MsfgAdjEntry.TextMatrix(oldrow, 5) = "Narration "
                    MsfgAdjEntry.TextMatrix(oldrow, 6) = "Narration "
                    MsfgAdjEntry.TextMatrix(oldrow, 7) = "Narration "
                    AdjustEntryAppearnce(MsfgAdjEntry, oldrow, False, "")
                Else
                    MsfgAdjEntry.TextMatrix(oldrow, 4) = Trim(txtAdjentry.Text)
                    MsfgAdjEntry.TextMatrix(oldrow, 5) = Trim(txtAdjentry.Text)
                    MsfgAdjEntry.TextMatrix(oldrow, 6) = Trim(txtAdjentry.Text)
                    MsfgAdjEntry.TextMatrix(oldrow, 7) = Trim(txtAdjentry.Text)
                    AdjustEntryAppearnce(MsfgAdjEntry, oldrow, False, "")
                End If

            End If
        End If


        AdjMouseDown = MouseButton
        ' The box is cleared and hidden only when no error occurs. After an error it stays visible
        ' with its text.
        txtAdjentry.Text = ""
        txtAdjentry.Visible = False
        Exit Sub
PROC_ERR:
        MsgStr = Err.Description & Space(10) & "txtAdjentry_LostFocus"
        msglog(MsgStr, False, True)

    End Sub
    Private Sub mnuAdjtEntry_Click()
        Dim strErrLocation As String
        ''populate the closingentry msfgcontrol and show that control
        On Error GoTo PROC_ERR
        ' Sets ExitRowColChange, and clears oldval and prevrow, before the grid changes below.
        ExitRowColChange = True

        oldval = ""
        prevrow = 0
        picB.Visible = False
        picL.Visible = False
        picR.Visible = False
        picT.Visible = False
        MSFgTrialBal.Visible = False
        Toolbar1.Items(toolbar_index(Toolbar1, "NORMAL")).Visible = False
        MsfgClosingEntry.RowHeightMin = rowheight
        ' The grid is built from the design file only when it has no rows, so later calls keep the
        ' entered data and only re-apply settings.
        If MsfgClosingEntry.Rows = 0 Then LoadMSFgAdjentry(MsfgClosingEntry)
        LoadAdjEntrySetting(MsfgClosingEntry)

        AdjustEntryAppearnce(MsfgClosingEntry, 0, False, "")
        ' From here the shared MsfgAdjEntry reference, used by every text-box handler, points at
        ' the closing-entry grid.
        MsfgAdjEntry = MsfgClosingEntry

        LedgerNotFoundAdjustEntry(MsfgAdjEntry)

        fraAdjEntry.Visible = True

        Toolbar3.Items(toolbar_index(Toolbar3, "TB")).Enabled = True
        Toolbar3.Items(toolbar_index(Toolbar3, "PL")).Enabled = True
        Toolbar3.Items(toolbar_index(Toolbar3, "BS")).Enabled = True

        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "TRIALBALANCE")).Enabled = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "PROFIT&LOSS")).Enabled = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "BALANCESHEET")).Enabled = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "SHOWNARRATION")).Visible = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "HIDEBLNKNARRATION")).Visible = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "HIDEALLNARRATIONS")).Visible = True
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "ALLSCHEDULES")).Visible = False


        ' IdentifySheet picks the back-button tooltip: 0 is the trial balance, 1 the P&L account,
        ' 2 the balance sheet.
        If IdentifySheet = 0 Then
            ToolTip1.SetToolTip(PicBack, "Back to Trial Balance [F5]")
        ElseIf IdentifySheet = 2 Then
            ToolTip1.SetToolTip(PicBack, "Back to Balance Sheet [F5]")
        ElseIf IdentifySheet = 1 Then
            ToolTip1.SetToolTip(PicBack, "Back to P&L A/c [F5] ")
        End If
        MsfgAdjEntry.Visible = True
        fraAdjEntry.BringToFront()
        MsfgClosingEntry.Tag = "prompt"
        SetBackFocus(MsfgClosingEntry)
        Exit Sub
PROC_ERR:
        strErrLocation = Err.Description & Space(10) & "mnuAdjtEntry_Click"
        msglog(strErrLocation, False, True)
    End Sub


    Private Sub MsfgClosingEntry_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgClosingEntry.DblClick
        Dim strErrLocation As String
        On Error GoTo PROC_ERR


        ' A double-click starts editing only after UnlockWithMsg returns True.
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
        AdjustmentEntryDblClick(MsfgClosingEntry)
        Exit Sub

PROC_ERR:
        strErrLocation = Err.Description & Space(10) & "MsfgClosingEntry_Click"
        msglog(strErrLocation, False, True)
    End Sub
    Private Sub LoadMSFgAdjentry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
        Dim cols As Integer
        Dim rows As Integer
        Dim holdstr(25) As String

        On Error GoTo PROC_ERR

        ' Reads AdjDesign.txt into msfgtemp. Each line from row 1 to Rows-2 describes one grid
        ' column.
        FileReadWrite(curdir1 & "\trialBal\AdjDesign.txt", True, 25, "", "RA", holdstr, "", msfgtemp, "", "", False, False, "LoadMSFgAdjentry", False, Nothing)
        msfgMain.Rows = 8
        msfgMain.Cols = msfgtemp.Rows - 2 + 1
        For cols = 1 To msfgtemp.Rows - 2
            For rows = 0 To 7
                msfgMain.TextMatrix(rows, cols - 1) = msfgtemp.TextMatrix(cols, rows)
            Next
        Next
        msfgMain.Cols = 13
        ProcessHideFormula_NonTB(msfgMain, 2)
        SetAdjustmentEntryColumn(msfgMain)

        ' Column 8 and header rows 1 to 7 get zero size, so they hold metadata the user never
        ' sees. Row 0 stays as the visible caption row.
        msfgMain.set_ColWidth(8, 0)
        For rows = 0 To 7
            msfgMain.set_RowHeight(rows, 0)
        Next
        msfgMain.set_RowHeight(0, rowheight)
        For cols = 0 To msfgMain.Cols - 1
            ' Row 7 of each column holds its alignment as a number.
            msfgMain.set_ColAlignment(cols, CInt(Val(msfgMain.TextMatrix(7, cols))))
        Next
        msfgMain.FixedRows = 1
        msfgMain.BackColorFixed = msfgMain.CtlBackColor
        msfgMain.GridLinesFixed = msfgMain.GridLines
        msfgMain.GridColorFixed = System.Drawing.ColorTranslator.FromOle(12632256)
        DefaultAdjustEntry(msfgMain)

        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "LoadMSFgAdjentry", False, True)
    End Sub
    ''' <summary>
    ''' Makes sure an empty voucher is ready for input. Data starts at row 8, below the header rows.
    ''' AdjExitRowColChange and AdjTotalLedger are set for the run and restored only on normal exit.
    ''' </summary>
    Private Sub DefaultAdjustEntry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByVal TempRow As Integer = 0)
        Dim rows As Integer
        Dim NewEntry As Boolean
        Dim MaxVoucherNo As Integer
        Dim OldAdjRowColChange As Boolean
        Dim oldAdjTotalLedger As Boolean
        On Error GoTo PROC_ERR
        OldAdjRowColChange = AdjExitRowColChange
        AdjExitRowColChange = True
        oldAdjTotalLedger = AdjTotalLedger
        AdjTotalLedger = False
        For rows = 8 To msfgMain.Rows - 1
            ' A row with both a voucher number (column 2) and a column-8 value counts as an
            ' existing entry. The highest voucher number is tracked at the same time.
            If Not msfgMain.TextMatrix(rows, 2) = "" And Not msfgMain.TextMatrix(rows, 8) = "" Then
                NewEntry = True
            End If
            If MaxVoucherNo < Val(msfgMain.TextMatrix(rows, 2)) Then
                MaxVoucherNo = Val(msfgMain.TextMatrix(rows, 2))
            End If
        Next rows
        If NewEntry = False Then
            MaxVoucherNo = MaxVoucherNo + 1
            CreateNewAdjustEntry(msfgMain, MaxVoucherNo)
        Else
            NewEntry = False
            For rows = 8 To msfgMain.Rows - 1
                If Not msfgMain.TextMatrix(rows, 8) = "" Then
                    If Not msfgMain.TextMatrix(rows, 2) = "" And Not msfgMain.TextMatrix(rows, 8) = "" Then
                        ' An existing entry whose columns 4 and 6 are both empty counts as an
                        ' unfilled voucher, so no new one is made. If vouchers 1 to 3 are all
                        ' filled, voucher 4 is created.
                        If msfgMain.TextMatrix(rows, 4) = "" And msfgMain.TextMatrix(rows, 6) = "" Then
                            NewEntry = True
                            GoTo ent1
                        End If
                    End If
                End If
            Next
ent1:
            If NewEntry = False Then
                MaxVoucherNo = MaxVoucherNo + 1
                CreateNewAdjustEntry(msfgMain, MaxVoucherNo, TempRow)
            End If
        End If
        AdjTotalLedger = oldAdjTotalLedger
        AdjExitRowColChange = OldAdjRowColChange
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "DefaultAdjustEntry", False, True)
    End Sub
    ''' <summary>
    ''' Adds one voucher as three rows with the same number: the entry row "E", the narration row
    ''' "N" and a "BLANK" spacer. TempRow 0 appends them after the grid's last row.
    ''' </summary>
    Private Sub CreateNewAdjustEntry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef VoucherNo As Integer, Optional ByVal TempRow As Integer = 0)
        Dim OldAdjRowColChange As Boolean
        Dim ErrLocation As String
        On Error GoTo PROC_ERR
        OldAdjRowColChange = AdjExitRowColChange
        AdjExitRowColChange = True
        If TempRow = 0 Then
            TempRow = msfgMain.Rows
        End If
        CreateNewAdjustEntryRow(msfgMain, TempRow, "E", VoucherNo)
        CreateNewAdjustEntryRow(msfgMain, TempRow + 1, "N", VoucherNo)
        CreateNewAdjustEntryRow(msfgMain, TempRow + 2, "BLANK", VoucherNo)
        AdjExitRowColChange = OldAdjRowColChange
        msfgMain.Refresh()
        Exit Sub
PROC_ERR:
        ErrLocation = Err.Description & Space(10) & "CreateNewAdjustEntry"
        msglog(ErrLocation, False, True)
    End Sub


End Class
