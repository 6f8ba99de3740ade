' Handles keys typed into the text box that edits cells of the msfg1 grid, turning navigation and
' command keys into grid actions. Each key first passes the UnlockWithMsg gate and updates
' movewhere. Page and arrow keys validate the current cell and stop with a message on failure.
' Otherwise they add or remove rows, write the edited text back into the grid by the row's format
' code, and forward the key through SendKeysNew. F4, F3, the context-menu key and Ctrl+K run list,
' add-item, menu and link actions, and a KeyCode of 0 marks a key as consumed for the final
' suppression check.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Collections.Generic

Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form-level flag set on every key that gets past the unlock and row checks: True only for
    ''' Enter with Shift alone held, False for everything else.
    ''' </summary>
    Dim movewhere As Boolean

    Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim msg As String
        ' KeyData carries modifier bits above the low 16 bits, so dividing by &H10000 gives Shift
        ' = 1, Control = 2, Alt = 4, summed when combined; Ctrl+Shift gives 3, so tests such as
        ' shift = 1 mean Shift alone.
        Dim shift As Integer = eventArgs.KeyData \ &H10000
        Dim colno As Integer
        Dim fmt As String, col As String
        Dim equalstring As String
        On Error GoTo ErrHandler


        ' When UnlockWithMsg returns False the key is swallowed and nothing else runs.
        If UnlockWithMsg(Me, 0, True, False) = False Then KeyCode = 0 : eventArgs.SuppressKeyPress = True : Exit Sub
        If KeyCode = System.Windows.Forms.Keys.Enter And shift = 1 Then
            movewhere = True
        Else

            movewhere = False
        End If

        ' rowsel must be a real row before any TextMatrix read below; note this exit leaves the
        ' keypress unsuppressed.
        If rowsel >= msfg1.Rows Then Exit Sub

        ' In LIST cells whose grid text has no colon, the caret is kept past the first double
        ' space. With "AB  xyz", InStr gives 3, so a Left press at 0-based caret 4 or less puts
        ' the caret at 4 (the "x") and drops the key.
        If (KeyCode = System.Windows.Forms.Keys.Left Or KeyCode = System.Windows.Forms.Keys.Home) And InStr(1, DefaultListCheck(msfg1, rowsel, colsel, 0), "LIST") > 0 Then
            If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") = 0 Then
                If InStr(1, LTrim(txtinput.Text), "  ") > 0 And txtinput.SelectionStart < InStr(1, LTrim(txtinput.Text), "  ") + 2 Then
                    KeyCode = 0
                    txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
                Else
                    ' Home is only reached here when the caret already sits past the gap, and it
                    ' lands on the same position p + 1 as Left does.
                    If InStr(1, LTrim(txtinput.Text), "  ") > 0 And KeyCode = System.Windows.Forms.Keys.Home Then
                        KeyCode = 0
                        txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 2 - 1
                    End If
                End If

            End If
        End If

        ' A nonzero shift value counts as True, so this block also runs for any key pressed with a
        ' modifier held, not only Delete and Backspace.
        If KeyCode = System.Windows.Forms.Keys.Delete Or KeyCode = System.Windows.Forms.Keys.Back Or shift Then
            fmt = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
            CheckAndChangeLockedCellToEdit(msfg1, fmt, rowsel, colsel)


            ' Only uppercase "L" matches, while "W" is matched in either case. Exit Sub skips the
            ' final suppression line, so only Delete and Backspace keypresses are suppressed here.
            If Mid(Trim(fmt), 1, 1) = "L" Or Mid(UCase(Trim(fmt)), 1, 1) = "W" Then
                eventArgs.SuppressKeyPress = (KeyCode = System.Windows.Forms.Keys.Delete Or KeyCode = System.Windows.Forms.Keys.Back)
                KeyCode = 0
                Exit Sub
            End If


            ' For M, N, J and B formats, Delete at caret 0 cannot remove a leading "=" while other
            ' characters follow it; a lone "=" can still be deleted.
            If KeyCode = System.Windows.Forms.Keys.Delete Then
                If fmt = "M" Or fmt = "N" Or fmt = "J" Or fmt = "B" Then
                    If Mid(txtinput.Text, 1, 1) = "=" Then

                        If txtinput.SelectionStart = 0 And Len(txtinput.Text) > 1 Then
                            KeyCode = 0
                            eventArgs.SuppressKeyPress = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' Delete in a LIST cell leaves before any later key test and lets the text box perform
            ' the deletion.
            If UCase(Trim(DefaultListCheck(msfg1, rowsel, colsel, 0))) = "LIST" And KeyCode = System.Windows.Forms.Keys.Delete Then
                Exit Sub
            End If
        End If

        ' A failed validation returns the user to the editor with all text selected. On success
        ' the grid takes focus so the resent PageDown scrolls it, and makeinvisible runs
        ' afterwards.
        If KeyCode = System.Windows.Forms.Keys.PageDown Then
            msg = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, False, False, "")
            If msg <> "" Then MsgBoxvb6(msg, MsgBoxStyle.Information, "Welrezo") : txtinput.Focus() : txtinput.SelectionStart = 0 : txtinput.SelectionLength = Len(txtinput.Text) : Exit Sub
            If traverseflag = False Then Call checkforaddrow(msfg1, 0)

            removeblankrow(msfg1, False, False, 0, False)
            msfg1.Focus()

            SendKeysNew("{pgdn}", False)

            makeinvisible()
        ElseIf KeyCode = System.Windows.Forms.Keys.PageUp Then


            ' Same sequence as PageDown, forwarding PageUp instead.
            msg = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, False, False, "")
            If msg <> "" Then MsgBoxvb6(msg, MsgBoxStyle.Information, "Welrezo") : txtinput.Focus() : txtinput.SelectionStart = 0 : txtinput.SelectionLength = Len(txtinput.Text) : Exit Sub
            If traverseflag = False Then Call checkforaddrow(msfg1, 0)

            removeblankrow(msfg1, False, False, 0, False)


            msfg1.Focus()

            SendKeysNew("{pgup}", False)

            makeinvisible()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then


            ' Up adds CheckValidation_Subwindow and a write-back of the edited value before
            ' moving.
            msg = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, False, False, "")
            If msg <> "" Then MsgBoxvb6(msg, MsgBoxStyle.Information, "Welrezo") : txtinput.Focus() : txtinput.SelectionStart = 0 : txtinput.SelectionLength = Len(txtinput.Text) : Exit Sub


            CheckValidation_Subwindow()

            If traverseflag = False Then Call checkforaddrow(msfg1, 0)

            removeblankrow(msfg1, False, False, 0, False)

            fmt = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
            CheckAndChangeLockedCellToEdit(msfg1, fmt, rowsel, colsel)


            ' Numeric-style formats are evaluated and formatted in txtdummy, so txtinput keeps its
            ' typed text while the grid cell receives the currformat result.
            If Mid(Trim(fmt), 1, 1) = "N" Or Mid(Trim(fmt), 1, 1) = "M" Or Mid(Trim(fmt), 1, 1) = "J" Or Mid(Trim(fmt), 1, 1) = "B" Or Mid(Trim(fmt), 1, 2) = "KS" Or Mid(Trim(fmt), 1, 2) = "KC" Or Mid(Trim(fmt), 1, 2) = "KA" Then
                txtdummy.Text = txtinput.Text
                frmmain.evalrs(txtdummy)
                txtdummy.Text = currformat(txtdummy.Text, True, fmt, False, False)
                msfg1.set_TextMatrix(rowsel, colsel, txtdummy.Text)
            Else
                ' A non-empty text that fails the date check keeps the editor visible and focused
                ' with the text selected; empty text is allowed to move.
                If Mid(Trim(fmt), 1, 1) = "D" Then
                    If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
                        If Trim(txtinput.Text) <> "" Then showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip, False) : KeyCode = 0 : txtinput.Visible = True : txtinput.Focus() : txtinput.SelectionStart = 0 : txtinput.SelectionLength = Len(txtinput.Text) : Exit Sub
                    End If
                ElseIf Mid(Trim(fmt), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then

                    ' For L formats with a "P" control, True from LockedListLostfocus accepts the
                    ' choice by calling the list's KeyPress handler with Chr(13). Otherwise
                    ' LockedListFocusIfEmpty can cancel the move.
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                        lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), False)
                    Else
                        If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then KeyCode = 0 : Exit Sub
                    End If
                End If
            End If

            ' The editor is repositioned on the current cell before {UP} is forwarded, and the
            ' list is then hidden.
            focusinputcell(msfg1, txtinput, rowsel, colsel, False)

            SendKeysNew("{UP}", False)

            lstsalaryitems.Visible = False
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then

            msg = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, False, False, "")
            If msg <> "" Then MsgBoxvb6(msg, MsgBoxStyle.Information, "Welrezo") : txtinput.Focus() : txtinput.SelectionStart = 0 : txtinput.SelectionLength = Len(txtinput.Text) : Exit Sub

            CheckValidation_Subwindow()

            If traverseflag = False Then checkforaddrow(msfg1, 0)

            removeblankrow(msfg1, False, False, 0, False)

            ' While the list is shown, Down moves its selection one item forward and stops at the
            ' last item. Validation and row cleanup have already run by then.
            If lstsalaryitems.Visible = True Then
                lstsalaryitems.BringToFront()
                lstsalaryitems.Focus()
                If lstsalaryitems.Items.Count > 1 Then
                    If lstsalaryitems.SelectedIndex + 1 < lstsalaryitems.Items.Count Then
                        lstsalaryitems.SelectedIndex = lstsalaryitems.SelectedIndex + 1
                    End If
                End If
                Exit Sub
            End If


            ' Same write-back as the Up branch; unlike Up, the list is not hidden after {DOWN} is
            ' sent.
            fmt = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
            CheckAndChangeLockedCellToEdit(msfg1, fmt, rowsel, colsel)

            If Mid(Trim(fmt), 1, 1) = "N" Or Mid(Trim(fmt), 1, 1) = "M" Or Mid(Trim(fmt), 1, 1) = "J" Or Mid(Trim(fmt), 1, 1) = "B" Or Mid(Trim(fmt), 1, 2) = "KS" Or Mid(Trim(fmt), 1, 2) = "KC" Or Mid(Trim(fmt), 1, 2) = "KA" Then
                txtdummy.Text = txtinput.Text
                frmmain.evalrs(txtdummy)
                txtdummy.Text = currformat(txtdummy.Text, True, fmt, False, False)
                msfg1.set_TextMatrix(rowsel, colsel, txtdummy.Text)
            Else
                If Mid(Trim(fmt), 1, 1) = "D" Then
                    If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
                        If Trim(txtinput.Text) <> "" Then
                            showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip, False)
                            KeyCode = 0
                            txtinput.Visible = True
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            txtinput.Focus()
                            Exit Sub
                        End If
                    End If
                ElseIf Mid(Trim(fmt), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                        lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), False)
                    Else
                        If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then KeyCode = 0 : Exit Sub
                    End If
                End If
            End If

            focusinputcell(msfg1, txtinput, rowsel, colsel, False)

            SendKeysNew("{DOWN}", False)
        ElseIf KeyCode = System.Windows.Forms.Keys.F4 And shift = 0 Then
            ' F4 without modifiers stops when first_inputcol_blank reports True.
            If first_inputcol_blank(msfg1, rowsel, colsel, pictooltip, lbltooltip, False, "") Then Exit Sub

            ' Column 10 holds a control spec. With "P" applying to this column plus an "L", the
            ' text after the first L names the category used to build Lstfbt from the grid.
            If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "P") > 0 And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "L") > 0 Then
                    col = Mid(msfg1.get_TextMatrix(rowsel, 10), InStr(1, UCase(msfg1.get_TextMatrix(rowsel, 10)), "L") + 1)

                    equalstring = ""

                    If InStr(1, col, "ÿ") > 0 Then
                        ' An optional filter sits between two ÿ marks: "DeptÿSalesÿ" has ÿ at 5
                        ' and 11, so equalstring = Mid(col, 6, 5) = "Sales" and col = "Dept". A
                        ' closing ÿ is expected.
                        equalstring = Mid(col, InStr(1, col, "ÿ") + 1, InStr(InStr(1, col, "ÿ") + 1, col, "ÿ") - InStr(1, col, "ÿ") - 1)
                        col = Mid(col, 1, InStr(1, col, "ÿ") - 1)
                    End If

                    ' The category is searched from the row below rowsel; the column found feeds
                    ' select_from_grid, and displaylistbox_common shows Lstfbt.
                    colno = searchforcategory(msfg1, col, rowsel + 1, 0, "")

                    select_from_grid(msfg1, colno, Lstfbt, col, 0, equalstring, Me)

                    displaylistbox_common(msfg1, Lstfbt, txtinput, pictooltip, 0, Me)

                Else
                    ' Without "L" the list is filled from rssublist with an empty string, whereas
                    ' the branch below passes the current text.
                    selectfromlist(msfg1, "", lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
                    displaylistbox_common(msfg1, lstsalaryitems, txtinput, pictooltip, 0, Nothing)

                End If
            Else
                selectfromlist(msfg1, txtinput.Text, lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
                displaylistbox_common(msfg1, lstsalaryitems, txtinput, pictooltip, 0, Nothing)

            End If
        End If
        ' These checks are separate If blocks, so they run after the navigation chain; the
        ' context-menu key with no modifiers opens the popup menu.
        If shift = 0 And KeyCode = System.Windows.Forms.Keys.Apps Then


            ShowPopUpMnu_TxtBoxRytClk(Me, msfg1, txtinput, rowsel, colsel, True, False, False)

        End If
        If KeyCode = System.Windows.Forms.Keys.F3 And shift = 0 Then
            ' F3 reads msfg1.Row and msfg1.Col rather than rowsel and colsel, and passes the
            ' column instead of -1.
            fmt = checkfordatavalidity(Trim(msfg1.get_TextMatrix(msfg1.Row, 11)), Trim(msfg1.get_TextMatrix(msfg1.Row, 15)), msfg1.Col)

            ' Adding items and checking for a new row are skipped for L or W formats that have a
            ' "P" control.
            If Not ((Mid(Trim(fmt), 1, 1) = "L" Or Mid(Trim(fmt), 1, 1) = "W") And ThisColHasControl(msfg1.get_TextMatrix(msfg1.Row, 10), "P", msfg1.Col, "", False)) Then
                Add_items_to_List(msfg1, rssublist, msfg1.Row, msfg1.Col, txtinput)
                checkforaddrow(msfg1, 0)
            End If
        End If
        ' shift = 2 means Control alone, so this is Ctrl+K.
        If KeyCode = System.Windows.Forms.Keys.K And shift = 2 Then
            OpenLinkOrPath(txtinput, 1, Me)
        End If
        ' Any branch that set KeyCode to 0 and reached this line has its keypress suppressed;
        ' branches that exited earlier set suppression themselves or not at all.
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ErrHandler:
        ' Errors are logged with the handler name after ten spaces, and the key is left
        ' unsuppressed.
        msglog(Err.Description & VB.Space(10) & "txtinput_KeyDown", False, True)
    End Sub

End Class
