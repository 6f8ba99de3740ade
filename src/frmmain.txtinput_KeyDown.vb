' Handles key presses in the in-place editing text box that floats over the grid msfg1, acting on
' the cell at rowsel and colsel. Most navigation keys first check the current cell through
' check_current_cell_validation and stop, with the text reselected, if a message comes back.
' Otherwise they tidy rows with checkforaddrow and removeblankrow, hand focus to the grid and
' resend the key through SendKeysNew, so the grid makes the actual move. Up and Down also commit
' the typed value, either evaluating and formatting it or checking it as a date, according to the
' code returned by checkfordatavalidity. Function keys open lists, sub windows or links, and a
' KeyCode set to 0 has the key press suppressed at the end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' KeyData carries modifier flags above the low 16 bits (Shift &H10000, Control &H20000,
		' Alt &H40000), so integer division gives 1 for Shift, 2 for Ctrl and 4 for Alt, summed
		' when keys are combined; for example Ctrl+End is &H20023, and &H20023 \ &H10000 = 2.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Dim checkforr, slipcellval, formulavalue As String
		Dim formulakey As Integer
		Dim formulaflag As Boolean
		On Error GoTo txtinput_KeyDown_EH
		Dim i As Integer
		
		' While islocked is set, the handler does nothing else with the key.
		If islocked Then
			KeyCode = 0
			Exit Sub
		End If
		slipcellval = "" '
		' movewhere is shared form state; it is reset on every key and set only for Shift+Enter.
		movewhere = False
		If KeyCode = System.Windows.Forms.Keys.Enter And Shift = 1 Then
			movewhere = True
		End If
		
		' And binds tighter than Or, so this branch is taken for Delete with any modifiers, or for
		' Insert with Shift held.
		If KeyCode = System.Windows.Forms.Keys.Delete Or (Shift And 1) <> 0 And KeyCode = System.Windows.Forms.Keys.Insert Then
			checkforr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
			' Cells whose code starts with L or W reject both keys outright; only the W test
			' ignores case.
			If Mid(Trim(checkforr), 1, 1) = "L" Or Mid(UCase(Trim(checkforr)), 1, 1) = "W" Then
				KeyCode = 0
				eventArgs.SuppressKeyPress = True
				Exit Sub
			End If
			If KeyCode = System.Windows.Forms.Keys.Delete Then
				' For codes M, N, J and B a leading = starts the text; deleting that first
				' character with the caret at position 0 is blocked while more text follows it,
				' though a lone "=" can still be deleted.
				If checkforr = "M" OrElse checkforr = "N" OrElse checkforr = "J" OrElse checkforr = "B" Then
					If Mid(txtinput.Text, 1, 1) = "=" Then
						If txtinput.SelectionStart = 0 And Len(txtinput.Text) > 1 Then
							KeyCode = 0
							eventArgs.SuppressKeyPress = True
							Exit Sub
						End If
					End If
				End If
			End If
			' All other Delete and Shift+Insert presses go to textitemchange, and none of the
			' handling below runs for them.
			Call textitemchange(KeyCode)
			Exit Sub
		End If

        ' In list-type cells without a colon, the text holds a prefix followed by two spaces, and
        ' Left and Home keep the caret out of that prefix. Example: in "AB  Rent" InStr finds the
        ' spaces at 3, so a caret below 5 is moved to 4, just after them.
        If (KeyCode = System.Windows.Forms.Keys.Left Or KeyCode = System.Windows.Forms.Keys.Home) And InStr(1, DefaultListCheck(msfg1, rowsel, colsel), "LIST") > 0 Then
            If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") = 0 Then
                If InStr(1, LTrim(txtinput.Text), "  ") > 0 And txtinput.SelectionStart < InStr(1, LTrim(txtinput.Text), "  ") + 2 Then
                    KeyCode = 0
                    txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
                Else
                    ' Home is caught here even when the caret is already past the prefix, so it
                    ' lands just after the two spaces rather than at position 0.
                    If InStr(1, LTrim(txtinput.Text), "  ") > 0 And KeyCode = System.Windows.Forms.Keys.Home Then
                        KeyCode = 0
                        txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
                    End If
                End If
            End If
        End If

        ' Shift = 4 means Alt alone; Alt with S, H, B, C or O takes the head number held in the
        ' matching control and searches the grid for that head.
        If Shift = 4 Then
            formulaflag = False
            formulakey = 0
            Select Case KeyCode
                Case System.Windows.Forms.Keys.S
                    ' CShort raises an error for values outside the Short range, and the handler
                    ' at the end logs it.
                    formulakey = CShort(salaryhead.Value)
                    formulaflag = True
                Case System.Windows.Forms.Keys.H
                    formulakey = CShort(househead.Value)
                    formulaflag = True
                Case System.Windows.Forms.Keys.B
                    formulakey = CShort(businesshead.Value)
                    formulaflag = True
                Case System.Windows.Forms.Keys.C
                    formulakey = CShort(capitalgainhead.Value)
                    formulaflag = True
                Case System.Windows.Forms.Keys.O
                    formulakey = CShort(othersourceshead.Value)
                    formulaflag = True
            End Select

            If formulaflag = True Then
                ' New rows are checked for only when traverseflag is False, and always before
                ' blank rows are removed; the same order recurs in each branch below.
                If traverseflag = False Then checkforaddrow(msfg1)
                removeblankrow(msfg1)
                Call makeinvisible()
                searchhead(msfg1, formulakey)

            End If
        End If

        If Shift = 0 And KeyCode = System.Windows.Forms.Keys.F11 Then
            ' A non-empty message means the current cell fails validation, so the user sees it,
            ' the whole text is reselected for correction and the key goes no further. Each
            ' navigation branch below repeats this guard.
            slipcellval = check_current_cell_validation(msfg1, txtinput) '
            If slipcellval <> "" Then '
                MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                txtinput.Focus()
                txtinput.SelectionStart = 0 '
                txtinput.SelectionLength = Len(txtinput.Text) '
                Exit Sub
            End If
            ' Only the part of column 17 before the first plus sign is passed on, so "12+4" gives
            ' "12"; text without a plus passes whole.
            checkforr = Trim(msfg1.TextMatrix(rowsel, 17))
            If InStr(1, checkforr, "+") > 0 Then
                checkforr = Mid(checkforr, 1, InStr(1, checkforr, "+") - 1)
            End If
            ' proc_stack gains a marker before the sub window opens.
            proc_stack = proc_stack & ">bw"
            gotosubwindow(msfg1, "", checkforr) '
        Else
            If Shift = 0 And KeyCode = System.Windows.Forms.Keys.PageDown Then
                slipcellval = check_current_cell_validation(msfg1, txtinput) '
                If slipcellval <> "" Then '
                    MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                    txtinput.Focus()
                    txtinput.SelectionStart = 0 '
                    txtinput.SelectionLength = Len(txtinput.Text) '
                    Exit Sub
                End If
                If traverseflag = False Then checkforaddrow(msfg1)
                removeblankrow(msfg1)
                ' Focus moves to the grid before SendKeysNew, so the resent key is handled by the
                ' grid rather than by this text box.
                msfg1.Focus()
                SendKeysNew("{pgdn}")
                Call makeinvisible()
            Else
                If Shift = 0 And KeyCode = System.Windows.Forms.Keys.PageUp Then
                    slipcellval = check_current_cell_validation(msfg1, txtinput) '
                    If slipcellval <> "" Then '
                        MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                        txtinput.Focus()
                        txtinput.SelectionStart = 0 '
                        txtinput.SelectionLength = Len(txtinput.Text) '
                        Exit Sub
                    End If

                    If traverseflag = False Then checkforaddrow(msfg1)
                    removeblankrow(msfg1)
                    msfg1.Focus()
                    SendKeysNew("{pgup}")
                    Call makeinvisible()
                Else
                    ' (Shift And 2) tests only the Ctrl bit, so Ctrl+End also fires with Shift or
                    ' Alt held, unlike the Shift = 0 tests elsewhere.
                    If KeyCode = System.Windows.Forms.Keys.End And (Shift And 2) > 0 Then
                        slipcellval = check_current_cell_validation(msfg1, txtinput) '
                        If slipcellval <> "" Then '
                            MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                            txtinput.Focus()
                            txtinput.SelectionStart = 0 '
                            txtinput.SelectionLength = Len(txtinput.Text) '
                            Exit Sub
                        End If
                        If traverseflag = False Then checkforaddrow(msfg1)
                        removeblankrow(msfg1)
                        ' Unlike the PageUp and PageDown branches, this one hides lstsalaryitems
                        ' directly instead of calling makeinvisible.
                        lstsalaryitems.Visible = False
                        msfg1.Focus()
                        SendKeysNew("^{down}")
                    Else
                        If KeyCode = System.Windows.Forms.Keys.Home And (Shift And 2) > 0 Then
                            slipcellval = check_current_cell_validation(msfg1, txtinput) '
                            If slipcellval <> "" Then '
                                MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                                txtinput.Focus()
                                txtinput.SelectionStart = 0 '
                                txtinput.SelectionLength = Len(txtinput.Text) '
                                Exit Sub
                            End If
                            If traverseflag = False Then checkforaddrow(msfg1)
                            removeblankrow(msfg1)
                            lstsalaryitems.Visible = False
                            msfg1.Focus()
                            SendKeysNew("^{UP}")
                        Else
                            If Shift = 0 And KeyCode = System.Windows.Forms.Keys.Up Then
                                slipcellval = check_current_cell_validation(msfg1, txtinput) '
                                If slipcellval <> "" Then '
                                    MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                                    txtinput.Focus()
                                    txtinput.SelectionStart = 0 '
                                    txtinput.SelectionLength = Len(txtinput.Text) '
                                    Exit Sub
                                End If
                                ' checkforValidation runs after the message guard and before the
                                ' value is written back to the grid.
                                Call checkforValidation()
                                If traverseflag = False Then
                                    checkforaddrow(msfg1)
                                    ' In column 1 of a list row, two spaces are appended to the
                                    ' cell text, matching the separator that the Left and Home
                                    ' handling above looks for.
                                    If msfg1.Col = 1 And UCase(Trim(DefaultListCheck(msfg1, msfg1.Row, 1))) = "LIST" Then msfg1.Text = msfg1.Text & "  "
                                End If
                                lstsalaryitems.Visible = False
                                removeblankrow(msfg1)
                                checkforr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
                                ' Codes starting with N, M or B, or with KS or KA, are evaluated
                                ' through the hidden txtdummy box, formatted by currformat and
                                ' written into the grid cell, so the cell stores the computed
                                ' value, not the typed text.
                                If Mid(Trim(checkforr), 1, 1) = "N" OrElse Mid(Trim(checkforr), 1, 1) = "M" OrElse Mid(Trim(checkforr), 1, 1) = "B" OrElse Mid(Trim(checkforr), 1, 2) = "KS" OrElse Mid(Trim(checkforr), 1, 2) = "KA" Then
                                    txtdummy.Text = txtinput.Text
                                    Call evalrs(txtdummy) '
                                    txtdummy.Text = currformat(txtdummy.Text, True, checkforr) '
                                    msfg1.TextMatrix(rowsel, colsel) = txtdummy.Text
                                ElseIf Mid(Trim(checkforr), 1, 1) = "D" Then

                                    ' For date codes, non-empty text that fails datevalidity and
                                    ' the DLL check shows a tooltip and keeps the editor open on
                                    ' the cell; empty text passes.
                                    If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
                                        If Trim(txtinput.Text) <> "" Then
                                            showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip)
                                            KeyCode = 0
                                            txtinput.Visible = True
                                            txtinput.Focus()
                                            txtinput.SelectionStart = 0
                                            txtinput.SelectionLength = Len(txtinput.Text)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ' The editor is placed back on the cell before the arrow is
                                ' resent, so the grid moves from the edited cell.
                                focusinputcell(msfg1, txtinput, rowsel, colsel)
                                SendKeysNew("{UP}")
                            Else
                                If Shift = 0 And KeyCode = System.Windows.Forms.Keys.Down Then
                                    slipcellval = check_current_cell_validation(msfg1, txtinput) '
                                    If slipcellval <> "" Then '
                                        MsgBoxvb6(slipcellval, MsgBoxStyle.Information, "Welrezo") '
                                        txtinput.Focus()
                                        txtinput.SelectionStart = 0 '
                                        txtinput.SelectionLength = Len(txtinput.Text) '
                                        Exit Sub
                                    End If
                                    Call checkforValidation()
                                    ' Unlike Up, new rows are not checked for while the list box
                                    ' is open.
                                    If traverseflag = False And lstsalaryitems.Visible = False Then
                                        checkforaddrow(msfg1)
                                        If msfg1.Col = 1 And UCase(Trim(DefaultListCheck(msfg1, msfg1.Row, 1))) = "LIST" Then msfg1.Text = msfg1.Text & "  "
                                    End If
                                    removeblankrow(msfg1)

                                    ' With the list open, Down moves its selection one item on and
                                    ' stops at the last item; the cell is not committed and the
                                    ' key is not resent.
                                    If lstsalaryitems.Visible = True Then
                                        Call lstsalaryitems.BringToFront()
                                        lstsalaryitems.Focus()
                                        If lstsalaryitems.Items.Count > 1 Then
                                            If lstsalaryitems.SelectedIndex + 1 < lstsalaryitems.Items.Count Then lstsalaryitems.SelectedIndex = lstsalaryitems.SelectedIndex + 1
                                        End If
                                        Exit Sub
                                    End If

                                    checkforr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
                                    If Mid(Trim(checkforr), 1, 1) = "N" OrElse Mid(Trim(checkforr), 1, 1) = "M" OrElse Mid(Trim(checkforr), 1, 1) = "B" OrElse Mid(Trim(checkforr), 1, 2) = "KS" OrElse Mid(Trim(checkforr), 1, 2) = "KA" Then
                                        txtdummy.Text = txtinput.Text
                                        Call evalrs(txtdummy) '
                                        txtdummy.Text = currformat(txtdummy.Text, True, checkforr) '
                                        msfg1.TextMatrix(rowsel, colsel) = txtdummy.Text
                                    ElseIf Mid(Trim(checkforr), 1, 1) = "D" Then
                                        If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
                                            If Trim(txtinput.Text) <> "" Then
                                                showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip)
                                                KeyCode = 0
                                                txtinput.Visible = True
                                                txtinput.SelectionStart = 0
                                                txtinput.SelectionLength = Len(txtinput.Text)
                                                txtinput.Focus()
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                    focusinputcell(msfg1, txtinput, rowsel, colsel)
                                    SendKeysNew("{DOWN}")
                                Else
                                    ' F4 is ignored in column 1 when column 17 holds anything
                                    ' other than blank or a dash.
                                    If Not (colsel = 1 And Not Trim(msfg1.TextMatrix(rowsel, 17)) = "" And Not Trim(msfg1.TextMatrix(rowsel, 17)) = "-") Then
                                        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = 0 Then
                                            ' Val of the first character of column 8 picks which
                                            ' rssalaryitems entry feeds the list; a non-digit
                                            ' gives 0.
                                            i = Val(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1))
                                            If Trim(msfg1.TextMatrix(rowsel, 11)) <> "1" Then
                                                ' When column 10 names a P control for this column,
                                                ' the list is filled unfiltered; otherwise the
                                                ' current text is passed to selectfromlist.
                                                If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 10))), "P") > 0 And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) Then
                                                    Call selectfromlist(msfg1, "", lstsalaryitems, rssalaryitems(i), rowsel, colsel)
                                                Else
                                                    Call selectfromlist(msfg1, txtinput.Text, lstsalaryitems, rssalaryitems(i), rowsel, colsel)
                                                End If
                                                displaylistbox()
                                            End If
                                        End If
                                    End If
                                    ' The context-menu key opens the popup menu through
                                    ' ShowPopUpMnu_TxtBoxRytClk for the current cell.
                                    If Shift = 0 And KeyCode = System.Windows.Forms.Keys.Apps Then
                                        Call ShowPopUpMnu_TxtBoxRytClk(Me, msfg1, txtinput, rowsel, colsel, True, False, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' F3 is tested outside the chain above and after it has run. It adds items for the current
        ' cell unless the code starts with L or W and the column has a P control.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            checkforr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
            If Not ((Mid(Trim(checkforr), 1, 1) = "L" Or Mid(Trim(checkforr), 1, 1) = "W") And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel)) Then
                Call Add_items_to_List(msfg1, rssalaryitems(Val(Mid(msfg1.TextMatrix(rowsel, 8), 1, 1))), rowsel, colsel, txtinput)
            End If

        End If

        ' Ctrl+K alone hands the text box to OpenLinkOrPath.
        If KeyCode = System.Windows.Forms.Keys.K And Shift = 2 Then
            Call OpenLinkOrPath(txtinput, 1, Me)
        End If

        ' On paths that zeroed KeyCode and reach this point, the key press is suppressed so the
        ' text box does not receive it as well.
        If KeyCode = 0 Then
			eventArgs.SuppressKeyPress = True
		End If
		
		Exit Sub
txtinput_KeyDown_EH: 
		' Any runtime error is logged with the handler name, and the event ends without further
		' handling.
		msglog((Err.Description & Space(10) & "txtinput_KeyDown_EH"))
		
	End Sub
End Class
