' Routes keyboard and mouse input on the trial-balance grid MSFgTrialBal and on the floating
' txtinput editor that overlays one cell. Grid key presses, double-clicks and typed characters are
' dispatched by the marker letters held in header rows 3 and 4 of the current column, and by flag
' columns such as 11, 18, 19 and 21 of the current row. Each can lead to GridInputEvent,
' NextInputEvent, deletion helpers or the copy/paste menu actions. place_textbox sizes, styles and
' fills txtinput over the cell at oldrow/oldcol and gives it focus. The txtinput handlers then
' commit with Enter, cancel through vbEsc_event, or limit digits in numeric columns; x_cord,
' oldrow, oldcol, oldval and ExitRowColChange are the state shared along this path.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports wingridCAERPV1
Imports System.Drawing
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form


#Region "KeyDown Handlers"
#Region "Events"
    Private Sub MSFgTrialBal_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFgTrialBal.KeyDownEvent
        On Error GoTo eventExceptionHandler
        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False

        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        ' FormKeyDownEvent gets the key first; if the key code reads 0 afterwards, the grid
        ' handling below is skipped.
        If eventArgs.keyCode = 0 Then
            Return
        End If
        Dim minrow, maxrow As Integer
        Dim temp As String
        MsfgLedgers.Visible = False
        ' Orders the selection bounds whatever the drag direction, e.g. Row 12 and RowSel 9 give
        ' minrow 9 and maxrow 12.
        If MSFgTrialBal.Row <= MSFgTrialBal.RowSel Then minrow = MSFgTrialBal.Row : maxrow = MSFgTrialBal.RowSel
        If MSFgTrialBal.Row > MSFgTrialBal.RowSel Then maxrow = MSFgTrialBal.Row : minrow = MSFgTrialBal.RowSel
        ' Resetting x_cord to -1 makes place_textbox put the caret at the end of the text rather
        ' than at a clicked position.
        x_cord = -1
        Dim tmp_type As String
        tmp_type = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)
        ' Keeps only the part of the column-11 index before the first dot, e.g. "12.3" becomes
        ' "12"; an index without a dot is kept whole.
        If InStr(1, tmp_type, ".", CompareMethod.Binary) > 0 Then tmp_type = Mid(tmp_type, 1, InStr(1, tmp_type, ".", CompareMethod.Binary) - 1)
        ' Shift value 2 is the Ctrl mask; the key code is zeroed so the grid does no further
        ' processing of the shortcut.
        If eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.C Then
            'Ctrl + C
            mnuTbEditArray_Click_event("COPYITRLINK")
            eventArgs.keyCode = 0
            Return
        End If
        If eventArgs.shift = 2 And eventArgs.keyCode = System.Windows.Forms.Keys.V Then
            'Ctrl + V
            mnuTbEditArray_Click_event("PASTEITRLINK")
            eventArgs.keyCode = 0
            Return
        End If
        ' A blank marker in header row 3 means the column takes no edit, delete or Enter keys
        ' here.
        If Not Trim(MSFgTrialBal.TextMatrix(3, MSFgTrialBal.Col)) = "" Then
            'code for edit the colapsed rows
            If eventArgs.keyCode = System.Windows.Forms.Keys.F2 Or eventArgs.keyCode = VB6.KeyCodeConstants.vbKeyF4 Then
                GridInputEvent(MSFgTrialBal, False, False, False)
            ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then
                'To delete
                If MSFgTrialBal.TextMatrix(3, MSFgTrialBal.Col) = "L" And MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    GridInputEvent(MSFgTrialBal, True, False, False)
                ElseIf MSFgTrialBal.TextMatrix(3, MSFgTrialBal.Col) = "R" And MSFgTrialBal.TextMatrix(4, MSFgTrialBal.Col) = "A" Then 'delete row
                    ' In the vertical layout, the P&L appropriation row (matched on column 19) is
                    ' protected. The row named "P&L appropriation entries" is also skipped,
                    ' compared case-insensitively.
                    If UCase(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 19)) = UCase(GetResNamePLApp) AndAlso IsTBvertical() = True Then
                        Exit Sub
                    ElseIf UCase(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4)) <> UCase("P&L appropriation entries") Then
                        GridInputEvent(MSFgTrialBal, True, False, False)
                    End If
                ElseIf MSFgTrialBal.TextMatrix(3, MSFgTrialBal.Col) = "A" And MSFgTrialBal.TextMatrix(4, MSFgTrialBal.Col) = "L" Then 'delete ac
                    ' Account-link deletion applies only to rows whose column-11 index passes
                    ' IsNormalIndex.
                    If IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) = True Then
                        If MSFgTrialBal.Col = 27 Then
                            ' Column 27 links are removed only when column 19 is blank and the row
                            ' is not a profit/loss row; a filled column 19 shows message 313
                            ' instead.
                            If (Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 19)) = "") Then
                                If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, False) = False Then
                                    delete_put_Final_ac_links(MSFgTrialBal.Row, True, 0)
                                End If
                            Else
                                MsgWelrezo("313", "delete", "delete", "")
                            End If
                        Else
                            Dim map_ind As String
                            Dim mindex As Integer
                            map_ind = GetTgtIndex_trialBal(MSFgTrialBal.Row, MSFgTrialBal)
                            temp = getIndexRow_frmMapGrd(map_ind, frmTBMap.MSFgTree, 8)
                            ' delete_linked works over the Row..RowSel range, so the original row
                            ' is saved and restored afterwards, and focus is returned to the grid.
                            mindex = MSFgTrialBal.Row
                            delete_linked(MSFgTrialBal.Row, MSFgTrialBal.RowSel)
                            MSFgTrialBal.Row = mindex
                            MSFgTrialBal.Focus()
                        End If
                    End If
                End If
            ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then 'enter key
                ' Shift+Enter passes True to NextInputEvent and plain Enter passes False; Enter
                ' with Ctrl or Alt does nothing here.
                If eventArgs.shift = 1 Then
                    NextInputEvent(MSFgTrialBal, MSFgTrialBal.Row, MSFgTrialBal.Col, True, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, MSFgTrialBal.Col))
                ElseIf eventArgs.shift = 0 Then
                    NextInputEvent(MSFgTrialBal, MSFgTrialBal.Row, MSFgTrialBal.Col, False, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, MSFgTrialBal.Col))
                End If
            End If
        End If
        Exit Sub
eventExceptionHandler:
        Dim errOut As String
        ' Errors are logged as the description, ten spaces, then the handler name.
        errOut = Err.Description & VB.Space(10) & "MSFgTrialBal_KeyDown"
        msglog(errOut, False, True)
    End Sub

#End Region

#End Region

    Private Sub MSFgTrialBal_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTrialBal.DblClick
        On Error GoTo eventExceptionHandler
        lblgtooltip.Visible = False
        ' Double-click does nothing unless UnlockWithMsg allows editing.
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub

        If MSFgTrialBal.TextMatrix(3, MSFgTrialBal.Col) = "R" Then
            If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                GridInputEvent(MSFgTrialBal, False, False, False)
            ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" Then
                'in R group add 13_09_2007
                If (MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" And (getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 21)) = "YES" Or MSFgTrialBal.ColWidth(4) > 0)) Then
                    GridInputEvent(MSFgTrialBal, False, False, False)
                Else
                    With mnuTbEditArray
                        If .item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap Then
                            ' The first double-click on a group only records its name. A second
                            ' double-click on the same name shows the rename hint as a tooltip at
                            ' the mouse position relative to the form.
                            If Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4)) = DblClickGrpname Then
                                showtooltip_new(lblgtooltip, MSFgTrialBal, "To rename a group, press 'F2' or right click on the group and select 'Rename Group'", MSFgTrialBal.MouseRow, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
                            Else
                                DblClickGrpname = Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4))
                            End If

                            ' With column 4 hidden, the tree-row change logic is run for row 0.
                            If MSFgTrialBal.ColWidth(4) = 0 Then TreeRowColChangeEvent(MSFgTrialBal, 0, "")

                        ElseIf .item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
                            GridInputEvent(MSFgTrialBal, False, False, False)
                        End If
                    End With
                End If
            End If
        ElseIf MSFgTrialBal.Row >= 8 Then
            ' This reduces to: the index is normal, or the column is not 10. Column 10 is thus
            ' locked for non-normal index rows, which get the "Cannot change" tooltip.
            If IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Or (Not IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) And Not MSFgTrialBal.Col = 10) Then
                If MSFgTrialBal.Col = 10 Or MSFgTrialBal.Col = 27 Then
                    ' Columns 10 and 27 call GridInputEvent with its last argument True, unlike
                    ' other columns. Column 26 opens the parent grid only while it is visible.
                    GridInputEvent(MSFgTrialBal, False, False, True)
                ElseIf MSFgTrialBal.Col = 26 And MSFgTrialBal.ColWidth(26) > 0 Then
                    OpenParentGrd()
                Else
                    GridInputEvent(MSFgTrialBal, False, False, False)
                End If
            Else
                showtooltip(MSFgTrialBal, "Cannot change the '" & MSFgTrialBal.TextMatrix(0, MSFgTrialBal.Col) & "' for '" & MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4) & "'.", pictooltip, lbltooltip, False)
                pictooltip.BringToFront()
            End If
        End If
        Exit Sub

eventExceptionHandler:
        Dim errOut As String
        errOut = Err.Description & VB.Space(10) & "MSFgTrialBal_DblClick"
        msglog(errOut, False, True)
    End Sub

#Region "KeyPress Handlers"
#Region "Events"

    Private Sub MSFgTrialBal_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFgTrialBal.KeyPressEvent
        On Error GoTo eventExceptionHandler


        x_cord = -1
        ' Control and punctuation characters below "0" are ignored, except "-", "+" and space.
        ' Enter and Escape therefore never reach the check below.
        If eventArgs.keyAscii < 48 Then
            If Not eventArgs.keyAscii = 45 And Not eventArgs.keyAscii = 43 And Not eventArgs.keyAscii = 32 Then
                Exit Sub
            End If
        End If
        If Not eventArgs.keyAscii = System.Windows.Forms.Keys.Return And Not eventArgs.keyAscii = System.Windows.Forms.Keys.Escape And Not eventArgs.keyAscii = 3 And Not eventArgs.keyAscii = 22 Then
            ' Columns marked "N" in header row 4 accept only digits and "."; "-", "+" and space
            ' are dropped there, with keyAscii zeroed.
            If MSFgTrialBal.TextMatrix(4, MSFgTrialBal.Col) = "N" Then
                If (eventArgs.keyAscii < Asc("0") Or eventArgs.keyAscii > Asc("9")) And eventArgs.keyAscii <> 46 Then
                    eventArgs.keyAscii = 0
                    Exit Sub
                End If
            End If

            ' The editor opens empty through the delete flag, and the typed character is re-sent
            ' in braces so it becomes its first character. For example, typing 5 opens a blank box
            ' and sends "{5}".
            GridInputEvent(MSFgTrialBal, True, False, False)

            If txtinput.Visible = True Then
                SendKeysNew("{" & Chr(eventArgs.keyAscii) & "}", False)
            End If

        End If
        Exit Sub

eventExceptionHandler:
        Dim errOut As String
        errOut = Err.Description & VB.Space(10) & "MSFgTrialBal_KeyPress"
        msglog(errOut, False, True)
    End Sub

#End Region
#End Region

    Public Sub place_textbox(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef TempLostFocusFlag As Boolean, ByRef DeleteFlg As Boolean)
        On Error GoTo errHandler
        Dim dblclflg As Boolean
        Dim intTmp As Integer
        Dim cursor As String
        If Not UnlockWithMsg(Me, 1, False, False) Then Exit Sub
        trailbal_appearence(oldrow, False)
        ' ExitRowColChange is forced True while Row/Col are moved back to oldrow/oldcol. Its
        ' previous value is restored near the end.
        dblclflg = ExitRowColChange

        ExitRowColChange = True
        MSFgTrialBal.Row = oldrow
        MSFgTrialBal.Col = oldcol

        txtinput.Font = VB6.FontChangeName(txtinput.Font, msfgMain.CellFontName)
        txtinput.Font = VB6.FontChangeSize(txtinput.Font, msfgMain.CellFontSize)

        ' Positions are computed in twips, with a 38-twip inset so the box sits inside the cell
        ' border, then converted back to pixels.
        txtinput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfgMain.Top) + msfgMain.CellTop + 38)
        txtinput.Height = VB6.TwipsToPixelsY(msfgMain.CellHeight - 38)

        PicTB.Font = VB6.FontChangeBold(PicTB.Font, msfgMain.CellFontBold)
        PicTB.Font = VB6.FontChangeItalic(PicTB.Font, msfgMain.CellFontItalic)
        PicTB.Font = VB6.FontChangeSize(PicTB.Font, msfgMain.CellFontSize)
        PicTB.Font = VB6.FontChangeName(PicTB.Font, msfgMain.CellFontName)
        ' Columns 4 and 6 both edit the name held in column 4. For column 6, the box is shifted
        ' right and narrowed by the measured width of the column-3 text.
        If (6 = oldcol Or 4 = oldcol) Then
            If (6 = oldcol) Then
                txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft + txtsettings(msfgMain.TextMatrix(oldrow, 3), PicTB, False, True) + 38)
                txtinput.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth - txtsettings(msfgMain.TextMatrix(oldrow, 3), PicTB, False, True) - 38)
            Else
                txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
                txtinput.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth)
            End If
            ' Blank-group ledgers (BLNKGRPLDGR = "YES" in column 21) start with empty text and an
            ' empty oldval.
            If getArgColVal("BLNKGRPLDGR", msfgMain.TextMatrix(oldrow, 21)) = "YES" Then
                oldval = ""
            Else
                oldval = msfgMain.TextMatrix(oldrow, 4)
            End If
            If getArgColVal("BLNKGRPLDGR", msfgMain.TextMatrix(oldrow, 21)) = "YES" Then
                txtinput.Text = ""
            Else
                txtinput.Text = msfgMain.TextMatrix(oldrow, 4)
            End If
        Else
            If msfgMain.TextMatrix(4, oldcol) = "N" Then
                oldval = msfgMain.TextMatrix(oldrow, oldcol)
                txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
                txtinput.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth)
                txtinput.Text = msfgMain.TextMatrix(oldrow, oldcol)
                ' A numeric cell whose value is zero once commas are ignored opens empty rather
                ' than showing 0.
                If val_clear_coma(txtinput.Text) = 0 Then txtinput.Text = ""
            Else
                txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
                txtinput.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth)
                txtinput.Text = msfgMain.Text
            End If
        End If

        If DeleteFlg Then
            txtinput.Text = ""
        End If
        ' The box is widened when the measured text is wider than the cell, so long text is not
        ' clipped.
        If txtsettings(txtinput.Text, PicTB, False, True) > VB6.PixelsToTwipsX(txtinput.Width) Then
            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(txtinput.Text, PicTB, False, True))
        End If

        If x_cord <> -1 Then
            intTmp = getSelStart(msfgMain, txtinput, PicTB, txtinput.Text)
        Else
            getSelStart(msfgMain, txtinput, PicTB, txtinput.Text)
            intTmp = Len(txtinput.Text)
        End If

        txtinput.BorderStyle = BorderStyle.None

        'Change Foregroundcolor of Inputtext to row foregroundcolor
        If Not ColorTranslator.ToOle(msfgMain.CellForeColor) = 0 Then
            txtinput.ForeColor = msfgMain.CellForeColor
        Else
            txtinput.ForeColor = msfgMain.ForeColor
        End If

        If Not ColorTranslator.ToOle(msfgMain.CellBackColor) = 0 Then
            txtinput.BackColor = msfgMain.CellBackColor
        Else
            txtinput.BackColor = msfgMain.CtlBackColor
        End If
        'CellFontBold to format to Bold
        If msfgMain.CellFontBold = True Then
            txtinput.Font = VB6.FontChangeBold(txtinput.Font, True)
        Else
            txtinput.Font = VB6.FontChangeBold(txtinput.Font, False)
        End If
        If msfgMain.CellFontItalic = True Then
            txtinput.Font = VB6.FontChangeItalic(txtinput.Font, True)
        Else
            txtinput.Font = VB6.FontChangeItalic(txtinput.Font, False)
        End If

        If Not DeleteFlg Then
            If msfgMain.TextMatrix(4, oldcol) = "N" Then
                cursor = txtinput.Text
                txtinput.Text = CheckForDecimal(msfgMain.TextMatrix(oldrow, oldcol), True, "")
                frmmain.evalrs(txtinput)
                ' Numeric text is reformatted, so the caret is moved left by the commas that stood
                ' before it. For example, "1,234,567" with intTmp 9 holds 2 commas in the first 9
                ' characters, giving SelectionStart 7.
                txtinput.SelectionStart = intTmp - (Len(Mid(cursor, 1, intTmp)) - Len(Replace(Mid(cursor, 1, intTmp), ",", "")))

            Else
                txtinput.SelectionStart = intTmp
            End If
        End If
        ExitRowColChange = dblclflg
        ' The caller's flag is set through ByRef before the box is shown and focused.
        TempLostFocusFlag = True
        txtinput.Visible = True
        txtinput.BringToFront()

        txtinput.Focus()
        Exit Sub

errHandler:
        Dim errOut As String
        errOut = Err.Description & VB.Space(10) & "place_textbox"
        msglog(errOut, False, True)

    End Sub

    Private Sub txtinput_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        ' Enter commits the edit for the cell saved in oldrow/oldcol, not the grid's current cell,
        ' and returns focus to the grid.
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            NextInputEvent(MSFgTrialBal, oldrow, oldcol, False, txtinput.Text)
            MSFgTrialBal.Focus()
        End If
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ErrHandler:
        Dim errOut As String
        errOut = Err.Description & VB.Space(10) & "txtInput_KeyDown"
        msglog(errOut, False, True)
    End Sub
    Private Sub txtinput_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' Escape is handled wholly by vbEsc_event, which skips the limit check.
        If vbEsc_event(MSFgTrialBal, txtinput, KeyAscii, 4, oldrow, oldcol) Then GoTo EventExitSub
        ' Codes 39 and 37 and Backspace bypass the limit check. Other keys in "N" columns are
        ' refused by zeroing KeyAscii when CheckMaxLimitTb rejects them under RoundOffToRs.
        If Not KeyAscii = 39 And Not KeyAscii = 37 And Not KeyAscii = System.Windows.Forms.Keys.Back Then
            'purpose to prevent more than the Max applicable Limit of allowable currency after the Decimal places to Facilitate proper Roundoff

            If MSFgTrialBal.TextMatrix(4, oldcol) = "N" Then
                If Not CheckMaxLimitTb(txtinput, KeyAscii, RoundOffToRs) Then KeyAscii = 0
            End If
        End If

        GoTo EventExitSub
ErrHandler:
        Dim errOut As String
        errOut = Err.Description & VB.Space(10) & "txtInput_KeyPress"
        msglog(errOut, False, True)
EventExitSub:
        ' This is reached on normal exit and after a logged error. The possibly changed KeyAscii
        ' is written back, and 0 marks the key as handled so the character is dropped.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
