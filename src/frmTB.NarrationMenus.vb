' Opens the narration editor frame for the cell the user picked in the trial balance, schedule,
' balance sheet or profit and loss grid. Each handler clears the text and selects the middle
' option. It then fills in any stored narration text and option returned by getArgColVal for a key
' read from the chosen row, and sets the caption from the trial balance row's column 18 flag
' through SetNarrationCaption. Last, it places the frame under the active cell, or above it if it
' would run past the grid, brings it to the front and puts the caret at the end of the text. The
' frame, options, text box and labels are shared form controls, so each call overwrites what the
' last one left.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports wingridCAERPV1
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When DblClick is True, lblMessage is shown and the command buttons are moved below it;
    ''' otherwise they sit below the text box and the message is hidden.
    ''' </summary>
    Private Sub MnuNarrationBSPL_Click(Optional ByRef DblClick As Boolean = False)
        Dim i, TBIndexCol, ArgCol, SchOrgNumCol As Integer
        Dim FindInArgColRetVal, NarrOpt As String

        On Error GoTo ErrHandler
        ' Clearing first means a cell with no stored narration opens empty rather than showing the
        ' previous cell's text; option 1 is the default unless NARROPT later picks 0 or 2.
        Txtnarration.Text = ""
        Optnarration(1).Checked = True
        lblMessage.Top = Txtnarration.Top + Txtnarration.Height + 10
        If DblClick Then
            lblMessage.Visible = True
            ' Tops are worked out in twips and then turned back into pixels, with a 200-twip gap
            ' under the control above.
            Me.CmdNarration(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblMessage.Top) + VB6.PixelsToTwipsY(lblMessage.Height) + 200)
            Me.CmdNarration(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblMessage.Top) + VB6.PixelsToTwipsY(lblMessage.Height) + 200)
            Me.CmdNarration(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblMessage.Top) + VB6.PixelsToTwipsY(lblMessage.Height) + 200)
        Else

            Me.CmdNarration(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Txtnarration.Top) + VB6.PixelsToTwipsY(Txtnarration.Height) + 200)
            Me.CmdNarration(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Txtnarration.Top) + VB6.PixelsToTwipsY(Txtnarration.Height) + 200)
            Me.CmdNarration(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Txtnarration.Top) + VB6.PixelsToTwipsY(Txtnarration.Height) + 200)
            lblMessage.Visible = False
        End If
        ' The frame height comes from the first button's bottom edge, so it has to be set after
        ' the buttons are moved.
        FraNarration.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.CmdNarration(0).Top) + VB6.PixelsToTwipsY(Me.CmdNarration(0).Height) + 200)
        FraNarration.Width = Optnarration(2).Left + Optnarration(2).Width + 25

        ' The message label is 20 pixels narrower than the frame, and the text box is made the
        ' same width as the label.
        lblMessage.Width = FraNarration.Width - 20
        Txtnarration.Width = lblMessage.Width
        lblTitle.Left = (FraNarration.Width / 2) - (lblTitle.Width / 2)

        ' Only the first visible grid, checked in the order schedule, balance sheet, profit and
        ' loss, is handled; if none is visible, only the ampersand escaping at the end runs.
        If MsfgSch.Visible = True Then
            ' Reads the form-level Me.SchOrgNumCol, not the local variable of the same name
            ' declared in this method.
            FindInArgColRetVal = getArgColVal("NARRTEXT", Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, Me.SchOrgNumCol)))

            If FindInArgColRetVal <> "" Then
                Me.Txtnarration.Text = FindInArgColRetVal
            End If

            ' A result of -1 ends the method before the frame is placed or shown, but the
            ' narration text and caption already set stay as they are.
            i = FindIndexInTB(MSFgTrialBal, Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, SchTBIndexCol)), MsfgSch.get_TextMatrix(MsfgSch.Row, Me.SchOrgNumCol))
            If i <> -1 Then
                ' Any column 18 value other than "Y" or "N" leaves the caption unchanged.
                If Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "Y" Then
                    SetNarrationCaption("GROUP")
                ElseIf Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "N" Then
                    SetNarrationCaption("LEDGER")
                End If
            Else
                Exit Sub
            End If

            NarrOpt = getArgColVal("NARROPT", Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, Me.SchOrgNumCol)))

            If NarrOpt <> "" Then
                If UCase(Trim(NarrOpt)) = UCase(NarrationOptionAlongWithDesc) Then
                    Optnarration(0).Checked = True
                ElseIf UCase(Trim(NarrOpt)) = UCase(NarrationOptionGrpEnd) Then
                    Optnarration(2).Checked = True
                End If
            End If

            ' The schedule grid sits inside frasch, so both containers' offsets are added; the
            ' grid's CellTop, CellHeight and CellLeft are added directly to twip values.
            FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frasch.Top) + VB6.PixelsToTwipsY(MsfgSch.Top) + MsfgSch.CellTop + MsfgSch.CellHeight)
            FraNarration.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frasch.Left) + VB6.PixelsToTwipsX(MsfgSch.Left) + MsfgSch.CellLeft)
            ' If the frame's bottom would go past the schedule grid's bottom, it is moved to end
            ' at the cell's top edge instead.
            If VB6.PixelsToTwipsY(FraNarration.Top) + VB6.PixelsToTwipsY(FraNarration.Height) > VB6.PixelsToTwipsY(frasch.Top) + VB6.PixelsToTwipsY(MsfgSch.Top) + VB6.PixelsToTwipsY(MsfgSch.Height) Then
                FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frasch.Top) + VB6.PixelsToTwipsY(MsfgSch.Top) + MsfgSch.CellTop - VB6.PixelsToTwipsY(FraNarration.Height))
            End If
            ' Puts the close image 200 twips from the frame's top and 100 twips from its right
            ' edge.
            Me.imgclose(4).Top = VB6.TwipsToPixelsY(200)
            Me.imgclose(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraNarration.Width) - VB6.PixelsToTwipsX(imgclose(4).Width) - 100)
            FraNarration.Visible = True
            FraNarration.BringToFront()

            ' With option 0, a narration present and a blank first column, the title drops
            ' everything from the last "(" on; for example "Sundry Debtors (Sch 5)" finds "(" at
            ' position 16 and keeps "Sundry Debtors".
            If Me.Optnarration(0).Checked = True And Trim(Txtnarration.Text) <> "" And Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, 0)) = "" Then
                If InStrRev(MsfgSch.get_TextMatrix(MsfgSch.Row, MsfgSch.Col), "(", -1, CompareMethod.Binary) > 0 Then
                    lblNarrTitle.Text = Trim(Mid(MsfgSch.get_TextMatrix(MsfgSch.Row, MsfgSch.Col), 1, InStrRev(MsfgSch.get_TextMatrix(MsfgSch.Row, MsfgSch.Col), "(", -1, CompareMethod.Binary) - 1))
                Else
                    lblNarrTitle.Text = Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, MsfgSch.Col))
                End If
            Else
                lblNarrTitle.Text = Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, MsfgSch.Col))
            End If
            Txtnarration.SelectionStart = Len(Txtnarration.Text)
            Txtnarration.Focus()
        ElseIf MsfgBS.Visible = True Then
            ' Which description column is active decides which argument column and trial balance
            ' index column are read from the balance sheet row.
            If MsfgBS.Col = BSDespCol1 Then
                ArgCol = BSArgCol1
                TBIndexCol = BSTBIndexCol1
                SchOrgNumCol = BSSchCol1
            ElseIf MsfgBS.Col = BSDespCol2 Then
                ArgCol = BSArgCol2
                TBIndexCol = BSTBIndexCol2
                SchOrgNumCol = BSSchCol2
            End If
            ' Unlike the schedule branch, the lookup key here is the argument column of the row.
            FindInArgColRetVal = getArgColVal("NARRTEXT", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, ArgCol)))
            If FindInArgColRetVal <> "" Then
                Me.Txtnarration.Text = FindInArgColRetVal
            End If
            i = FindIndexInTB(MSFgTrialBal, Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, TBIndexCol)), Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, ArgCol)))
            If i <> -1 Then
                If Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "Y" Then
                    SetNarrationCaption("GROUP")
                ElseIf Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "N" Then
                    SetNarrationCaption("LEDGER")
                End If
            Else
                Exit Sub
            End If
            NarrOpt = getArgColVal("NARROPT", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, ArgCol)))
            If NarrOpt <> "" Then
                If UCase(Trim(NarrOpt)) = UCase(NarrationOptionAlongWithDesc) Then
                    Optnarration(0).Checked = True
                ElseIf UCase(Trim(NarrOpt)) = NarrationOptionGrpEnd Then
                    Optnarration(2).Checked = True
                End If
            End If
            ' The balance sheet and profit and loss branches pass their grid to
            ' DisplayFraNarration rather than using the inline placement of the schedule branch.
            Call DisplayFraNarration(MsfgBS)
            ' Same title trimming as the schedule branch, but without the check on the first
            ' column.
            If Optnarration(0).Checked = True And Trim(Txtnarration.Text) <> "" Then
                If InStrRev(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col), "(", -1, CompareMethod.Binary) > 0 Then
                    lblNarrTitle.Text = Trim(Mid(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col), 1, InStrRev(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col), "(", -1, CompareMethod.Binary) - 1))
                Else
                    lblNarrTitle.Text = Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col))
                End If
            Else
                lblNarrTitle.Text = Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col))
            End If
            Txtnarration.SelectionStart = Len(Txtnarration.Text)
            Txtnarration.Focus()
        ElseIf MsfgPL.Visible = True Then
            ' Applies the same column mapping as the balance sheet branch, using the profit and
            ' loss column set.
            If MsfgPL.Col = PLDespCol1 Then
                ArgCol = PLArgCol1
                TBIndexCol = PLTBIndexCol1
                SchOrgNumCol = PLSchCol1
            ElseIf MsfgPL.Col = PLDespCol2 Then
                ArgCol = PLArgCol2
                TBIndexCol = PLTBIndexCol2
                SchOrgNumCol = PLSchCol2
            End If
            FindInArgColRetVal = getArgColVal("NARRTEXT", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, ArgCol)))
            If FindInArgColRetVal <> "" Then
                Me.Txtnarration.Text = FindInArgColRetVal
            End If
            i = FindIndexInTB(MSFgTrialBal, Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, TBIndexCol)), Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, ArgCol)))
            If i <> -1 Then
                If Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "Y" Then
                    SetNarrationCaption("GROUP")
                ElseIf Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "N" Then
                    SetNarrationCaption("LEDGER")
                End If
            Else
                Exit Sub
            End If
            NarrOpt = getArgColVal("NARROPT", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, ArgCol)))
            If NarrOpt <> "" Then
                If UCase(Trim(NarrOpt)) = UCase(NarrationOptionAlongWithDesc) Then
                    Optnarration(0).Checked = True
                ElseIf UCase(Trim(NarrOpt)) = NarrationOptionGrpEnd Then
                    Optnarration(2).Checked = True
                End If
            End If
            Call DisplayFraNarration(MsfgPL)
            If Optnarration(0).Checked = True And Trim(Txtnarration.Text) <> "" Then
                If InStrRev(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col), "(", -1, CompareMethod.Binary) > 0 Then
                    lblNarrTitle.Text = Trim(Mid(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col), 1, InStrRev(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col), "(", -1, CompareMethod.Binary) - 1))
                Else
                    lblNarrTitle.Text = Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col))
                End If
            Else
                lblNarrTitle.Text = Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col))
            End If
            Txtnarration.SelectionStart = Len(Txtnarration.Text)
            Txtnarration.Focus()
        End If
        ' Doubling each "&" makes the ampersand show as a literal character instead of being read
        ' as a mnemonic prefix; the early exits above skip this step.
        lblNarrTitle.Text = Replace(lblNarrTitle.Text, "&", "&&")
        Exit Sub
ErrHandler:
        ' Logs the error text, ten spaces and the method name, so a failure in any step leaves the
        ' frame in whatever state it had reached.
        msglog(Err.Description & Space(10) & "MnuNarrationBSPL_Click", False, True)

    End Sub

    ''' <summary>
    ''' Opens the editor for the trial balance row itself, so no index lookup is needed: the
    ''' argument key comes from column 21 and the group/ledger flag from column 18 of the current
    ''' row. The frame size and button layout are not worked out here, so the layout from the last
    ''' BS/PL call is used.
    ''' </summary>
    Private Sub MnuNarrationTB_Click()
        Dim FindInArgColRetVal As String

        On Error GoTo ErrHandler
        Txtnarration.Text = ""
        Optnarration(1).Checked = True

        FindInArgColRetVal = getArgColVal("NARRTEXT", Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21)))

        If FindInArgColRetVal <> "" Then
            Me.Txtnarration.Text = FindInArgColRetVal
        End If

        ' Any column 18 value other than "Y" or "N" leaves the caption unchanged.
        If Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18)) = "Y" Then
            SetNarrationCaption("GROUP")
        ElseIf Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18)) = "N" Then
            SetNarrationCaption("LEDGER")
        End If

        Dim NarrOpt As String
        NarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21)))
        If NarrOpt <> "" Then
            If UCase(Trim(NarrOpt)) = UCase(NarrationOptionAlongWithDesc) Then
                Optnarration(0).Checked = True
            ElseIf UCase(Trim(NarrOpt)) = NarrationOptionGrpEnd Then
                Optnarration(2).Checked = True
            End If
        End If

        ' Puts the frame just below the current cell, adding the grid's cell offsets in twips to
        ' its top and left.
        FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.MSFgTrialBal.Top) + MSFgTrialBal.CellTop + MSFgTrialBal.CellHeight)
        FraNarration.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)
        ' The frame's bottom is compared with the grid height alone, and if it is larger the frame
        ' is moved up by its own height to sit above the cell.
        If VB6.PixelsToTwipsY(FraNarration.Top) + VB6.PixelsToTwipsY(FraNarration.Height) > VB6.PixelsToTwipsY(MSFgTrialBal.Height) Then
            FraNarration.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.MSFgTrialBal.Top) - VB6.PixelsToTwipsY(FraNarration.Height) + MSFgTrialBal.CellTop)
        End If
        imgclose(4).Top = VB6.TwipsToPixelsY(200)
        imgclose(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraNarration.Width) - VB6.PixelsToTwipsX(imgclose(4).Width) - 100)
        FraNarration.Visible = True
        FraNarration.BringToFront()

        ' Puts the caret after any loaded text so that typing adds to it.
        Txtnarration.SelectionStart = Len(Txtnarration.Text)

        Txtnarration.Focus()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MnuNarrationTB_Click", False, True)

    End Sub

End Class
