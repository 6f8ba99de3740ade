' Handles a mouse-down on the grid msfg1 in two phases. First it validates and commits whatever is
' pending for the previously selected cell (rowsel/colsel): text in txtinput, date ranges,
' locked-list entries, undo recording and formula processing. Any failed check shows a message,
' puts focus back in txtinput and exits, so the click has no further effect. Only then does it
' treat rowsel/colsel as the clicked cell and act by button: a right click opens the popup menu,
' and a left click may open the salary-item list, toggle a check box, expand or collapse entries,
' or place the input box. The shared form state it reads and writes includes rowsel, colsel,
' changeflag, Gridfocus, dontgolostfocus and Processformula_calledproc.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports TelvaNix.modFunction3
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
#Region "MSFg1_MouseDownEvent"
	''' <summary>
	''' Row-level settings are read from fixed grid columns: 8 (first character gives the
	''' rssalaryitems index), 10 (control letters such as "P" and "C"), 11 (input column list), 12
	''' (comma list of blocked columns) and 16/17 (per-row markers).
	''' </summary>
	Private Sub MSFg1_MouseDownEvent_proc(ByRef eventSender As System.Object, ByRef eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent)
		' Any runtime error jumps to label, which restores Gridfocus to its value on entry and
		' logs the error text with this procedure's name.
		On Error GoTo label
		Dim FormatCode As Integer
		Dim Format, Formatteddate As String
		Dim rowselbeforemousepress As Integer
		Dim colselbeforemousepress As Integer
		Dim ThereIsCurrFormat As String = ""
		Dim rowbeforemouseclick As Integer
		Dim proccursor As Integer
		Dim inputbox_lostfocus_ret As String
		Dim bk As Boolean
		Dim mk_sp_gridfocus As Boolean
		Dim newrow, newcol As Integer
		Dim MouseRow_Now, MouseCol_Now As Integer
		Dim TopRowBefore As Integer
		Dim IsSelectAllowed, HasCellLostFocus As Boolean
		Dim WasListboxVisibleBeforeMouseDown As Boolean
		Dim salaryitemindex As Integer
		Dim par2 As Object
		' Saved so the error handler can undo the temporary Gridfocus change made when selecting a
		' row from column 0.
		mk_sp_gridfocus = Gridfocus
		' this function should not work when the grid is locked:salary calculator is open
		If eventArgs.button <> VB6.MouseButtonConstants.RightButton And islocked = True Then
			' While the grid is locked, a non-right click continues only on a column-0 cell
			' holding "+" or "-", so expand/collapse still works; every other click exits at once.
			If msfg1.ColSel = 0 Then
				If Trim(msfg1.TextMatrix(msfg1.RowSel, msfg1.ColSel)) <> "-" And Trim(msfg1.TextMatrix(msfg1.RowSel, msfg1.ColSel)) <> "+" Then Exit Sub
			Else
				Exit Sub
			End If
		End If
		
		Dim State As Integer = eventArgs.button
		' consider rowsel if shift pressed.
		If State = VB6.MouseButtonConstants.RightButton Then TopRowBefore = msfg1.TopRow
		' On a right click, the target is the mouse cell, or with Shift held, the current cell so
		' that an existing selection is kept; TopRowBefore is passed to the popup menu later.
		If State = VB6.MouseButtonConstants.RightButton Then
			If eventArgs.shift = True Then
				rowbeforemouseclick = msfg1.Row
				MouseRow_Now = msfg1.Row
				MouseCol_Now = msfg1.Col
			Else
				rowbeforemouseclick = msfg1.MouseRow
				MouseRow_Now = msfg1.MouseRow
				MouseCol_Now = msfg1.MouseCol
			End If
		End If
		
		removeblankrow(msfg1, False, False, 0, False)
		'Added For The ToolTip Showing The Salary Items Caption On Mouse Down On Salary Item Column - 07/09/05
		pictooltip.Visible = False
		lbltooltip.Visible = False
		lstsalaryitems_position(0, lbltooltip)
		' Format is looked up from columns 11 and 15 of the row being left (rowsel), not the
		' clicked row; its first letters choose which validation family applies below.
		Format = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
		' FormatCode is 1 for M, N, K and B formats and 0 otherwise; it is tested as a Boolean, so
		' any nonzero value counts as true.
		If Mid(Trim(Format), 1, 1) = "M" Or Mid(Trim(Format), 1, 1) = "N" Or Mid(Trim(Format), 1, 1) = "K" Then
			FormatCode = 1
		ElseIf Mid(Trim(Format), 1, 1) = "B" Then 
			FormatCode = 1
		Else
			FormatCode = 0
		End If
		
		Dim Mk_InputBox_LostFocus_Result As String
		If FormatCode Then
			If Trim(txtinput.Text) <> "" Then
				' A non-empty return is an error message: the grid is pointed back at the old
				' cell, the text is fully selected and the click is abandoned. dontgolostfocus is
				' set before the message box appears.
				Mk_InputBox_LostFocus_Result = common_MNJK_validation(msfg1, Format, (txtinput.Text), txtinput)
				If Mk_InputBox_LostFocus_Result <> "" Then
					dontgolostfocus = True
					MsgBoxvb6(Mk_InputBox_LostFocus_Result, MsgBoxStyle.Information, ProductTitle)
					msfg1.Row = rowsel
					msfg1.Col = colsel
					txtinput.SelectionStart = 0
					txtinput.SelectionLength = Len(txtinput.Text)
					txtinput.Focus()
					Exit Sub
				End If
			End If
			' K formats other than KS and KA have the stored cell text evaluated through txtdummy
			' with evalrs, reformatted by currformat and written back into the cell.
			If Mid(Trim(Format), 1, 1) = "K" And Mid(Trim(Format), 1, 2) <> "KS" And Mid(Trim(Format), 1, 2) <> "KA" Then
				txtdummy.Text = msfg1.TextMatrix(rowsel, colsel)
				evalrs(txtdummy)
				txtdummy.Text = currformat((txtdummy.Text), CBool(1), (Format), False, False)
				msfg1.TextMatrix(rowsel, colsel) = txtdummy.Text
			End If
		End If
		
		'Check Wether Date Is Valid Date Or Not , If Yes Then Changes The Shape Of Date -03/05/03
		If Mid(Trim(Format), 1, 1) = "D" Then
			' The cell text is normalised by datevalidity, and the result must still pass
			' is_date_fromDLL before any range check runs; an empty cell skips both.
			Formatteddate = datevalidity(Trim(msfg1.TextMatrix(rowsel, colsel)), 0, 0)
			
			If Trim(msfg1.TextMatrix(rowsel, colsel)) <> "" Then
				'If the data entered is not a date then give the message
				If CommonObj.is_date_fromDLL(Formatteddate) = False Then
					MsgBoxvb6(ReadMsg(998), , ProductTitle)
					If txtinput.Visible = True Then txtinput.Focus()
					txtinput.SelectionStart = 0
					txtinput.SelectionLength = Len(txtinput.Text)
					Exit Sub
				Else
					
					' The range checks run only when FlagDateControl is False. wrongdate is the
					' text before the first "-" in header cell (0,3). If that header has no "-",
					' Mid gets a length of -1, raises an error and control goes to label.
					If FlagDateControl = False Then
						Dim wrongdate As String
						wrongdate = (Mid(msfg1.TextMatrix(0, 3), 1, InStr(1, msfg1.TextMatrix(0, 3), "-", CompareMethod.Binary) - 1))
						' DS: the date must fall on or after 1 April of the header year. With a
						' header of "2024-25", wrongdate is "2024", so 31-Mar-2024 is rejected.
						If Mid(Trim(Format), 1, 2) = "DS" Then
							If CDate(Formatteddate) < DateSerial(CInt(wrongdate), 4, 1) Then
								' When GetMsg_SpacesCol returns non-empty, the message is
								' suppressed, but focus still returns to txtinput and the click is
								' still abandoned.
								If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
									MsgWelrezo("142", "year1", wrongdate, "")
								End If
								txtinput.Focus()
								txtinput.SelectionStart = 0
								txtinput.SelectionLength = Len(txtinput.Text)
								Exit Sub
							End If
						Else
							If Mid(Trim(Format), 1, 2) = "DU" Then
								' DU with header year 2024: the normal window is 1-Apr-2023 to
								' 31-Mar-2024. The inner test widens the upper limit to
								' 2-Apr-2024, so 1-Apr-2024 and 2-Apr-2024 are accepted, and they
								' raise message 507 only when changeflag is set.
								If CDate(Formatteddate) < DateSerial(wrongdate - 1, 4, 1) Or CDate(Formatteddate) > DateSerial(CInt(wrongdate), 3, 31) Then
									If CDate(Formatteddate) < DateSerial(wrongdate - 1, 4, 1) Or CDate(Formatteddate) > DateSerial(CInt(wrongdate), 4, 2) Then
										If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
											MsgWelrezo("177", "y-1 | y", wrongdate - 1 & "|" & wrongdate, "")
										End If
										txtinput.Focus()
										txtinput.SelectionStart = 0
										txtinput.SelectionLength = Len(txtinput.Text)
										Exit Sub
									Else
										If changeflag = True Then
											If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("507", "y-1 | y", wrongdate - 1 & "|" & wrongdate, "")
										End If
									End If
								End If
							Else
								If Mid(Trim(Format), 1, 2) = "DV" Then
									' DV with year 2024 accepts 1-Apr-2023 through 30-Apr-2024.
									If CDate(Formatteddate) < DateSerial(wrongdate - 1, 4, 1) Or CDate(Formatteddate) > DateSerial(CInt(wrongdate), 4, 30) Then
										If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("144", "", "", "")
										txtinput.Focus()
										txtinput.SelectionStart = 0
										txtinput.SelectionLength = Len(txtinput.Text)
										Exit Sub
									End If
								Else
									If Mid(Trim(Format), 1, 2) = "DX" Then
										' DX with year 2024 accepts only 1-Apr-2024 through
										' 31-May-2024.
										If CDate(Formatteddate) < DateSerial(CInt(wrongdate), 4, 1) Or CDate(Formatteddate) > DateSerial(CInt(wrongdate), 5, 31) Then
											If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("145", "y", wrongdate, "")
											txtinput.Focus()
											txtinput.SelectionStart = 0
											txtinput.SelectionLength = Len(txtinput.Text)
											Exit Sub
										End If
									Else
										If Mid(Trim(Format), 1, 2) = "DY" Then
											' DY with year 2024 rejects anything before
											' 1-Jun-2024; an accepted date is reformatted as
											' dd-mm-yy before it is written back.
											If CDate(Formatteddate) < DateSerial(CInt(wrongdate), 6, 1) Then
												If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("146", "year1", wrongdate, "")
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											Else
												Formatteddate = VB6.Format(Formatteddate, "dd-mm-yy")
											End If
										ElseIf Mid(Trim(Format), 1, 2) = "DC" Then 
											' DC uses the same window as DU, for example
											' 1-Apr-2023 to 31-Mar-2024 for year 2024, but with no
											' two-day allowance.
											If CDate(Formatteddate) < DateSerial(wrongdate - 1, 4, 1) Or CDate(Formatteddate) > DateSerial(CInt(wrongdate), 3, 31) Then
												If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("149", "y-1 | y+1", wrongdate - 1 & "|" & wrongdate, "")
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
										ElseIf Mid(Trim(Format), 1, 2) = "DQ" Then 
											' DQ rejects any year up to and including 1900, then
											' also requires CheckDateWithinMaxlimit to pass.
											If Year(CDate(Formatteddate)) <= 1900 Then
												MsgWelrezo("148", "", "", "")
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
											If CheckDateWithinMaxlimit(msfg1, Format, Formatteddate, "", False) = False Then
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
										ElseIf Mid(Trim(Format), 1, 2) = "DB" Then 
											' DB uses the same pattern as DQ but rejects only
											' years up to 1000.
											If Year(CDate(Formatteddate)) <= 1000 Then
												MsgWelrezo("1088", "", "", "")
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
											If CheckDateWithinMaxlimit(msfg1, Format, Formatteddate, "", False) = False Then
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
										ElseIf Mid(Trim(Format), 1, 2) = "DZ" Then 
											' DZ spans two years around the header year: for 2024
											' it accepts 1-Apr-2023 through 31-Mar-2025.
											If CDate(Formatteddate) < DateSerial(wrongdate - 1, 4, 1) Or CDate(Formatteddate) > DateSerial(wrongdate + 1, 3, 31) Then
												If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then MsgWelrezo("149", "y-1 | y+1", wrongdate - 1 & "|" & wrongdate + 1, "")
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
										ElseIf Mid(Trim(Format), 1, 2) = "DW" Or Mid(Trim(Format), 1, 2) = "DE" Then 
											Dim DateSplitstring As String
											' DW and DE take their year from txtname(2) instead of
											' the grid header: the text before its first "-",
											' minus one. For "2024-25", dates before 1-Apr-2023
											' are rejected.
											DateSplitstring = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-", CompareMethod.Binary) - 1)) - 1
											If CDate(Formatteddate) < CDate("1-Apr-" & DateSplitstring) Then
												If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
													MsgWelrezo("1509", "year1", DateSplitstring, "")
												End If
												txtinput.Focus()
												txtinput.SelectionStart = 0
												txtinput.SelectionLength = Len(txtinput.Text)
												Exit Sub
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				End If
				'Empty value does not change color
				Dim ValCanbeentered As Boolean = True
				' IsIOCell fills ThereIsCurrFormat by reference; "O" or empty blocks the write.
				' For other cells, column 12 is a comma list: "3,5" is wrapped to ",3,5," so
				' colsel 5 matches ",5," exactly and colsel 3 does not match ",13,".
				If IsIOCell(msfg1, rowsel, colsel, ThereIsCurrFormat, "", "", "", "", "") = True Then
					If ThereIsCurrFormat = "O" Or ThereIsCurrFormat = "" Then ValCanbeentered = False
				Else
					If InStr(1, "," & Trim(msfg1.TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then ValCanbeentered = False
				End If
				If ValCanbeentered Then
					' The normalised date replaces the typed text, and changeflag makes the
					' formula step below run for the old row.
					txtinput.Text = Formatteddate
					changeflag = True
				End If
			End If
		End If
		'End Of Calling The Date Vadidity Proc.
		
		If lstsalaryitems.Visible = True Then
			'IF Listbox Is visible then ignore other code lostfocus
			If Mid(Trim(Format), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
				' With the list open on a locked-list (L format, P control) cell, a non-empty
				' value accepted by LockedListLostfocus is confirmed by feeding Enter (13) to the
				' list's key handler, and ">m" is appended to proc_stack before that call.
				If Trim(msfg1.TextMatrix(rowsel, colsel)) <> "" Then
					If LockedListLostfocus(msfg1, rowsel, colsel, rssalaryitems(CInt(Mid(msfg1.TextMatrix(rowsel, 8), 1, 1))), txtinput, lstsalaryitems) = True Then
						lstsalaryitems.Visible = True
						lstsalaryitems.BringToFront()
						proc_stack = proc_stack & ">m"
						
						lstsalaryitems_KeyPress_event(13, False, False)
					Else
						' A True result from LockedListFocusIfEmpty ends the click so that focus
						' stays with the list.
						If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(CInt(Mid(msfg1.TextMatrix(rowsel, 8), 1, 1))), False, "", False) = True Then Exit Sub
						lstsalaryitems.Visible = True
						lstsalaryitems.BringToFront()
					End If
					'IF col has combobox then check whether there is no record in recordset then set focus to listbox .
				Else
					If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(CInt(Mid(msfg1.TextMatrix(rowsel, 8), 1, 1))), False, "", False) = True Then Exit Sub
				End If
			End If
			
		ElseIf Mid(Trim(Format), 1, 1) <> "W" Then 
			'The Below Checking Is To Check Whether There Is No Recordset For The Col Which Is Locked List Then Focus Will Not Go To The
			'Listbox,Will Remain In The Cell Only
			If Mid(Trim(Format), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
				' Applies the same empty-recordset check when the list is hidden, for every format
				' except W.
				If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(CInt(Mid(msfg1.TextMatrix(rowsel, 8), 1, 1))), False, "", False) = True Then Exit Sub
			End If
		End If
		
		' A final check runs on the text in txtinput; a non-empty return is shown as a message and
		' abandons the click in the same way as the earlier checks.
		inputbox_lostfocus_ret = special_lostfocus_validations(msfg1, txtinput.Text, Format, False, True, "", 0, False)
		If inputbox_lostfocus_ret <> "" Then
			MsgBoxvb6(inputbox_lostfocus_ret, MsgBoxStyle.Information, "Welrezo")
			txtinput.Focus()
			txtinput.SelectionStart = 0
			txtinput.SelectionLength = Len(txtinput.Text)
			Exit Sub
		End If
		
		' An undo entry for the text change is recorded unless an undo is already being replayed
		' (UndoEventInProgress nonzero).
		If UndoEventInProgress = 0 Then AddToUndoGrid(msfg1.FindForm, msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
		
		' newrow/newcol is the clicked cell, chosen by the same rule used for a right click above.
		' For a left click, the grid's Row/Col is taken as the target.
		If eventArgs.button = VB6.MouseButtonConstants.RightButton Then
			If eventArgs.shift = True Then
				newrow = MouseRow_Now
				newcol = MouseCol_Now
			Else
				newrow = msfg1.MouseRow
				newcol = msfg1.MouseCol
			End If
		Else
			newrow = msfg1.Row
			newcol = msfg1.Col
		End If
		checkforaddrow(msfg1, 0) 'when user clicks the up or down arrow and some formula adds a row which previously did not exist.
		
		' Pending edits are committed against the old row rowsel. Processformula_calledproc tags
		' this caller during the call and is cleared afterwards. Row/Col are then reset to the
		' clicked cell whatever the formula calls left in them, and bk records that
		' Inpvaldn_basedonFormula has already run.
		If changeflag = True Then
			Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
			bk = True
			Processformula_calledproc = "frmmainMSFg1_MouseDown1"
			processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
			Processformula_calledproc = ""
			msfg1.Row = newrow
			msfg1.Col = newcol
			
		End If
		
		' The old selection is kept here while rowsel/colsel temporarily point at the clicked cell
		' for the left- and right-click handling; they are swapped back before the final input-box
		' placement.
		rowselbeforemousepress = rowsel
		colselbeforemousepress = colsel
		If eventArgs.button = VB6.MouseButtonConstants.RightButton Then
			If eventArgs.shift = True Then
				rowsel = MouseRow_Now
				colsel = MouseCol_Now
			Else
				rowsel = msfg1.MouseRow
				colsel = msfg1.MouseCol
			End If
		Else
			rowsel = msfg1.Row
			colsel = msfg1.Col
		End If
		
		msfg1.Row = newrow
		msfg1.Col = newcol
		' The first character of column 8 selects the salary-item recordset; Val of an empty
		' string gives index 0.
		salaryitemindex = Val(Trim(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1)))
		
		If eventArgs.button = VB6.MouseButtonConstants.LeftButton Then
			'Added the code on 28.8.03 to print the picture after a new form
			If VB6.PixelsToTwipsX(eventArgs.x) > (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft) And VB6.PixelsToTwipsX(eventArgs.x) < (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + msfg1.CellWidth) And VB6.PixelsToTwipsY(eventArgs.y) > msfg1.CellTop And VB6.PixelsToTwipsY(eventArgs.y) < (msfg1.CellTop + msfg1.CellHeight) Then
				' Rows with a column-17 marker other than "-" get the sub-window picture in column
				' 1 when the cell has no picture or the click lands to the right of the existing
				' picture.
				If Trim(msfg1.TextMatrix(rowsel, 17)) <> "" And Trim(msfg1.TextMatrix(rowsel, 17)) <> "-" And msfg1.Col = 1 Then
					If msfg1.CellPicture = "" Or (((msfg1.CellLeft + msfg1.CellWidth) - (msfg1.CellPictureWidth * VB6.TwipsPerPixelX) + (msfg1.CellPictureWidth * VB6.TwipsPerPixelX * VB6.TwipsPerPixelX / 33.88)) < VB6.PixelsToTwipsX(eventArgs.x)) Then
						msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture1, 0, 0, 0, 0)
					End If
				Else
					'If the Column Captured is "Expand Work papers " column and the Cursor is not on the picture of "+' or "-" sign hten store picture of the column
					'"XL" will be stored in the column , if the cell captured is Expand Work papers then
					If UCase(Mid(Trim(msfg1.TextMatrix(msfg1.Row, 16)), 1, 2)) = "XL" And msfg1.CellPicture <> "" Then
						' A column-16 value starting with "XL" on a cell that has a picture is
						' rewritten as "XL " followed by userxlpath.
						msfg1.TextMatrix(msfg1.Row, 16) = UCase(Mid(Trim(msfg1.TextMatrix(msfg1.Row, 16)), 1, 2)) & " " & userxlpath
					Else
						'If pressed on the Salary Item Column then calling the List Box
						If InStr(1, UCase(msfg1.TextMatrix(rowsel, 10)), "P") > 0 Then
							'Find Whether this is a Locked Column or not ,  IF Yes then Call the lock_list box.
							If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", msfg1.Col, "", False) Then
								' A click on a locked-list column while the list is open just
								' closes it, so the list works as a toggle.
								If lstsalaryitems.Visible = True Then
									lstsalaryitems.Visible = False
									Exit Sub
								Else
									' Before the list opens, any pending edit is committed against
									' the row left behind. Validation is skipped if bk shows it
									' already ran in this click.
									If changeflag = True Then
										txtinput.Visible = False
										If bk = False Then
											Inpvaldn_basedonFormula(msfg1, rowselbeforemousepress, True, False, False, -1, "")
										End If
										
										Processformula_calledproc = "frmmainMSFg1_MouseDown2"
										processformula(msfg1, rowselbeforemousepress, False, False, False, False, False, False, "", 0)
										Processformula_calledproc = ""
									End If
									
									'If Dropdown is clicked then set the drop down icon to the Salary item cell.
									msfg1.CellPicture = WingridCellPicture(curdir1 & "\icons\cmb2.ico", 0, 0, 0, 0)
									
									
									' Fills the list from the recordset chosen by salaryitemindex
									' and shows it, then places the input box if the clicked cell
									' is the row's input position. Clearing the button on the
									' event args stops anything else from treating this as a
									' click.
									selectfromlist(msfg1, "", lstsalaryitems, rssalaryitems(salaryitemindex), rowsel, colsel, False, False, False, False)
									displaylistbox()
									'set the focus in the list box.
									If lstsalaryitems.Visible Then
										lstsalaryitems.BringToFront()
										lstsalaryitems.Focus()
									End If
									If checkwhetherinputposition(msfg1, rowsel, colsel) = colsel Then
										placetxtinput(msfg1, txtinput, rowsel, colsel)
									End If
									eventArgs.button = 0
									
									Exit Sub
								End If
							End If
						End If
						If InStr(1, UCase(msfg1.TextMatrix(rowsel, 10)), "C") > 0 Then
							If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "C", msfg1.Col, "", False) Then
								If msfg1.CellPicture <> "" Then
									' On check-box columns that have an image, a hit reported by
									' clickOnImage toggles the box, calls setflags_forfile_edit
									' and ends the click.
									If clickOnImage(msfg1, eventArgs.x, 150) Then
										SwtchChkBox(msfg1, rowsel, msfg1.Col, -1, True)
										setflags_forfile_edit(False)
										Exit Sub
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
		'**********************Mouse down may be to select from a CheckListBox****************
		'for the time being I have kept it for H.O Expense also
		'IF Listbox Is visible then set flag
		WasListboxVisibleBeforeMouseDown = lstsalaryitems.Visible
		' The list's visibility is captured before makeinvisible runs. It decides later whether
		' the F4 key is simulated after the input box is placed.
		makeinvisible()
		
		If eventArgs.button = VB6.MouseButtonConstants.RightButton Then
			' The clicked column must appear in the row's column-11 list and be the row's input
			' position before the input box is placed, so the popup opens over it. A right click
			' always exits after the popup.
			If InStr(1, msfg1.TextMatrix(MouseRow_Now, 11), CStr(MouseCol_Now), CompareMethod.Binary) > 0 Then
				proccursor = checkwhetherinputposition(msfg1, MouseRow_Now, MouseCol_Now)
				If MouseCol_Now = proccursor Then
					dontgolostfocus = True
					placetxtinput(msfg1, txtinput, MouseRow_Now, MouseCol_Now)
				End If
			End If
			par2 = Me
			ShowPopUpMnu_GridRytClk(par2, msfg1, txtinput, MouseRow_Now, MouseCol_Now, TopRowBefore, IIf(eventArgs.shift = True, True, False), IsSelectAllowed, HasCellLostFocus, False)
			Exit Sub
		ElseIf eventArgs.button = VB6.MouseButtonConstants.LeftButton Then 
			' A left click on a blank column-0 cell whose column 9 is "0" selects that row from
			' the current column to column 5. Gridfocus is raised only while the selection
			' changes.
			If msfg1.Col = 0 Then
				If Trim(msfg1.TextMatrix(msfg1.Row, msfg1.Col)) = "" And msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
					Gridfocus = True
					msfg1.ColSel = 5
					msfg1.RowSel = msfg1.Row
					Gridfocus = False
				End If
			End If
		End If
		
		'Expand or Collapse the Entries
		If colsel = 0 And eventArgs.button = VB6.MouseButtonConstants.LeftButton Then
			' A column-0 left click commits pending edits against the old row first, then hides
			' the input box and hands off to the expand/collapse handler, ending the click if that
			' handler returns True.
			If changeflag Then
				If bk = False Then Inpvaldn_basedonFormula(msfg1, rowselbeforemousepress, True, False, False, -1, "")
				Processformula_calledproc = "frmmainMSFg1_MouseDown3"
				processformula(msfg1, rowselbeforemousepress, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
			End If
			txtinput.Visible = False
			If mnuexpndCollapse_Click_event("EXPAND_COLLAPSE", msfg1, colsel) Then Exit Sub
		End If
		' rowsel/colsel go back to the pre-click cell, while the "before" variables now hold the
		' clicked cell. The input box then moves there through placetxtinput.
		rowsel = rowselbeforemousepress
		colsel = colselbeforemousepress
		rowselbeforemousepress = newrow
		colselbeforemousepress = newcol
		If eventArgs.button = VB6.MouseButtonConstants.LeftButton Then
			' note:rowselbeforemousepress is the latest rowsel
			If Trim(msfg1.TextMatrix(rowselbeforemousepress, 11)) = "-" Or Trim(msfg1.TextMatrix(rowselbeforemousepress, 11)) = "" Then Exit Sub
			If InStr(1, msfg1.TextMatrix(rowselbeforemousepress, 11), CStr(colselbeforemousepress), CompareMethod.Binary) > 0 Then 'if it is the primary input col then goto that col and place text input.
				
				proccursor = checkwhetherinputposition(msfg1, rowselbeforemousepress, colselbeforemousepress)
				If colselbeforemousepress = proccursor Then 'if the primary input position is the position where mouse click occurs then move to that col and place the inpbox there itself.
					dontgolostfocus = True
					placetxtinput(msfg1, txtinput, rowselbeforemousepress, colselbeforemousepress)
					' F4 is sent to the input box only if the list was closed before this click,
					' so reopening it from an open list does not happen twice.
					If WasListboxVisibleBeforeMouseDown = False Then txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4))
				End If
			End If
		ElseIf eventArgs.button = VB6.MouseButtonConstants.RightButton And rowbeforemouseclick > 0 Then 
			If rowsel > (msfg1.Rows - 1) Then
				If rowbeforemouseclick < 20 Then
					rowsel = 20
				Else
					rowsel = rowbeforemouseclick
				End If
			End If
		End If
		
Exit Sub
' Error exit: Gridfocus is restored to its entry value so a failure partway through the column-0
' selection does not leave it raised.
label: 
		Gridfocus = mk_sp_gridfocus
		msglog(Err.Description & Space(10) & "MSFg1_MouseDownEvent_proc", False, True)
		
	End Sub
#End Region
End Class
