' Handles this form's grid events and buttons: the right-click row menu, scrolling and selection
' in msfg1, previous/next navigation, OK and delete. Scrolling does not simply move the view; it
' narrows or restores one column or row and then snaps LeftCol or TopRow back to 1. The shared
' fields lfcol, tprow and lfcoltoprow carry that position from one scroll event to the next. OK
' and delete first check the same import/export/auto-process guard on called_from_code, then clear
' it. Each handler reports errors to msglog with its own name.
Option Strict Off
Option Explicit On
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Inserts a row through the right-click menu; in billing mode the save button is enabled so
	''' the change can be stored.
	''' </summary>
	Public Sub mnurcinsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcinsert.Click
		On Error GoTo ErrHandler

		Call rightclick_insert_row(msfg1, "SUB", 0, 0, False, False)
		If IsBilling = 1 Then
			cmdsave.Enabled = True
		End If
		Exit Sub
ErrHandler:
		Call msglog(Err.Description & Space(10) & "mnurcinsert_Click", False, True)
	End Sub

	Public Sub mnurcpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcpaste.Click
		On Error GoTo ErrHandler

		Call rightclick_paste_row(msfg1, "SUB", 0, False)
		If IsBilling = 1 Then
			cmdsave.Enabled = True
		End If
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "mnurcpaste_Click", False, True)
	End Sub

	Private Sub msfg1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.Scroll
		On Error GoTo ErrHandler
		txtinput.Visible = False
		dontgolostfocus = False
		lstsalaryitems.Visible = False
		Lstfbt.Visible = False
		Fralstfbt.Visible = False
		' On grids with more than 75 rows, row collapsing is turned off: "R" becomes "" and "B"
		' becomes "W", so only column handling remains.
		If msfg1.Rows > 75 Then
			If scrolltype = "R" Then
				scrolltype = ""
			ElseIf scrolltype = "B" Then
				scrolltype = "W"
			End If
		End If
		' Takes the text before "!" in lfcoltoprow, which is the LeftCol saved by the last scroll.
		' If LeftCol has changed, the scroll was horizontal; otherwise it is treated as vertical.
		If check_condition_cdbl(msfg1.LeftCol, Mid(lfcoltoprow, 1, InStr(lfcoltoprow, "!") - 1), "EQUAL") = False Then
			If scrolltype = "W" Or scrolltype = "B" Then
				' A scroll to the right narrows the next column to 45 and puts LeftCol back to 1,
				' so the view stays at the left edge.
				If msfg1.LeftCol > 1 And lfcol + 1 < msfg1.Cols - 1 Then
					lfcol = lfcol + 1
					' Columns 6 to 35 are skipped as a block. For example, lfcol 4 becomes 5 and
					' then jumps to 35, so column 36 is the one narrowed to 45. A grid without column
					' 36 keeps lfcol at 4.
					If lfcol > 4 And lfcol <= 35 Then lfcol = IIf(36 < msfg1.Cols, 35, 4)
					msfg1.set_ColWidth(lfcol + 1, 45)
					msfg1.LeftCol = 1
				ElseIf msfg1.LeftCol < 1 Then
					If lfcol < 35 And lfcol > 5 Then lfcol = 4
					If msfg1.get_ColWidth(lfcol + 1) < 75 And msfg1.get_ColWidth(lfcol + 1) > 0 Then
						Call expandshrinksetoriginal(msfg1, lfcol + 1)
						lfcol = lfcol - 1
						msfg1.LeftCol = 1
					End If
				End If
			End If
		Else
			If scrolltype = "R" Or scrolltype = "B" Then
				' A scroll down narrows the next row to 45. Rows of height 0 are hidden and are
				' stepped over until a visible row is found or the last row is passed.
				If msfg1.TopRow > 1 Then
					tprow = tprow + 1
					If msfg1.get_RowHeight(tprow + 1) > 0 Then
						msfg1.set_RowHeight(tprow + 1, 45)
					Else
						Do While msfg1.get_RowHeight(tprow + 1) = 0
							tprow = tprow + 1
							If tprow + 1 > msfg1.Rows - 1 Then Exit Do
							If msfg1.get_RowHeight(tprow + 1) > 0 Then
								msfg1.set_RowHeight(tprow + 1, 45)
								Exit Do
							End If
						Loop
					End If
					msfg1.TopRow = 1
				ElseIf msfg1.TopRow < 1 Then
					If msfg1.get_RowHeight(tprow + 1) < 75 And msfg1.get_RowHeight(tprow + 1) > 0 Then
						msfg1.set_RowHeight(tprow + 1, rowheight)
						tprow = tprow - 1
						msfg1.TopRow = 1
					Else
						Do While msfg1.get_RowHeight(tprow + 1) = 0
							tprow = tprow - 1
							If tprow < 0 Then Exit Do
							If msfg1.get_RowHeight(tprow + 1) < 75 And msfg1.get_RowHeight(tprow + 1) > 0 Then
								msfg1.set_RowHeight(tprow + 1, rowheight)
								tprow = tprow - 1
								msfg1.TopRow = 1
								Exit Do
							End If
						Loop
					End If
				End If
			End If
		End If
		' Re-places the input box only when its column is visible. The counter is tested before
		' each call and cleared on every exit, so it can only grow while calls are nested inside
		' this handler, and it caps them at six.
		If placetxtflag Then
			If msfg1.get_ColIsVisible(colsel) Then
				If PlacetxtcalRecursiveCount <= 5 Then
					PlacetxtcalRecursiveCount = PlacetxtcalRecursiveCount + 1
					Call placetxtinput(msfg1, txtinput, rowsel, colsel)
				End If
			End If

			placetxtflag = False
		End If
		PlacetxtcalRecursiveCount = 0

		' Stored as LeftCol!TopRow^Row~Col; only the part before "!" is read back by the next
		' scroll.
		lfcoltoprow = msfg1.LeftCol & "!" & msfg1.TopRow & "^" & msfg1.Row & "~" & msfg1.Col
		Call LockWindowUpdate(-1)
		Exit Sub
ErrHandler:
		PlacetxtcalRecursiveCount = 0
		Call msglog(Err.Description & Space(10) & "MSFG1_Scroll", False, True)
	End Sub

	Private Sub msfg1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.SelChange
		On Error GoTo ErrHandler

		' Without grid focus, a selection shrinks to the single current cell.
		If Gridfocus = False Then
			msfg1.RowSel = msfg1.Row
			msfg1.ColSel = msfg1.Col
		End If
		' Restores narrowed columns around the new cell and hides the tooltip before the list is
		' re-positioned.
		Call expandshrinkedcolumns(msfg1, msfg1.Row, msfg1.Col)
		pictooltip.Visible = False
		lbltooltip.Visible = False
		Call lstsalaryitems_position(0, lbltooltip)
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "MSFG1_SelChange", False, True)
	End Sub

	Private Sub Pic_QM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_QM.Click
		On Error GoTo ErrHandler

		Call frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Me, False, "", False, "")
		Exit Sub
ErrHandler:
		Call msglog(Err.Description & Space(10) & "Pic_QM_Click", False, True)
	End Sub

	''' <summary>
	''' Enter on the delete picture runs the same path as a click.
	''' </summary>
	Private Sub picdelete_KeyPress(ByRef KeyAscii As Integer)
		On Error GoTo ErrHandler

		If KeyAscii = System.Windows.Forms.Keys.Return Then
			Call picdelete_Click(picdelete, New System.EventArgs())
		End If
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picdelete_KeyPress", False, True)
	End Sub

	Private Sub picNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picNext.Click
		On Error GoTo ErrHandler

		' The button is disabled during navigation so a repeated click cannot start a second one,
		' and it is re-enabled on both the normal and the error path.
		picNext.Enabled = False

		Call NavigateTo_Subtbl(frmmain.msfg1, True)
		picNext.Enabled = True
		Exit Sub

ErrHandler:
		picNext.Enabled = True
		Call msglog(Err.Description & Space(10) & "picNext_Click", False, True)
	End Sub

	''' <summary>
	''' Enter moves to the previous sub-table, as picPrev_Click does, but leaves the button enabled.
	''' </summary>
	Private Sub picPrev_KeyPress(ByRef KeyAscii As Integer)
		On Error GoTo ErrHandler


		If KeyAscii = System.Windows.Forms.Keys.Return Then
			Call NavigateTo_Subtbl(frmmain.msfg1, False)
		End If

		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picPrev_KeyPress", False, True)
	End Sub

	Private Sub picNext_KeyPress(ByRef KeyAscii As Integer)
		On Error GoTo ErrHandler

		If KeyAscii = System.Windows.Forms.Keys.Return Then
			Call NavigateTo_Subtbl(frmmain.msfg1, True)
		End If


		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picNext_KeyPress", False, True)
	End Sub

	Private Sub picok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picok.Click
		On Error GoTo ErrHandler

		Dim result As Boolean
		' While an import, a TDS export or a multi-cell auto process is running, OK acts only if
		' called_from_code is set. It is then cleared, so each coded call must set it again.
		If importall > 0 OrElse ExportDataToTDS > 0 Then
			result = True
		ElseIf Mult_cell_Auto_proc > 0 Then
			result = True
		Else
			result = False
		End If
		If result = True Then
			If called_from_code = 0 Then Exit Sub
		End If

		called_from_code = 0

		' Keeps xml_err_view from before backtomainwindow, so the branch below acts on that value
		' whatever the call leaves in the field.
		Dim tmp_xml_err_view As Byte
		tmp_xml_err_view = xml_err_view

		' Tally import modes 1 to 3 pass 1 to backtomainwindow; all other modes pass 0. If it
		' returns False, the navigation flags are reset and the form stays.
		If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then
			If Me.backtomainwindow(1) = False Then
				If Firm2ParterImport_SubtblnavgnFlg = 2 Or Firm2ParterImport_SubtblnavgnFlg = 3 Then Firm2ParterImport_SubtblnavgnFlg = 0

				Frm3cdnavigation = 0
				AvoidNav_NextLink = False
				AvoidBackTo3CD = False
				DelNotenterdSubtbl = False
				Exit Sub
			End If
		Else
			If Me.backtomainwindow(0) = False Then
				If Firm2ParterImport_SubtblnavgnFlg = 2 Or Firm2ParterImport_SubtblnavgnFlg = 3 Then Firm2ParterImport_SubtblnavgnFlg = 0

				Frm3cdnavigation = 0
				AvoidNav_NextLink = False
				AvoidBackTo3CD = False
				DelNotenterdSubtbl = False
				Exit Sub
			End If
		End If

		xml_err_view = tmp_xml_err_view
		' A value of 1 returns to the XML grid and 16 to the warning grid. Any other value is
		' rounded down to a multiple of 15: 17 gives 15, 31 gives 30 and 14 gives 0.
		If xml_err_view = 1 Then
			Call Me.Cmdbck2XML_Click_event(frmmain.msfgxml)
		ElseIf xml_err_view = 16 Then
			Call Me.Cmdbck2XML_Click_event(frmmain.msfgWarning)
		Else
			xml_err_view = 15 * (xml_err_view \ 15)
		End If
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picok_Click", False, True)
	End Sub

	Private Sub picok_KeyPress(ByRef KeyAscii As Integer)
		On Error GoTo ErrHandler

		If KeyAscii = System.Windows.Forms.Keys.Return Then
			Call picok_Click(picok, New System.EventArgs())
		End If
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picok_KeyPress", False, True)
	End Sub

	Private Sub picdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picdelete.Click
		On Error GoTo ErrHandler

		' A locked form ignores delete entirely.
		If islocked Then Exit Sub

		Dim result As Boolean
		If importall > 0 OrElse ExportDataToTDS > 0 Then
			result = True
		ElseIf Mult_cell_Auto_proc > 0 Then
			result = True
		Else
			result = False
		End If
		If result = True Then
			If called_from_code = 0 Then Exit Sub
		End If

		called_from_code = 0
		Dim yesno As Byte

		' With conversion flag 2 the confirmation prompt is skipped and the answer counts as Yes.
		If Not TDSSWVersionConversionFlag = 2 Then
			yesno = MsgWelrezo("282", "", "", "")
		Else
			yesno = MsgBoxResult.Yes
		End If

		If yesno = MsgBoxResult.Yes Then
			' When header cell (0, 27) carries the more-details marker, those details are saved
			' before the window goes.
			If InStr(1, msfg1.get_TextMatrix(0, 27), "$%MOREDETINXL$%", CompareMethod.Text) > 0 Then Call MoreDetSwXlDet_Save2Top10Rows(frmmain.msfg1.get_TextMatrix(rowselmain, 17), "", True)

			If IsBilling = 1 Then
				Me.Visible = False
			Else
				Me.Hide()
			End If

			Me.Select()
			' AvoidfrmActivated is held at 1 only while the form is removed from the sub-window
			' list and re-selected.
			Call deletesubwindow(frmArrayIndex, Me)
			issal1frmclosed_forcefully = 0
			AvoidfrmActivated = 1
			If Not Me.IsHandleCreated Then
				Me.Select()
			End If
			AvoidfrmActivated = 0
			Close()

			' Runs the close handler directly after Close, then unloads this window's grid
			' element. frmArrayIndex falls back to the previous index unless that is -1, and the
			' current index is cleared to -1.
			Call frmSal1_FormClosed(Nothing, Nothing)
			frmmain.MSFGsw.Unload(frmArrayIndex)
			If prev_frmArrayIndex <> -1 Then frmArrayIndex = prev_frmArrayIndex
			cur_frmArrayIndex = -1
			xml_err_view = 15 * (xml_err_view \ 15)
		End If

		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "picdelete_Click", False, True)
	End Sub

	Private Sub picPrev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picPrev.Click
		On Error GoTo ErrHandler
		' Same guard as picNext_Click: disabled while navigating backward and re-enabled on both
		' paths.
		picPrev.Enabled = False

		Call NavigateTo_Subtbl(frmmain.msfg1, False)
		picPrev.Enabled = True
		Exit Sub
ErrHandler:
		picPrev.Enabled = True
		Call msglog(Err.Description & Space(10) & "picPrev_Click", False, True)
	End Sub
End Class
