' Opens an input text box over one grid cell, loads it with that cell's editable text, and stores
' a helper that turns comma-grouped amounts into numbers. Before placing the box, any pending
' formula work for the previously selected row runs, and hidden cells are passed to nextinputbox.
' The text is then chosen by column, list status and the row's validation code, and a cell formula
' replaces it when one exists. Alignment, font, colour, position and width are copied from the
' cell in twips and converted to pixels. Module-level rowsel, colsel, txtContent and the undo
' variables are shared with the rest of the module.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction
    ''' <summary>
    ''' Any runtime error jumps to ErrHandler, which only logs the message through msglog, so the
    ''' text box stays in whatever state it had reached.
    ''' </summary>
    Public Sub placetxtinput(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal row As Integer, ByVal col As Integer)
        Dim PinCode_Flag As Byte
        On Error GoTo ErrHandler
        Dim finalcont As String
        Dim temp As String
        Dim GbForm As Object = msfg1.FindForm()
        ' Leaves before anything is changed when UnlockWithMsg returns False for the form that
        ' owns the grid.
        If UnlockWithMsg(GbForm, 0, True, False) = False Then Exit Sub
        Call AddToLast100EventsGrid("PTI")  '//placetxtinput
        placetxtflag = True
        Dim calcheck As Boolean
        calcheck = False
        frmmain.pictooltip.Visible = False
        frmmain.lbltooltip.Visible = False
        lstsalaryitems_position(0, frmmain.lbltooltip)
        txtinput.MaxLength = 2000
        If UCase(msfg1.FindForm().Name) = UCase("frmforms") Or UCase(msfg1.FindForm().Name) = UCase("frmfbt") Then
            txtinput.BringToFront()
        End If
        ' rowsel still holds the previously selected row here, because it is reassigned only
        ' further down, so processformula recalculates that earlier row before the selection
        ' moves.
        If traverseflag = False Then
            If changeflag = True Then
                'value processform
                Processformula_calledproc = "placetxtinput"
                processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
                GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
            End If
            traverseflag = True
        End If

        ' A hidden row or column (height or width zero or less) is passed to nextinputbox, and
        ' rowsel and colsel keep their old values.
        If msfg1.RowHeight(row) <= 0 Or msfg1.ColWidth(col) <= 0 Then
            nextinputbox((msfg1), (txtinput), row, col, False, False, False)
            Exit Sub
        Else
            rowsel = row
            colsel = col
        End If
        ' Visible columns narrower than 75 are expanded first, so the CellLeft and CellWidth
        ' values read below describe the widened column.
        If msfg1.ColWidth(col) < 75 And msfg1.ColWidth(col) > 0 Then
            expandshrinkedcolumns(msfg1, row, col)
        End If
        ' Setting Row and Col makes the Cell properties read later (CellAlignment, CellLeft,
        ' CellFontSize, CellPicture) refer to this cell.
        msfg1.Row = rowsel
        msfg1.Col = colsel
        '======================================================================================================================
        'text of Asssmt System of previous year becomes numeric after 2016
        If colsel = 1 And UCase(Trim(DefaultListCheck(msfg1, rowsel, 1, 0))) = "LIST" Then
            If RemoveLstSpace(msfg1, rowsel, colsel) = 1 Then
                txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
            Else
                If ay_First_part >= 2016 And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) And Not UCase(msfg1.FindForm().Name) = UCase("FRMMAIN") Then
                    txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
                Else
                    If InStr(1, msfg1.TextMatrix(rowsel, colsel), "  ") = 0 Then
                        txtContent = Trim(msfg1.TextMatrix(rowsel, colsel)) & "  " '& empty space is added because the text after pointer is shifted left due to the list box possible options not existing in validation.
                    Else
                        ' Mid from Len minus 1 takes the last two characters. For example, "Old  "
                        ' has length 5, so the text from position 4 is "  ", and the trimmed text
                        ' gets its two trailing spaces back.
                        If Mid(msfg1.TextMatrix(rowsel, colsel), Len(msfg1.TextMatrix(rowsel, colsel)) - 1) = "  " Then
                            txtContent = Trim(msfg1.TextMatrix(rowsel, colsel)) & "  "
                        Else
                            txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
                        End If
                    End If
                End If
            End If
            'detecting list msfg1 coulmn and putting the text into it
        Else
            ' Only non-empty, non-date cells outside column 1 reach this branch.
            ' checkfordatavalidity reads columns 11 and 15, and the first one or two letters of
            ' its result choose how the text is formatted.
            If CommonObj.is_date_fromDLL(datevalidity(Trim(msfg1.TextMatrix(rowsel, colsel)), 0, 0)) = False And Len(Trim(msfg1.TextMatrix(rowsel, colsel))) <> 0 And colsel <> 1 Then
                temp = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                ' In non-GST mode, when the code starts with "X" and column 27 gives the exact
                ' pattern shown, PinCode_Flag is set, and the raw untrimmed text is kept further
                ' down.
                If GST_Software = 0 And Mid(Trim(temp), 1, 1) = "X" Then
                    If GetPatternString(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 27)), -1) = "[0-9][0-9][0-9][0-9A-Z][0-9A-Z][0-9A-Z][0-9A-Z]" Then
                        PinCode_Flag = 1
                    End If
                End If
                ' The raw text is kept for codes starting "KT", for "X" or "H" codes in GST mode,
                ' and for the pattern match above. Codes starting "A" get the trimmed text. All
                ' other codes go through Support.Format, except "L" codes where ThisColHasControl
                ' reports "P" for this column in column 10.
                If Mid(Trim(temp), 1, 2) <> "KT" And Not (GST_Software = 1 And (Mid(Trim(temp), 1, 1) = "X" Or Mid(Trim(temp), 1, 1) = "H")) And PinCode_Flag = 0 Then
                    If Mid(temp, 1, 1) <> "A" Then
                        txtContent = Support.Format(Trim(msfg1.TextMatrix(rowsel, colsel)), "")
                        If Mid(UCase(Trim(temp)), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                            txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
                        End If
                    Else
                        txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
                    End If
                Else
                    txtContent = msfg1.TextMatrix(rowsel, colsel)
                End If
                ' If formatting produced something that reads as a date, the trimmed raw text is
                ' used instead.
                If CommonObj.is_date_fromDLL(txtContent) = True Then
                    txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
                End If
            Else
                txtContent = Trim(msfg1.TextMatrix(rowsel, colsel))
            End If
        End If

        ' A non-empty result from getTxtboxformula overrides all the text chosen above. In the
        ' plain-text branch below, it is also written back into the cell.
        finalcont = getTxtboxformula(msfg1, rowsel, colsel)
        If finalcont <> "" Then
            txtContent = finalcont
            ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)
        End If

        txtinput.Text = ""

        ' Left- and right-centred cells map to Left and Right, and every other alignment becomes
        ' Center.
        If msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter Then
            txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        ElseIf msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter Then
            txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Else
            txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        End If

        Dim leftmrgn As Integer
        ' Only the part after the first colon is edited, unless column 19 contains "USER".
        ' leftmrgn is the width of the prefix plus one space, so the box starts after the label.
        ' For example, "Name:   Ravi" puts "Ravi" in the box and rewrites the cell as "Name:
        ' Ravi".
        If InStr(1, txtContent, ":") > 0 And InStr(1, msfg1.TextMatrix(rowsel, 19), "USER") = 0 Then
            txtinput.Text = Trim(Mid(Trim(msfg1.TextMatrix(rowsel, colsel)), InStr(1, txtContent, ":") + 1))
            leftmrgn = frmmain.contentwidth((Trim(Mid(Trim(msfg1.TextMatrix(rowsel, colsel)), 1, InStr(1, txtContent, ":")))), msfg1) + frmmain.contentwidth(" ", msfg1)
            msfg1.TextMatrix(rowsel, colsel) = Trim(Mid(Trim(msfg1.TextMatrix(rowsel, colsel)), 1, InStr(1, txtContent, ":"))) & " " & Trim(txtinput.Text)
        Else
            ' For cells with a picture, calcheck makes the Left calculation use a fixed 45 offset
            ' and ignore leftmrgn.
            If msfg1.CellPicture <> "" Then
                txtinput.Text = txtContent
                calcheck = True
            Else
                txtinput.Text = txtContent
                If finalcont <> "" Then
                    msfg1.TextMatrix(rowsel, colsel) = txtContent
                End If
                leftmrgn = 0
            End If
        End If
        If calcheck = False Then
            ' The offset depends on the rounded-down font size plus one: 14 gives 20, 13 gives 50,
            ' and 9 to 12 give 45. For example, size 8.25 gives 8 + 1 = 9, so the offset is 45.
            ' Any other size leaves Left unchanged.
            If Int(msfg1.CellFontSize) + 1 = 14 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 20)
            ElseIf Int(msfg1.CellFontSize) + 1 = 13 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 50)
            ElseIf Int(msfg1.CellFontSize) + 1 = 12 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 45)
            ElseIf Int(msfg1.CellFontSize) + 1 = 11 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 45)
            ElseIf Int(msfg1.CellFontSize) + 1 = 10 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 45)
            ElseIf Int(msfg1.CellFontSize) + 1 = 9 Then
                txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + leftmrgn + 45)
            End If
        Else
            txtinput.Left = TwipsToPixelsX(PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + 45)
        End If

        ' The width is the cell width less the label margin and 70 (bold) or 55 (other fonts). If
        ' the result would be negative, the previous width is kept.
        If msfg1.CellFontBold Then
            If msfg1.CellWidth - leftmrgn - 70 >= 0 Then
                txtinput.Width = TwipsToPixelsX(msfg1.CellWidth - leftmrgn - 70)
            End If
        Else
            If msfg1.CellWidth - leftmrgn - 55 >= 0 Then
                txtinput.Width = TwipsToPixelsX(msfg1.CellWidth - leftmrgn - 55)
            End If
        End If

        ' Room is kept for the cell's marker or icon. Only the first matching case applies: 425
        ' for column 1 with a column 17 entry, 300 for "P" rows with a picture, and 350 for the
        ' "±M±", "$%HLP$%" or "$%LW$%" markers with a picture.
        If colsel = 1 And Trim(msfg1.TextMatrix(msfg1.Row, 17)) <> "" And Trim(msfg1.TextMatrix(msfg1.Row, 17)) <> "-" Then
            txtinput.Width = TwipsToPixelsX(PixelsToTwipsX(txtinput.Width) - 425)
        ElseIf InStr(1, msfg1.TextMatrix(rowsel, 10), "P") > 0 And msfg1.CellPicture <> "" Then
            txtinput.Width = TwipsToPixelsX(PixelsToTwipsX(txtinput.Width) - 300)
        ElseIf (InStr(1, Trim(msfg1.TextMatrix(rowsel, 20)), "±M±") > 0 Or InStr(1, Trim(msfg1.TextMatrix(rowsel, 27)), "$%HLP$%") > 0) And msfg1.CellPicture <> "" Then
            txtinput.Width = TwipsToPixelsX(PixelsToTwipsX(txtinput.Width) - 350)
        ElseIf InStr(1, Trim(msfg1.TextMatrix(rowsel, 27)), "$%LW$%") > 0 And msfg1.CellPicture <> "" Then
            txtinput.Width = TwipsToPixelsX(PixelsToTwipsX(txtinput.Width) - 350)
        End If

        txtinput.Font = FontChangeBold(txtinput.Font, msfg1.CellFontBold)
        txtinput.Font = FontChangeName(txtinput.Font, msfg1.CellFontName)
        txtinput.Font = FontChangeSize(txtinput.Font, msfg1.CellFontSize)
        txtinput.Font = FontChangeItalic(txtinput.Font, msfg1.CellFontItalic)
        ' A cell back colour whose OLE value equals this constant is reset to white in the grid
        ' before the box copies it.
        If System.Drawing.ColorTranslator.ToOle(msfg1.CellBackColor) = 15000063 Then
            msfg1.CellBackColor = Color.White
        End If
        txtinput.BackColor = msfg1.CellBackColor
        txtinput.MaxLength = 2000
        ' The tooltip picture takes the text box's font so that txtsettings measures text as the
        ' box would show it.
        frmmain.pictooltip.Font = FontChangeName(frmmain.pictooltip.Font, txtinput.Font.Name)
        frmmain.pictooltip.Font = FontChangeSize(frmmain.pictooltip.Font, txtinput.Font.SizeInPoints)
        frmmain.pictooltip.Font = FontChangeBold(frmmain.pictooltip.Font, txtinput.Font.Bold)
        frmmain.pictooltip.Font = FontChangeItalic(frmmain.pictooltip.Font, txtinput.Font.Italic)
        txtinput.Height = TwipsToPixelsY(txtsettings("W", frmmain.pictooltip, True, False))
        ' The box is centred vertically on the cell and rounded with Int(x + 0.5). For example,
        ' CellTop 300, CellHeight 400 and a box height of 240 give 300 + 200 − 120 = 380 below the
        ' grid's top.
        txtinput.Top = Int(TwipsToPixelsY(PixelsToTwipsY(msfg1.Top) + msfg1.CellTop + (msfg1.CellHeight / 2) - (PixelsToTwipsY(txtinput.Height) / 2)) + 0.5)
        txtCurHeight = PixelsToTwipsY(txtinput.Height)
        txtCurTop = PixelsToTwipsY(txtinput.Top)
        ' Text wider than the box minus 200 widens the box. The width is capped at the form width
        ' minus CellLeft minus 600, with displayTxtBox called in that case; otherwise it becomes
        ' the text width plus 100. Short text instead shrinks a box wider than the cell to the
        ' cell width minus 100.
        If txtsettings((LTrim(txtinput.Text)), frmmain.pictooltip, False, True) > PixelsToTwipsX(txtinput.Width) - 200 Then
            If txtsettings((LTrim(txtinput.Text)), frmmain.pictooltip, False, True) >= PixelsToTwipsX(txtinput.FindForm.Width) - msfg1.CellLeft - 600 Then  'for reducing size of a text box when the content comes with next line
                txtinput.Width = TwipsToPixelsX(PixelsToTwipsX(txtinput.FindForm.Width) - msfg1.CellLeft - 600)
                displayTxtBox(txtinput, msfg1)
            Else
                txtinput.Width = TwipsToPixelsX(txtsettings(Trim(txtinput.Text), frmmain.pictooltip, False, True) + 100)
            End If
        Else
            If PixelsToTwipsX(txtinput.Width) > msfg1.CellWidth Then
                If msfg1.CellWidth - 100 >= 0 Then
                    txtinput.Width = TwipsToPixelsX(msfg1.CellWidth - 100)
                End If
            End If
        End If
        ' Undo values are captured only when no undo event is running, so an undo replay does not
        ' overwrite the values it is restoring.
        If UndoEventInProgress = 0 Then
            OldValue_forUndoCheck = msfg1.TextMatrix(rowsel, colsel)
            OldValue_forUndoSave = txtinput.Text
            NewValue_forUndoSave = ""
            UndoEvent_RowSel = rowsel
            UndoEvent_ColSel = colsel
            UndoEventFlag = 1
        End If
        ' The placement flag is lowered before the box is shown and focused.
        placetxtflag = False
        txtinput.Visible = True
        txtinput.BringToFront()
        SaveIOCellRetainVal(msfg1, rowsel, False)
        ' Focus is set only if the box is still visible after SaveIOCellRetainVal.
        If txtinput.Visible = True Then
            txtinput.Focus()
        End If
        txtinput.SelectionLength = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & " placetxtinput ", False, True)
    End Sub
    ''' <summary>
    ''' Commas are removed and the text is read with Val, which stops at the first character it
    ''' cannot read, so "1,234.50" gives 1234.5 and "12a" gives 12. When ay_First_part is 2023 or
    ''' later, the value is passed through Convert_to_cdec. If an error occurs after the comma
    ''' removal, the comma-stripped string held in the return variable is what gets returned.
    ''' </summary>
    Public Function val_clear_coma(ByVal inamt As String)
        On Error GoTo ErrHand
        val_clear_coma = Replace(inamt, ",", "")
        If ay_First_part >= 2023 Then
            Return Convert_to_cdec(Val(val_clear_coma))
        Else
            Return Val(val_clear_coma)
        End If
ErrHand:
        SpecialErrorMsgLog(Err.Description, "val_clear_coma", "inamt=" & inamt, Nothing, True, False, False, False, -1)
    End Function
End Module
