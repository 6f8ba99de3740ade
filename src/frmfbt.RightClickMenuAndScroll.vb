' Routes the grid's right-click copy, cut, delete, insert and paste commands to whichever of the
' two grids is showing, and handles scrolling, selection changes and mouse-wheel input for both
' grids. Each menu handler picks msfg_fbt when it is visible and msfg1 otherwise, then passes
' "SUB" to a shared row routine. grid_Scroll_event hides the floating editors, then shrinks or
' restores columns and rows so that frozen ones stay on screen. It then re-places the edit box and
' stores the position in lfcoltoprow, which the next call compares against. common_mouse_scroll
' turns wheel messages into a new top row and may call grid_Scroll_event itself.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
	
	Public Sub mnurccopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccopy.Click
		On Error GoTo ErrHandler
		
		' msfg1 is used whenever msfg_fbt is hidden, whether or not msfg1 is visible itself.
		If msfg_fbt.Visible = False Then
			rightclick_copy_row(msfg1, "SUB", 0, False)
		Else
			rightclick_copy_row(msfg_fbt, "SUB", 0, False)
		End If
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnurccopy_Click", False, True)
	End Sub
	
	
	Public Sub mnurccut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccut.Click
		On Error GoTo ErrHandler
		
		If msfg_fbt.Visible = False Then
			rightclick_cut_row(msfg1, "SUB")
		Else
			rightclick_cut_row(msfg_fbt, "SUB")
		End If
		
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnurccut_Click", False, True)
	End Sub
	
	
	Public Sub mnurcdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcdelete.Click
		On Error GoTo ErrHandler
		
		If msfg_fbt.Visible = False Then
			rightclick_delete_row(msfg1, "SUB")
		Else
			rightclick_delete_row(msfg_fbt, "SUB")
		End If
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnurcdelete_Click", False, True)
	End Sub
	
	Public Sub mnurcinsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcinsert.Click
		On Error GoTo ErrHandler
		
		If msfg_fbt.Visible = False Then
			rightclick_insert_row(msfg1, "SUB", 0, 0, False, False)
		Else
			rightclick_insert_row(msfg_fbt, "SUB", 0, 0, False, False)
		End If
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnurcinsert_Click", False, True)
	End Sub
	
	Public Sub mnurcpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcpaste.Click
		On Error GoTo ErrHandler
		
		If msfg_fbt.Visible = False Then
			rightclick_paste_row(msfg1, "SUB", 0, False)
		Else
			rightclick_paste_row(msfg_fbt, "SUB", 0, False)
		End If
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnurcpaste_Click", False, True)
	End Sub
	
	Private Sub msfg1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.Scroll
		On Error GoTo ErrHandler
		grid_Scroll_event(msfg1)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFG1_Scroll", False, True)
	End Sub
	
	Private Sub msfg_fbt_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.Scroll
		On Error GoTo ErrHandler
		grid_Scroll_event(msfg_fbt)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFG1_Scroll", False, True)
	End Sub
	
	''' <summary>
	''' lfcol, tprow, scrolltype and lfcoltoprow are held outside this method, so their values carry
	''' over between calls and are shared by both grids.
	''' </summary>
	Private Sub grid_Scroll_event(ByRef msfg As AxwingridCAERPV1.Axwingrid)
		
		On Error GoTo ErrHandler
		' The input box and lists are hidden because they sit over cells at fixed positions, and
		' those cells have now moved.
		txtinput.Visible = False
		dontgolostfocus = False
		lstsalaryitems.Visible = False
		Lstfbt.Visible = False
		Fralstfbt.Visible = False
		Dim rowH As Integer
		Dim colH As Integer
		' On grids with more than 75 rows, or in GST mode, a pending "R" is cleared and "B"
		' becomes "W", so only the column handling below can run.
		If (msfg.Rows > 75) Or GST_Software = 1 Then
			If scrolltype = "R" Then
				scrolltype = ""
			ElseIf scrolltype = "B" Then 
				scrolltype = "W"
			End If
		End If
		Dim i As Integer
		If GST_Software = 1 Then
			
			' Header cell (0,19) holds the frozen position as text that must start with a
			' backslash. With "\3\5", the part between the backslashes gives lfcol 3, and the part
			' after the last one gives tprow 5, reduced to 4.
			If InStr(1, msfg.TextMatrix(0, 19), "\") > 0 Then
				
				If IsNumeric(Mid(msfg.TextMatrix(0, 19), 2, InStr(2, msfg.TextMatrix(0, 19), "\") - 2)) Then
					lfcol = CShort(Mid(msfg.TextMatrix(0, 19), 2, InStr(2, msfg.TextMatrix(0, 19), "\") - 2))
				Else
					lfcol = 0
				End If
				
				If IsNumeric(Mid(msfg.TextMatrix(0, 19), InStrRev(msfg.TextMatrix(0, 19), "\") + 1)) Then
					tprow = CShort(Mid(msfg.TextMatrix(0, 19), InStrRev(msfg.TextMatrix(0, 19), "\") + 1))
					If tprow > 0 Then
						tprow = tprow - 1
					End If
				Else
					tprow = 0
				End If
			Else
				If scrolltype <> "" Then
					lfcol = 1
				Else
					lfcol = 0
				End If
				tprow = 0
			End If
			
			' The text before "!" in lfcoltoprow is the left column from the previous pass.
			' Comparing it with the current LeftCol chooses the column branch for horizontal
			' scrolls and the row branch otherwise.
			If Not check_condition_cdbl(msfg.LeftCol, Mid(lfcoltoprow, 1, InStr(lfcoltoprow, "!") - 1), "EQUAL") Then
				If scrolltype = "W" Or scrolltype = "B" Then
					If msfg.LeftCol > 1 And lfcol > 0 Then
						' Example: LeftCol 3, with columns 1 and 2 at 1000 twips each, gives colH
						' 2000. With lfcol 1, columns 2 and 3 at 1000 and 1200 twips shrink to 45,
						' which leaves colH at -200, and the loop stops at the next wide column.
						For i = 1 To msfg.LeftCol - 1
							colH = colH + msfg.ColWidth(i)
						Next 
						For i = lfcol + 1 To msfg.Cols - 1
							If msfg.ColWidth(i) > 75 Then
								If colH > 0 Then
									colH = colH - msfg.ColWidth(i)
									' The > 75 test skips columns that are already at 45, so
									' collapsed columns are never counted twice.
									msfg.ColWidth(i) = 45
								Else
									Exit For
								End If
							End If
						Next 
						msfg.LeftCol = 1
					End If
				End If
			Else
				If scrolltype = "R" Or scrolltype = "B" Then
					If msfg.TopRow > 1 And tprow > 0 Then
						' Each hidden row below the frozen rows counts its height plus 45. A row
						' is shrunk only while rowH still covers its full height.
						For i = tprow + 1 To msfg.TopRow - 1
							If msfg.RowHeight(i) > 0 Then
								rowH = rowH + msfg.RowHeight(i) + 45
							End If
						Next 
						For i = 0 To tprow
							If msfg.RowHeight(i) > 0 Then
								rowH = rowH + msfg.RowHeight(i)
							End If
						Next 
						For i = tprow + 1 To msfg.Rows - 1
							If msfg.RowHeight(i) > 75 Then
								If rowH >= msfg.RowHeight(i) Then
									rowH = rowH - msfg.RowHeight(i)
									msfg.RowHeight(i) = 45
								Else
									Exit For
								End If
							End If
						Next 
						msfg.TopRow = 1
					ElseIf msfg.TopRow < 1 And tprow > 0 Then 
						For i = msfg.Rows - 1 To tprow + 1 Step -1
							If msfg.RowHeight(i) < 75 And msfg.RowHeight(i) > 0 Then
								msfg.RowHeight(i) = rowheight
								msfg.TopRow = 1
								Exit For
							End If
						Next 
					End If
				End If
			End If
		Else
			If Not check_condition_cdbl(msfg.LeftCol, Mid(lfcoltoprow, 1, InStr(lfcoltoprow, "!") - 1), "EQUAL") Then
				If scrolltype = "W" Or scrolltype = "B" Then
					' Outside GST mode one column collapses per event: lfcol advances and column
					' lfcol+1 shrinks to 45.
					If msfg.LeftCol > 1 And lfcol + 1 < msfg.Cols - 1 Then
						lfcol = lfcol + 1
						' After the increment, values 5 to 35 become 35, so columns 6 to 35 are
						' never collapsed here. For example, lfcol 4 becomes 5, then 35, and
						' column 36 is shrunk. A grid without column 36 keeps lfcol at 4.
						If lfcol > 4 And lfcol <= 35 Then
							If 36 < msfg.Cols Then lfcol = 35 Else lfcol = 4
						End If
						msfg.ColWidth(lfcol + 1) = 45
						msfg.LeftCol = 1
					ElseIf msfg.LeftCol < 1 Then 
						' Example: lfcol 35 restores column 36 and drops to 34. The next event
						' maps 34 to 4, which restores column 5.
						If lfcol < 35 And lfcol > 5 Then
							lfcol = 4
						End If
						If msfg.ColWidth(lfcol + 1) < 75 And msfg.ColWidth(lfcol + 1) > 0 Then
							msfg.ColWidth(lfcol + 1) = 1150
							lfcol = lfcol - 1
							msfg.LeftCol = 1
						End If
					End If
				End If
			Else
				If scrolltype = "R" Or scrolltype = "B" Then
					' Rows follow the same one-per-event pattern, with tprow tracking the last
					' collapsed row.
					If msfg.TopRow > 1 Then
						tprow = tprow + 1
						If msfg.RowHeight(tprow + 1) > 0 Then
							msfg.RowHeight(tprow + 1) = 45
						End If
						msfg.TopRow = 1
					ElseIf msfg.TopRow < 1 Then 
						If msfg.RowHeight(tprow + 1) < 75 And msfg.RowHeight(tprow + 1) > 0 Then
							msfg.RowHeight(tprow + 1) = rowheight
							tprow = tprow - 1
							msfg.TopRow = 1
						End If
					End If
				End If
			End If
		End If
		If placetxtflag = True Then
			If msfg.ColIsVisible(colsel) Then
				' The count is cleared just below on every pass. The cap of five only matters when
				' placetxtinput leads back into this method before that reset.
				If PlacetxtcalRecursiveCount <= 5 Then
					PlacetxtcalRecursiveCount = PlacetxtcalRecursiveCount + 1
					placetxtinput(msfg, txtinput, rowsel, colsel)
				End If
			End If
			
			placetxtflag = False
		End If
		PlacetxtcalRecursiveCount = 0
		' When the last row is visible, the loop finds the first row from TopRow with a blank
		' column 8. If the space below that row exceeds its height, TopRow moves up one to fill
		' the gap.
		If inchildwindow = False Then
			If msfg.RowIsVisible(msfg.Rows - 1) Then
				Dim order As Integer
				For order = msfg.TopRow To msfg.Rows - 1
					If Trim(msfg.TextMatrix(order, 8)) = "" Then
						Exit For
					End If
				Next 
				If msfg.RowIsVisible((order)) = True Then
					If VB6.PixelsToTwipsY(msfg.Height) - msfg.RowPos((order)) > msfg.RowHeight((order)) Then
						If msfg.TopRow > 0 Then
							msfg.TopRow = msfg.TopRow - 1
						End If
					End If
				End If
			End If
		Else
			setborder4activecell(msfg, True)
		End If
		' This position string is the baseline for the next scroll's horizontal-or-vertical test.
		lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow & "^" & msfg.Row & "~" & msfg.Col
		LockWindowUpdate(-1)
		Exit Sub
ErrHandler: 
		' The counter is reset here as well, so an error cannot leave later passes blocked.
		PlacetxtcalRecursiveCount = 0
		msglog(Err.Description & Space(10) & "grid_Scroll_event", False, True)
	End Sub
	
	Private Sub msfg1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.SelChange
		On Error GoTo ErrHandler
		grid_selchange_event(msfg1, Me)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFG1_SelChange", False, True)
	End Sub
	Private Sub msfg_fbt_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.SelChange
		On Error GoTo ErrHandler
		grid_selchange_event(msfg_fbt, Me)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFG1_SelChange", False, True)
	End Sub
	Private Sub common_mouse_scroll(ByVal msg As Integer, ByVal wp As Integer, ByVal lp As Integer, ByRef Result As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ErrHandler
		Dim NewTopRow As Integer
		Dim WheelScrollCount As Integer
		Select Case msg
			' Message 26 reruns Setup_MsWheel. Any other message is treated as wheel input when
			' InBounds accepts lp.
			Case 26
				Call Setup_MsWheel(Me, Nothing)
			Case Else
				If InBounds(lp, Me, msfg, 0) Then
					' wp / Abs(wp) is the sign of the wheel delta. Example: a positive delta with
					' 3 lines set and TopRow 10 gives 7. The step is capped at 14 rows.
					If WHEEL_SCROLL_LINES = -1 Then
						NewTopRow = msfg.TopRow - (wp / Math.Abs(wp)) * 14
					Else
						If WHEEL_SCROLL_LINES > 14 Then
							WheelScrollCount = 14
						Else
							WheelScrollCount = WHEEL_SCROLL_LINES
						End If
						NewTopRow = msfg.TopRow - (wp / Math.Abs(wp)) * WheelScrollCount
					End If
					
					' Above the top in GST mode, row 0 is shown when there are no fixed rows.
					' Otherwise the scroll routine restores collapsed rows, and the method returns
					' unless scrolltype is empty or "W".
					If NewTopRow < 0 Then
						If GST_Software = 1 Then
							If msfg.TopRow = 1 And msfg.FixedRows = 0 Then
								msfg.TopRow = 0
							Else
								grid_Scroll_event(msfg)
							End If
							If scrolltype <> "" And scrolltype <> "W" Then
								Exit Sub
							End If
						Else
							NewTopRow = 0
						End If
					End If
					
					If NewTopRow > msfg.Rows - 1 Then
						NewTopRow = msfg.Rows - 1
					End If
					' A negative product, which comes from a negative wp, passes False to
					' grid_scrol. Any other product passes True.
					If (wp / Math.Abs(wp)) * WheelScrollCount < 0 Then
						NewTopRow = grid_scrol(CShort(NewTopRow), msfg, False)
					Else
						NewTopRow = grid_scrol(CShort(NewTopRow), msfg, True)
					End If
					If NewTopRow < 0 Then
						NewTopRow = 0
					End If
					If GST_Software = 1 Then
						If NewTopRow < msfg.FixedRows Then
							NewTopRow = msfg.FixedRows
						End If
					End If
					' TopRow is set only when sumheight for the last row reaches the grid height
					' in twips, so grids whose rows all fit do not move.
					If sumheight(msfg, msfg.Rows - 1, False) >= VB6.PixelsToTwipsY(msfg.Height) Then
						msfg.TopRow = NewTopRow
					End If
				End If
		End Select
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "common_mouse_scroll_EH", False, True)
	End Sub
	
	Private Sub optReconcile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optReconcile.CheckedChanged
		Dim htype As String = ""
		' CheckedChanged also fires on the option losing its check, so only the newly checked
		' option acts. Events during initialization and on disabled options are ignored.
		If eventSender.Checked Then
			Dim Index As Short = optReconcile.GetIndex(eventSender)
			On Error GoTo ErrHandler
			If IsInitializing Then Exit Sub
			If optReconcile(Index).Enabled = False Then
				Exit Sub
			End If
			ReconcileOptionSelect(Index, True, htype, -1, -1, False, 0)
			Exit Sub
ErrHandler: 
			msglog(Err.Description & Space(10) & "optReconcile_Click", False, True)
		End If
	End Sub
End Class
