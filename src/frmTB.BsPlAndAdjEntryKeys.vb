' Handles keys and mouse input for the balance sheet, profit and loss, schedule and closing-entry
' grids of the trial balance form, along with helpers that size grid columns, list ledgers and
' leave the adjustment entry view. The BS and PL key handlers follow the same path. They hide the
' tooltip, pass the key to FormKeyDownEvent and stop on a key code of 0. Then they either treat F2
' on a merged row as a double-click, or on a schedule column outside the header row open the
' shared txtBSPL editor (F2) or fill the schedule grid (F11). The adjustment list and
' closing-entry grid pass their events to shared AdjustmentEntry routines. Every procedure logs
' errors through msglog with its own name instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

	'BS PL viewing arrangement
	
	Private Sub MsfgBS_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgBS.KeyDownEvent
		' Any runtime error jumps to ErrHandler, which logs it and ends the handler.
		On Error GoTo ErrHandler
		Dim curr_row As Integer
		
		
		
		Dim org_Sch_col As Integer
		If lblgtooltip.Visible = True Then
			lblgtooltip.Visible = False
		End If
		Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		' A key code of 0 at this point gets no grid handling.
		If eventArgs.keyCode = 0 Then Exit Sub
		' Any other key hides the schedule frame before the grid acts on it.
		fraSch.Visible = False
		' On a merged row F2 does the same as a double-click, and other keys do nothing here.
		If MsfgBS.get_MergeRow(MsfgBS.Row) = True Then
			If eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
				MsfgBS_DblClick(MsfgBS, New System.EventArgs())
				Exit Sub
			End If
		Else
			' Only the two schedule columns react to F2 and F11.
			If MsfgBS.Col = BSSchCol1 Or MsfgBS.Col = BSSchCol2 Then
				curr_row = MsfgBS.Row
				' The grid goes to getrownum through a local copy of the reference, which is
				' assigned back to MsfgBS on both branches.
				Dim tempRefParam As AxwingridCAERPV1.Axwingrid = MsfgBS
				' The row that getrownum finds for "Header" is skipped, so headings can't be
				' edited or expanded.
				If curr_row <> getrownum("Header", 0, tempRefParam, 1) Then
					MsfgBS = tempRefParam
					' Each visible schedule column is paired with an original schedule column. F2
					' and F11 act only when that paired cell is non-blank after trimming.
					If MsfgBS.Col = BSSchCol1 Then
						org_Sch_col = BSOrgSchCol1
					Else
						org_Sch_col = BSOrgSchCol2
					End If
					If eventArgs.keyCode = System.Windows.Forms.Keys.F2 And Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, org_Sch_col)) <> "" Then
						txtBSPL.Text = ""
						' CurRowBs and CurColBs record which cell the floating editor belongs to.
						CurRowBs = MsfgBS.Row
						CurColBs = MsfgBS.Col
						' Cell geometry is in twips, so it is converted to pixels for the text
						' box. The 20-twip offsets inset the box from the cell's top and left
						' edges.
						txtBSPL.Top = VB6.TwipsToPixelsY(MsfgBS.CellTop + 20)
						txtBSPL.Height = VB6.TwipsToPixelsY(MsfgBS.CellHeight - 20)
						txtBSPL.Left = VB6.TwipsToPixelsX(MsfgBS.CellLeft + 20)
						txtBSPL.Width = VB6.TwipsToPixelsX(MsfgBS.CellWidth)
						txtBSPL.Text = MsfgBS.get_TextMatrix(CurRowBs, CurColBs)
						' Selects a length equal to the copied cell text.
						txtBSPL.SelectionLength = Len(txtBSPL.Text)
						txtBSPL.Visible = True
						txtBSPL.Focus()
					ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F11 AndAlso Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, org_Sch_col)) <> "" Then 
						' F11 fills the schedule grid with the trimmed original schedule value,
						' tagged "B/S".
						pop_schgrid("B/S", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, org_Sch_col)))
					End If
				Else
					MsfgBS = tempRefParam
				End If
			End If
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgBS_KeyDown", False, True)
	End Sub
	
	''' <summary>
	''' Mirrors the BS handler with the PL grid, the PL schedule columns, CurRowPL/CurColPL and the
	''' "P&amp;L" tag. It edits through the same txtBSPL box.
	''' </summary>
	Private Sub MsfgPL_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgPL.KeyDownEvent
		On Error GoTo ErrHandler
		Dim curr_row As Integer
		
		
		
		Dim org_Sch_col As Integer
		If lblgtooltip.Visible = True Then
			lblgtooltip.Visible = False
		End If
		Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then Exit Sub
		fraSch.Visible = False
		If MsfgPL.get_MergeRow(MsfgPL.Row) = True Then
			If eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
				MsfgPL_DblClick(MsfgPL, New System.EventArgs())
				Exit Sub
			End If
		Else
			If MsfgPL.Col = PLSchCol1 Or MsfgPL.Col = PLSchCol2 Then
				curr_row = MsfgPL.Row
				Dim tempRefParam As AxwingridCAERPV1.Axwingrid = MsfgPL
				If curr_row <> getrownum("Header", 0, tempRefParam, 1) Then
					MsfgPL = tempRefParam
					If MsfgPL.Col = PLSchCol1 Then
						org_Sch_col = PLOrgSchCol1
					Else
						org_Sch_col = PLOrgSchCol2
					End If
					If eventArgs.keyCode = System.Windows.Forms.Keys.F2 And Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, org_Sch_col)) <> "" Then
						CurRowPL = MsfgPL.Row
						CurColPL = MsfgPL.Col
						txtBSPL.Text = ""
						txtBSPL.Top = VB6.TwipsToPixelsY(MsfgPL.CellTop + 20)
						txtBSPL.Height = VB6.TwipsToPixelsY(MsfgPL.CellHeight - 20)
						txtBSPL.Left = VB6.TwipsToPixelsX(MsfgPL.CellLeft + 20)
						txtBSPL.Width = VB6.TwipsToPixelsX(MsfgPL.CellWidth)
						txtBSPL.Text = MsfgPL.get_TextMatrix(CurRowPL, CurColPL)
						txtBSPL.SelectionLength = Len(txtBSPL.Text)
						txtBSPL.Visible = True
						txtBSPL.Focus()
					ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F11 AndAlso Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, org_Sch_col)) <> "" Then 
						pop_schgrid("P&L", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, org_Sch_col)))
					End If
				Else
					MsfgPL = tempRefParam
				End If
			End If
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgPL_KeyDown", False, True)
	End Sub
	
	Private Sub MsfgSch_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgSch.KeyDownEvent
		On Error GoTo ErrHandler
		If lblgtooltip.Visible = True Then
			lblgtooltip.Visible = False
		End If
		Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then Exit Sub
		' Escape closes the schedule frame and returns focus to the PL grid if it is visible,
		' otherwise to the BS grid.
		If eventArgs.keyCode = System.Windows.Forms.Keys.Escape Then
			fraSch.Visible = False
			If MsfgPL.Visible = True Then
				MsfgPL.Focus()
			ElseIf MsfgBS.Visible = True Then 
				MsfgBS.Focus()
			End If
			Exit Sub
		ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F11 Then 
			' F11 opens a schedule only from the schedule number column, by reusing the
			' double-click handler.
			If MsfgSch.Col = SchNumCol Then
				MsfgSch_DblClick(MsfgSch, New System.EventArgs())
			End If
			Exit Sub
		End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgSch_KeyDown", False, True)
	End Sub
	
	''' <summary>
	''' Sets every column's width from the text in row colhideRow. "HIDE", or text whose Val is 0
	''' (blank, or starting with a non-digit), hides the column. Text holding "=" after a number
	''' uses the number after "=" as twips, so "5=1500" gives 1500. A plain number divides the grid
	''' width. For example, a 600-pixel grid at 96 DPI is 9000 twips, and "4" gives 2250.
	''' </summary>
	Private Sub ProcessHideFormula_NonTB(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef colhideRow As Integer)
		On Error GoTo ErrHandler
		Dim tmpstr As String
		Dim colcnt As Integer
		For colcnt = 0 To msfg1.Cols - 1
			tmpstr = UCase(Trim(msfg1.get_TextMatrix(colhideRow, colcnt)))
			If tmpstr = "HIDE" Or Val(tmpstr) = 0 Then
				msfg1.set_ColWidth(colcnt, 0)
			Else
				If InStr(1, tmpstr, "=") > 0 Then
					msfg1.set_ColWidth(colcnt, CInt(Val(Mid(tmpstr, InStr(1, tmpstr, "=") + 1))))
				ElseIf tmpstr <> "" Then 
					msfg1.set_ColWidth(colcnt, CInt(VB6.PixelsToTwipsX(msfg1.Width) / Val(tmpstr)))
				End If
			End If
		Next colcnt
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "ProcessHideFormula_NonTB_frmTB", False, True)
	End Sub
	
	''' <summary>
	''' Appends to MsfgLedgers a title row, a Ledgers/Dr/Cr heading row, and then one row per trial
	''' balance ledger that belongs to index_tree.
	''' </summary>
	Sub linked_ledgers(ByRef index_tree As String)
		On Error GoTo ErrHandler
		Dim col As Integer
		Dim curr_row As Integer
		MsfgLedgers.Cols = 3
		MsfgLedgers.AddItem("")
		For col = 0 To MsfgLedgers.Cols - 1
			' Each of the three cells gets the text of column 10 of the current trial balance row,
			' so once the row is merged it shows that text once.
			MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, col, Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 10)))
			MsfgLedgers.Row = 0
			MsfgLedgers.Col = col
			MsfgLedgers.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
		Next col
		'merge the first row and display fit the text info
		MsfgLedgers.set_MergeRow(0, True)
		MsfgLedgers.Row = 0
		MsfgLedgers.Col = 0
		MsfgLedgers.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
		
		' make the row highlited for group
		MsfgLedgers.ColSel = MsfgLedgers.Cols - 1
		MsfgLedgers.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat ' so that formating applies to the complete rows
		MsfgLedgers.CellFontBold = True
		MsfgLedgers.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		MsfgLedgers.set_MergeRow(MsfgLedgers.Rows - 1, True)
		MsfgLedgers.Row = 0
		MsfgLedgers.Col = 0
		MsfgLedgers.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
		'Adding columns headings
		MsfgLedgers.AddItem("")
		MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 0, "Ledgers")
		MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 1, "Dr")
		MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 2, "Cr")
		
		
		' make the row highlighted for bold and colored
		MsfgLedgers.Row = MsfgLedgers.Rows - 1
		MsfgLedgers.Col = 0
		MsfgLedgers.ColSel = MsfgLedgers.Cols - 1
		MsfgLedgers.CellFontBold = True
		MsfgLedgers.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
		MsfgLedgers.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		' Switching back to single fill makes later cell formatting touch one cell only.
		MsfgLedgers.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
		'for adding ledgers
		For curr_row = 8 To MSFgTrialBal.Rows - 1
			MsfgLedgers.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
			If IsNormalIndex(MSFgTrialBal.get_TextMatrix(curr_row, 11)) Then
				' A ledger is listed only if its column 15 equals index_tree after trimming and
				' column 18 is "N" in either case. Its name, Dr and Cr come from columns 4, 8 and
				' 9.
				If index_tree = Trim(MSFgTrialBal.get_TextMatrix(curr_row, 15)) And UCase(Trim(MSFgTrialBal.get_TextMatrix(curr_row, 18))) = "N" Then
					MsfgLedgers.AddItem("")
					MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 0, Trim(MSFgTrialBal.get_TextMatrix(curr_row, 4)))
					MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 1, Trim(MSFgTrialBal.get_TextMatrix(curr_row, 8)))
					MsfgLedgers.set_TextMatrix(MsfgLedgers.Rows - 1, 2, Trim(MSFgTrialBal.get_TextMatrix(curr_row, 9)))
				End If
			End If
		Next curr_row
		If MsfgLedgers.Rows = 0 Then
			MsfgLedgers.Cols = 0
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "linked_ledgers", False, True)
	End Sub
	
	
	''' <summary>
	''' Returns False when the adjustment entry ledgers are missing or AdjEntriesToBS returns True,
	''' and otherwise True. An error after the first step also leaves True, as set on entry.
	''' </summary>
	Private Function cmdadjclose_Click_Event(Optional ByRef ShowMsg As Boolean = True) As Boolean
		On Error GoTo ErrHandler
		Dim errmsg As String
		errmsg = ""
		cmdadjclose_Click_Event = True
		
		' Message codes 359 and 360 are shown only when ShowMsg is True, so a silent caller just
		' gets False.
		If Not CheckIfAdjEntryLedgersExists(MSFgTrialBal) Then
			If ShowMsg = True Then
				MsgWelrezo("359", "", "", "")
			End If
			cmdadjclose_Click_Event = False
			Exit Function
		End If
		
		If AdjEntriesToBS(MSFgTrialBal, errmsg) = True Then
			If ShowMsg = True Then
				' Passes errmsg without its first character.
				MsgWelrezo("360", "Mid", Mid(errmsg, 2), "")
			End If
			cmdadjclose_Click_Event = False
			Exit Function
		End If
		oldval = ""
		ExitRowColChange = False
		' The narration menu items are hidden and the all-schedules item shown before the view
		' changes.
		mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "SHOWNARRATION")).Visible = False
		mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "HIDEBLNKNARRATION")).Visible = False
		mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "HIDEALLNARRATIONS")).Visible = False
		mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "ALLSCHEDULES")).Visible = True
		' IdentifySheet 0 returns to the trial balance grid. Values 1 and 2 rebuild the statements
		' and then show the P&L or BS view, or show nothing if MainPLBSPrepare returns False.
		' Other values change only the menus.
		If IdentifySheet = 0 Then
			Toolbar3.Items(toolbar_index(Toolbar3, "TB")).Enabled = False
			fraAdjEntry.Visible = False
			MSFgTrialBal.Visible = True
			ToolTip1.SetToolTip(PicBack, "Back to Tax Computation [F5]")
			Toolbar1.Items(toolbar_index(Toolbar1, "NORMAL")).Visible = True
		ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then 
			If MainPLBSPrepare(False, False) Then
				If IdentifySheet = 1 Then
					mnuPLBsPl_Click()
				ElseIf IdentifySheet = 2 Then 
					mnuBSBsPl_Click()
				End If
			End If
		End If
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmdadjclose_Click_Event", False, True)
		Exit Function
	End Function
	
	Private Sub lstAdjentry_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstAdjentry.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo ErrHandler
		' Enter copies the list selection into the adjustment entry grid.
		If KeyCode = System.Windows.Forms.Keys.Enter Then
			AdjustmentEntryListToGrid(MsfgAdjEntry, lstAdjentry, txtAdjentry)
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "lstAdjentry_KeyDown", False, True)
	End Sub
	
	Private Sub lstAdjentry_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstAdjentry.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo ErrHandler
		' Escape cancels the list edit, hides the list and text box, leaves the text box and puts
		' focus back on the grid.
		If KeyAscii = System.Windows.Forms.Keys.Escape Then
			AdjListTextEvent = False
			txtAdjentry.Visible = False
			lstAdjentry.Visible = False
			EditAdjustmentEntry(MsfgAdjEntry, True)
			txtAdjentry_Leave(txtAdjentry, New System.EventArgs())
			MsfgAdjEntry.Focus()
		ElseIf KeyAscii <> System.Windows.Forms.Keys.Return Then 
			txtAdjentry.Focus()
			txtAdjentry.SelectionLength = 0
			txtAdjentry.BringToFront()
			If KeyAscii <> 0 Then
				SendKeysNew("{" & Chr(KeyAscii) & "}", False)
			End If
		Else
			' Return is turned into F2.
			SendKeysNew("{F2}", False)
		End If
		
		GoTo EventExitSub
ErrHandler: 
		msglog(Err.Description & Space(10) & "lstAdjentry_KeyPress", False, True)
EventExitSub: 
		' The character is written back, and a code of 0 marks the key as handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub lstAdjentry_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstAdjentry.MouseUp
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo ErrHandler
		' A click commits the chosen list item and clears the text box.
		AdjustmentEntryListToGrid(MsfgAdjEntry, lstAdjentry, txtAdjentry)
		txtAdjentry.Text = ""
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "lstAdjentry_MouseUp", False, True)
	End Sub
	
	Private Sub MsfgClosingEntry_KeyDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgClosingEntry.KeyDownEvent
		On Error GoTo ErrHandler
		If lblgtooltip.Visible = True Then
			lblgtooltip.Visible = False
		End If
		Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then Exit Sub
		' The closing-entry grid reuses the adjustment entry key, key-press and mouse routines,
		' after form-level key handling.
		Call AdjustmentEntryKeyDown(MsfgClosingEntry, eventArgs.keyCode, eventArgs.shift)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgClosingEntry_KeyDown", False, True)
	End Sub
	
	Private Sub MsfgClosingEntry_KeyPressEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MsfgClosingEntry.KeyPressEvent
		On Error GoTo ErrHandler
		AdjustmentEntryKeyPress(MsfgClosingEntry, eventArgs.keyAscii)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgClosingEntry_KeyPress", False, True)
	End Sub
	
	Private Sub MsfgClosingEntry_MouseDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgClosingEntry.MouseDownEvent
		On Error GoTo ErrHandler
		AdjustmentEntryMouseDown(MsfgClosingEntry, eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MsfgClosingEntry_MouseDown", False, True)
	End Sub
End Class
