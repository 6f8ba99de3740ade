' Handles editing in the settings form's options grid: a double-click, or a click on a cell's
' image, passes the cell to placeControlInOptGrid; placeListBox drops a list of choices under the
' cell; and releasing the mouse on that list writes the choice back into the cell. The edited cell
' is addressed through the shared form fields OptOldRow and OptOldCol, which must already point at
' that cell when lstOpts_MouseUp or ValidateSettings runs. Before writing, the list handler
' applies rules keyed on the option code in column 15. These rules can show a numbered message,
' clear a paired column, or cancel the write. ProcessHideFormula sizes grid columns from one
' formula row, and each routine here reports errors through msglog instead of raising them.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form
    'These variables are used to store the Old/previously clicked cell's coordinates in Options grid

    Private Sub lstOpts_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstOpts.MouseUp
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim ch As Integer
        Dim pwdcolumn As Integer
        Dim Hide_row As Integer
        Dim Col_levelid As Integer
        Dim Colvalue_row As Integer
        Dim vbresp As MsgBoxResult
        Dim l_dispmessage, s_message, l_messagecode, line_id As String
        On Error GoTo ErrHandler
        Dim ConnControl As Integer
        ' Column indexes in the options grid: 3 holds the option value, 4 a second value that must
        ' not repeat column 3, 8 a marker choosing the rule set (empty, "P" or
        ' opt_PrgAndUserLevel), 22 a level id, and 15 the option code such as TB_FORMAT;
        ' Colvalue_row and Hide_row are columns despite their names.
        ch = 3 ' Option Value Column
        pwdcolumn = 4
        Colvalue_row = 8
        Col_levelid = 22
        Hide_row = 15

        ' The file-lock check runs only on the first edit of the value column; ForLockCheck = 1
        ' stops it from repeating, and a lock found by CheckFileLock abandons the edit before
        ' anything is written.
        If OptOldCol = ch Then
            If ForLockCheck <> 1 Then
                If CheckFileLock(8, False, False, "") Then Exit Sub
                ForLockCheck = 1
            End If
        End If

        ' Switching TB_FORMAT to Horizontal is checked only when the choice differs from the
        ' current cell, so re-picking the same value never triggers message 3162.
        If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "TB_FORMAT" AndAlso
            UCase(Trim(lstOpts.Text)) = UCase(Trim("Horizontal")) AndAlso UCase(Trim(lstOpts.Text)) <> UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol))) Then
            ' The two empty Then branches (vertical with column 4 empty or vertical, or horizontal
            ' with column 4 vertical) fall through to the data check; any other pairing jumps to
            ' L1 with ConnControl = 0 and allows the change.
            If (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, 3))) = UCase(Trim("vertical"))) AndAlso (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, 4))) = UCase(Trim("")) OrElse UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, 4))) = UCase(Trim("vertical"))) Then
            ElseIf (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, 3))) = UCase(Trim("Horizontal"))) AndAlso UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, 4))) = UCase(Trim("vertical")) Then
            Else
                ConnControl = 0
                GoTo L1
            End If
            ' The switch is blocked only when frmTB already has entered data and IsTBvertical
            ' reports a vertical layout.
            If (frmTB.IsTBdataEntered = True) AndAlso (IsTBvertical() = True) Then
                ConnControl = 1
            Else
                ConnControl = 0
            End If
L1:
            ' A blocked switch exits before the commit below, so the cell keeps its old value and
            ' the list stays as it is.
            If ConnControl <> 0 Then
                line_id = "3162"
                l_dispmessage = ""
                s_message = ""
                l_messagecode = ""
                Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                MsfgOptionsGrid.Focus()
                Exit Sub
            End If
        End If

        'TEST FOR PASSWORD HIDE
        If OptOldCol = pwdcolumn And (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Colvalue_row))) = "") Then
            ' Editing column 4 when column 8 is empty: picking the same value that column 3
            ' already holds is refused, the cell is cleared if it held anything, and the routine
            ' exits without committing.
            If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, ch))) = UCase(Trim(lstOpts.Text)) Then
                lstOpts.Visible = False
                If MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol) = "" Then
                    line_id = "941"
                    l_dispmessage = ""
                    s_message = ""
                    l_messagecode = ""
                    Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                Else
                    MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol) = ""
                    line_id = "942"
                    l_dispmessage = ""
                    s_message = ""
                    l_messagecode = ""
                    Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                End If
                MsfgOptionsGrid.Focus()
                Exit Sub
            Else
                ' For the two e-file password options, choosing NO only shows message 1936; the
                ' choice is still committed below.
                If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "EFILE_PSWD" Or UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "GST_EFILE_PSWD" Then
                    If UCase(Trim(lstOpts.Text)) = "NO" Then
                        line_id = "1936"
                        l_dispmessage = ""
                        s_message = ""
                        l_messagecode = ""
                        Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                    End If
                End If
            End If
        ElseIf OptOldCol = Col_levelid And (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Colvalue_row))) = opt_PrgAndUserLevel) Then
            ' Same refusal for the level id column: its value may not equal column 3, so message
            ' 1468 or 1469 is shown and nothing is committed.
            If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, ch))) = UCase(Trim(lstOpts.Text)) Then
                lstOpts.Visible = False
                If MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol) = "" Then
                    line_id = "1468"
                    l_dispmessage = ""
                    s_message = ""
                    l_messagecode = ""
                    Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                Else
                    MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol) = ""
                    line_id = "1469"
                    l_dispmessage = ""
                    s_message = ""
                    l_messagecode = ""
                    Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                End If
                MsfgOptionsGrid.Focus()
                Exit Sub
            End If
        ElseIf OptOldCol = ch And (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Colvalue_row))) = opt_PrgAndUserLevel) Then
            ' Here the new column 3 value wins: a level id equal to it is blanked instead of the
            ' edit being refused.
            If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Col_levelid))) = UCase(Trim(lstOpts.Text)) Then
                MsfgOptionsGrid.TextMatrix(OptOldRow, Col_levelid) = ""
            End If
        ElseIf OptOldCol = ch And (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Colvalue_row))) = "") Then
            ' With column 8 empty, a column 3 choice that equals column 4 clears column 4; for
            ' example, picking "Yes" when column 4 holds "yes" blanks column 4 (the comparison
            ' ignores case and padding).
            If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, pwdcolumn))) = UCase(Trim(lstOpts.Text)) Then
                MsfgOptionsGrid.TextMatrix(OptOldRow, pwdcolumn) = ""
                If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "EFILE_PSWD" Or UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "GST_EFILE_PSWD" Then
                    If UCase(Trim(lstOpts.Text)) = "NO" Then
                        line_id = "1943"
                        l_dispmessage = ""
                        s_message = ""
                        l_messagecode = ""
                        Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                    End If
                End If
            Else
                If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "EFILE_PSWD" Or UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "GST_EFILE_PSWD" Then
                    If UCase(Trim(lstOpts.Text)) = "NO" Then
                        line_id = "1943"
                        l_dispmessage = ""
                        s_message = ""
                        l_messagecode = ""
                        Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                    End If
                End If
            End If
        ElseIf OptOldCol = ch And (UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Colvalue_row))) = "P") Then
            If UCase(Trim(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "PASSWORD_PROTECT" Then
                If UCase(Trim(lstOpts.Text)) = "YES" Then
                    ' The confirmation text differs by product mode: code 2007 when GST_Software
                    ' is 1, otherwise 2005.
                    If (GST_Software = 1) Then
                        l_messagecode = "2007"
                    Else
                        l_messagecode = "2005"
                    End If
                    ' MsgWelrezo's return is read as a dialog answer here; declining resets the
                    ' list text to "No", and that "No" is what gets committed below.
                    If MsgWelrezo(l_messagecode, "", "", "") = DialogResult.Yes Then
                        line_id = "2004"
                        l_dispmessage = ""
                        s_message = ""
                        l_messagecode = ""
                        Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
                    Else
                        lstOpts.Text = "No"
                    End If
                End If
            End If
        End If
        ' This check runs after every branch above that did not exit, whatever column is being
        ' edited.
        If Trim(UCase(MsfgOptionsGrid.TextMatrix(OptOldRow, Hide_row))) = "GSP_UPLOAD_METHOD" Then
            If UCase(Trim(lstOpts.Text)) = "YES" Then
                line_id = "2075"
                l_dispmessage = ""
                s_message = ""
                l_messagecode = ""
                Call MsgWelrezo(line_id, l_dispmessage, s_message, l_messagecode)
            End If
        End If

        ' Commit: the trimmed list text replaces the cell, then the list is hidden and focus goes
        ' back to the grid.
        MsfgOptionsGrid.TextMatrix(OptOldRow, OptOldCol) = Trim(lstOpts.Text)
        lstOpts.Visible = False
        MsfgOptionsGrid.Focus()
        ' Group type -1 (the default filter) keeps its row heights; other groups have them
        ' recalculated after every commit.
        If grpTypeDisplayed <> -1 Then
            Call setrowheight_ForHideRowformula(grpTypeDisplayed, True)
        End If
        Exit Sub
ErrHandler:
        ' line_id is reused to carry the log text, which joins the error description and the
        ' procedure name with ten spaces.
        line_id = Err.Description & Space(10) & "lstOpts_MouseUp"
        Call msglog(line_id, False, True)
    End Sub
    ''' <summary>
    ''' Positions and sizes a list box under the grid's current cell, widening it to fit its widest
    ''' item and flipping it above the cell when it would pass the bottom of the form; grid Cell*
    ''' values are in twips, so each control position is converted from pixels to twips, adjusted,
    ''' and converted back.
    ''' </summary>
    Private Sub placeListBox(ByRef lstsalaryitems As WinListBox, ByRef msfGrid As AxwingridCAERPV1.Axwingrid)
        Dim popupfrm As Object
        Dim pictooltip As System.Windows.Forms.PictureBox
        Dim n_itemwidth As Integer
        Dim n_largestitemwidth As Integer
        Dim c As Integer
        On Error GoTo ErrHandler
        ' Late-bound Object, so the pictooltip lookup below needs the hosting form to expose a
        ' member of that name.
        popupfrm = lstsalaryitems.FindForm
        lstsalaryitems.Font = VB6.FontChangeName(lstsalaryitems.Font, "Arial")
        lstsalaryitems.Font = VB6.FontChangeSize(lstsalaryitems.Font, CDec("9"))
        lstsalaryitems.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfGrid.Top) + msfGrid.CellTop + msfGrid.CellHeight)
        lstsalaryitems.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfGrid.Left) + msfGrid.CellLeft)
        lstsalaryitems.Width = VB6.TwipsToPixelsX(msfGrid.CellWidth)
        If lstsalaryitems.Items.Count > 0 Then
            ' The picture box is given the list's font so that txtsettings measures item text as
            ' it will actually render.
            pictooltip = popupfrm.pictooltip

            'Format the picture to be used by txtsettings to calculate the auto width of the list box
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lstsalaryitems.Font.Name)
            pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, lstsalaryitems.Font.SizeInPoints)
            pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, lstsalaryitems.Font.Bold)
            pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, lstsalaryitems.Font.Italic)
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lstsalaryitems.Font.Name)
            ' Starts at the current width in twips, so the list can only grow, never shrink below
            ' the cell width.
            n_largestitemwidth = VB6.PixelsToTwipsX(lstsalaryitems.Width)
            'determine the length width of the listbox based on the items entered in it
            For c = 0 To lstsalaryitems.Items.Count - 1
                ' txtsettings is called twice for the widest item; the comparison is done in twips
                ' against n_largestitemwidth.
                If txtsettings(lstsalaryitems.Items(c).ToString, pictooltip, False, True) > n_largestitemwidth Then ''Function Calculates thethe exact pixel width of the gridcell Text or combo box or list item
                    n_largestitemwidth = txtsettings(lstsalaryitems.Items(c).ToString, pictooltip, False, True)
                End If
            Next
            If n_largestitemwidth > VB6.PixelsToTwipsX(lstsalaryitems.Width) Then
                ' Lists of more than nine items get 350 twips of padding instead of 100.
                If lstsalaryitems.Items.Count > 9 Then
                    n_largestitemwidth = n_largestitemwidth + 350
                Else
                    n_largestitemwidth = n_largestitemwidth + 100
                End If
                ' Width is capped so the list's right edge does not pass the grid's right edge,
                ' measured from the cell's left.
                If n_largestitemwidth > VB6.PixelsToTwipsX(msfGrid.Width) - msfGrid.CellLeft Then
                    n_largestitemwidth = VB6.PixelsToTwipsX(msfGrid.Width) - msfGrid.CellLeft
                End If
                lstsalaryitems.Width = VB6.TwipsToPixelsX(n_largestitemwidth)
            End If
            'size the height of the listbox so that it completely encloses the entries and does not display scroll bars
            If lstsalaryitems.Items.Count < 2 Then
                ' Height rules: fewer than 2 items give 700 twips, 2–8 give 300 twips per item,
                ' 9–14 give 270 per item, and 15 or more a fixed 4000; for example, 5 items at 15
                ' twips per pixel give 5 × 20 = 100 pixels.
                lstsalaryitems.Height = VB6.TwipsToPixelsY(700)
            ElseIf lstsalaryitems.Items.Count < 9 Then
                lstsalaryitems.Height = lstsalaryitems.Items.Count * VB6.TwipsToPixelsY(300)
            ElseIf lstsalaryitems.Items.Count < 15 Then
                lstsalaryitems.Height = lstsalaryitems.Items.Count * VB6.TwipsToPixelsY(270)
            Else
                lstsalaryitems.Height = VB6.TwipsToPixelsY(4000)
            End If
            ' If the list would end within 250 twips of the form's bottom, it is moved to sit 25
            ' twips above the cell instead.
            If VB6.PixelsToTwipsY(lstsalaryitems.Top) + VB6.PixelsToTwipsY(lstsalaryitems.Height) > VB6.PixelsToTwipsY((Me.Height)) - 250 Then
                lstsalaryitems.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfGrid.Top) + msfGrid.CellTop) - VB6.PixelsToTwipsY(lstsalaryitems.Height) - 25)
                lstsalaryitems.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfGrid.Left) + msfGrid.CellLeft)
            End If
            ' When there is not enough room above either, the list is pinned to the top and shrunk
            ' to the space above the cell.
            If VB6.PixelsToTwipsY(lstsalaryitems.Top) < 0 Then
                lstsalaryitems.Top = 0
                lstsalaryitems.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfGrid.Top) + msfGrid.CellTop)
            End If
            lstsalaryitems.Visible = True
            lstsalaryitems.BringToFront()
            lstsalaryitems.Focus()
            ' Preselects the first item; with no items the method sizes the list but never shows
            ' it.
            lstsalaryitems.SetSelected(0, True)
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "placeListBox", False, True)
    End Sub
    ''' <summary>
    ''' Sets each column's width from the text in row colhideRow. "HIDE", empty, or non-numeric text
    ''' hides the column. "x=N" sets width N twips. A plain number N divides the grid width by N.
    ''' Any result over 1000 then loses 100 twips.
    ''' </summary>
    Private Sub ProcessHideFormula(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef colhideRow As Integer)
        Dim j As Integer
        Dim hidestr As String
        On Error GoTo ErrHandler
        For j = 0 To msfg1.Cols - 1
            ' Reads the formula cell for each column, including fixed columns, since j starts at
            ' 0.
            hidestr = UCase(Trim(msfg1.TextMatrix(colhideRow, j)))
            'if hide is there then hide the column
            If hidestr = "HIDE" Or (InStr(1, hidestr, "=") = 0 And Val(hidestr) = 0) Then
                msfg1.ColWidth(j) = 0
            ElseIf InStr(1, hidestr, "=") > 0 Then
                ' Only text after the first "=" counts; "W=1200" gives 1200, and text with "=" but
                ' no number after it gives 0, which hides the column.
                msfg1.ColWidth(j) = Val(Mid(hidestr, InStr(1, hidestr, "=") + 1))
                'if the colwidth is non zero and it is a formla (" /" sign) then do the
                'calculation
            ElseIf hidestr <> "" Then
                ' Reached only for a nonzero number; for example, "4" on a 6000-twip grid gives
                ' 1500, then the border trim lowers it to 1400.
                msfg1.ColWidth(j) = VB6.PixelsToTwipsX(msfg1.Width) / Val(hidestr)
            End If
            'to adjust the border line
            If msfg1.ColWidth(j) > 1000 Then msfg1.ColWidth(j) = msfg1.ColWidth(j) - 100
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ProcessHideFormula_frmSettings", False, True)
    End Sub
    Private Sub MsfgOptionsGrid_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgOptionsGrid.EnterCell
        On Error GoTo ErrHandler
        ' Selection colours are reapplied on each cell entry, but each property is set only when
        ' it differs from the required value.
        If System.Drawing.ColorTranslator.ToOle(MsfgOptionsGrid.ForeColorSel) <> 225 Then MsfgOptionsGrid.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
        If System.Drawing.ColorTranslator.ToOle(MsfgOptionsGrid.BackColorSel) <> &HFFE1E1 Then MsfgOptionsGrid.BackColorSel = System.Drawing.ColorTranslator.FromOle(&HFFE1E1)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MsfgOptionsGrid_EnterCell", False, True)
    End Sub
    ''' <summary>
    ''' Runs the option's validation rule on txtoptInput's text. The result is the text of a
    ''' Boolean, which callers convert with CBool. An error caught before a failure is detected
    ''' leaves "True".
    ''' </summary>
    Private Function ValidateSettings(ByVal setfocusBack As Boolean, ByRef txtdata As String) As String
        Dim validationstr As String
        Dim Returnstr As String
        Dim l_valDatacol As Integer
        On Error GoTo ErrHandler
        ValidateSettings = True
        l_valDatacol = 12
        ' The validation rule comes from column 12 of the edited row; an empty rule means the
        ' input always passes.
        validationstr = get_InputValidationdata(MsfgOptionsGrid.TextMatrix(OptOldRow, l_valDatacol), True)
        If validationstr <> "" Then
            ' A non-empty string returned here is the error message to show; an empty string means
            ' the input is valid.
            Returnstr = special_lostfocus_validations(MsfgOptionsGrid, txtoptInput.Text, validationstr, True, False, txtdata, 1, False)
            If Returnstr <> "" Then
                ValidateSettings = False
                MsgBoxvb6(Returnstr, MsgBoxStyle.Information, "Welrezo")
                ' Clears the caller's txtdata; callers that pass an expression in parentheses, as
                ' the mouse-down handler does, hand over a temporary copy, so their own value is
                ' unaffected.
                txtdata = ""
                ' With setfocusBack, the whole input is selected and refocused so the user can
                ' retype it at once.
                If setfocusBack Then
                    txtoptInput.SelectionStart = 0
                    txtoptInput.SelectionLength = Len(txtoptInput.Text)
                    txtoptInput.Focus()
                End If
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ValidateSettings", False, True)
    End Function
    Private Sub MsfgOptionsGrid_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgOptionsGrid.MouseDownEvent
        On Error GoTo ErrHandler
        Dim tempUcaseOptionName As String

        Dim l_helpColumn As Integer
        Dim l_optionColumn As Integer
        l_optionColumn = 1
        l_helpColumn = 0

        'first check if user has changed the control or not
        If txtoptInput.Visible Then
            ' An open text editor must pass validation first; on failure the click is ignored and
            ' the editor stays open with its text selected.
            If Not CBool(ValidateSettings(True, (txtoptInput.Text))) Then Exit Sub
        End If

        ' Both editors are hidden before any new cell is handled, so at most one editor is visible
        ' at a time.
        txtoptInput.Visible = False
        lstOpts.Visible = False
        MsfgOptionsGrid.Focus()

        ' Column 2 holds a help image: a click within 150 of the image's position opens help for
        ' the option named in column 0 instead of editing.
        If MsfgOptionsGrid.Col = 2 Then
            If clickOnImage(MsfgOptionsGrid, eventArgs.x, 150) Then
                tempUcaseOptionName = UCase(Trim(MsfgOptionsGrid.TextMatrix(MsfgOptionsGrid.Row, l_helpColumn)))
                ' Under setup option 2 the help feature must be licensed through
                ' ChkFeatureAvailable, or the click does nothing.
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then
                        Exit Sub
                    End If
                End If
                ''Function to open the help file for the selectedoption
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", tempUcaseOptionName, False, AppWinStyle.NormalFocus, -1, "")
            End If
        Else
            If clickOnImage(MsfgOptionsGrid, eventArgs.x, 150) Then
                ' In other columns, a click on the image behaves like a double-click and opens the
                ' editor for that cell.
                MsfgOptionsGrid_DblClick(MsfgOptionsGrid, New System.EventArgs())
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MsfgOptionsGrid_MouseDown", False, True)
    End Sub
    Private Sub MsfgOptionsGrid_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgOptionsGrid.DblClick
        On Error GoTo ErrHandler
        Dim l_helpColumn As Integer

        l_helpColumn = 11

        ' Opens an editor only if OptionCanBeChanged allows the current cell; the text in column
        ' 11 is passed to placeControlInOptGrid.
        If OptionCanBeChanged(MsfgOptionsGrid, (MsfgOptionsGrid.Row), (MsfgOptionsGrid.Col)) Then
            placeControlInOptGrid(MsfgOptionsGrid, (MsfgOptionsGrid.TextMatrix(MsfgOptionsGrid.Row, l_helpColumn)))
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MsfgOptionsGrid_MouseDown", False, True)
    End Sub

End Class
