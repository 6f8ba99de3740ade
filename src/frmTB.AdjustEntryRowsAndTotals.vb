' Maintains the form's adjustment-entry grid, where data rows start at row 8. Column 1 holds the
' entry number and column 9 marks a row as entry (E), narration (N) or total (T); columns 4 and 6
' hold ledger names and columns 5 and 7 hold debit and credit amounts. AdjustEntryPlaceTextBox
' lays an editing box over the cell at oldrow/oldcol and saves that cell's trimmed text in oldval,
' which LedgerAlreadyFound reads to leave the ledger under edit out of its check, so the box must
' be placed before that check runs. GetTotalRow keeps or drops an entry's T row, RemoveTotalRow
' and RemoveBlankLedgerRow tidy rows of other entries, and HideNarration collapses unused
' narration rows. Every routine logs runtime errors through MsgLog with its own name and returns.
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	

    ''' <summary>
    ''' Returns True only when TempSearch is not blank and matches a ledger name in column 4 or 6 of
    ''' an E row of entry TempEntryno, ignoring case and outer spaces; otherwise it returns False,
    ''' including after an error. LedgerPresent is an output filled with those names, and with a
    ''' blank TempSearch the names equal to oldval are blanked, leaving the entry's other ledgers.
    ''' </summary>
    Private Function LedgerAlreadyFound(ByRef TempEntryno As String, ByRef LedgerPresent() As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef TempSearch As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim Counter As Integer
        Dim Temp As String
        Dim j As Integer

        Temp = TempEntryno
        ' Starts as a one-element array, so when no ledger is found it still holds one empty
        ' string and the UBound loop below runs once.
        ReDim LedgerPresent(Counter)

        ' The scan starts at the edited row; if that row belongs to another entry, the first row
        ' from 8 down carrying the entry number is used instead.
        j = Val(CStr(oldrow))
        If TempEntryno <> msfgMain.TextMatrix(j, 1) Then
            For i = 8 To msfgMain.Rows - 1
                If TempEntryno = msfgMain.TextMatrix(i, 1) Then
                    j = i
                    Exit For
                End If
            Next i
        End If

        ' Walks down from j, then up from j-1, stopping at the first row with a different
        ' non-blank entry number; rows with a blank column 1 are skipped rather than ending the
        ' run, and only E rows contribute.
        For i = j To msfgMain.Rows - 1
            If msfgMain.TextMatrix(i, 1) <> "" Then
                If Temp = msfgMain.TextMatrix(i, 1) Then
                    If msfgMain.TextMatrix(i, 9) = "E" Then
                        If msfgMain.TextMatrix(i, 4) <> "" Then
                            ReDim Preserve LedgerPresent(Counter)
                            LedgerPresent(Counter) = msfgMain.TextMatrix(i, 4)
                            Counter = Counter + 1
                        End If
                        If msfgMain.TextMatrix(i, 6) <> "" Then
                            ReDim Preserve LedgerPresent(Counter)
                            LedgerPresent(Counter) = msfgMain.TextMatrix(i, 6)
                            Counter = Counter + 1
                        End If
                    End If
                Else
                    Exit For
                End If
            End If
        Next i

        For i = j - 1 To 8 Step -1
            If msfgMain.TextMatrix(i, 1) <> "" Then
                If Temp = msfgMain.TextMatrix(i, 1) Then
                    If msfgMain.TextMatrix(i, 9) = "E" Then
                        If msfgMain.TextMatrix(i, 4) <> "" Then
                            ReDim Preserve LedgerPresent(Counter)
                            LedgerPresent(Counter) = msfgMain.TextMatrix(i, 4)
                            Counter = Counter + 1
                        End If
                        If msfgMain.TextMatrix(i, 6) <> "" Then
                            ReDim Preserve LedgerPresent(Counter)
                            LedgerPresent(Counter) = msfgMain.TextMatrix(i, 6)
                            Counter = Counter + 1
                        End If
                    End If
                Else
                    Exit For
                End If
            End If
        Next i

        For i = 0 To UBound(LedgerPresent)
            If Trim(TempSearch) <> "" Then
                If UCase(Trim(LedgerPresent(i))) = UCase(Trim(TempSearch)) Then
                    LedgerAlreadyFound = True
                    Exit Function
                End If
            Else
                ' With no search text, the value the cell held when editing began is dropped, e.g.
                ' {Cash, Bank} with oldval "cash" becomes {"", Bank}.
                If UCase(Trim(LedgerPresent(i))) = UCase(Trim(oldval)) Then
                    LedgerPresent(i) = ""
                End If
            End If
        Next i
        Exit Function
ErrHandler:
        MsgLog(Err.Description & Space(10) & "LedgerAlreadyFound", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Hides both the adjustment list and its text box.
    ''' </summary>
    Public Sub makeinvisible()
        On Error GoTo ErrHandler
        lstAdjentry.Visible = False
        txtAdjentry.Visible = False
        Exit Sub
ErrHandler:
        MsgLog(Err.Description & Space(10) & "makeinvisible", False, True)
    End Sub
    ''' <summary>
    ''' Fits the edit box to the current cell: copies the cell's colours and font onto it and onto
    ''' PicTB, which txtsettings uses to measure text. It then sizes and places the box, loads the
    ''' cell text, sets the caret and gives the box focus.
    ''' </summary>
    Private Sub AdjustEntryPlaceTextBox(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef TempLostFocusFlag As Boolean, ByRef DeleteFlg As Boolean)
        On Error GoTo ErrHandler
        Dim j As Integer
        Dim Temp As String

        Call AdjustEntryAppearnce(msfgMain, oldrow, True, "")

        txtinput.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' A cell colour whose OLE value is 0 falls back to the grid-wide colour.
        If System.Drawing.ColorTranslator.ToOle(msfgMain.CellForeColor) = 0 Then
            txtinput.ForeColor = msfgMain.ForeColor
        Else
            txtinput.ForeColor = msfgMain.CellForeColor
        End If

        If System.Drawing.ColorTranslator.ToOle(msfgMain.CellBackColor) = 0 Then
            txtinput.BackColor = msfgMain.CtlBackColor
        Else
            txtinput.BackColor = msfgMain.CellBackColor
        End If

        If msfgMain.CellFontBold Then
            txtinput.Font = VB6.FontChangeBold(txtinput.Font, True)
        Else
            txtinput.Font = VB6.FontChangeBold(txtinput.Font, False)
        End If

        If msfgMain.CellFontItalic Then
            txtinput.Font = VB6.FontChangeItalic(txtinput.Font, True)
        Else
            txtinput.Font = VB6.FontChangeItalic(txtinput.Font, False)
        End If

        txtinput.Font = VB6.FontChangeName(txtinput.Font, msfgMain.CellFontName)
        txtinput.Font = VB6.FontChangeSize(txtinput.Font, msfgMain.CellFontSize)

        ' Placement is worked in twips: the grid's top converted to twips, plus CellTop, plus a
        ' 38-twip inset, then converted back to pixels; the height loses the same 38 twips.
        txtinput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfgMain.Top) + msfgMain.CellTop + 38)
        txtinput.Height = VB6.TwipsToPixelsY(msfgMain.CellHeight - 38)
        PicTB.Font = VB6.FontChangeBold(PicTB.Font, msfgMain.CellFontBold)
        PicTB.Font = VB6.FontChangeItalic(PicTB.Font, msfgMain.CellFontItalic)
        PicTB.Font = VB6.FontChangeSize(PicTB.Font, msfgMain.CellFontSize)
        PicTB.Font = VB6.FontChangeName(PicTB.Font, msfgMain.CellFontName)
        ' Left, width and text are set only on E and N rows; on other rows the box keeps its
        ' previous horizontal placement and text.
        If msfgMain.TextMatrix(oldrow, 9) = "E" Or msfgMain.TextMatrix(oldrow, 9) = "N" Then
            txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft + 36)
            txtinput.Width = VB6.TwipsToPixelsX(msfgMain.CellWidth)
            txtinput.Text = msfgMain.TextMatrix(oldrow, oldcol)
        End If

        If DeleteFlg Then
            txtinput.Text = ""
        Else
            ' oldval keeps the cell's text from before editing; a delete leaves oldval unchanged
            ' and starts with an empty box.
            oldval = Trim(msfgMain.TextMatrix(oldrow, oldcol))
        End If

        ' Widens the box when the text measured in PicTB's font is wider than the cell; it is
        ' never narrowed here.
        If txtsettings(txtinput.Text, PicTB, False, True) > VB6.PixelsToTwipsX(txtinput.Width) Then
            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(txtinput.Text, PicTB, False, True))
        End If

        ' An x_cord of -1 means no click position is known, so x_cord becomes the cell's left edge
        ' and the caret goes to the end of the text; otherwise getSelStart supplies the caret
        ' index.
        If x_cord <> -1 Then
            j = getSelStart(msfgMain, txtinput, PicTB, CStr(txtinput.Text))
        Else
            x_cord = msfgMain.CellLeft
            getSelStart(msfgMain, txtinput, PicTB, CStr(txtinput.Text))
            j = Len(txtinput.Text)
        End If

        If Not DeleteFlg Then
            ' Row 4 holds the column's flags separated by #; wrapping it in # lets N match only as
            ' a whole token.
            If InStr(1, "#" & msfgMain.TextMatrix(4, oldcol) & "#", "#N#") > 0 Then
                Temp = txtinput.Text
                frmmain.evalrs(txtinput)
                ' Moves the caret left by one for each comma before it in the original text, e.g.
                ' "1,234,567" with j = 5 has one comma in "1,234", giving j = 4.
                j = j - (Len(Mid(Temp, 1, j)) - Len(Replace(Mid(Temp, 1, j), ",", "")))
            End If
        End If
        txtinput.SelectionStart = j
        ' The flag is raised before the box is shown and focused.
        TempLostFocusFlag = True
        txtinput.Visible = True
        txtinput.BringToFront()
        txtinput.Focus()

        Exit Sub
ErrHandler:
        MsgLog(Err.Description & Space(10) & "AdjustEntryPlaceTextBox", False, True)
    End Sub
	''' <summary>
	''' Sums the debit (column 5) and credit (column 7) amounts of the entry's E rows that carry
	''' either amount. When TempRow is an E row, it writes those sums into the entry's total row or
	''' removes that row. TempDebit and TempCredit add onto whatever they hold on entry, so callers
	''' pass empty strings.
	''' </summary>
	Private Sub GetTotalRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, Optional ByRef TempDebit As String = "", Optional ByRef TempCredit As String = "")
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim Temp As Integer
        Dim AkCount As Integer

        ' An entry number of 0, from a blank or non-numeric cell, means there is no entry and
        ' nothing is done.
        Temp = CInt(Val(msfgMain.TextMatrix(TempRow, 1)))
		If Temp = 0 Then Exit Sub
		
		' Here a blank entry number reads as 0 and ends the run. Commas are stripped before Val,
		' e.g. debits "1,200.50" and "300" sum to 1500.5.
		For i = TempRow To msfgMain.Rows - 1
            If Temp = Val(msfgMain.TextMatrix(i, 1)) Then
                If msfgMain.TextMatrix(i, 9) = "E" Then
                    If Trim(msfgMain.TextMatrix(i, 7)) <> "" Or Trim(msfgMain.TextMatrix(i, 5)) <> "" Then
                        AkCount = AkCount + 1
                        TempDebit = CStr(Val(TempDebit) + Val(Replace(msfgMain.TextMatrix(i, 5), ",", "")))
                        TempCredit = CStr(Val(TempCredit) + Val(Replace(msfgMain.TextMatrix(i, 7), ",", "")))
                    End If
                End If
            Else
                Exit For
            End If
        Next i

        For i = TempRow - 1 To 8 Step -1
            If Temp = Val(msfgMain.TextMatrix(i, 1)) Then
                If msfgMain.TextMatrix(i, 9) = "E" Then
                    If Trim(msfgMain.TextMatrix(i, 7)) <> "" Or Trim(msfgMain.TextMatrix(i, 5)) <> "" Then
                        AkCount = AkCount + 1
                        TempDebit = CStr(Val(TempDebit) + Val(Replace(msfgMain.TextMatrix(i, 5), ",", "")))
                        TempCredit = CStr(Val(TempCredit) + Val(Replace(msfgMain.TextMatrix(i, 7), ",", "")))
                    End If
                End If
            Else
                Exit For
            End If
        Next i
 
        If msfgMain.TextMatrix(TempRow, 9) = "E" Then

            ' A total row is kept only when at least two rows carry amounts. The first T row below
            ' with this entry number is overwritten; if an N row comes first,
            ' CreateNewAdjustEntryRow is called at that index with "T" and the sums go into row i.
            If AkCount > 1 Then
                For i = TempRow To msfgMain.Rows - 1
                    If Temp = Val(msfgMain.TextMatrix(i, 1)) Then
                        If msfgMain.TextMatrix(i, 9) = "T" Then
                            msfgMain.TextMatrix(i, 7) = CheckForDecimal(TempCredit, False, "")
                            msfgMain.TextMatrix(i, 5) = CheckForDecimal(TempDebit, False, "")
                            Exit For
                        ElseIf msfgMain.TextMatrix(i, 9) = "N" Then
                            CreateNewAdjustEntryRow(msfgMain, i, "T", Temp)
                            msfgMain.TextMatrix(i, 7) = CheckForDecimal(TempCredit, False, "")
                            msfgMain.TextMatrix(i, 5) = CheckForDecimal(TempDebit, False, "")
                            Exit For
                        End If
                    End If
                Next i
            Else
                ' With one amount row or none, the entry's T row is deleted; the search stops
                ' where the entry ends.
                For i = TempRow To msfgMain.Rows - 1
                    If Temp = Val(msfgMain.TextMatrix(i, 1)) Then
                        If msfgMain.TextMatrix(i, 9) = "T" Then
                            msfgMain.RemoveItem(i)
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next i
            End If

        End If
		
		Exit Sub
ErrHandler: 
		MsgLog(Err.Description & Space(10) & "GetTotalRow", False, True)
	End Sub
	''' <summary>
	''' Deletes every T row of entries other than the one at TempRow. When ShowTotal is set, it also
	''' recomputes totals for rows of this entry whose column 2 equals the entry number.
	''' </summary>
	Private Sub RemoveTotalRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, Optional ByRef ShowTotal As Boolean = False)
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim temp As Integer

        temp = CInt(Val(msfgMain.TextMatrix(TempRow, 1)))
		If temp = 0 Then Exit Sub
		
		' Walks bottom-up so that RemoveItem never shifts rows still to be visited.
		For i = msfgMain.Rows - 1 To 8 Step -1
			If Val(msfgMain.TextMatrix(i, 1)) <> Val(CStr(temp)) Then
				If msfgMain.TextMatrix(i, 9) = "T" Then
					msfgMain.RemoveItem(i)
				End If
			Else
				If Val(msfgMain.TextMatrix(i, 2)) = Val(CStr(temp)) Then
					If ShowTotal Then
                        GetTotalRow(msfgMain, i, "", "")
                    End If
                End If
			End If
		Next i
		
		Exit Sub
ErrHandler: 
		MsgLog(Err.Description & Space(10) & "RemoveTotalRow", False, True)
	End Sub
	''' <summary>
	''' Deletes E rows of other entries whose column 2 reads as 0 and whose ledger columns 4 and 6
	''' are both empty. If AddLedger is set, it then runs AdjustEntryCheckEmptyRow on each row whose
	''' column 2 equals the current entry number.
	''' </summary>
	Private Sub RemoveBlankLedgerRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, Optional ByRef AddLedger As Boolean = False)
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim temp As Integer
		
		temp = CInt(Val(msfgMain.TextMatrix(TempRow, 1)))
		If temp = 0 Then Exit Sub
		
		For i = msfgMain.Rows - 1 To 8 Step -1
			If Val(msfgMain.TextMatrix(i, 2)) = 0 Then
				If Val(msfgMain.TextMatrix(i, 1)) <> Val(CStr(temp)) Then
					If msfgMain.TextMatrix(i, 9) = "E" Then
						If msfgMain.TextMatrix(i, 4) = "" And msfgMain.TextMatrix(i, 6) = "" Then
							msfgMain.RemoveItem(i)
						End If
					End If
				End If
			End If
		Next i
		
		For i = msfgMain.Rows - 1 To 8 Step -1
			If Val(msfgMain.TextMatrix(i, 2)) = Val(CStr(temp)) Then
				If AddLedger Then
					AdjustEntryCheckEmptyRow(msfgMain, i)
				End If
			End If
		Next i
		
		Exit Sub
ErrHandler: 
		MsgLog(Err.Description & Space(10) & "RemoveBlankLedgerRow", False, True)
	End Sub
	''' <summary>
	''' Collapses an N row to zero height when ShowNar is off and its text is blank or the
	''' placeholder "Narration ". HideAllNar hides every N row regardless of ShowNar, and the
	''' remaining N rows get the form's rowheight back.
	''' </summary>
	Private Sub HideNarration(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef ShowNar As Boolean = False, Optional ByRef HideAllNar As Boolean = False)
		
		On Error GoTo ErrHandler
		
		Dim i As Integer
		
		For i = msfgMain.Rows - 1 To 8 Step -1
			If msfgMain.TextMatrix(i, 9) = "N" Then
				If ((msfgMain.TextMatrix(i, 6) = "Narration " Or Trim(msfgMain.TextMatrix(i, 6)) = "") And Not ShowNar) Or HideAllNar Then
					msfgMain.RowHeight(i) = 0
				Else
					msfgMain.RowHeight(i) = rowheight
				End If
			End If
		Next i
		
		Exit Sub
ErrHandler: 
		MsgLog(Err.Description & Space(10) & "HideNarration", False, True)
	End Sub
End Class
