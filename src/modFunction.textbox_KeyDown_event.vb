' Handles key presses in the text box that edits a grid cell, deciding for each key whether to let
' it through, block it, or act on the grid instead. KeyCode and Shift are ByRef, so setting
' KeyCode to 0 is how the caller learns the key was consumed. Navigation keys first validate the
' current cell, commit or format its value, then hand the key on to the grid through SendKeysNew,
' while F4, F3 and the Apps key open pick lists or a menu. The shared rowsel and colsel pick the
' cell, and the cell type comes from checkfordatavalidity on columns 11 and 15 of that row. frm
' and parentFrm are late-bound Objects, which Option Strict Off permits.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction
	'Procedure to process the key press events for txtbox for form,subform 1 & subform2
	Public Sub textbox_KeyDown_event(ByRef KeyCode As Integer, ByRef Shift As Integer, ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
		' Any runtime error jumps to ErrHandler, which only logs it, so KeyCode keeps whatever
		' value it had when the error struck.
		On Error GoTo ErrHandler

		Dim subwind_name As String
		Dim linesingrd As Integer
		Dim previousstringtemp As String

		Dim showForm As AxwingridCAERPV1.Axwingrid
		Dim parentFrm As Object
		Dim temptext As String
		Dim display_ButtonVal As String
		Dim Temp_Row As Integer
		Dim tempdefaultcode As String
		Dim i_lineCount As Integer

		' The hosting form is taken from the grid, not from frm, so the form-name checks below
		' follow the grid's own form.
		parentFrm = msfg1.FindForm
		' When UnlockWithMsg reports that editing is not allowed, the key is swallowed before any
		' other handling runs.
		If UnlockWithMsg(parentFrm, 0, True, False) = False Then
			KeyCode = 0
			Exit Sub
		End If

		' On FRMFORMS, Delete in a row that TBimportedVal flags and whose column 27 lacks the
		' marker string needs a confirmation, and answering No cancels the key.
		If UCase(parentFrm.Name) = "FRMFORMS" Then
			If KeyCode = Keys.Delete Then
				If TBimportedVal(msfg1, frm) = True Then
					If InStr(1, msfg1.get_TextMatrix(rowsel, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
						If MsgWelrezo("678", "msgStr") = vbNo Then
							KeyCode = 0
							Exit Sub
						End If

					End If

				End If

			End If

		End If

		' Shift 2 is Ctrl alone in the VB6 mask, so Ctrl+K opens a link or path, and processing
		' then carries on with K still in KeyCode.
		If KeyCode = Keys.K And Shift = 2 Then OpenLinkOrPath(txtinput, 1, frm)
		' movehere is reset on every key press, so only a Shift+Enter press leaves it at 1 for frm
		' to read.
		frm.movehere = 0
		'to handle enter key press to move to the next cell.
		If KeyCode = Keys.Enter And Shift = 1 Then
			frm.movehere = 1
		End If

		' A selected row past the last grid row leaves the key untouched.
		If rowsel >= msfg1.Rows Then Exit Sub

		' In LIST cells whose grid text has no colon, the text before the first double space acts
		' as a fixed prefix the caret may not enter. Example: for "AB  Foo" InStr gives 3, so the
		' caret is set to index 4, just before F.
		If (KeyCode = Keys.Left Or KeyCode = Keys.Home) And InStr(1, DefaultListCheck(msfg1, rowsel, colsel, 0), "LIST") > 0 Then
			If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") = 0 Then
				' Left is blocked only while the caret is at or before that boundary
				' (SelectionStart below 5 in the example). Home is redirected to the boundary from
				' any position.
				If InStr(1, LTrim(txtinput.Text), "  ") > 0 And txtinput.SelectionStart < InStr(1, LTrim(txtinput.Text), "  ") + 2 Then
					KeyCode = 0
					txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
				Else
					If InStr(1, LTrim(txtinput.Text), "  ") > 0 And KeyCode = Keys.Home Then
						KeyCode = 0
						txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
					End If
				End If
			End If
		End If

		' And binds tighter than Or, so this matches Delete, or Insert with Shift held.
		If KeyCode = Keys.Delete Or (Shift And 1) <> 0 And KeyCode = Keys.Insert Then

			temptext = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)))
			' The cell may be switched from locked to editable before the type letter is tested.
			CheckAndChangeLockedCellToEdit(msfg1, temptext, rowsel, colsel)

			' Types starting with L or W reject both Delete and Shift+Insert.
			If Mid(Trim(temptext), 1, 1) = "L" Or Mid(Trim(temptext), 1, 1) = "W" Then
				KeyCode = 0
				Exit Sub
			End If
			If KeyCode = Keys.Delete Then
				' For types M, N, J and B a leading "=" cannot be deleted while more text follows
				' it. temptext is compared whole here, not by its first letter.
				If temptext = "M" Or temptext = "N" Or temptext = "J" Or temptext = "B" Then
					If Mid(txtinput.Text, 1, 1) = "=" Then
						If txtinput.SelectionStart = 0 And Len(txtinput.Text) > 1 Then
							KeyCode = 0
							Exit Sub
						End If
					End If
				End If
			End If

			' On FRMFBT and FRMFORMS outside a child window, textitemchange_forsubwindow may
			' cancel the key by zeroing KeyCode.
			If (UCase(msfg1.FindForm.Name) = "FRMFBT" Or UCase(msfg1.FindForm.Name) = "FRMFORMS") And Not inchildwindow Then
				Call textitemchange_forsubwindow(KeyCode, msfg1, txtinput)
				If KeyCode = 0 Then Exit Sub
			End If

			' In LIST cells Delete stops here without clearing KeyCode, so the text box still
			' applies it.
			If UCase(Trim(DefaultListCheck(msfg1, rowsel, colsel, 0))) = "LIST" Then
				If KeyCode = Keys.Delete Then Exit Sub
			End If

		End If


		'F11 key press
		If Shift = 0 And KeyCode = Keys.F11 Then
			' Every navigation branch runs this check first. A non-empty message is shown and the
			' whole text is reselected so the user can correct it before moving.
			display_ButtonVal = check_current_cell_validation(msfg1, txtinput, "", False, False, False, False, False, False, False)
			If display_ButtonVal <> "" Then
				MsgBoxvb6(display_ButtonVal, MsgBoxStyle.Information, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				Exit Sub
			End If

			' Late-bound access, so parentFrm must expose msfg_fbt or the call fails into
			' ErrHandler.
			showForm = parentFrm.msfg_fbt

			If UCase(msfg1.FindForm.Name) = "FRMFBT" Or UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
				gotochildsubwindow(msfg1, showForm)
			End If

			'Page down key press
		ElseIf KeyCode = Keys.PageDown Then

			display_ButtonVal = check_current_cell_validation(msfg1, txtinput, "", False, False, False, False, False, False, False)
			If display_ButtonVal <> "" Then
				MsgBoxvb6(display_ButtonVal, MsgBoxStyle.Information, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				Exit Sub
			End If

			' A row is added only when traverseflag is False. Blank rows are then pruned before
			' the grid takes focus and receives the resent key.
			If traverseflag = False Then
				Call checkforaddrow(msfg1)
			End If
			removeblankrow(msfg1, False, False)
			dontgolostfocus = False
			msfg1.Focus()
			SendKeysNew("{pgdn}", False)
			If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
				frm.makeinvisible()
			End If
			' Zeroing KeyCode keeps the text box from handling the page key as well.
			KeyCode = 0
			' Page up key press
		ElseIf KeyCode = Keys.PageUp Then

			display_ButtonVal = check_current_cell_validation(msfg1, txtinput, "", False, False, False, False, False, False, False)
			If display_ButtonVal <> "" Then
				MsgBoxvb6(display_ButtonVal, MsgBoxStyle.Information, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				Exit Sub
			End If

			If traverseflag = False Then
				Call checkforaddrow(msfg1)
			End If
			removeblankrow(msfg1, False, False)
			dontgolostfocus = False
			msfg1.Focus()
			SendKeysNew("{pgup}", False)
			' Unlike Page Down, frm.makeinvisible runs here whatever the form name is.
			frm.makeinvisible()
			KeyCode = 0
			'Up key press
		ElseIf KeyCode = Keys.Up Then

			display_ButtonVal = check_current_cell_validation(msfg1, txtinput, "", False, False, False, False, False, False, False)
			If display_ButtonVal <> "" Then
				MsgBoxvb6(display_ButtonVal, MsgBoxStyle.Information, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				Exit Sub
			End If

			' Up leaves the cell only when the caret is on the first line of a multi-line entry.
			' Otherwise the text box moves the caret itself.
			linesingrd = curLine(txtinput)
			If linesingrd = 1 Then

				CheckValidation_Subwindow(msfg1)

				If traverseflag = False Then
					Call checkforaddrow(msfg1)
				End If
				removeblankrow(msfg1, False, False)
				temptext = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)))
				CheckAndChangeLockedCellToEdit(msfg1, temptext, rowsel, colsel)
				' Numeric-style types are evaluated through txtdummy by frmmain.evalrs, formatted
				' by currformat, and written back to the grid before moving.
				If Mid(Trim(temptext), 1, 1) = "N" Or Mid(Trim(temptext), 1, 1) = "M" Or Mid(Trim(temptext), 1, 1) = "J" Or Mid(Trim(temptext), 1, 1) = "B" Then
					frm.txtdummy.Text = txtinput.Text
					frmmain.evalrs(frm.txtdummy)
					frm.txtdummy.Text = currformat(frm.txtdummy.Text, True, temptext, False)
					msfg1.set_TextMatrix(rowsel, colsel, frm.txtdummy.Text)
				ElseIf Mid(Trim(temptext), 1, 1) = "D" Then
					' A non-empty invalid date keeps the editor open with a tooltip. An empty date
					' is let through.
					If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
						If Trim(txtinput.Text) <> "" Then
							Call showtooltip(msfg1, "Invalid Date.", frm.pictooltip, frm.lbltooltip)
							KeyCode = 0
							txtinput.Visible = True
							txtinput.Focus()
							txtinput.SelectionStart = 0
							txtinput.SelectionLength = Len(txtinput.Text)
							Exit Sub
						End If
					End If
				ElseIf Mid(Trim(temptext), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel) Then
					' For a locked list cell with a P control, an accepted value is committed by
					' faking an Enter key press on the list. If LockedListFocusIfEmpty returns
					' True the move is cancelled.
					If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, frm.lstsalaryitems) Then
						frm.lstsalaryitems_KeyPress(Nothing, New System.Windows.Forms.KeyPressEventArgs(ChrW(13)))
					Else
						If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False) = True Then
							KeyCode = 0
							Exit Sub
						End If
					End If

				End If


				' The editor is re-anchored on the cell before Up is sent to the grid, then the
				' salary list is hidden.
				Call focusinputcell(msfg1, txtinput, rowsel, colsel)
				SendKeysNew("{UP}", False)
				frm.lstsalaryitems.Visible = False
				KeyCode = 0
			End If
			'Down key press
		ElseIf KeyCode = Keys.Down Then

			display_ButtonVal = check_current_cell_validation(msfg1, txtinput, "", False, False, False, False, False, False, False)
			If display_ButtonVal <> "" Then
				MsgBoxvb6(display_ButtonVal, MsgBoxStyle.Information, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				Exit Sub
			End If

			linesingrd = curLine(txtinput)

			i_lineCount = getLineCount(txtinput)

			' Down mirrors Up but leaves the cell only from the last line, as counted by
			' getLineCount.
			If linesingrd = i_lineCount Then

				CheckValidation_Subwindow(msfg1)

				If traverseflag = False Then
					Call checkforaddrow(msfg1)
				End If

				removeblankrow(msfg1, False, False)
				' While the salary list is open, Down moves its selection instead of leaving the
				' cell.
				If frm.lstsalaryitems.Visible = True Then
					frm.lstsalaryitems.BringToFront()
					frm.lstsalaryitems.Focus()
					' The selection advances only when the list has more than one item and another
					' item follows. With 5 items and index 4 nothing changes, and with index -1 it
					' becomes 0.
					If (frm.lstsalaryitems.Items.Count > 1) And (frm.lstsalaryitems.Items.Count > frm.lstsalaryitems.SelectedIndex + 1) Then
						frm.lstsalaryitems.SelectedIndex = frm.lstsalaryitems.SelectedIndex + 1
					End If
					Exit Sub
				End If
				temptext = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)))
				CheckAndChangeLockedCellToEdit(msfg1, temptext, rowsel, colsel)
				If Mid(Trim(temptext), 1, 1) = "N" Or Mid(Trim(temptext), 1, 1) = "M" Or Mid(Trim(temptext), 1, 1) = "J" Or Mid(Trim(temptext), 1, 1) = "B" Then
					frm.txtdummy.Text = txtinput.Text
					frmmain.evalrs(frm.txtdummy)
					frm.txtdummy.Text = currformat(frm.txtdummy.Text, True, temptext, False)
					msfg1.set_TextMatrix(rowsel, colsel, frm.txtdummy.Text)
				ElseIf Mid(Trim(temptext), 1, 1) = "D" Then
					If CommonObj.is_date_fromDLL(datevalidity(Trim(txtinput.Text), 0, 0)) = False Then
						If Trim(txtinput.Text) <> "" Then
							Call showtooltip(msfg1, "Invalid Date.", frm.pictooltip, frm.lbltooltip)
							KeyCode = 0
							txtinput.Visible = True
							txtinput.SelectionStart = 0
							txtinput.SelectionLength = Len(txtinput.Text)
							txtinput.Focus()
							Exit Sub
						End If
					End If
				ElseIf Mid(Trim(temptext), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel) Then
					If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, frm.lstsalaryitems) Then
						frm.lstsalaryitems_KeyPress(Nothing, New System.Windows.Forms.KeyPressEventArgs(ChrW(13)))
					Else
						If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False) = True Then
							KeyCode = 0
							Exit Sub
						End If
					End If

				End If


				Call focusinputcell(msfg1, txtinput, rowsel, colsel)
				SendKeysNew("{DOWN}", False)
				KeyCode = 0
			End If
			'F4 key press
		ElseIf KeyCode = Keys.F4 And Shift = 0 Then

			' F4 is ignored in column 1 when column 17 holds something other than blank or "-".
			If Not ((colsel = 1) And Not Trim(msfg1.get_TextMatrix(rowsel, 17)) = "" And Not Trim(msfg1.get_TextMatrix(rowsel, 17)) = "-") Then
				If first_inputcol_blank(msfg1, rowsel, colsel, frm.pictooltip, frm.lbltooltip, False) Then Exit Sub
				If msfg1.get_TextMatrix(rowsel, 9) = "*" Then
					If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "P") > 0 And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel) Then
						If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "L") > 0 Then
							' The text after the first L in column 10 may carry a default code
							' between the first and second ÿ. From "Xÿ12ÿ" the code is "12" and
							' the category is "X".
							previousstringtemp = Mid(msfg1.get_TextMatrix(rowsel, 10), InStr(1, UCase(msfg1.get_TextMatrix(rowsel, 10)), "L") + 1)
							temptext = ""
							If InStr(1, previousstringtemp, "ÿ") > 0 Then
								temptext = Mid(previousstringtemp, InStr(1, previousstringtemp, "ÿ") + 1, InStr(InStr(1, previousstringtemp, "ÿ") + 1, previousstringtemp, "ÿ") - InStr(1, previousstringtemp, "ÿ") - 1)
								previousstringtemp = Mid(previousstringtemp, 1, InStr(1, previousstringtemp, "ÿ") - 1)
							End If
							' The category search starts at the row below the current one.
							Temp_Row = searchforcategory(msfg1, previousstringtemp, rowsel + 1)
							Call select_from_grid(msfg1, Temp_Row, frm.Lstfbt, previousstringtemp, 0, temptext, frm)
							displaylistbox_common(msfg1, frm.Lstfbt, txtinput, frm.pictooltip, 0, frm)
						Else
							Call selectfromlist(msfg1, "", frm.lstsalaryitems, rssublist, rowsel, colsel)
							displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 0)
							frm.lstsalaryitems.BringToFront()
						End If

					Else
						Call selectfromlist(msfg1, txtinput.Text, frm.lstsalaryitems, rssublist, rowsel, colsel)
						displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 0)
						frm.lstsalaryitems.BringToFront()
					End If

				Else
					If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "L") > 0 Then
						' This path needs column 10 to hold, after L, text ending in æ with two ^
						' separators, such as "3^5^Codeæ", giving column "3", row 5 and the rest
						' "Code". Without them Mid or CShort raises an error that ErrHandler logs.
						previousstringtemp = Mid(msfg1.get_TextMatrix(rowsel, 10), InStr(1, msfg1.get_TextMatrix(rowsel, 10), "L") + 1)
						previousstringtemp = Mid(previousstringtemp, 1, InStr(1, previousstringtemp, "æ") - 1)
						subwind_name = Mid(previousstringtemp, 1, InStr(1, previousstringtemp, "^") - 1)
						previousstringtemp = Mid(previousstringtemp, InStr(1, previousstringtemp, "^") + 1)
						Temp_Row = CShort(Mid(previousstringtemp, 1, InStr(1, previousstringtemp, "^") - 1))
						previousstringtemp = Mid(previousstringtemp, InStr(1, previousstringtemp, "^") + 1)

						' Option Strict Off lets the string column number be compared with the
						' integer colsel.
						If subwind_name = colsel Then
							Call selectfromlist(msfg1, "", frm.Lstfbt, rssublist, rowsel, colsel)
							tempdefaultcode = ""
							If InStr(1, previousstringtemp, "ÿ") > 0 Then
								tempdefaultcode = Mid(previousstringtemp, InStr(1, previousstringtemp, "ÿ") + 1, InStr(InStr(1, previousstringtemp, "ÿ") + 1, previousstringtemp, "ÿ") - InStr(1, previousstringtemp, "ÿ") - 1)
								previousstringtemp = Mid(previousstringtemp, 1, InStr(1, previousstringtemp, "ÿ") - 1)
							End If
							' Only a successful grid selection ends here. Otherwise control falls
							' through to the ordinary list below.
							If select_from_grid(msfg1, rowsel, frm.Lstfbt, previousstringtemp, Temp_Row, tempdefaultcode, frm) = True Then
								displaylistbox_common(msfg1, frm.Lstfbt, txtinput, frm.pictooltip, 0, frm)
								frm.Lstfbt.bringtofront()
								Exit Sub
							End If
						End If

					End If
					' With a P control the list is filled unfiltered (empty search text).
					' Otherwise the current text filters it.
					If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 10))), "P") > 0 And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel) Then
						Call selectfromlist(msfg1, "", frm.lstsalaryitems, rssublist, rowsel, colsel)
						displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 0, frm)
						frm.lstsalaryitems.BringToFront()
					Else
						Call selectfromlist(msfg1, txtinput.Text, frm.lstsalaryitems, rssublist, rowsel, colsel)
						displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 0)
						frm.lstsalaryitems.BringToFront()
					End If
				End If

			End If
			' Added for F2 Enhancement
		ElseIf Shift = 0 And KeyCode = Keys.Apps Then
			' The Apps (context menu) key opens the same pop-up menu as a right click in the text
			' box.
			Call ShowPopUpMnu_TxtBoxRytClk(frm, msfg1, txtinput, rowsel, colsel, True, False, False)
		End If


		If KeyCode = Keys.F3 And Shift = 0 Then
			' F3 uses the grid's own Row and Col rather than rowsel and colsel, and passes the
			' column to the type lookup.
			temptext = checkfordatavalidity(Trim(msfg1.get_TextMatrix(msfg1.Row, 11)), Trim(msfg1.get_TextMatrix(msfg1.Row, 15)), msfg1.Col)
			' Items are added unless the cell is an L or W type with a P control in this column,
			' and a new row may follow.
			If Not ((Mid(Trim(temptext), 1, 1) = "L" Or Mid(Trim(temptext), 1, 1) = "W") And ThisColHasControl(msfg1.get_TextMatrix(msfg1.Row, 10), "P", msfg1.Col)) Then
				Add_items_to_List(msfg1, rssublist, msfg1.Row, msfg1.Col, txtinput)
				checkforaddrow(msfg1)
			End If

		End If

		Exit Sub

ErrHandler:
		' The procedure name is appended so the log shows where the error came from.
		msglog(Err.Description & Space(10) & "textbox_keydown_event", False, True)


	End Sub


End Module
