' Lets the user maintain the city, PIN and (when ay_First_part is below 2019) ward lookup lists
' stored in the tables citylist, pinlist and wardlist. Each list fills one grid column (0, 2, 4),
' and columns 1 and 3 are shaded spacers that cannot be edited. placebox lays the floating text
' box txtmove over a cell, and typing mirrors its text into the cell. sendtodb then commits the
' edit through editupdate or deletelist against condue, repeats it on UserList.mdb unless
' BigFirmLic is 1, and rebuilds the grid with flexload. The handlers share lrow/lcol, oldval, ch
' and the re-entry guard change_enter.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class frmpinlist
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set True while the code itself moves focus or rewrites text, so txtmove_TextChanged and
	''' txtmove_Leave return without acting; it is also set while the OK button has focus.
	''' </summary>
	Dim change_enter As Boolean
	
	''' <summary>
	''' lrow and lcol are the cell last opened by placebox, starting at 1 and 0. lcol picks the
	''' table that every write targets: 0 citylist, 2 pinlist, 4 wardlist.
	''' </summary>
	Dim lrow As Integer
	Dim lcol As Integer
	''' <summary>
	''' Dirty flag. txtmove_TextChanged sets it; placebox, Esc and sendtodb clear it. sendtodb
	''' writes nothing while it is False.
	''' </summary>
	Dim ch As Boolean
	''' <summary>
	''' Cell text at the moment editing began. editupdate and deletelist use it to find the row to
	''' rename or delete, and Esc or a rejected duplicate restores the cell to it.
	''' </summary>
	Dim oldval As String
	''' <summary>
	''' False until the first flexload finishes, so the grid only grabs focus on later reloads and
	''' not while the form is still loading.
	''' </summary>
	Dim l_fx As Boolean
	
	''' <summary>
	''' Commits any pending edit, then closes the form.
	''' </summary>
	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
		On Error GoTo hand
		Dim rs As ADODB.Recordset
		Dim ssql As String
		rs = New ADODB.Recordset
		
		ssql = ""
		' A PIN that fails pinval is cleared from the box and the cell, so that text is not what
		' sendtodb sees.
		If lcol = 2 Then
			If pinval() = False Then
				txtmove.Text = ""
				MSFlexGrid1.set_TextMatrix(lrow, lcol, "")
			End If
		End If
		Select Case lcol
			Case 0
				ssql = "citylist"
			Case 2
				ssql = "pinlist"
			Case 4
				ssql = "wardlist"
		End Select
		' Read-only snapshot used only for the duplicate check below; writes happen later through
		' editupdate on a separate recordset.
		rs.open("select * from " & ssql, condue, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
		If rs.EOF = False And rs.BOF = False Then
			rs.MoveFirst()
			' A new entry typed that is already in the list is blanked in both box and cell before
			' sendtodb runs.
			rs.Find("list=" & Chr(39) & Replace(Trim(txtmove.Text), "'", "''") & Chr(39))
			
			' Renaming an existing value into a duplicate is left to editupdate, which reports it
			' and restores oldval.
			If rs.EOF = False And Trim(oldval) = "" Then
				txtmove.Text = ""
				MSFlexGrid1.set_TextMatrix(lrow, lcol, "")
			End If
		End If
		Call sendtodb()
		If txtmove.Visible = True Then
			txtmove.Visible = False
		End If
		close_recordsetcommon(rs, 0, 0, False)
		
		If Not Me.IsHandleCreated() Then
			Me.Select()
		End If
		
		Me.Close()
		Exit Sub
' Errors in these routines jump to a label like this one, are logged through msglog with the
' routine's name, and the routine returns.
hand: 
		Dim original As String = Err.Description & Space(10) & "cmdok_Click" 
		msglog(original, False, True)
		close_recordsetcommon(rs, 0, 0, False)
	End Sub
	
	''' <summary>
	''' Raising change_enter here makes txtmove_TextChanged and txtmove_Leave skip their work while
	''' the OK button is focused.
	''' </summary>
	Private Sub cmdok_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Enter
		On Error GoTo hand
		change_enter = True
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "cmdok_GotFocus" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' All setup lives in form_load_manual so it can also be called directly.
	''' </summary>
	Public Sub frmpinlist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo hand
		
		Call form_load_manual()
		
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "frmpinlist_Load" 
		msglog(original, False, True)
		
	End Sub
	
	''' <summary>
	''' Routes the key through FormKeyPressEvent; a KeyAscii left at 0 marks the key as handled so
	''' it is swallowed.
	''' </summary>
	Private Sub frmpinlist_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo hand
		Call FormKeyPressEvent(KeyAscii)
		GoTo skip
hand: 
		Dim original As String = Err.Description & Space(10) & "frmpinlist_KeyPress" 
		msglog(original, False, True)
skip: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Clears the guard that the OK button raised, so edit handlers act normally again once the
	''' grid has focus.
	''' </summary>
	Private Sub MSFlexGrid1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFlexGrid1.Enter
		On Error GoTo hand
		change_enter = False
		
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "MSFlexGrid1_GotFocus" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Delete without Shift on a list column first runs placebox so that oldval and lcol describe
	''' the current cell. It then removes that value from condue and, unless BigFirmLic is 1, from
	''' UserList.mdb, and reloads. F2 only opens the editor.
	''' </summary>
	Private Sub MSFlexGrid1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFlexGrid1.KeyDownEvent
		On Error GoTo hand
		
		If eventArgs.keyCode = Keys.Delete And eventArgs.shift = 0 And MSFlexGrid1.Col <> 1 And MSFlexGrid1.Col <> 3 Then
			Call placebox()
			If Me.deletelist() = True Then
				If BigFirmLic <> 1 Then
					Call Me.deletelist(True)
				End If
				Call flexload()
			End If
			txtmove.Visible = False
			MSFlexGrid1.Focus()
		Else
			If eventArgs.keyCode = Keys.F2 Then
				Call placebox()
			End If
		End If
		
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "MSFlexGrid1_KeyDown" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Enter hides the editor and steps down one row when a row exists below. On a list column, any
	''' other key opens the editor and re-sends the character through SendKeysNew. Because placebox
	''' puts the caret at the end, typing "4" on a cell holding "40" gives "404".
	''' </summary>
	Private Sub MSFlexGrid1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFlexGrid1.KeyPressEvent
		On Error GoTo hand
		call FormKeyPressEvent(eventArgs.keyAscii)
        If eventArgs.keyAscii = Keys.Return Then
            If txtmove.Visible = True Then
                txtmove.Visible = False
            End If
            If MSFlexGrid1.Row + 1 < MSFlexGrid1.Rows Then
                MSFlexGrid1.Row = MSFlexGrid1.Row + 1
            End If
        Else
            If Not MSFlexGrid1.Col = 1 And Not MSFlexGrid1.Col = 3 Then
                Call placebox()
                Call SendKeysNew(Chr(eventArgs.keyAscii), False)
            End If
        End If
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "MSFlexGrid1_KeyPress" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Row and column are read before anything else because sendtodb may call flexload, which moves
	''' the grid back to lrow/lcol.
	''' </summary>
	Private Sub MSFlexGrid1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MSFlexGrid1.MouseDownEvent
		On Error GoTo hand
		Dim lrow1 As Integer
		Dim lcol1 As Integer
		lrow1 = MSFlexGrid1.Row
		lcol1 = MSFlexGrid1.Col
		' Header row 0 and the spacer columns never get an editor.
		If MSFlexGrid1.Row <> 0 And MSFlexGrid1.Col <> 1 And MSFlexGrid1.Col <> 3 Then
			If txtmove.Visible = False Then
				Call placebox()
			Else
				' With an editor already open, the click first commits it. An invalid PIN shows
				' message 962 and keeps focus in the box, so the click is ignored.
				change_enter = True
				If lcol = 2 Then
					If pinval() = False Then
                        Call MsgWelrezo("962", "", "", "")
                        txtmove.Focus()
                        txtmove.SelectionLength = 0
						Exit Sub
					End If
				End If
				Call sendtodb()
				change_enter = False
				' Puts the grid back on the clicked cell after a possible reload; a saved row
				' equal to Rows is pulled back to the last row index.
				If lrow1 <> MSFlexGrid1.Rows Then
					MSFlexGrid1.Row = lrow1
				Else
                    MSFlexGrid1.Row = MSFlexGrid1.Rows - 1
				End If
                MSFlexGrid1.Col = lcol1
                Call placebox()
			End If
		End If
		change_enter = False
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "MSFlexGrid1_MouseDown" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' The editor is placed from cell coordinates, so after scrolling it would sit over the wrong
	''' cell; hiding it leaves the typed text in the grid cell.
	''' </summary>
	Private Sub MSFlexGrid1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFlexGrid1.Scroll
		On Error GoTo hand
		If txtmove.Visible = True Then
			txtmove.Visible = False
		End If
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(100) & "MSFlexGrid1_Scroll" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Mirrors the box into the grid cell at lrow/lcol and sets ch, except while initializing or
	''' while change_enter is raised.
	''' </summary>
	Private Sub txtmove_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmove.TextChanged
		On Error GoTo hand
		Dim cursp As Integer
		If IsInitializing = True Then
			Exit Sub
		End If
		If change_enter = True Then
			Exit Sub
		End If
		' City and ward text has its leading space removed and is passed through makestartupper.
		' While the last character is a space, trailing spaces collapse to one instead.
		' Reassigning Text moves the caret, so cursp puts it back.
		If lcol = 0 Or lcol = 4 Then
			If Mid(txtmove.Text, 1, 1) = " " Then
				txtmove.Text = Trim(txtmove.Text)
			End If
			cursp = txtmove.SelectionStart
			If Len(txtmove.Text) = 0 Then
			Else
				If Mid(txtmove.Text, Len(txtmove.Text), 1) <> " " Then
                    txtmove.Text = makestartupper((txtmove.Text))
					txtmove.SelectionStart = cursp
				Else
					cursp = txtmove.SelectionStart
					txtmove.Text = Trim(txtmove.Text) & " "
					txtmove.SelectionStart = cursp
				End If
			End If
		ElseIf lcol = 2 Then 
			cursp = txtmove.SelectionStart
			' PIN text longer than 3 characters with no space gets one after the third character.
			' Typing "4000" with the caret at 4 becomes "400 0", and the caret moves to 5, staying
			' at the end.
			If Len(txtmove.Text) > 3 And InStr(1, txtmove.Text, " ") = 0 Then
				txtmove.Text = Mid(txtmove.Text, 1, 3) & " " & Mid(txtmove.Text, 4)
				If cursp >= 3 Then
					cursp = cursp + 1
				End If
			End If
			txtmove.SelectionStart = cursp
		End If
		
		MSFlexGrid1.set_TextMatrix(lrow, lcol, txtmove.Text)
		ch = True
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "txtmove_Change" 
		msglog(original, False, True)
	End Sub
	
	Private Sub txtmove_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmove.Enter
		On Error GoTo hand
		' Trims stray spaces as soon as the box gets focus.
		txtmove.Text = Trim(txtmove.Text)
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "txtmove_GotFocus" 
		msglog(original, False, True)
	End Sub
	
	Private Sub txtmove_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtmove.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo hand
		' A space typed into an empty box is dropped.
		If Trim(txtmove.Text) = "" And KeyAscii = Keys.Space Then
			KeyAscii = 0
		End If
		' In the PIN column, reaching 3 characters appends the separator space before the next key
		' lands. MaxLength 7 then allows "400 001". Backspace and other columns remove the cap.
		If lcol = 2 And KeyAscii <> Keys.Back Then
			If Len(txtmove.Text) = 3 Then
				txtmove.Text = txtmove.Text & Space(1)
				txtmove.SelectionStart = 4
			End If
			txtmove.MaxLength = 7
		Else
			txtmove.MaxLength = 0
		End If
		
		If lcol = 2 Then
			' PIN entry keeps only digits, Enter, Backspace and Esc.
			If KeyAscii <> Keys.Return And KeyAscii <> Keys.Back And KeyAscii <> Keys.Escape Then
				If KeyAscii < 48 Or KeyAscii > 57 Then
					KeyAscii = 0
				End If
			End If
		End If
		
		' A city cannot start with a digit; digits are accepted after the first character.
		If lcol = 0 Then
			If txtmove.SelectionStart = 0 Then
				If KeyAscii > 47 And KeyAscii < 58 Then
					KeyAscii = 0
				End If
			End If
		End If
		' Esc cancels the edit: the cell gets oldval back, ch is cleared so nothing is written,
		' and focus returns to the edited cell. change_enter is raised across these steps so Leave
		' and TextChanged stay quiet.
		If KeyAscii = Keys.Escape Then
			change_enter = True
			MSFlexGrid1.set_TextMatrix(lrow, lcol, oldval)
			ch = False
			txtmove.Visible = False
			change_enter = False
			MSFlexGrid1.Focus()
			MSFlexGrid1.Row = lrow
			MSFlexGrid1.Col = lcol
		End If
		
		' Enter validates a PIN (message 962 keeps the user in the box), commits through sendtodb,
		' hides the editor and moves down one row.
		If KeyAscii = Keys.Return Then
			If lcol = 2 Then
				If pinval() = False Then
                    Call MsgWelrezo("962", "", "", "")
                    txtmove.Focus()
                    txtmove.SelectionLength = 0
					GoTo skip
				End If
			End If
			Call sendtodb()
			If txtmove.Visible = True Then
				txtmove.Visible = False
			End If
			If MSFlexGrid1.Row + 1 < MSFlexGrid1.Rows Then
				MSFlexGrid1.Row = MSFlexGrid1.Row + 1
				' Raised while the grid takes focus so txtmove_Leave does not reformat or
				' revalidate the box that was just committed.
				change_enter = True
				MSFlexGrid1.Focus()
				change_enter = False
			End If
		End If
		
		GoTo skip
hand: 
		Dim original As String = Err.Description & Space(10) & "txtmove_KeyPress" 
		msglog(original, False, True)
skip: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtmove_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmove.Leave
		On Error GoTo hand
        ' Returns early when CheckISActiveControl reports True for "CommandButton"; Cmdok_Click
        ' then handles the commit.
        If CheckISActiveControl(Me, "CommandButton", "", -1) = True Then Exit Sub

        If change_enter = True Then Exit Sub
        ' The guard stops TextChanged from firing on this rewrite, so the cell and ch keep their
        ' earlier values.
        change_enter = True
        ' City and PIN text go through makestartupper; ward text is trimmed.
        If lcol = 0 Or lcol = 2 Then
            txtmove.Text = makestartupper((txtmove.Text))
        Else
            txtmove.Text = Trim(txtmove.Text)
        End If
        change_enter = False
        ' An invalid PIN shows message 962 and placebox reopens the editor.
        If lcol = 2 Then
            If pinval() = False Then
                Call MsgWelrezo("962", "", "", "")
                placebox()
            End If
        End If
        change_enter = False

        Exit Sub
hand:
        Dim original As String = Err.Description & Space(10) & "txtmove_LostFocus"
        msglog(original, False, True)
    End Sub
	
	''' <summary>
	''' An empty cell at lrow/lcol always passes. Otherwise, each two-character slice of the box
	''' text, starting at every position, must be numeric or a single space. For "40A 001", the
	''' slice at position 2 is "0A", so the result is False. An error during the scan leaves the
	''' result True.
	''' </summary>
	Private Function pinval() As Boolean
		On Error GoTo hand
		Dim i As Integer
		pinval = True
		If Trim(MSFlexGrid1.get_TextMatrix(lrow, lcol)) <> "" Then
			For i = 1 To Len(txtmove.Text)
				If IsNumeric(Mid(txtmove.Text, i, 2)) = False And Mid(txtmove.Text, i, 2) <> " " Then
					pinval = False
					Exit Function
				End If
			Next 
		End If
		Exit Function
hand: 
		Dim original As String = Err.Description & Space(10) & "pinval" 
		msglog(original, False, True)
		Exit Function
	End Function
	
	''' <summary>
	''' Rebuilds the grid from the tables with change_enter raised, so clearing and refilling cells
	''' does not count as edits. Rows holding a null list value are first deleted from condue and,
	''' through UpdateTo_DP_UserListMDB, from the user list.
	''' </summary>
	Sub flexload()
		On Error GoTo hand
		Dim rs As ADODB.Recordset
		Dim y, ii, i As Integer
		Dim tmpcols As Integer
		rs = New ADODB.Recordset
		
		change_enter = True
		
		txtmove.Visible = False
		txtmove.Text = ""
		MSFlexGrid1.Visible = False
		MSFlexGrid1.Clear()
		
		MSFlexGrid1.set_TextMatrix(0, 0, "City / Place")
		MSFlexGrid1.set_TextMatrix(0, 2, "Pin Code")
		
        ' When ay_First_part is 2019 or later, the grid is cut to three columns and the ward table
        ' is neither cleaned nor shown.
        If ay_First_part < 2019 Then
            MSFlexGrid1.set_TextMatrix(0, 4, "Ward / Circle")
        Else
            MSFlexGrid1.Cols = 3
        End If
		
		MSFlexGrid1.FixedRows = 1
		MSFlexGrid1.Rows = 1
		
		condue.Execute("delete * from citylist where isnull(list)=true")
		condue.Execute("delete * from pinlist where isnull(list)=true")
		If ay_First_part < 2019 Then
			condue.Execute("delete * from wardlist where isnull(list)=true")
			Call UpdateTo_DP_UserListMDB("delete * from citylist where isnull(list)=true", "delete * from pinlist where isnull(list)=true", "delete * from wardlist where isnull(list)=true")
		Else
            Call UpdateTo_DP_UserListMDB("delete * from citylist where isnull(list)=true", "delete * from pinlist where isnull(list)=true")
		End If
		
		
		rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		rs.open("select * from citylist", condue, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
		y = rs.RecordCount
		rs.Close()
		rs.open("select * from pinlist", condue, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
		If y < rs.RecordCount Then
			y = rs.RecordCount
		End If
		rs.Close()
		If ay_First_part < 2019 Then
			rs.open("select * from wardlist", condue, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
			If y < rs.RecordCount Then
				y = rs.RecordCount
			End If
			rs.Close()
            tmpcols = 4
        Else
            tmpcols = 2
		End If
		MSFlexGrid1.Rows = y + 1
		' ii skips the spacer columns by being bumped. With tmpcols 4, it visits 0, 1→2 and 3→4;
		' with tmpcols 2, it visits 0 and 1→2.
		For ii = 0 To tmpcols
            If ii = 1 Or ii = 3 Then
                ii = ii + 1
            End If
			Select Case ii
				Case 0
					Call rs.open("select * from citylist order by list", condue, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
				Case 2
					Call rs.open("select * from pinlist order by list", condue, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
				Case 4
					Call rs.open("select * from wardlist order by list", condue, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
			End Select
			If rs.EOF = False And rs.BOF = False Then
				rs.MoveFirst()
			End If
			' Each column fills independently from row 1 in sorted order, so shorter lists leave
			' blank cells at the bottom of their column.
			y = 1
			Do While rs.EOF = False
				MSFlexGrid1.Row = y
				MSFlexGrid1.Col = ii
                MSFlexGrid1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
				' Null values do not advance y, so no gap is left in the column.
				If IsDbNull(rs.Fields("list").Value) = False Then
					MSFlexGrid1.Text = rs.Fields("list").Value
					y = y + 1
				End If
				rs.MoveNext()
			Loop 
			rs.Close()
		Next 
		MSFlexGrid1.Rows = MSFlexGrid1.Rows + 1
		Call setcol()
		' Returns the cursor to the cell last edited and scrolls it to the top-left.
		MSFlexGrid1.Row = lrow
		MSFlexGrid1.Col = lcol
		MSFlexGrid1.TopRow = MSFlexGrid1.Row
		MSFlexGrid1.LeftCol = MSFlexGrid1.Col
        MSFlexGrid1.ScrollBars = wingridCAERPV1.ScrollBarsSettings.wingridScrollBarsVertical
		MSFlexGrid1.Visible = True
		If l_fx = True Then
			MSFlexGrid1.Focus()
		End If
		l_fx = True
		MSFlexGrid1.TopRow = MSFlexGrid1.Row
		MSFlexGrid1.LeftCol = MSFlexGrid1.Col
		change_enter = False
		close_recordsetcommon(rs, 0, 0, True)
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "flexload" 
		msglog(original, False, True)
		
		close_recordsetcommon(rs, 0, 0, False)
	End Sub
	
	
	''' <summary>
	''' Shades the spacer cells of every data row with the form color. Formatting applies to the
	''' current cell, so Row and Col are saved and restored.
	''' </summary>
	Sub setcol()
		On Error GoTo hand
		Dim i As Integer
		Dim j As Integer
		Dim y As Integer
		Dim x As Integer
		y = MSFlexGrid1.Col
		j = MSFlexGrid1.Row
		For i = 1 To MSFlexGrid1.Rows - 1
			MSFlexGrid1.Row = i
            MSFlexGrid1.Col = 1
            MsFlexGrid1.CellBackColor = ColorTranslator.FromOle(form2dcolorin)
            If ay_First_part<2019 Then
                MSFlexGrid1.Col = 3
                MsFlexGrid1.CellBackColor = ColorTranslator.FromOle(form2dcolorin)
            Else
				' In three-column mode, the top border line Line2 ends at the right edge of column
				' 2.
				Line2.X2 = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left) + MSFlexGrid1.get_ColWidth(0) + MSFlexGrid1.get_ColWidth(1) + MSFlexGrid1.get_ColWidth(2))
			End If
		Next 
		MSFlexGrid1.Row = j
		MSFlexGrid1.Col = y
		' The left border line Line1 grows to the header row height times the row count, capped 60
		' twips above the grid's bottom. At 285 twips × 10 rows, it is 2850 twips unless the grid
		' is shorter.
		If PixelsToTwipsY(MSFlexGrid1.Top) + MSFlexGrid1.get_RowHeight(0) * MSFlexGrid1.Rows >= PixelsToTwipsY(MSFlexGrid1.Top) + PixelsToTwipsY(MSFlexGrid1.Height) Then
			Line1.Y2 = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top) + PixelsToTwipsY(MSFlexGrid1.Height) - 60)
		Else
			Line1.Y2 = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top) + MSFlexGrid1.get_RowHeight(0) * MSFlexGrid1.Rows)
		End If
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "setcol" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Opens the editor over the grid's current cell. The cell position and size in twips are
	''' converted to pixels, with a 50-twip left inset. The cell becomes lrow/lcol, and its text
	''' becomes both the box text and oldval.
	''' </summary>
	Private Sub placebox()
		On Error GoTo hand
		If MSFlexGrid1.Col = 1 Or MSFlexGrid1.Col = 3 Then Exit Sub
		' Raised so filling the box does not mark the cell dirty or rewrite it.
		change_enter = True
		txtmove.Top = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top) + MSFlexGrid1.CellTop)
		txtmove.Left = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left) + MSFlexGrid1.CellLeft + 50)
		txtmove.Width = TwipsToPixelsX(MSFlexGrid1.CellWidth - 50)
		txtmove.Height = TwipsToPixelsY(MSFlexGrid1.CellHeight)
		txtmove.Text = MSFlexGrid1.Text
		txtmove.Visible = True
		oldval = MSFlexGrid1.Text
		ch = False
		txtmove.Font = FontChangeSize(txtmove.Font, 11)
		lrow = MSFlexGrid1.Row
		lcol = MSFlexGrid1.Col
		txtmove.Focus()
		txtmove.SelectionStart = Len(txtmove.Text)
		txtmove.MaxLength = 0
		change_enter = False
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "placebox" 
		msglog(original, False, True)
		
	End Sub
	
	''' <summary>
	''' editupdate runs on condue first. Only when it returns True is the same change repeated on
	''' UserList.mdb (unless BigFirmLic is 1) and the grid reloaded. ch is cleared whatever the
	''' result.
	''' </summary>
	Private Sub sendtodb()
		On Error GoTo hand
		If ch = True Then
			If Me.editupdate() = True Then
				If BigFirmLic <> 1 Then
					Call Me.editupdate(True)
				End If
				Call flexload()
			End If
			ch = False
		End If
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "sendtodb" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' With Updt_DPUserList True, works on a fresh connection to UserList.mdb and closes it on
	''' every exit; otherwise it uses condue. Quotes in values are doubled before entering SQL or
	''' Find.
	''' </summary>
	Private Function editupdate(Optional ByRef Updt_DPUserList As Boolean = False) As Boolean
		On Error GoTo hand
		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		Dim ssql As String
		Dim found As Boolean
		ssql = ""
		Select Case lcol
			Case 0
				ssql = "citylist"
			Case 2
				ssql = "pinlist"
			Case 4
				ssql = "wardlist"
		End Select
		Dim cn As ADODB.Connection
		Dim UserListMDBFileName As String
		
		Dim lngMsgID As Byte
		If Updt_DPUserList = True Then
			cn = New ADODB.Connection
			UserListMDBFileName = data_folder_path & "\Otherdata\UserList.mdb"
			If OpenDBConnection_Common(cn, UserListMDBFileName, False, False, -1, True, 0, False, False, "editupdate") = False Then
				rs = Nothing
				Exit Function
			End If
		Else
			cn = condue
		End If
		
		rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		rs.open("select * from " & ssql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
		If rs.EOF = False And rs.BOF = False Then
			rs.MoveFirst()
			' If oldval exists and the new text does not, the row is renamed by an UPDATE, or
			' deleted through deletelist when the box is blank.
			rs.Find("list=" & Chr(39) & Replace(Trim(oldval), "'", "''") & Chr(39))
			If rs.EOF = True Then
				found = False
			Else
				rs.MoveFirst()
				rs.Find("list=" & Chr(39) & Replace(Trim(txtmove.Text), "'", "''") & Chr(39))
				If rs.EOF = True Then
					If Trim(txtmove.Text) = "" Then
						editupdate = Me.deletelist(Updt_DPUserList)
						rs.Close()
						
						If Updt_DPUserList = True Then
							cn.Close()
							cn = Nothing
						End If
						
						Exit Function
					Else
						cn.Execute("Update " & ssql & " set list = '" & Replace(Trim(txtmove.Text), "'", "''") & "' where list = '" & Replace(Trim(oldval), "'", "''") & "'")
						found = True
					End If
				Else
					
					' If both exist and differ, the rename would duplicate an entry. In the main
					' database, message 963 is shown and the cell is restored, and the False
					' result stops sendtodb from mirroring or reloading. If the trimmed values are
					' equal, nothing is written and the result is True.
					If Trim(oldval) <> Trim(txtmove.Text) Then
						rs.Close()
						If Updt_DPUserList = False Then
                        
                            Call MsgWelrezo("963", "", "", "")
							MSFlexGrid1.set_TextMatrix(lrow, lcol, oldval)
						Else
							cn.Close()
							cn = Nothing
						End If
						Exit Function
					Else
						found = True
					End If
				End If
			End If
		Else
			found = False
		End If
		' oldval was blank or missing, so the text is treated as a new entry. An exact match
		' already present reports 963 (main database only) and returns True without adding a row;
		' blank text adds nothing.
		If found = False Then 'New Entry
			If rs.EOF = True And rs.BOF = False Then
				rs.MoveFirst()
			End If
			Do While rs.EOF = False
				If IsDbNull(rs.Fields("List").Value) = False Then
					If rs.Fields("List").Value = Trim(txtmove.Text) Then
						If Updt_DPUserList = False Then
                            Call MsgWelrezo("963", "", "", "")
						End If
						
						If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
							rs.Close()
						End If
						If Updt_DPUserList = True Then
							cn.Close()
							cn = Nothing
						End If
						
						editupdate = True
						Exit Function
					Else
						rs.MoveNext()
					End If
				Else
					rs.MoveNext()
				End If
			Loop 
			If Trim(txtmove.Text) <> "" Then
				rs.AddNew()
				rs.Fields("List").Value = Trim(txtmove.Text)
				' lngMsgID is 1 only across rs.Update, so the error path passes it to
				' close_recordsetcommon when the insert itself fails.
				lngMsgID = 1
				rs.Update()
				lngMsgID = 0
			End If
		End If
		If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
			rs.Close()
		End If
		rs = Nothing
		editupdate = True
		
		If Updt_DPUserList = True Then
			cn.Close()
			cn = Nothing
		End If
		Exit Function
hand: 
		Dim original As String = Err.Description & Space(10) & "editupdate" 
		msglog(original, False, True)
		close_recordsetcommon(rs, lngMsgID, 0, False)
		If Updt_DPUserList = True Then
			close_adodbconnection_common(cn, True)
		End If
		
		Exit Function
	End Function
	
	''' <summary>
	''' Deletes the first row of the table for lcol whose list equals the trimmed oldval, using
	''' condue or a UserList.mdb connection as in editupdate. It reports True only when a row was
	''' deleted.
	''' </summary>
	Private Function deletelist(Optional ByRef Updt_DPUserList As Boolean = False) As Object
		Dim cn As ADODB.Connection
		
		Dim rs As ADODB.Recordset
		On Error GoTo hand
		rs = New ADODB.Recordset
		Dim ssql As String
		Dim UserListMDBFileName As String
		
		If Updt_DPUserList = True Then
			cn = New ADODB.Connection
			UserListMDBFileName = data_folder_path & "\Otherdata\UserList.mdb"
			If OpenDBConnection_Common(cn, UserListMDBFileName, False, False, -1, True, 0, False, False, "deletelist") = False Then
				rs = Nothing
				Exit Function
			End If
		Else
			cn = condue
		End If
		
		Select Case lcol
			Case 0
                Call rs.open("select * from citylist  order by list", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			Case 2
                Call rs.open("select * from pinlist order by list", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			Case 4
                Call rs.open("select * from wardlist order by list", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
		End Select
		If rs.EOF = False And rs.BOF = False Then
			rs.MoveFirst()
		End If
		Do While rs.EOF = False
			If IsDbNull(rs.Fields("List").Value) = False Then
				If rs.Fields("List").Value = Trim(oldval) Then
					rs.Delete(ADODB.AffectEnum.adAffectCurrent)
					rs.Close()
					
					If Updt_DPUserList = True Then
						cn.Close()
						cn = Nothing
					End If
					
					deletelist = True
					Exit Function
				Else
					rs.MoveNext()
				End If
			Else
				rs.MoveNext()
			End If
		Loop 
		If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
			rs.Close()
		End If
		If Updt_DPUserList = True Then
			cn.Close()
			cn = Nothing
		End If
		Exit Function
hand: 
		Dim original As String = Err.Description & Space(10) & "Deletelist" 
		msglog(original, False, True)
		close_recordsetcommon(rs, 0, 0, False)
		If Updt_DPUserList = True Then
			close_adodbconnection_common(cn, True)
		End If
		
		Exit Function
		
	End Function
	
	''' <summary>
	''' Resets IsfrmpinlistLoad so the next opening runs the full setup in form_load_manual again.
	''' </summary>
	Private Sub frmpinlist_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo hand
		IsfrmpinlistLoad = 0
		Call Unset_loadedformslist((Me.Name))
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "frmpinlist_Unload" 
		msglog(original, False, True)
	End Sub
	''' <summary>
	''' Exposes the designer's component collection to callers outside the form.
	''' </summary>
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		
		FormComponents = components.Components
		
	End Function
	
	
	''' <summary>
	''' IsfrmpinlistLoad makes the setup run once per opening. Layout is computed in twips from the
	''' form size. With a 9000-twip-wide form, the columns are 3060, 450, 1440, 450 and 3060 twips.
	''' Line1 and Line2 are border lines drawn 20 twips outside the grid's left and top edges.
	''' </summary>
	Public Sub form_load_manual()
		On Error GoTo hand
        call set_loadedformslist(me.Name)
		If IsfrmpinlistLoad = 1 Then Exit Sub
		IsfrmpinlistLoad = 1
		txtmove.AutoSize = False
		txtmove.Height = VB6.TwipsToPixelsY(285)
		MSFlexGrid1.set_ColAlignment(0, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftTop)
		Me.BackColor = ColorTranslator.FromOle(form2dcolorin)
		MSFlexGrid1.BackColorFixed = ColorTranslator.FromOle(form2dcolorin)
		MSFlexGrid1.GridColor = ColorTranslator.FromOle(2)
		MSFlexGrid1.GridColorFixed = ColorTranslator.FromOle(2)
		MSFlexGrid1.BackColorBkg = ColorTranslator.FromOle(form2dcolorin)
		cmdok.BackColor = ColorTranslator.FromOle(form2dcolorin)
		' Starts editing state at the first data row of the city column; flexload positions the
		' grid there.
		lrow = 1
		lcol = 0
		ch = False
		l_fx = False
		MSFlexGrid1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 240)
		MSFlexGrid1.Left = VB6.TwipsToPixelsX(120)
		MSFlexGrid1.Top = VB6.TwipsToPixelsY(120)
		MSFlexGrid1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(cmdok.Height) - 640)
        MSFlexGrid1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 240)

        MSFlexGrid1.set_ColWidth(0, VB6.PixelsToTwipsX(Me.Width) * 34 / 100)
        MSFlexGrid1.set_ColWidth(1, VB6.PixelsToTwipsX(Me.Width) * 5 / 100)
        MSFlexGrid1.set_ColWidth(2, VB6.PixelsToTwipsX(Me.Width) * 16 / 100)
        MSFlexGrid1.set_ColWidth(3, VB6.PixelsToTwipsX(Me.Width) * 5 / 100)
        MSFlexGrid1.set_ColWidth(4, VB6.PixelsToTwipsX(Me.Width) * 34 / 100)
		cmdok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFlexGrid1.Top) + VB6.PixelsToTwipsY(MSFlexGrid1.Height) + 80)
		cmdok.Left = Me.Width - cmdok.Width - 240
		Line1.X1 = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left) - 20)
		Line1.X2 = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left) - 20)
		Line1.Y1 = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top))
		Line2.X1 = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left))
		Line2.X2 = TwipsToPixelsX(PixelsToTwipsX(MSFlexGrid1.Left) + PixelsToTwipsX(MSFlexGrid1.Width) - 290)
		Line2.Y1 = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top) - 20)
		Line2.Y2 = TwipsToPixelsY(PixelsToTwipsY(MSFlexGrid1.Top) - 20)
        If ay_First_part < 2019 Then
            Me.Text = "City, PIN, Ward List"
        Else
            Me.Text = "City & Pin List"
		End If
		Call flexload()
		Me.CenterToScreen()
		Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\" & "ico7ico.ico")
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "frmpinlist_form_load_manual" 
		msglog(original, False, True)
	End Sub
	
	''' <summary>
	''' Esc closes the form only while no editor is showing; with the editor open, txtmove_KeyPress
	''' treats Esc as cancel.
	''' </summary>
	Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
		On Error GoTo hand
		If KeyAscii = Keys.Escape Then
			If txtmove.Visible = False Then
				If Not Me.IsHandleCreated() Then
					Me.Select()
				End If
				
				Me.Close()
			End If
		End If
		Exit Sub
hand: 
		Dim original As String = Err.Description & Space(10) & "frmpinlist_FormKeyPressEvent" 
		msglog(original, False, True)
	End Sub
End Class
