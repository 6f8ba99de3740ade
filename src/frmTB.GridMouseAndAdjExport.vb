' Handles mouse and key events on the trial balance, P&L and ledger grids, and formats amounts as
' text. A right-click on a P&L description cell works out that side's column set, shows the edit
' popup menu, and opens sign details afterwards if the ShowSubWindow flag was set to 1 while the
' menu was open. Mouse movement over the trial balance grid drives drag-row feedback and a
' crosshair near the bottom-right of the current cell when the current column is 10. Each routine
' traps errors and logs the message with its own name through msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    Private Sub MsfgPL_MouseDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgPL.MouseDownEvent
        Dim idxCol As Integer
        Dim schCol As Integer
        Dim argCol As Integer
        Dim dspCol As Integer
        On Error GoTo ErrHandler

        FraNarration.Visible = 0
        If eventArgs.button = 2 Then
            MsfgPL.Col = MsfgPL.MouseCol
            MsfgPL.Row = MsfgPL.MouseRow
            ' Only right-clicks on either description column qualify, and only on rows at least
            ' three below the row that getrownum finds for "header".
            If (MsfgPL.Col = PLDespCol1 Or MsfgPL.Col = PLDespCol2) And MsfgPL.Row >= getrownum("header", 0, MsfgPL, 1) + 3 Then
                ' The grid has two description columns, each with its own index, schedule and
                ' argument columns, so the clicked column picks which set is passed on.
                If MsfgPL.Col = PLDespCol1 Then
                    idxCol = PLTBIndexCol1
                    schCol = PLSchCol1
                    argCol = PLArgCol1
                    dspCol = PLDespCol1
                ElseIf MsfgPL.Col = PLDespCol2 Then
                    idxCol = PLTBIndexCol2
                    schCol = PLSchCol2
                    argCol = PLArgCol2
                    dspCol = PLDespCol2
                End If
                CheckMouseRightConditionBSpL(MsfgPL, idxCol, argCol, dspCol, "", True, schCol)
                ' The flag is cleared before the popup, so only a value of 1 set during the popup
                ' leads to the sign details call afterwards.
                ShowSubWindow = 0
                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "ADJENTRY")).Visible = True
                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "CUSTOMISE")).Visible = True
                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SIGNDET")).Visible = True
                Me._mnuEditBsPlArray_4.Visible = True
                ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnuEditBsPl, False)

                If (ShowSubWindow = 1) Then
                    ShowSubWindow = 0
                    mnuSignDet_Click_event()
                End If

            End If
        End If
        Exit Sub
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "MsfgPL_MouseDown"
        msglog(msg, False, True)
    End Sub

    Private Sub MSFgTrialBal_MouseMoveEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MSFgTrialBal.MouseMoveEvent
        Dim X As Single
        Dim Y As Single
        Dim i As Integer
        Dim j As Integer
        Dim temp1 As Boolean
        Dim chk As Integer
        On Error GoTo ErrHandler

        ' Hiding the tooltip once the pointer leaves the current cell keeps it from staying up
        ' over another cell.
        If MSFgTrialBal.MouseRow <> MSFgTrialBal.Row OrElse MSFgTrialBal.MouseCol <> MSFgTrialBal.Col Then
            chk = 1
        Else
            chk = 0
        End If

        If chk Then
            lblgtooltip.Visible = False
        End If  'chk
        If IsfrmTBMapLoad = 1 Then
            frmTBMap.lbltooltip.Visible = False
        End If

        ' When the pointer leaves the grid area, every drag flag is cleared and the drag marker is
        ' hidden, which cancels a drag in progress.
        If PixelsToTwipsX(eventArgs.X) < 0 Or PixelsToTwipsX(eventArgs.X) > PixelsToTwipsX(MSFgTrialBal.Width) Or PixelsToTwipsY(eventArgs.Y) < 0 Or PixelsToTwipsY(eventArgs.Y) > PixelsToTwipsY(MSFgTrialBal.Height) Then
            picdrag.Visible = False
            IsMouseDown = False
            IsDragDrop = False
            ExitRowColChange = False
            MSFgTrialBal.SetMouseIcon("")
        Else
            ' While the button is held and the pointer is on another row, or a drag is already
            ' running, the current row follows the mouse, except on row 0. The picdrag marker is
            ' moved to that cell's top.
            If (((MSFgTrialBal.MouseRow <> MSFgTrialBal.Row) Or IsDragDrop) And IsMouseDown) And MSFgTrialBal.MouseRow <> 0 Then
                ExitRowColChange = True
                picdrag.Visible = True
                MSFgTrialBal.SetMouseIcon(curdir1 & "\Icons\hwe.cur")
                MSFgTrialBal.Row = MSFgTrialBal.MouseRow
                picdrag.Top = TwipsToPixelsY(PixelsToTwipsY(MSFgTrialBal.Top) + MSFgTrialBal.CellTop)
            End If
        End If

        If MSFgTrialBal.Col = 10 Then
            ' X holds a vertical position: the top of the grid plus the header height and the
            ' heights of the visible rows above the current row. This gives the bottom edge of the
            ' current cell in twips.
            X = PixelsToTwipsY(MSFgTrialBal.Top) + MSFgTrialBal.RowHeight(0) 'header
            For i = MSFgTrialBal.TopRow To MSFgTrialBal.Row - 1
                X = X + MSFgTrialBal.RowHeight(i)
            Next
            ' Y holds a horizontal position: the summed widths of the visible columns 0 to 10,
            ' capped at the grid width. This gives the right edge of column 10.
            Y = PixelsToTwipsX(MSFgTrialBal.Left)
            For j = 0 To 10
                If MSFgTrialBal.ColIsVisible(j) Then
                    Y = Y + MSFgTrialBal.ColWidth(j)
                End If
                If Y > PixelsToTwipsX(MSFgTrialBal.Width) Then
                    Y = PixelsToTwipsX(MSFgTrialBal.Width)
                    Exit For
                End If
            Next
            ' The hot zone runs from 250 to 50 twips above that bottom edge, and up to 250 twips
            ' left of the right edge. Example: with X = 2000, Y pointer values from 1751 to 1950
            ' qualify.
            If PixelsToTwipsY(eventArgs.Y) > (X - 250) And PixelsToTwipsY(eventArgs.Y) <= X - 50 Then
                If PixelsToTwipsX(eventArgs.X) >= (Y - 250) And PixelsToTwipsX(eventArgs.X) <= Y Then
                    temp1 = True
                End If
            End If
            If temp1 Or CopyStarted Then
                MSFgTrialBal.MousePointer = VBRUN.MousePointerConstants.vbCrosshair
            Else
                MSFgTrialBal.SetMouseIcon("")
            End If
        End If
        Exit Sub
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "MSFgTrialBal_MouseMove"
        msglog(msg, False, True)
    End Sub

    ''' <summary>
    ''' Rounds an amount to two decimals, unless RoundOffToRs is set, and then applies currency
    ''' formatting. Example: "12.345" becomes 1234.5, then Int(1235) = 1235, then 12.35. "7" becomes
    ''' 7, then "7.", and is padded to "7.00".
    ''' </summary>
    Private Function CheckForDecimal(ByVal amt1 As String, Optional ByRef ClearComma As Boolean = False, Optional ByRef argument_str As String = "") As String
        Dim NoDecimalPoint As Integer
        On Error GoTo ErrHandler

        CheckForDecimal = ""
        amt1 = GetNegetiveAmt(amt1, True)
        ' A zero amount becomes empty unless the argument string has RETAINZERO set to YES, and an
        ' empty amount skips the rounding.
        If getArgColVal("RETAINZERO", argument_str) <> "YES" AndAlso Val(amt1) = 0 Then
            amt1 = ""
        End If
        If Not RoundOffToRs Then
            If amt1 <> "" Then
                amt1 = Val(amt1) * 100
                amt1 = Int(Val(amt1) + 0.5)
                amt1 = Val(amt1) / 100
                If InStr(1, amt1, ".") = 0 Then
                    amt1 = amt1 & "."
                End If
                ' The loop adds one "0" for each missing decimal digit and does not run when two
                ' or more digits already follow the point.
                For NoDecimalPoint = 2 - Len(Mid(amt1, InStr(1, amt1, ".") + 1)) To 1 Step -1
                    amt1 = amt1 & "0"
                Next NoDecimalPoint
            End If
        End If
        If Not ClearComma Then
            If Val(amt1) >= 0 Then
                amt1 = currformat(amt1, True, "", False, False)
            Else
                ' Negatives are formatted on their absolute value, then the minus sign is put back
                ' and the result goes through GetNegetiveAmt.
                amt1 = GetNegetiveAmt("-" & currformat(VB.Replace(amt1, "-", ""), True, "", False, False), False)
            End If
        End If
        CheckForDecimal = amt1
        Exit Function
' Because the result was set to "" at the start, a failure returns an empty string.
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "CheckForDecimal"
        msglog(msg, False, True)
        Exit Function
    End Function

    Private Sub MsfgLedgers_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgLedgers.KeyDownEvent
        On Error GoTo ErrHandler

        If lblgtooltip.Visible Then
            lblgtooltip.Visible = False
        End If
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        ' FormKeyDownEvent may consume the key by setting it to 0, and a consumed key gets no
        ' further handling here.
        If eventArgs.keyCode = 0 Then Exit Sub
        If eventArgs.keyCode = System.Windows.Forms.Keys.Escape Then 'Escape pressed
            ' Zeroing the key code marks the key as handled before the grid is hidden and focus
            ' goes back to the trial balance.
            eventArgs.keyCode = 0
            MSFgTrialBal.Focus()
            MsfgLedgers.Visible = False
        ElseIf eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.E Then
            'Ctrl+E
            eventArgs.keyCode = 0
            ExportLedgerLinkedToXl()
        End If

        Exit Sub
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "MsfgLedgers_KeyDown"
        msglog(msg, False, True)
    End Sub

    Private Sub cmdAdjExporttoxl_Click(Optional ByRef ShowprintView As Boolean = False)
        On Error GoTo ErrHandler

        ' ShowprintView is passed on ByRef, so any change the menu handler makes to it reaches the
        ' caller.
        mnuAdjExporttoxl_Click(ShowprintView)
        Exit Sub

ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "cmdAdjExporttoxl_Click"
        msglog(msg, False, True)
    End Sub

    Private Sub mnuAdjBsPl_Click()
        On Error GoTo ErrHandler

        mnuAdjtEntry_Click()
        Exit Sub
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "mnuAdjBsPl_Click"
        msglog(msg, False, True)
    End Sub

End Class
