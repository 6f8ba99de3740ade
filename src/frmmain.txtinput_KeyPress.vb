' Filters every key typed into the grid's floating editor, txtinput, so that only characters valid
' for the selected cell reach the text. The cell's type code comes from checkfordatavalidity on
' columns 11 and 15 of row rowsel, and its first letter picks the rules: N and B amounts with
' T/L/C suffix letters, M signed whole numbers, K decimals, D dates whose year is filled in, L
' locked lists and W cells that take no typing. A key is rejected by setting keyascii to 0, and
' the closing block writes keyascii back into the event and marks zero as handled. Escape and
' Enter close the list, tooltip or editor and move between cells. Form-level state such as rowsel,
' colsel, traverseflag, changeflag and the txtdummy scratch box is shared with the helpers it
' calls.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
		' All checks work on this Integer code and never on eventArgs directly; the key is
		' replaced only at keypressdone, so every rejection path must leave keyascii at 0.
		Dim keyascii As Integer = Asc(eventArgs.KeyChar)
		' A runtime error jumps to keyhandler, which logs it and then falls into keypressdone, so
		' the key is still written back with whatever value keyascii held.
		On Error GoTo keyhandler
		Dim tempkey, temp As String
		Dim maxlimit As String
		Dim gettooltip As Boolean
		Dim temporary As Boolean
		Dim tempyear As Integer
		Dim nogood As String
		Dim str1 As String
		tempkey = ""
		
		' Copy and paste keys are handled before any other filter so that the control-character
		' rule below cannot discard them.
		If KeyPress_Copypaste(keyascii, Me, msfg1, txtinput, True, -1, -1) Then GoTo keypressdone
		
		' numbers dot -
		If keyascii < 32 And keyascii <> System.Windows.Forms.Keys.Back And keyascii <> System.Windows.Forms.Keys.Return And keyascii <> System.Windows.Forms.Keys.Escape Then
			' Control characters other than Backspace (8), Enter (13) and Escape (27) are dropped
			' here.
			keyascii = 0
			GoTo keypressdone
		End If
		' This default message is shown later when a dot is pressed in an N, B or M cell; the
		' max-limit checks can overwrite it with the column's own tooltip text.
		nogood = "You have pressed dot (.)." & vbCrLf & "The same is ignored as decimals not allowed."
		
		' Any tooltip left from the previous key is hidden before the new key is judged.
		pictooltip.Visible = False
		lbltooltip.Visible = False
		
		lstsalaryitems_position(0, lbltooltip)
		' The type string decides every branch below; only its first one or two letters are
		' tested.
		Dim type As String = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
		
		' only for numeric&accepted char and data type
		
		If IsCellFormula(keyascii, txtinput, type, msfg1, Me) Then GoTo keypressdone
		' Because And binds tighter than Or, the block runs for C/T/L in either case, digits,
		' Backspace, dot or minus, and also for any key except Enter or Escape when colsel is 1.
		If keyascii = 67 Or keyascii = 84 Or keyascii = 76 Or keyascii = 99 Or keyascii = 116 Or keyascii = 108 Or keyascii > 47 And keyascii < 58 Or keyascii = System.Windows.Forms.Keys.Back Or keyascii = 46 Or keyascii = 45 Or colsel = 1 And keyascii <> System.Windows.Forms.Keys.Return And keyascii <> System.Windows.Forms.Keys.Escape Then
			
			' On a locked grid, every key that reaches this block is rejected.
			If islocked Then
				keyascii = 0
				GoTo keypressdone
			End If
			
			pictooltip.Visible = False 'to avoid flicker of tooltip
			lbltooltip.Visible = False
			
			lstsalaryitems_position(0, lbltooltip)
			' The max limit may carry extra text after an ampersand; only the part before it is
			' compared.
			maxlimit = get_maxlimit(msfg1, type)
			
			If (Mid(Trim(type), 1, 1) = "N" Or Mid(Trim(type), 1, 1) = "B") And Trim(maxlimit) <> "" Then
				' Lowercase c, t and l are upper-cased so the suffix checks later see a single
				' form.
				If keyascii = 99 Or keyascii = 116 Or keyascii = 108 Then
					keyascii = Asc(UCase(Chr(keyascii)))
				End If
				If keyascii > 47 And keyascii < 58 Or keyascii = 67 Or keyascii = 84 Or keyascii = 76 Then
					' Builds the text as it would look after the key, with the key replacing any
					' selection. Example: text "600", caret at the end, key '0' gives "6000".
					txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(keyascii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
					' The predicted text is evaluated before comparison, so a formula is checked
					' by its result.
					evalrs(txtdummy)
					If InStr(1, maxlimit, "&") > 0 Then maxlimit = Mid(maxlimit, 1, InStr(1, maxlimit, "&") - 1)
					' Example: a max limit of "5000&..." is cut to "5000", so "6000" is rejected
					' and the last digit is refused.
					If Val(Trim(txtdummy.Text)) > Val(maxlimit) Then
						temp = "Value should be lesser than or equal to " & maxlimit & "." & vbCrLf & "So last entered digit '" & Chr(keyascii) & "' not accepted"
						
						'2018 code starts here
						If ay_First_part >= 2018 Then
							' From assessment year 2018 the column's own tooltip text replaces the
							' generic message when it is not blank.
							nogood = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
							If Trim(nogood) <> "" Then temp = nogood
						End If
						'2018 code ends here  
						
						
						showtooltip(msfg1, temp, pictooltip, lbltooltip, False)
						keyascii = 0
					End If
				End If
			End If
			
			' K cells other than KT get the same value cap, but only digits are predicted and no
			' evaluation is done; KT limits length instead, further down.
			If Mid(Trim(type), 1, 1) = "K" Then
				If Mid(Trim(type), 1, 2) <> "KT" Then
					maxlimit = get_maxlimit(msfg1, type)
					If Trim(maxlimit) <> "" Then
						If keyascii > 47 And keyascii < 58 Then
							txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(keyascii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
							If InStr(1, maxlimit, "&") > 0 Then maxlimit = Mid(maxlimit, 1, InStr(1, maxlimit, "&") - 1)
							If Val(Trim(txtdummy.Text)) > Val(maxlimit) Then
								temp = "Value should be lesser than or equal to " & maxlimit & "." & vbCrLf & "So last entered digit '" & Chr(keyascii) & "' not accepted"

								'2018 code starts here
								If ay_First_part >= 2018 Then
									nogood = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
									If Trim(nogood) <> "" Then temp = nogood
								End If
								'2018 code ends here

								showtooltip(msfg1, temp, pictooltip, lbltooltip, False)
								keyascii = 0
							End If
						End If
					End If
				End If
			End If
			
			' Called for every key that entered this block; a rejected key is passed on as 0.
			textitemchange(keyascii, 0)
		End If
		
		' These four characters are never accepted in any cell.
		If InStr(1, ":^$?", Chr(keyascii), CompareMethod.Text) > 0 Then
			keyascii = 0
		End If
		
		' Escape closes one layer per press: the dropdown list first, then the tooltip, then the
		' editor itself, which hands focus back to the grid.
		If keyascii = System.Windows.Forms.Keys.Escape Then
			If Mid(Trim(type), 1, 1) = "L" Then
				' For locked-list cells with a P control in column 10, a non-empty cell is checked
				' against the list before Escape is allowed to close it.
				If ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
					If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
						If LockedListLostfocus(msfg1, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), txtinput, lstsalaryitems) Then
							lstsalaryitems.Visible = True
							lstsalaryitems.BringToFront()
							proc_stack = proc_stack & ">bx"
							lstsalaryitems_KeyPress_event(13, False, False)
						Else
							If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False, "", False) Then
								GoTo keypressdone
							End If
							If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False, "", False) Then
								GoTo keypressdone
							End If
						End If
					End If
				End If
			End If
			' lock row popup end
			
			If lstsalaryitems.Visible = True Then
				lstsalaryitems.Visible = False
				placetxtinput(msfg1, txtinput, rowsel, colsel)
				txtinput.SelectionStart = Len(txtinput.Text)
				' Hiding the list ends list traversal, so a later Enter may add a row again.
				traverseflag = False
			Else
				If lbltooltip.Visible = True Then
					pictooltip.Visible = False
					lbltooltip.Visible = False
				Else
					txtinput.Visible = False
					msfg1.Focus()
					
				End If
			End If
			GoTo keypressdone
		ElseIf Mid(Trim(type), 1, 1) = "D" Then
			
			' Leading spaces are dropped so the month-detection helper sees the typed text from
			' its first character.
			txtinput.Text = LTrim(txtinput.Text)
			Dim monthtrue As Boolean = False
			' When the typed text completes a month name or number, checkMonth_TofillYear sets
			' tempyear and tempkey for use by the year-filling code below.
			monthtrue = checkMonth_TofillYear(keyascii, Me, txtinput, tempyear, tempkey, msfg1, False)
			If monthtrue Then
				Dim finyear As String
				' The base year is the text of header cell (0, 3) before its first hyphen.
				finyear = Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)
				' A full date string is assembled around the typed month text so that Month() can
				' return its number; tempyear is reused to hold that month number.
				tempyear = Month(CDate(VB6.Format(CDate("24" & "-" & Mid(txtinput.Text & Chr(keyascii) & tempkey, tempyear + 1, Len(txtinput.Text & Chr(keyascii) & tempkey) - (tempyear + 1)) & "-2004"), "dd-mmm-yyyy")))
				If Mid(Trim(type), 1, 2) = "DS" Or Mid(Trim(type), 1, 2) = "DQ" Or Mid(Trim(type), 1, 2) = "DE" Then '2019 code
					Dim currentyear, strtoday As String
					If Mid(Trim(type), 1, 2) = "DQ" Then '2019 code
						finyear = Mid(Trim(msfg1.get_TextMatrix(0, 22)), 1, 4)
					End If
					' A failed date conversion in the DS/DQ/DE path jumps to deladdEIT, which
					' shows "Invalid Date." and selects the whole text for retyping.
					On Error GoTo deladdEIT
					strtoday = VB6.Format(Today, "dd-mmm-yyyy")
					strtoday = Mid(strtoday, InStrRev(strtoday, "-") + 1)
					' Example with base year Y: if today is also in Y, a month before April gives
					' Y+1 and later months give Y. If today's year is later than Y, a month more
					' than one past the current month gives last year, otherwise this year.
					If Val(strtoday) = Val(finyear) Then
						If tempyear < 4 Then
							currentyear = Val(finyear) + 1
						Else
							currentyear = finyear
						End If
					Else
						If Val(strtoday) > Val(finyear) Then
							If tempyear > Val(Month(Today)) + 1 Then
								currentyear = Val(strtoday) - 1
							Else
								currentyear = strtoday
							End If
						Else
							currentyear = finyear
						End If
					End If
					' The separator, tempkey and the derived year are appended, so the user does
					' not type the year.
					txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & currentyear
' Execution also reaches this label with no error; Err.Number is then 0 and the error branch is
' skipped.
deladdEIT: 
					If Err.Number <> 0 Then
						showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip, False)
						Err.Clear()
						keyascii = 0
						txtinput.SelectionStart = 0
						txtinput.SelectionLength = Len(txtinput.Text)
						changeflag = True
						GoTo keypressdone
					End If
					' Normal error handling is restored before the selection is set.
					On Error GoTo keyhandler
					' Selects tempkey and the four-digit year just appended, so the next keys
					' overwrite the guessed year.
					txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
					txtinput.SelectionLength = 4 + Len(tempkey)
					txtinput.Focus()
				ElseIf Mid(Trim(type), 1, 2) = "DU" Then 
					If tempyear < 4 Then
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
					Else
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)) - 1
					End If
					txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
					txtinput.SelectionLength = 4 + Len(tempkey)
					txtinput.Focus()
				ElseIf Mid(Trim(type), 1, 2) = "DV" Then 
					' DV uses May rather than April as the point where the year switches to the
					' previous one.
					If tempyear < 5 Then
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
					Else
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)) - 1
					End If
					txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
					txtinput.SelectionLength = 4 + Len(tempkey)
					txtinput.Focus()
				ElseIf Mid(Trim(type), 1, 2) = "DX" Then 
					' DX accepts only April and May; any other month shows the range message and
					' selects the whole text.
					If tempyear = 4 Or tempyear = 5 Then
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
						txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
						txtinput.SelectionLength = 4 + Len(tempkey)
						txtinput.Focus()
						keyascii = 0
					Else
						temp = "Date should present in between 01.04." & finyear & " And 31.05." & finyear
						nogood = GetMsg_SpacesCol(msfg1, False, "", "")
						If Trim(nogood) <> "" Then temp = nogood
						showtooltip(msfg1, temp, pictooltip, lbltooltip, False)
						keyascii = 0
						txtinput.SelectionStart = 0
						txtinput.SelectionLength = Len(txtinput.Text)
						GoTo keypressdone
					End If
				ElseIf Mid(Trim(type), 1, 2) = "DY" Then 
					' DY moves months up to May into the following year and keeps later months in
					' the base year.
					If tempyear > 5 Then
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
					Else
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)) + 1
					End If
					txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
					txtinput.SelectionLength = 4 + Len(tempkey)
					txtinput.Focus()
					keyascii = 0
				ElseIf Mid(Trim(type), 1, 2) = "DC" Then 
					If tempyear < 4 Then
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
					Else
						txtinput.Text = txtinput.Text & Chr(keyascii) & tempkey & CShort(Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)) - 1
					End If
					txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempkey))
					txtinput.SelectionLength = 4 + Len(tempkey)
					txtinput.Focus()
				End If
				
				' The separator key has already been written into the text, so it is discarded
				' here.
				keyascii = 0
			End If
		End If
		
		If keyascii = System.Windows.Forms.Keys.Return Then
			' Enter on the first list entry copies that entry into the editor and opens its
			' sub-form instead of moving on.
			If lstsalaryitems.Visible = True And lstsalaryitems.SelectedIndex = 0 Then
				' placetxtflag is held True only while the list text is assigned and cleared right
				' after.
				placetxtflag = True
				txtinput.Text = Trim(lstsalaryitems.Text) & "  " 
				placetxtflag = False
				subformname(msfg1, rssalaryitems(Val(Mid(Trim(msfg1.get_TextMatrix(rowsel, 8)), 1, 1))), Trim(txtinput.Text), txtinput, lstsalaryitems, False, 0, Nothing, False, Nothing, False, -1, False)
			Else
				' A new row is added only when list traversal has not already moved the row.
				If Not traverseflag Then checkforaddrow(msfg1, 0)
				
				checkforValidation()
				lstsalaryitems.Visible = False
				
				
				If Mid(Trim(type), 1, 2) = "DU" Or Mid(Trim(type), 1, 2) = "DC" Or Mid(Trim(type), 1, 2) = "DS" Or Mid(Trim(type), 1, 2) = "DX" Or Mid(Trim(type), 1, 2) = "DY" Or Mid(Trim(type), 1, 2) = "DV" Or Mid(Trim(type), 1, 2) = "DQ" Then 'DQ changes done in 2021
					
					' A date cell holding 3 to 5 characters that end in one or two digits below 13
					' after a separator is treated as day plus month. The key handler is
					' re-entered with the character at the position achpres returns, so the year
					' is filled in before Enter completes.
					If Len(txtinput.Text) > 2 And Len(txtinput.Text) < 6 Then
						If Len(txtinput.Text) - achpres(txtinput.Text, "/-. ", 0) > 0 And Len(txtinput.Text) - achpres(txtinput.Text, "/-. ", 0) < 3 And CDbl(Mid(txtinput.Text, Len(txtinput.Text) - 1, 2)) < 13 Then
							txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(Asc(Mid(txtinput.Text, achpres(txtinput.Text, "/-. ", 0), 1)))))
							GoTo keypressdone
						End If
					End If
				End If
				' Only M, N and B cells are evaluated into the grid on Enter; all other types jump
				' to label 10.
				If Mid(Trim(type), 1, 1) <> "M" And Mid(Trim(type), 1, 1) <> "N" Then
					If Mid(Trim(type), 1, 1) <> "B" Then
						GoTo 10
					End If
				End If
				evalrs(txtinput) 'evaluates txtinput and puts it into the msfg cell
				
10: 
				removeblankrow(msfg1, False, False, 0, False)
				' when enter is pressed and flag is true, the focus shoulden't move into
				' next inputbox.  earlier col or row insertion means traverseflag = true
				
				If movewhere = False Then
					' movewhere chooses whether Enter moves to the next or the previous input
					' cell.
					nextinputbox(msfg1, txtinput, rowsel, colsel, False, False, False)
				Else
					previousinputbox(msfg1, txtinput, rowsel, colsel)
				End If
				
			End If
			GoTo keypressdone
			
			'not comma or special char
		Else
			' The tooltip picture takes the editor's font so that txtsettings measures text widths
			' as the editor draws them.
			pictooltip.Font = VB6.FontChangeName(pictooltip.Font, txtinput.Font.Name)
			pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, txtinput.Font.SizeInPoints)
			pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, txtinput.Font.Bold)
			pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, txtinput.Font.Italic)
			' This applies only when the text is within 200 twips of the editor's width and
			' nothing is selected.
			If txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > VB6.PixelsToTwipsX(txtinput.Width) - 200 And txtinput.SelectionLength = 0 Then
				' Where column 17 is blank or "-" and the cell is not a date, the editor widens
				' with the text; otherwise only Backspace is accepted once the box is full.
				If (Trim(msfg1.get_TextMatrix(rowsel, 17)) = "" Or Trim(msfg1.get_TextMatrix(rowsel, 17)) = "-") And Not (Mid(Trim(type), 1, 1) = "D") Then

					If keyascii = System.Windows.Forms.Keys.Back Then
						If txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > msfg1.CellWidth Then
							' On Backspace the editor is resized to the text width when the text
							' is wider than the grid cell.
							txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), pictooltip, False, True))
						End If
					ElseIf txtsettings(LTrim(txtinput.Text), pictooltip, False, True) >= VB6.PixelsToTwipsX(Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600 Then
						' The editor never grows past 600 twips short of the form's right edge; a
						' key beyond that is refused.
						keyascii = 0
					Else
						' Otherwise the editor grows by the measured width of the one character
						' being added.
						txtinput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtinput.Width) + txtsettings(Chr(keyascii), pictooltip, False, True))
					End If
				Else
					If Not (keyascii = System.Windows.Forms.Keys.Back) Then
						keyascii = 0
					End If
				End If
			End If

			' wen u r moving to the blank col 1(i.e) particulars or first input column if it is locked when we are moving on to that ROw + format/BR/-/H , need to show the messsage to fill the particulars.. thts wht doing here further code is to forbid the movement
			' 2018  code starts here
			If colsel = 1 Then '2020 code
			Else
				' Outside column 1, typing is blocked while the row's first input column is empty;
				' from 2018 first_inputcol_blank decides this, and earlier years test column 1
				' directly.
				If ay_First_part >= 2018 Then '2020 code
					If keyascii <> System.Windows.Forms.Keys.Back Then
						If first_inputcol_blank(msfg1, rowsel, colsel, pictooltip, lbltooltip, True, "") Then
							' temporary marks a key already refused for this reason, so the column
							' 19 check below does not show a second message.
							temporary = True
							keyascii = 0
						End If
					End If
				Else
					If Trim(msfg1.get_TextMatrix(rowsel, 1)) = "" Then
						If keyascii <> System.Windows.Forms.Keys.Back Then
							temporary = True
							keyascii = 0
							showtooltip(msfg1, "Enter details in the particulars column on this row", pictooltip, lbltooltip, False)
						End If
					End If
				End If
			End If

			' 2018 code ends here
			If InStr(1, Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), "R", CompareMethod.Binary) > 0 And Not temporary = True Then ' vb6 talks abt user accessibility inputbox. if R is present, the particular cell|not allowed to move on. as validations r yet to be done.
				' Column 19, with "USER" removed, can name a prerequisite column as a single digit
				' just before an "R".
				str1 = Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", "")
				' The key is refused when that named column is not the current one and is still
				' empty; Backspace is always allowed.
				If InStr(1, str1, "R", CompareMethod.Binary) > 1 AndAlso Not (Val(Mid(str1, InStr(1, str1, "R", CompareMethod.Binary) - 1, 1)) = colsel) AndAlso Trim(msfg1.get_TextMatrix(rowsel, Val(Mid(str1, InStr(1, str1, "R", CompareMethod.Binary) - 1, 1)))) = "" And Not (keyascii = System.Windows.Forms.Keys.Back) Then
					keyascii = 0
					' colsel is switched to the prerequisite column only for the type lookup and
					' then restored, with tempyear used as the temporary store.
					tempyear = colsel
					colsel = Val(Mid(str1, InStr(1, str1, "R", CompareMethod.Binary) - 1, 1))
					txtdummy.Text = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
					colsel = tempyear
					If Mid(txtdummy.Text, 1, 1) = "D" Then
						showtooltip(msfg1, "Enter date in Previous cell", pictooltip, lbltooltip, False)
					ElseIf Mid(txtdummy.Text, 1, 1) = "N" Or Mid(txtdummy.Text, 1, 1) = "M" Or Mid(txtdummy.Text, 1, 1) = "K" Or Mid(txtdummy.Text, 1, 1) = "B" Then 
						showtooltip(msfg1, "Enter amount in Previous cell", pictooltip, lbltooltip, False)
					ElseIf Mid(txtdummy.Text, 1, 1) = "A" Or Mid(txtdummy.Text, 1, 1) = "L" Or Mid(txtdummy.Text, 1, 1) = "W" Then
						showtooltip(msfg1, "Enter details in Previous cell", pictooltip, lbltooltip, False)
					End If
				End If
			End If
			
			' The minus filter below applies only to N, K and B cells; other types jump straight
			' to label 15.
			If Mid(Trim(type), 1, 1) <> "N" And Mid(Trim(type), 1, 1) <> "K" Then
				If Mid(Trim(type), 1, 1) <> "B" Then
					GoTo 15
				End If
			End If
			
			' Within those types, only KC cells keep a typed minus.
			If Mid(Trim(type), 1, 2) <> "KC" Then
				If keyascii = 45 Then
					keyascii = 0
				End If
			End If
			
15: 
			If (Mid(Trim(type), 1, 1) = "N" Or Mid(Trim(type), 1, 1) = "B") And keyascii <> System.Windows.Forms.Keys.Back Then
				
				' Amounts are capped at 13 characters for N and 14 for B, unless a selection is
				' about to be overwritten.
				If Mid(Trim(type), 1, 1) = "N" And Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
					keyascii = 0
				ElseIf Mid(Trim(type), 1, 1) = "B" And Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 Then 
					keyascii = 0
				End If
				
				' Any key other than a digit or a single leading minus must be one of the suffix
				' letters T, L or C.
				If keyascii <> System.Windows.Forms.Keys.Back And Not (keyascii >= 48 And keyascii <= 57) And Not (InStr(1, txtinput.Text, "-", CompareMethod.Binary) = 0 And keyascii = 45 And txtinput.SelectionStart = 0) Then
					keyascii = Asc(UCase(Chr(keyascii)))
					If keyascii <> 84 And keyascii <> 76 And keyascii <> 67 Then
						If keyascii = 46 Then MsgBoxvb6(nogood, vbInformation, ProductTitle)
						keyascii = 0
					End If
					' Once T is present nothing more can be added; once L is present only T can
					' follow; C can appear only once.
					If InStr(1, txtinput.Text, "T", CompareMethod.Binary) > 0 Then
						keyascii = 0
					ElseIf InStr(1, txtinput.Text, "L", CompareMethod.Binary) > 0 And keyascii <> 84 Then 
						keyascii = 0
					ElseIf InStr(1, txtinput.Text, "C", CompareMethod.Binary) > 0 And keyascii = 67 Then 
						keyascii = 0
					End If
					' Suffix letters are accepted only when the caret is at the end of the text.
					If txtinput.SelectionStart = Len(txtinput.Text) Then
						Select Case keyascii
							Case 84
								' T must come within two characters after L, or within three
								' characters when only C is present, or within two characters when
								' there is no L, C or minus. Example: "5L2" with the caret at 3 is
								' accepted, and "5L234" is refused.
								If (InStr(1, txtinput.Text, "L", CompareMethod.Binary) > 0 And ((txtinput.SelectionStart - InStr(1, txtinput.Text, "L", CompareMethod.Binary) > 2) Or (txtinput.SelectionStart - InStr(1, txtinput.Text, "L", CompareMethod.Binary) < 0))) Or (InStr(1, txtinput.Text, "L", CompareMethod.Binary) = 0 And InStr(1, txtinput.Text, "C", CompareMethod.Binary) <> 0 And txtinput.SelectionStart > 3) Or (InStr(1, txtinput.Text, "L", CompareMethod.Binary) = 0 And InStr(1, txtinput.Text, "C", CompareMethod.Binary) = 0 And InStr(1, txtinput.Text, "-", CompareMethod.Binary) = 0 And txtinput.SelectionStart > 2) Then
									keyascii = 0
								Else
									' Accepting a suffix letter raises MaxLength so that a few
									' more characters fit after it.
									txtinput.MaxLength = Len(txtinput.Text) + 4
								End If
							Case 76
								If txtinput.SelectionStart > 3 Then
									keyascii = 0
								Else
									txtinput.MaxLength = Len(txtinput.Text) + 6
								End If
							Case 67
								If Len(txtinput.Text) = 0 Then
									' C is accepted only as the first character, and MaxLength is
									' then set to 8.
									txtinput.MaxLength = 8
								Else
									keyascii = 0
								End If
						End Select
					Else
						keyascii = 0
					End If
				Else
					' With no suffix letter in the text, the length limit goes back to 2000.
					If achpres(txtinput.Text, "TLC", 0) = 0 Then
						txtinput.MaxLength = 2000
					End If
				End If
				
			ElseIf Mid(Trim(type), 1, 1) = "M" And keyascii <> System.Windows.Forms.Keys.Back Then 
				' In M cells a minus is allowed only at position 0 and only once, unless a
				' selection starting at 0 will replace the existing one; otherwise message 175 is
				' shown.
				If keyascii = 45 Then
					If InStr(1, txtinput.Text, "-", CompareMethod.Binary) > 0 Then
						If Not (txtinput.SelectionStart = 0 And txtinput.SelectionLength > 0) Then
							MsgWelrezo("175", "", "", "")
							keyascii = 0
						End If
					Else
						If txtinput.SelectionStart > 0 Then
							MsgWelrezo("175", "", "", "")
							keyascii = 0
						End If
					End If
				End If
				
				' The limit is 13 characters, or 14 when a minus is present.
				If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-", CompareMethod.Binary) = 0 Then
					keyascii = 0
				ElseIf Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-", CompareMethod.Binary) > 0 Then 
					keyascii = 0
				End If
				
				
				If Not IsNumeric(Chr(keyascii)) And keyascii <> 45 Then
					If keyascii = 46 Then MsgBoxvb6(nogood, vbInformation, ProductTitle)
					keyascii = 0
					GoTo keypressdone
				End If
			ElseIf Mid(Trim(type), 1, 1) = "K" And keyascii <> System.Windows.Forms.Keys.Back Then 
				If Mid(Trim(type), 1, 2) = "KS" Or Mid(Trim(type), 1, 2) = "KA" Then
					Dim length As Integer
					Dim tempstr As String
					'KS-seva sankhya validation
					'KA-apply_for name validation
					If Mid(Trim(type), 1, 2) = "KA" Then
						length = 4
					Else
						' Counts are compared with the trimmed text from the dot onward, dot
						' included, so KS keeps at most two decimals and KA at most four. Example:
						' "5.1" accepts one more digit, and "5.12" accepts none.
						length = 2 ' 2 - seva sankhya is mis:99 only so (99.99)
					End If
					If txtinput.SelectionLength > 0 Then
						' Any selected text is removed first, since the key will replace it.
						tempstr = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
					Else
						tempstr = txtinput.Text
					End If
					' tempyear is reused as the position of the dot within tempstr, with 0 meaning
					' no dot.
					tempyear = InStr(1, tempstr, ".", CompareMethod.Binary)
					If keyascii = 46 Then
						If tempyear = 0 Then
							' A dot is accepted only if at most length characters would follow it.
							If Len(Trim(Mid(tempstr, txtinput.SelectionStart + 1))) > length Then
								keyascii = 0
							End If
						Else
							keyascii = 0
						End If
					Else
						If tempyear = 0 Then
							If Len(Trim(tempstr)) > 12 Then
								keyascii = 0
							End If
						Else
							' A digit goes to the decimal part or the whole part depending on
							' which side of the dot the caret is on.
							If txtinput.SelectionStart >= tempyear Then
								If Len(Trim(Mid(tempstr, tempyear))) > length Then
									keyascii = 0
								End If
							Else
								If Len(Trim(Mid(tempstr, 1, tempyear - 1))) > 12 Then
									keyascii = 0
								End If
							End If
						End If
					End If
					If Not (keyascii = System.Windows.Forms.Keys.Back Or keyascii >= 48 And keyascii <= 57 Or (InStr(1, txtinput.Text, "-", CompareMethod.Binary) = 0 And keyascii = 45 And txtinput.SelectionStart = 0) Or keyascii = 46) Then
						keyascii = 0
					End If
				ElseIf Mid(Trim(type), 1, 2) = "KT" Then 
					If keyascii < 48 Or keyascii > 57 Then
						keyascii = 0
					Else
						maxlimit = get_maxlimit(msfg1, type)
						If maxlimit <> "" Then
							If InStr(1, maxlimit, "&") > 0 Then
								maxlimit = Mid(maxlimit, 1, InStr(1, maxlimit, "&") - 1)
							End If
							txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(keyascii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
							' For KT the max limit is a number of characters, not a value.
							If Len(Trim(txtdummy.Text)) > Val(maxlimit) Then
								temp = "Length should not be greater than " & maxlimit & "." & vbCrLf & "So last entered digit '" & Chr(keyascii) & "' not accepted"
								
								'2018 code starts here
								If ay_First_part >= 2018 Then
									nogood = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
									If Trim(nogood) <> "" Then temp = nogood
								End If
								'2018 code ends here
								
								showtooltip(msfg1, temp, pictooltip, lbltooltip, False)
								
								keyascii = 0
							End If
						End If
					End If
				Else
					' Other K cells accept up to 13 characters, one dot, digits and a single
					' leading minus.
					If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
						keyascii = 0
					End If
					
					If InStr(1, txtinput.Text, ".", CompareMethod.Binary) > 0 And keyascii = 46 Then
						keyascii = 0
					End If
					
					'number
					If Not (keyascii = System.Windows.Forms.Keys.Back Or keyascii >= 48 And keyascii <= 57 Or (InStr(1, txtinput.Text, "-", CompareMethod.Binary) = 0 And keyascii = 45 And txtinput.SelectionStart = 0) Or keyascii = 46) Then
						keyascii = 0
					End If
				End If
				
			ElseIf Mid(Trim(type), 1, 1) = "L" Then 
				If ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
					' For a locked list, the key is accepted only if LockedListKeyPress finds the
					' resulting text in the list; otherwise a tooltip is shown and the key is
					' refused.
					Dim listtext As String = Pre_Text_Change_Event(txtinput, keyascii)
					If LockedListKeyPress(msfg1, listtext, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), rowsel, colsel) = False Then
						If Trim(msfg1.get_TextMatrix(rowsel, colsel)) = "" Or (ay_First_part >= 2019 _
							 AndAlso Trim(msfg1.get_TextMatrix(msfg1.RowSel, 24)) <> "" _
							And Trim(msfg1.get_TextMatrix(msfg1.RowSel, 24)) <> "-") Then displaytooltip(msfg1, msfg1.RowSel, pictooltip, lbltooltip, gettooltip)
						' From 2019, when displaytooltip shows nothing, a fixed prompt to pick
						' from the list is shown instead.
						If gettooltip = False And ay_First_part >= 2019 And lbltooltip.Visible = False Then showtooltip(msfg1, "Please select item from the list", pictooltip, lbltooltip, False)
						gettooltip = False
						keyascii = 0
					End If
				Else
					keyascii = 0
				End If

			ElseIf Mid(Trim(type), 1, 1) = "W" Then 
				' W cells accept no typing apart from keys already handled above.
				keyascii = 0
			End If
		End If
		
		If keyascii <> 0 Then
			' Remaining keys go through special_keypress_validations; a non-empty result is a
			' message, shown as a tooltip.
			maxlimit = special_keypress_validations(txtinput, keyascii, type, msfg1, True)
			If maxlimit <> "" Then
				showtooltip(msfg1, maxlimit, pictooltip, lbltooltip, False)
			End If
		End If
		
		If keyascii <> 0 Then
			' txtContent keeps the last accepted character.
			txtContent = Chr(keyascii)
		End If
		
		' Any accepted or refused key outside column 1 marks the row as changed and ends traversal
		' mode.
		If Not (1 = msfg1.Col) Then
			traverseflag = False
			changeflag = True
		End If

		GoTo keypressdone
keyhandler: 
		msglog(Err.Description & Space(10) & "txtinput_KeyPress", False, True)
		
keypressdone: 
		' A keyascii of 0 becomes a handled event, so the textbox inserts nothing.
		eventArgs.KeyChar = Chr(keyascii)
		If keyascii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
End Class
