' Handles keyboard entry, scrolling and in-cell editing for the MSFGextra grid. A floating text
' box (txtextra) or a list (lstadv) is laid over the current cell, and txt_to_grid writes its
' contents back. Each column's entry rule is a code string from validation, whose first letter
' picks the behaviour: "L" opens the list, "A" a multi-line box, "N" or "B" numeric, "D" a date.
' menuType chooses the source of these rules: grid row 4 when it is 1, the Formula table
' otherwise. placetxt and PlaceCmb record the edited cell in crow/ccol, and the key handlers copy
' those into prerow/precol before validating keystrokes.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System.Drawing.Imaging
Partial Friend Class frmextra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Grid key handler: F2 opens the editor on the current cell, F4 opens the list for "L"
	''' columns, and Delete clears the cell and saves the row. MSFGextra_KeyPressEvent also calls it
	''' with a synthetic Delete, to blank a cell before typing replaces it.
	''' </summary>
	Private Sub MSFGextra_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFGextra.KeyDownEvent
		On Error GoTo MSFGextra_KeyDown_Error
		Dim sql As String
		FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		' A key code of zero after the form-level handler means nothing more is done here.
		If eventArgs.keyCode = 0 Then Exit Sub
		
		' Below 2024, every key except F1 shows message 1334, but handling still continues.
		If ay_First_part < 2024 And eventArgs.keyCode <> System.Windows.Forms.Keys.F1 Then
			Call MsgWelrezo("1334", "", "", "")
		End If
		
		' Rows above RecordStartRow hold column names and rules rather than data, so keys there
		' are ignored.
		If MSFGextra.Row < RecordStartRow Then Exit Sub
		If menuType = 2 Then
			' In menuType 2 the PAN column cannot be changed from the keyboard.
			If MSFGextra.Col = getcolnum("PAN", MSFGextra, 0, "", False) Then Exit Sub
		End If
		If eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
			If menuType = 1 Then
				' A result of 1 from checkCellEditable with True blocks editing of the cell.
				If checkCellEditable(MSFGextra.Row, MSFGextra.Col, CBool(True)) = 1 Then Exit Sub
			End If
			Call placetxt(MSFGextra.Row, MSFGextra.Col)
			' placetxt has just set ccol/crow; the copies in precol/prerow pick the rule that
			' txtextra_KeyPress applies.
			precol = ccol
			prerow = crow
		ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F4 Then 
			If menuType = 1 And ay_First_part >= 2020 Then
				sql = validation(MSFGextra.Col)
				If Mid(sql, 1, 1) = "L" Then
                    Call PlaceCmb(MSFGextra.Row, MSFGextra.Col, sql)
				End If
			End If
		End If
		' Only an unmodified Delete clears a cell, and columns 0 and 1 are never cleared.
		If eventArgs.keyCode = System.Windows.Forms.Keys.Delete And eventArgs.shift = 0 Then
			If MSFGextra.Col > 1 Then
				If menuType = 1 Then
					If checkCellEditable(MSFGextra.Row, MSFGextra.Col, CBool(True)) = 1 Then Exit Sub
					If Trim(MSFGextra.TextMatrix(MSFGextra.Row, MSFGextra.Col)) <> "" Then
						' When the check with False returns 2, the column heading is appended to
						' the ADTaxIOColsNo cell as a backtick-delimited list. For example, an
						' empty cell and heading "Rent" give "`IO`Rent`IO`", and a later "Tax"
						' gives "`IO`Rent`IO`Tax`IO`". Each clear of a non-empty cell appends
						' again.
						If checkCellEditable(MSFGextra.Row, MSFGextra.Col, CBool(False)) = 2 Then
							If MSFGextra.TextMatrix(MSFGextra.Row, ADTaxIOColsNo) = "" Then
								MSFGextra.TextMatrix(MSFGextra.Row, ADTaxIOColsNo) = "`IO`"
							End If
							MSFGextra.TextMatrix(MSFGextra.Row, ADTaxIOColsNo) = MSFGextra.TextMatrix(MSFGextra.Row, ADTaxIOColsNo) & MSFGextra.TextMatrix(0, MSFGextra.Col) & "`IO`"
						End If
					End If
				End If
				' The row is saved under the key held in column 0, after the current cell is
				' blanked.
				MSFGextra.Text = ""
				Call updatetodb(MSFGextra.TextMatrix(MSFGextra.Row, 0), MSFGextra.Row)
			End If
		End If
		Exit Sub
MSFGextra_KeyDown_Error: 
		Call msglog(Err.Description & Space(10) & "MSFGextra_KeyDown", CBool(False), True)
	End Sub
	
	''' <summary>
	''' Printable keys start an edit in the cell, and Return moves to the next visible column.
	''' </summary>
	Private Sub MSFGextra_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFGextra.KeyPressEvent
		On Error GoTo MSFGextra_KeyPress_Error
		Dim colno As Integer
		Dim value1 As String
		Dim i As Integer
        FormKeyPressEvent(eventArgs.keyAscii)
		
		If eventArgs.keyAscii = System.Windows.Forms.Keys.Escape Then
			pictooltip.Visible = False
			lbltooltip.Visible = False
		End If
		If MSFGextra.Row < RecordStartRow Then Exit Sub
        If menuType = 2 Then
            If MSFGextra.Col = getcolnum("PAN", MSFGextra, 0, "", False) Then Exit Sub
        End If
		value1 = validation(MSFGextra.Col)
		
		' The key codes compared here match ASCII (Escape 27, Return 13, Space 32, Backspace 8),
		' and 3 is Ctrl+C, so copying does not start an edit.
		If eventArgs.keyAscii <> System.Windows.Forms.Keys.Escape And eventArgs.keyAscii <> System.Windows.Forms.Keys.Return And eventArgs.keyAscii <> System.Windows.Forms.Keys.Space And eventArgs.keyAscii <> System.Windows.Forms.Keys.Back And eventArgs.keyAscii <> 3 Then

			If menuType = 1 Then
				If checkCellEditable(MSFGextra.Row, MSFGextra.Col, CBool(True)) = 1 Then
                    Exit Sub
				End If
			End If
			
			' For non-list columns the old value is wiped first so the typed character replaces
			' it. For "L" columns placetxt opens the list instead, and the character is not
			' forwarded.
			If Mid(value1, 1, 1) <> "L" Then
				Call MSFGextra_KeyDownEvent(MSFGextra, New AxwingridCAERPV1.__wingrid_KeyDownEvent(System.Windows.Forms.Keys.Delete, 0))
			End If
			Call placetxt(MSFGextra.Row, MSFGextra.Col)
			If Mid(value1, 1, 1) <> "L" Then
                ' Re-sends the typed character into the editor that placetxt has just focused.
                SendKeysNew(Chr(eventArgs.keyAscii), False)
			End If
		ElseIf eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then 
			' colno starts as the wrap-around column (3 for menuType 2, FixedCols otherwise). It
			' is kept only when the cursor is already in the last column.
			If menuType = 2 Then
				colno = 3
			Else
				colno = MSFGextra.FixedCols
				
			End If
			If MSFGextra.Col <> MSFGextra.Cols - 1 Then
				colno = MSFGextra.Col + 1
			Else
				If MSFGextra.Row <> MSFGextra.Rows - 1 Then
					MSFGextra.Row = MSFGextra.Row + 1
				End If
			End If
			' Hidden columns (width 0) are skipped, wrapping to the start column of the next row.
			' For example, with 10 columns at column 9 of row 5, the cursor goes to row 6 at the
			' start column, then further right while widths are 0.
			Do While MSFGextra.ColWidth(colno) = 0
				If colno <> MSFGextra.Cols - 1 Then
					colno = colno + 1
				Else
					If menuType = 2 Then
						colno = 3
					Else
						colno = MSFGextra.FixedCols
						
					End If
					If MSFGextra.Row <> MSFGextra.Rows - 1 Then
						MSFGextra.Row = MSFGextra.Row + 1
					End If
				End If
			Loop 
			MSFGextra.Col = colno
			i = MSFGextra.CellLeft
			' Past row 16 the grid scrolls so the current row becomes the top row.
			If MSFGextra.Row > 16 Then
				MSFGextra.TopRow = MSFGextra.Row
			End If
		End If
		Exit Sub
MSFGextra_KeyPress_Error: 
		Call msglog(Err.Description & Space(10) & "MSFGextra_KeyPress", CBool(False), True)
	End Sub
	
	''' <summary>
	''' The editor and icons are placed over cell coordinates, so a scroll first commits or hides
	''' the open editor and then repositions the help icons and the list.
	''' </summary>
	Private Sub MSFGextra_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGextra.Scroll
		On Error GoTo MSFGextra_Scroll_Error
		If txtextra.Visible = True Then
			If menuType = 2 Then
				' menuType 2 checks the text with entry_validity. Otherwise
				' special_lostfocus_validations returning an empty string means the text is
				' accepted.
				If entry_validity(txtextra.Text, validation(MSFGextra.Col)) = True Then
					Call txt_to_grid()
				Else
					txtextra.Visible = False
				End If
			Else
				
                If special_lostfocus_validations(MSFGextra, txtextra.Text, validation(MSFGextra.Col), True, False, "", 1, False) = "" Then
                    Call txt_to_grid()
                    txtextra.Visible = False
                Else
                    txtextra.Visible = False
                End If

			End If
		End If
		
		SetPicturesToCol(MSFGextra, picL, picT, picB, picR)
		
		Call placeHelpPic_InGridListCol(Pichelp, "Taxation_us_115BAC")
		
		Call placeHelpPic_InGridListCol(pic_taxunderold_regime_help, "Taxation_under_Old_regime")
		
		If lstadv.Visible Then
			' The list's right edge stays on the cell's right edge, with its bottom one row below
			' the cell's bottom.
			lstadv.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFGextra.Left) + MSFGextra.CellLeft + MSFGextra.CellWidth - VB6.PixelsToTwipsX(lstadv.Width))
			lstadv.Top = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFGextra.Top) + MSFGextra.CellTop + MSFGextra.CellHeight * 2 - VB6.PixelsToTwipsX(lstadv.Height))
		End If
		
		Exit Sub
MSFGextra_Scroll_Error: 
		Call msglog(Err.Description & Space(10) & "MSFGextra_Scroll", CBool(False), True)
	End Sub
	
	Private Sub PicHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pichelp.Click
        On Error GoTo PicHelp_Click_Error
        ' Opens the help viewer with the topic named by a global constant.
        Call CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("AdvTaxPlnrTaxation_us_115BAC_Help", ""), False, AppWinStyle.NormalFocus, -1, "")

        Exit Sub
PicHelp_Click_Error:
        Call msglog(Err.Description & Space(10) & "PicHelp_Click", False, True)
    End Sub
	
	Private Sub txtextra_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtextra.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' KeyData carries the modifier flags above bit 16, so dividing by &H10000 gives VB6-style
		' Shift values: Shift 1, Ctrl 2, Alt 4.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Dim ln As Integer
		On Error GoTo txtextra_KeyDown_Error
		If Shift = 0 Then
			ln = curLine(txtextra)
			If KeyCode = System.Windows.Forms.Keys.Up Then 
				If MSFGextra.Row = 0 Then Exit Sub
				' Up on the first text line, or Down on the last, commits the text and moves the
				' grid row. If the commit fails, the caret stays in the box.
				If ln = 1 Then
					If txt_to_grid = True Then
						MSFGextra.Focus()
					Else
						Exit Sub
					End If
					MSFGextra.Row = MSFGextra.Row - 1
					KeyCode = 0
				End If
				
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				If MSFGextra.Row = MSFGextra.Rows - 1 Then Exit Sub
				If ln = getLineCount(txtextra) Then
					If txt_to_grid = True Then
						MSFGextra.Focus()
					Else
						Exit Sub
					End If
					MSFGextra.Row = MSFGextra.Row + 1
					KeyCode = 0
				End If
			End If
		End If
		' A zeroed KeyCode suppresses the key press, so the arrow is not also applied inside the
		' box.
		If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
		Exit Sub
txtextra_KeyDown_Error: 
		Call msglog(Err.Description & Space(10) & "txtextra_KeyDown", CBool(False), True)
	End Sub
	
	Private Sub txtextra_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtextra.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim dtype As String
		Dim tooltext As String
		On Error GoTo txtextra_KeyPress_Error
		pictooltip.Visible = False
        lbltooltip.Visible = False
		precol = ccol
		prerow = crow

		' Return commits and moves right, or to column 3 of the next row from the last column. If
		' the commit fails, focus stays in the box with nothing selected.
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			If txt_to_grid = True Then
				MSFGextra.Focus()
				If MSFGextra.Col <> MSFGextra.Cols - 1 Then
					MSFGextra.Col = MSFGextra.Col + 1
				Else
					If MSFGextra.Row <> MSFGextra.Rows - 1 Then
						MSFGextra.Row = MSFGextra.Row + 1
						MSFGextra.Col = 3
						MSFGextra.LeftCol = 3
					End If
				End If
			Else
				txtextra.Focus()
				txtextra.SelectionLength = 0
			End If
		ElseIf menuType = 2 Then
			' In menuType 2, columns below 2 accept only digits, Backspace and the period (46).
			' Any other key becomes 0.
			If precol < 2 Then
				If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or KeyAscii = 46) Then
					KeyAscii = 0
				End If
			End If
		Else
			' An empty rule means no keystroke filtering. Otherwise special_keypress_validations
			' may return a hint, which is shown as a tooltip.
			dtype = validation(precol)
			If Trim(dtype) = "" Then GoTo Exit_Sub
			
			tooltext = special_keypress_validations(txtextra, KeyAscii, dtype, MSFGextra, False)
			If Trim(tooltext) <> "" Then
                Call showtooltip(MSFGextra, tooltext, pictooltip, lbltooltip, False)

			End If
		End If
		
		GoTo Exit_Sub
txtextra_KeyPress_Error: 
		Call msglog(Err.Description & Space(10) & "txtextra_KeyPress", CBool(False), True)
' Reached on both the normal and error paths. A KeyAscii of 0 marks the event handled so the
' character is discarded.
Exit_Sub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtextra_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtextra.Leave
		On Error GoTo txtextra_Lost_Focus_Error
        ' When avoid_txtextra_leave is set, losing focus does not commit the text.
        If avoid_txtextra_leave Then Exit Sub
        Call txt_to_grid()
		
		Exit Sub
txtextra_Lost_Focus_Error: 
		Call msglog(Err.Description & Space(10) & "Form_Click", CBool(False), True)
	End Sub
	
	Private Sub placetxt(ByRef row As Integer, ByRef col As Integer)
		On Error GoTo txtplace_Error
		Dim ch As String
		Dim a As Integer
		' Columns 0 and 1 are never edited in place.
		If col < 2 Then Exit Sub
		ch = validation(col)
		
		' "L" columns in menuType 1 from 2020 on get the list instead of the text box.
		If Mid(ch, 1, 1) = "L" And menuType = 1 And ay_First_part >= 2020 Then
			Call PlaceCmb(row, col, ch)
			Exit Sub
		End If
		' "A" columns skip this sizing because place_MultiLineTextbox positions the box itself.
		' Other columns get an inset of 45 twips left and 20 top. The width shrinks by 70 twips
		' for bold cells, 55 otherwise; a 1500-twip cell gives 1430 or 1445 twips before
		' conversion to pixels.
		If Mid(ch, 1, 1) <> "A" Then
			If MSFGextra.CellFontBold Then
				txtextra.Width = VB6.TwipsToPixelsX(MSFGextra.CellWidth - 70)
			Else
				txtextra.Width = VB6.TwipsToPixelsX(MSFGextra.CellWidth - 55)
			End If
			txtextra.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFGextra.Left) + MSFGextra.CellLeft + 45)
			txtextra.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGextra.Top) + MSFGextra.CellTop + 20)
			txtextra.Height = VB6.TwipsToPixelsY(MSFGextra.CellHeight - 60)
			txtextra.Font = VB6.FontChangeSize(txtextra.Font, MSFGextra.Font.SizeInPoints)
		End If
		txtextra.Visible = True
		
		' Numeric ("N"/"B") columns in menuType 1 load the cell text through VB6.Format.
		If (Mid(ch, 1, 1) = "N" Or Mid(ch, 1, 1) = "B") And menuType = 1 Then
			a = 1
		Else
			a = 0
		End If
		If a Then
			txtextra.Text = VB6.Format(MSFGextra.Text)
		Else
			If Mid(ch, 1, 1) = "A" And menuType = 1 Then
				place_MultiLineTextbox(MSFGextra, txtextra)
			Else
				txtextra.Text = MSFGextra.Text
			End If
		End If
		' Records the cell being edited, which the key handlers copy into prerow/precol.
		crow = row
		ccol = col
		txtextra.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		
		If menuType = 1 Then
			If MSFGextra.ColAlignment(col) = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter Then
				txtextra.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
			End If
		End If
		txtextra.Focus()
		' Puts the caret after the existing text so typing appends.
		txtextra.SelectionStart = Len(txtextra.Text)
		Exit Sub
txtplace_Error: 
		Call msglog(Err.Description & Space(10) & "placetxt", CBool(False), True)
	End Sub
	
	''' <summary>
	''' Toggles the choice list under a cell: the first call shows it and the next hides it. A
	''' non-"L" rule only hides it.
	''' </summary>
	Private Sub PlaceCmb(ByVal row As Integer, ByVal col As Integer, Optional ByVal dtype As String = "")
		On Error GoTo cmbplace_error
		If Mid(dtype, 1, 1) = "L" Then
			' The drop-down icon is added only while the cell has no picture, and only if
			' checkCellEditable allows editing.
			If MSFGextra.CellPicture = "" Then
				If checkCellEditable(row, col, CBool(True)) = 1 Then Exit Sub
				MSFGextra.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.FlexPictureRightCenter
				MSFGextra.CellPicture = WingridCellPicture(curdir1 & "\icons\cmb1.ico", 0, 0, 0, 0)
			End If
			
			If lstadv.Visible = True Then
				lstadv.Visible = False
				' Hiding the list exits before crow/ccol are updated.
				Exit Sub
			Else
				lstadv.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGextra.Top) + MSFGextra.CellTop + MSFGextra.CellHeight)
				lstadv.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFGextra.Left) + MSFGextra.CellLeft)
				lstadv.Width = VB6.TwipsToPixelsX(MSFGextra.CellWidth)
				lstadv.Visible = True
				lstadv.Focus()
			End If
		Else
			lstadv.Visible = False
		End If
		crow = row
		ccol = col
		Exit Sub
cmbplace_error: 
		Call msglog(Err.Description & Space(10) & "PlaceCmb", CBool(False), True)
	End Sub
	
    ''' <summary>
    ''' Shows a help icon at the right end of the named column's heading row (RecordStartRow - 1).
    ''' The icon is hidden outside menuType 1 from 2020, when the column is missing (-1), when the
    ''' row or column is off screen, or when the row height is 0.
    ''' </summary>
    Public Sub placeHelpPic_InGridListCol(ByRef help_pic As PictureBox, ByVal col_name As String)
        On Error GoTo placeHelpPic_InGridListCol_Error
        Dim saveRedraw As Boolean
        Dim colPos As Integer
        Dim col As Integer
        If ay_First_part >= 2020 And menuType = 1 Then
            col = getcolnum(col_name, MSFGextra, 0, "", False)

            If col <> -1 Then
                If (MSFGextra.RowIsVisible(RecordStartRow - 1)) = False Or (MSFGextra.ColIsVisible(col) = False) Then
                    help_pic.Visible = False
                    Exit Sub
                End If
                If MSFGextra.RowHeight(RecordStartRow - 1) > 0 Then
                    With MSFGextra
                        colPos = -1
                        ' CellLeft and CellWidth refer to the current column, so Col is switched
                        ' with redraw off and restored afterwards.
                        If .Col <> col Then colPos = .Col : .Col = col
                        saveRedraw = .Redraw
                        .Redraw = False
                        help_pic.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Left) + .CellLeft + .CellWidth - VB6.PixelsToTwipsX(help_pic.Width))
                        ' Centres the icon vertically. For example, RowPos 600, height 300 and an
                        ' icon 240 twips high give 600 + 150 - 120 = 630 twips.
                        help_pic.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + .RowPos(RecordStartRow - 1) + .RowHeight(RecordStartRow - 1) / 2 - VB6.PixelsToTwipsY(help_pic.Height) / 2)
                        help_pic.Image = ImageFromFile(curdir1 & "\icons\cellHelp.ico")
                        help_pic.Visible = True
                        If .Col <> colPos And colPos <> -1 Then .Col = colPos
                        .Redraw = saveRedraw
                    End With
                Else
                    help_pic.Visible = False
                End If
            Else
                help_pic.Visible = False
            End If
        Else
            help_pic.Visible = False
        End If
        Exit Sub
placeHelpPic_InGridListCol_Error:
        Call msglog(Err.Description & Space(10) & "placeHelpPic_InGridListCol", False, True)

	End Sub
	''' <summary>
	''' Checks a finished entry against a rule: "N"/"B" need a number or blank, and "D" a valid date
	''' or blank. The date branch reads txtextra.Text rather than txt. A rejection leaves its text
	''' in msg, and isdt holds the value that was checked.
	''' </summary>
	Private Function entry_validity(ByRef txt As String, ByRef key As String) As Boolean
		On Error GoTo is_entry_valid_error
		Dim a As Integer
		isdt = txt
        If UCase(Mid(key, 1, 1)) = "N" Or UCase(Mid(key, 1, 1)) = "B" Then
            a = 1
        Else
            a = 0
        End If
		
		If a Then
			If (IsNumeric(txt) = True) Or (Trim(txt) = "") Then
				entry_validity = True
				Exit Function
			Else
				entry_validity = False
				isdt = ""
				msg = "Enter Number only"
			End If
		ElseIf UCase(Mid(key, 1, 1)) = "D" Then 
            isdt = datevalidity(Trim(txtextra.Text), 0, 0)
			If CommonObj.is_date_fromDLL(isdt) = False Then
				If Trim(txtextra.Text) <> "" Then
					entry_validity = False
					msg = "Please Enter Valid Date Format"
				Else
					entry_validity = True
					Exit Function
				End If
			Else
				entry_validity = True
				Exit Function
			End If
		Else
			entry_validity = True
		End If
		Exit Function
is_entry_valid_error: 
		Call msglog(Err.Description & Space(10) & "entry_validity", CBool(False), True)
	End Function
	
	''' <summary>
	''' Returns a column's rule code, or "" if none is found. menuType 1 reads grid row 4. Otherwise
	''' it reads the Formula row whose AssesseeKey is 'validation', from the field named after the
	''' heading with spaces as underscores; "Gross Salary" becomes "Gross_Salary". A null field
	''' yields "".
	''' </summary>
	Private Function validation(ByVal ColNo As Integer) As String
		On Error GoTo end_validation_error
		Dim rs As ADODB.Recordset
		Dim newkey As String
		Dim i As Integer

        validation = ""
		If menuType = 1 Then
			validation = MSFGextra.TextMatrix(4, ColNo)
		Else
			
			newkey = MSFGextra.TextMatrix(0, ColNo)
			
			rs = New ADODB.Recordset
			rs.Open("select * from Formula ", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			If rs.BOF = False And rs.EOF = False Then
				rs.Find("AssesseeKey='validation'")
				For i = 0 To rs.Fields.Count - 1
					If rs.Fields(i).Name = Replace(newkey, " ", "_") Then
						If Not IsDBNull(rs.Fields(i).Value) Then
							validation = rs.Fields(i).Value
						Else
							validation = ""
						End If
					End If
				Next i
			End If
			rs.Close()
			rs = Nothing
		End If
		Exit Function
end_validation_error: 
		Call msglog(Err.Description & Space(10) & "validation", CBool(False), True)

        ' The error path also closes the recordset through close_recordsetcommon.
        Call close_recordsetcommon(rs, 0, 0, True)
	End Function
End Class
