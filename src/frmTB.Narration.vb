' Handles the narration pop-up over the trial balance, balance sheet, P&L and schedule grids.
' DisplayFraNarration places FraNarration beside the current cell, the user types into
' Txtnarration and picks a placement option, and CmdSaveNarration or CancelNarration closes it. A
' save writes #NARRTEXT$...| and #NARROPT$...| tokens into column 21 of the MSFgTrialBal row that
' FindIndexInTB matches to the selected line, then rebuilds the balance sheet or P&L view from
' that grid. Trial balance rows are keyed by the dotted index in column 11 from row 8 down, and
' MoveToGivenRow uses the same index to move a whole subtree. The schedule view buttons and a
' profit-and-loss row test sit alongside.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports System.ServiceModel.Channels
Imports System.Runtime.InteropServices.Marshal
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Windows Form Designer generated code "
#End Region

    Private Sub CmdSaveNarration()
        On Error GoTo ErrHandler

        Dim Rownum As Integer
        Dim nextOrgName As String
        Dim nextrowopt As String
        Dim RowNo1 As Integer

        ' Only the first visible grid is handled, in the order trial balance, schedule, balance
        ' sheet, P&L; on the trial balance the current row is written directly.
        If MSFgTrialBal.Visible = True Then
            SaveNarrationTB_BS_PL(MSFgTrialBal, 21, MSFgTrialBal.Row)
            MSFgTrialBal.Focus()
        ElseIf MsfgSch.Visible = True Then
            ' Walk upward to the nearest row whose arguments carry a SCHORGNUM value, so the same
            ' schedule can be reopened after the sheet is rebuilt.
            Rownum = MsfgSch.Row 'after an entry is entered
            Do While Rownum >= 2 'to 2 only because 1st row is of rs sign
                If Trim(getArgColVal(SCHORGNUM, MsfgSch.TextMatrix(Rownum, SchOrgNumCol))) <> "" Then Exit Do
                Rownum = Rownum - 1
            Loop
            ' If no row qualifies, the loop ends at row 1 and that row's values are used.
            nextOrgName = getArgColVal(SCHORGNUM, MsfgSch.TextMatrix(Rownum, SchOrgNumCol))
            nextrowopt = MsfgSch.TextMatrix(Rownum, SchTypeCol)
            ' -1 means no trial balance row was found; the narration is then not saved, but the
            ' view is still rebuilt.
            RowNo1 = -1
            If Trim(MsfgSch.TextMatrix(MsfgSch.Row, SchTBIndexCol)) <> "" Then
                RowNo1 = FindIndexInTB(MSFgTrialBal, Trim(MsfgSch.TextMatrix(MsfgSch.Row, SchTBIndexCol)), MsfgSch.TextMatrix(MsfgSch.Row, SchOrgNumCol))
                If RowNo1 <> -1 Then
                    SaveNarrationTB_BS_PL(MSFgTrialBal, 21, RowNo1)
                End If
            End If
            ' IdentifySheet 2 is the balance sheet and 1 the P&L; the grid is hidden before
            ' PrepareBS or PreparePL runs and gets focus back only when preparation returns True.
            MsfgSch.Visible = False
            If IdentifySheet = 2 Then
                MsfgBS.Visible = False
                If PrepareBS(False, False) = True Then
                    MsfgBS.Focus()
                End If
            ElseIf IdentifySheet = 1 Then
                MsfgPL.Visible = False
                If PreparePL(False, False) = True Then
                    MsfgPL.Focus()
                End If
            End If

            ' Reopens the schedule captured above so the user stays on it after the rebuild.
            pop_schgrid(nextrowopt, nextOrgName)

        ElseIf MsfgBS.Visible = True Then
            RowNo1 = -1
            ' Balance sheet rows hold two side-by-side descriptions; the current column picks
            ' which TB index and argument columns identify the account. Any other column leaves
            ' RowNo1 at -1, so nothing is saved.
            If MsfgBS.Col = BSDespCol1 Then
                If Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSTBIndexCol1)) <> "" Then
                    RowNo1 = FindIndexInTB(MSFgTrialBal, Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSTBIndexCol1)), Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSArgCol1)))
                End If
            ElseIf MsfgBS.Col = BSDespCol2 Then
                If Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSTBIndexCol2)) <> "" Then
                    RowNo1 = FindIndexInTB(MSFgTrialBal, Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSTBIndexCol2)), Trim(MsfgBS.TextMatrix(MsfgBS.Row, BSArgCol2)))
                End If
            End If
            If RowNo1 <> -1 Then
                SaveNarrationTB_BS_PL(MSFgTrialBal, 21, RowNo1)
            End If
            MsfgBS.Visible = False
            If PrepareBS(False, False) = True Then
                MsfgBS.Focus()
            End If

        ElseIf MsfgPL.Visible = True Then
            RowNo1 = -1
            ' Same two-column lookup as the balance sheet branch, using the P&L column constants.
            If MsfgPL.Col = PLDespCol1 Then
                If Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLTBIndexCol1)) <> "" Then
                    RowNo1 = FindIndexInTB(MSFgTrialBal, Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLTBIndexCol1)), Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLArgCol1)))
                End If
            ElseIf MsfgPL.Col = PLDespCol2 Then
                If Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLTBIndexCol2)) <> "" Then
                    RowNo1 = FindIndexInTB(MSFgTrialBal, Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLTBIndexCol2)), Trim(MsfgPL.TextMatrix(MsfgPL.Row, PLArgCol2)))
                End If
            End If
            If RowNo1 <> -1 Then
                SaveNarrationTB_BS_PL(MSFgTrialBal, 21, RowNo1)
            End If
            MsfgPL.Visible = False
            If PreparePL(False, False) = True Then
                MsfgPL.Focus()
            End If
        End If
        ' Hidden on every path that reaches here, including when no trial balance row was found.
        FraNarration.Visible = False

        Exit Sub
ErrHandler:
        ' An error jumps past the hide step, so the narration frame stays open.
        msglog(Err.Description & Space(10) & "CmdSaveNarration", False, True)
    End Sub

    Private Sub CancelNarration()
        On Error GoTo ErrHandler
        ' Typed text is discarded, not saved; focus returns to the first visible of the trial
        ' balance, balance sheet and P&L grids.
        Txtnarration.Text = ""
        FraNarration.Visible = False
        If MSFgTrialBal.Visible = True Then
            MSFgTrialBal.Focus()
        ElseIf MsfgBS.Visible = True Then
            MsfgBS.Focus()
        ElseIf MsfgPL.Visible = True Then
            MsfgPL.Focus()
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CancelNarration", False, True)
    End Sub
#Region "Display fraNarration"
    Private Sub DisplayFraNarration( _
                                    ByRef MsfgCurrGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHAndler
        ' CellTop, CellLeft and CellHeight are in twips, so the grid position is converted to
        ' twips, the offsets added, and the sum converted back to pixels. The frame starts two
        ' cell heights below the top of the current cell.
        FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MsfgCurrGrid.Top) + MsfgCurrGrid.CellTop + 2 * MsfgCurrGrid.CellHeight)
        FraNarration.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MsfgCurrGrid.Left) + MsfgCurrGrid.CellLeft)

        ' If the frame would run past the grid's bottom edge, it moves up so its bottom lines up
        ' with the bottom of the current cell: top = grid top + CellTop + CellHeight - frame
        ' height. E.g. grid top 1000, CellTop 3000, CellHeight 240 and frame height 1500 (twips)
        ' give top 2740.
        If VB6.PixelsToTwipsY(FraNarration.Top) + VB6.PixelsToTwipsY(FraNarration.Height) > VB6.PixelsToTwipsY(MsfgCurrGrid.Top) + VB6.PixelsToTwipsY(MsfgCurrGrid.Height) Then
            FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MsfgCurrGrid.Top) - (0 - MsfgCurrGrid.CellHeight + VB6.PixelsToTwipsY(FraNarration.Height)) + MsfgCurrGrid.CellTop)
        End If
        ' The close image (index 4) sits 200 twips from the frame's top and 100 twips in from its
        ' right edge.
        imgclose(4).Top = VB6.TwipsToPixelsY(200)
        imgclose(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraNarration.Width) - VB6.PixelsToTwipsX(imgclose(4).Width) - 100)
        FraNarration.Visible = True
        FraNarration.BringToFront()
        Exit Sub
ErrHAndler:
        msglog(Err.Description & Space(10) & "DisplayFraNarration", False, True)
    End Sub
#End Region

    Private Sub Txtnarration_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Txtnarration.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        Dim TempCursorPos As Integer
        ' Escape cancels the edit.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            CancelNarration()
        ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
            ' When option 0 is not selected, Enter inserts two line breaks at the caret, leaving a
            ' blank line. Setting Text moves the caret, so its position is saved and restored
            ' after each insert. E.g. "abcd" with the caret at 2 becomes "ab", CRLF, CRLF, "cd"
            ' with the caret at 6.
            If Optnarration(0).Checked = False Then
                TempCursorPos = Txtnarration.SelectionStart
                Txtnarration.Text = VB.Left(Txtnarration.Text, Txtnarration.SelectionStart) & vbCrLf & Mid(Txtnarration.Text, (Txtnarration.SelectionStart) + 1)
                Txtnarration.SelectionStart = TempCursorPos + Len(vbCrLf)
                TempCursorPos = Txtnarration.SelectionStart
                Txtnarration.Text = VB.Left(Txtnarration.Text, Txtnarration.SelectionStart) & vbCrLf & Mid(Txtnarration.Text, (Txtnarration.SelectionStart) + 1)
                Txtnarration.SelectionStart = TempCursorPos + Len(vbCrLf)
                ' Zero marks the key as handled, so the box does not add a newline of its own.
                KeyAscii = 0
            Else
                ' With option 0 selected the narration stays on one line, so Enter becomes a
                ' space.
                KeyAscii = System.Windows.Forms.Keys.Space
            End If
        ElseIf KeyAscii = 124 Or KeyAscii = 36 Or KeyAscii = 35 Then
            KeyAscii = 0
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "Txtnarration_KeyPress", False, True)
' Reached from both the normal path and the error handler; writes the possibly changed key back
' and suppresses it when it was zeroed.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
#Region "Save Narration"
    Private Sub SaveNarrationTB_BS_PL( _
                                      ByRef MsfgCurrGrid As AxwingridCAERPV1.Axwingrid, _
                                      ByVal ArgCol As Integer, _
                                      ByVal Rownum As Integer)
        On Error GoTo ErrHandler
        Dim tmpstr As String
        Dim TmpNarrstr As String
        ' Strips the existing narration tokens: the value getArgColVal returns for each key is
        ' wrapped back into its #KEY$value| form, and that exact text is replaced with nothing,
        ' leaving the rest of the argument string in place.
        tmpstr = getArgColVal("NARRTEXT", Trim(MsfgCurrGrid.TextMatrix(Rownum, ArgCol)))
        tmpstr = "#NARRTEXT$" & tmpstr & "|"
        MsfgCurrGrid.TextMatrix(Rownum, ArgCol) = Replace(MsfgCurrGrid.TextMatrix(Rownum, ArgCol), tmpstr, "")
        tmpstr = getArgColVal("NARROPT", Trim(MsfgCurrGrid.TextMatrix(Rownum, ArgCol)))
        tmpstr = "#NARROPT$" & tmpstr & "|"
        MsfgCurrGrid.TextMatrix(Rownum, ArgCol) = Replace(MsfgCurrGrid.TextMatrix(Rownum, ArgCol), tmpstr, "")

        ' New tokens go at the end. E.g. "#ACTUALINDEX$1.2|#NARRTEXT$Old|" with text New and
        ' option 1 becomes "#ACTUALINDEX$1.2|#NARRTEXT$New|#NARROPT$BELOW|".
        TmpNarrstr = "#NARRTEXT$" & Txtnarration.Text & "|"
        ' Option 0 maps to WITHDESC, 1 to BELOW and 2 to END; with none checked, no NARROPT token
        ' is written.
        If Optnarration(0).Checked = True Then
            TmpNarrstr = TmpNarrstr & "#NARROPT$WITHDESC|"
        ElseIf Optnarration(1).Checked = True Then
            TmpNarrstr = TmpNarrstr & "#NARROPT$BELOW|"
        ElseIf Optnarration(2).Checked = True Then
            TmpNarrstr = TmpNarrstr & "#NARROPT$END|"
        End If

        MsfgCurrGrid.TextMatrix(Rownum, ArgCol) = MsfgCurrGrid.TextMatrix(Rownum, ArgCol) & TmpNarrstr

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveNarrationTB_BS_PL", False, True)
    End Sub

#End Region

#Region "FindIndexInTB"
    Private Function FindIndexInTB(ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid, ByRef FindIndex As String, Optional ByRef ArgumentVal As String = "") As Integer
        On Error GoTo ErrHandler

        Dim i As Integer
        Dim TempSplIndx As String
        Dim ActualIndex As String
        ' -1 is returned when no row matches or an error occurs.
        FindIndexInTB = -1

        ' A SPLINDX argument takes priority over ACTUALINDEX, and either replaces the searched
        ' index. FindIndex is ByRef, so a variable passed by the caller receives the replacement
        ' too.
        If (ArgumentVal <> "") Then
            TempSplIndx = getArgColVal("SPLINDX", ArgumentVal)
            If TempSplIndx <> "" Then
                FindIndex = TempSplIndx
            Else
                ActualIndex = getArgColVal("ACTUALINDEX", ArgumentVal)
                If ActualIndex <> "" Then FindIndex = ActualIndex
            End If
        End If

        ' Trial balance data starts at row 8; the first row whose trimmed column 11 equals the
        ' index exactly wins.
        For i = 8 To MsfgTBGrid.Rows - 1
            If Trim(MsfgTBGrid.TextMatrix(i, 11)) = FindIndex Then
                FindIndexInTB = i
                Exit For
            End If
        Next

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "FindIndexInTB", False, True)
        FindIndexInTB = -1
    End Function

    Private Sub MoveToGivenRow(ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid, ByVal TB_Row As Integer, ByRef StrRowDepr As String, ByVal DepStr As String, Optional ByRef NoRes As Boolean = False, Optional ByRef row_no As Integer = -1)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim j As Integer
        Dim RowCtr As Integer
        Dim TmpCtr As Integer
        Dim strindex As String
        Dim dotcount As Integer
        ' The number of dots in the column 11 index gives the row's depth, e.g. "2.1.3" has 2.
        dotcount = Len(Trim(MsfgTBGrid.TextMatrix(TB_Row, 11))) - Len(Replace(Trim(MsfgTBGrid.TextMatrix(TB_Row, 11)), ".", ""))

        i = TB_Row
        ' The subtree of TB_Row runs until the first later row at the same or lesser depth, and j
        ' becomes its last row. Descendants whose column 22 matches DepStr in any case, or all of
        ' them when NoRes is True, are added once each to StrRowDepr as |index| entries.
        For RowCtr = TB_Row + 1 To MsfgTBGrid.Rows - 1
            TmpCtr = Len(Trim(MsfgTBGrid.TextMatrix(RowCtr, 11))) - Len(Replace(Trim(MsfgTBGrid.TextMatrix(RowCtr, 11)), ".", ""))
            If TmpCtr <= dotcount Then
                j = RowCtr - 1
                Exit For
            End If
            If (UCase(Trim(MsfgTBGrid.TextMatrix(RowCtr, 22))) = UCase(DepStr) Or NoRes = True) And (InStr(1, StrRowDepr, "|" & Trim(MsfgTBGrid.TextMatrix(RowCtr, 11)) & "|") = 0) Then
                StrRowDepr = StrRowDepr & "|" & Trim(MsfgTBGrid.TextMatrix(RowCtr, 11)) & "|"
            End If
        Next

        ' If no shallower row was found, the loop ran off the end, so the subtree reaches the last
        ' grid row.
        If RowCtr > MsfgTBGrid.Rows - 1 Then j = MsfgTBGrid.Rows - 1
        If row_no = -1 Then
            ' With no target given, the index up to its last dot is the parent prefix, and the
            ' target is the row after the last consecutive row below TB_Row that starts with
            ' prefix plus a dot. E.g. for "3.2" followed by "3.2.1", "3.3" and "4", the target is
            ' the row holding "4". If the very next row lacks the prefix, nothing moves.
            strindex = Mid(Trim(MsfgTBGrid.TextMatrix(TB_Row, 11)), 1, InStrRev(Trim(MsfgTBGrid.TextMatrix(TB_Row, 11)), ".") - 1)
            For RowCtr = TB_Row + 1 To MsfgTBGrid.Rows - 1
                If InStr(1, Trim(MsfgTBGrid.TextMatrix(RowCtr, 11)), strindex & ".") <> 1 Then
                    Exit For
                Else
                    row_no = RowCtr + 1
                End If
            Next
            If row_no = -1 Then Exit Sub
        End If

        ' Moving down: each pass inserts an empty row at row_no, copies row i (the block's current
        ' first row) into it, then deletes row i, shifting the block up. After j - i + 1 passes,
        ' rows i..j sit in order just above the original row_no; e.g. i 10, j 12 and row_no 20
        ' leave them at rows 17 to 19.
        If row_no > i Then
            For RowCtr = 0 To j - i
                MsfgTBGrid.AddItem("", row_no)
                MsfgTBGrid.RowHeight(row_no) = rowheight
                For TmpCtr = 0 To MSFgTrialBal.Cols - 1
                    MsfgTBGrid.TextMatrix(row_no, TmpCtr) = MsfgTBGrid.TextMatrix(i, TmpCtr)
                Next
                MsfgTBGrid.RemoveItem(i)
            Next
        ElseIf row_no < i Then
            ' Moving up: the row at j is moved to row_no on each pass, starting from the block's
            ' last row, once per block row.
            For RowCtr = j To i Step -1
                MsfgTBGrid.RowPosition(j) = row_no
            Next
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MoveToGivenRow", False, True)
    End Sub

#End Region

    Private Sub CmdNarration_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNarration.Click
        Dim Index As Integer = CmdNarration.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ' Save (0) and Clear (1) go through UnlockWithMsg first and do nothing when it returns
        ' False; Cancel (2) is not gated.
        If Index = 0 Or Index = 1 Then
            If UnlockWithMsg((Me), 1, False, False) = False Then
                Exit Sub
            End If
        End If

        If Index = 0 Then
            CmdSaveNarration()
        ElseIf Index = 1 Then
            ' Clear empties the text but keeps the frame open with the caret in the box.
            Txtnarration.Text = ""
            Txtnarration.Focus()
            Txtnarration.SelectionLength = 0
        ElseIf Index = 2 Then
            CancelNarration()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdNarration_Click", False, True)
    End Sub

    Private Sub CmdNarration_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CmdNarration.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CmdNarration.GetIndex(eventSender)

        On Error GoTo ErrHandler

        ' Escape on a narration button closes the editor; the key is never zeroed here, so it is
        ' not marked handled.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            CancelNarration()
        End If

        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdNarration_Click", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Optnarration_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Optnarration.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Integer = Optnarration.GetIndex(eventSender)

        On Error GoTo ErrHandler

        ' Escape on a placement option also closes the editor.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            CancelNarration()
        End If

        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "Optnarration_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CmdSchView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSchView.Click
        Dim key As String
        Dim Index As Integer = CmdSchView.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ' Button 0 closes the schedule frame and focuses the sheet that IdentifySheet names; 1, 2
        ' and 3 show balance sheet, P&L or both kinds of schedule.
        If Index = 0 Then
            frasch.Visible = False
            If IdentifySheet = 2 Then
                MsfgBS.Focus()
            ElseIf IdentifySheet = 1 Then
                MsfgPL.Focus()
            End If
        ElseIf Index = 1 Then
            ShowSchBasedOnType("B/S")
        ElseIf Index = 2 Then
            ShowSchBasedOnType("P&L")
        ElseIf Index = 3 Then
            ShowSchBasedOnType("B/S,P&L")
        End If

        ' Single-child inner amounts are removed only after a schedule was shown, and only when
        ' the OptGrdSchLevel option reads YES.
        If Index <> 0 Then
            key = OptGrdSchLevel
            If UCase(Trim(GetOptionsGridValue(key))) = "YES" Then RemoveSingleChildInnerAmount(MsfgSch)
        End If

        ' The single-column style is applied on every button, including close.
        key = OptGrdSchStyle
        If UCase(UCase(Trim(GetOptionsGridValue(key)))) = "SINGLE COLUMN" Then
            PutLessLines(MsfgSch, SchRsCol, SchOrgNumCol, SchTBIndexCol, True)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdSchView_Click", False, True)
    End Sub
    Private Function IsProfitLossRow(ByRef msfGrid As AxwingridCAERPV1.Axwingrid, ByRef tempIndex As String, ByRef TempRow As Integer, Optional ByRef AvoidVerticalPLOpeningBalance As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim ParentRow As Integer

        IsProfitLossRow = False
        ' Only normal indexes can be profit-and-loss rows.
        If IsNormalIndex(tempIndex) = False Then Exit Function
        ' A row qualifies when column 19 of the row, or of its parent row, matches the name from
        ' GetResNamePLApp, ignoring case. The parent is accepted only at row 8 or later.
        If UCase(msfGrid.TextMatrix(TempRow, 19)) = UCase(GetResNamePLApp()) Then
            IsProfitLossRow = True
        Else
            ParentRow = GetParentRow(msfGrid, TempRow, 8)
            If ParentRow >= 8 Then
                If UCase(msfGrid.TextMatrix(ParentRow, 19)) = UCase(GetResNamePLApp()) Then
                    IsProfitLossRow = True
                End If
            End If
        End If
        ' In a vertical trial balance, a row named Profit & Loss A/c also counts unless
        ' AvoidVerticalPLOpeningBalance is True; this can only turn the result on, never off.
        If IsTBvertical() = True Then
            If AvoidVerticalPLOpeningBalance = False Then
                If UCase(msfGrid.TextMatrix(TempRow, 19)) = UCase("Profit & Loss A/c") Then IsProfitLossRow = True
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IsProfitLossRow", False, True)
        ' Errors are logged and reported as not a profit-and-loss row.
        IsProfitLossRow = False
    End Function


End Class
