' Handles the grid-and-text-box editing of one form: clicks, F2 or typing over a grid cell lay the
' text box over it, and the next click, arrow key or scroll checks the entry and writes it back.
' Blank rows are dropped and a new blank row is added as the last row fills, up to 26 rows;
' slno_change runs after each change. The employer text boxes form one control array that turns
' the update button on or off, turns Enter and arrows into Tab moves, and shows a tooltip for the
' box at index 3. crow/ccol hold the cell being edited, and prerow/precol carry it to the next
' commit.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmform16
	Inherits System.Windows.Forms.Form
	
	Private Sub Resolution1024()
		On Error GoTo RESOLUTION_ERR
		
		' Column widths are fixed shares of the grid width less 250 twips; a 9850-twip grid gives
		' 9600, so column 0 gets about 333 and column 1 gets 1500.
		MSFGform16.set_RowHeight(0, 600)
		MSFGform16.set_ColWidth(0, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 28.8))
		MSFGform16.set_ColWidth(1, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 6.4))
		MSFGform16.set_ColWidth(2, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 7.99))
		MSFGform16.set_ColWidth(3, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 9.3))
		MSFGform16.set_ColWidth(4, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 7.99))
		MSFGform16.set_ColWidth(5, ((VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 8.3))
		
        cmdupdate.Font = VB6.FontChangeSize(cmdupdate.Font, 10)
        cmddelete.Font = VB6.FontChangeSize(cmddelete.Font, 10)
		cmdform16.Font = VB6.FontChangeSize(cmdform16.Font, 10)
		cmdform16aa.Font = VB6.FontChangeSize(cmdform16aa.Font, 10)
        cmdclose.Font = VB6.FontChangeSize(cmdclose.Font, 10)

        ' Line3(0) spans the form width at 765 twips down, and Line3(1) runs 15 twips lower (about
        ' one pixel at 96 DPI) so the pair draws as a double rule; Y2 = Y1 keeps each one
        ' horizontal.
        Line3(0).X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width))
		Line3(0).Y1 = VB6.TwipsToPixelsY(765)
		Line3(0).Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Line3(0).Y1))
		
		Line3(1).X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Line3(0).X2))
		Line3(1).Y1 = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Line3(0).Y1) + 15))
		Line3(1).Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Line3(1).Y1))
		
		Exit Sub
		
RESOLUTION_ERR: 
		Call msglog(Err.Description & "Resolution1024", False, True)
	End Sub
	
    Private Sub frmform16_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo eHandler

        ' Clears the loaded flag and list entry first, then runs form16togrid, and closes conemp
        ' only when its State is 1.
        Isfrmform16Load = 0
        Unset_loadedformslist(Me.Name)
        form16togrid()


        If conemp.State = 1 Then conemp.Close()

        Exit Sub

eHandler:
        msglog(Err.Description & Space(10) & ("frmform16_Unload"), False, True)
    End Sub
	
    Private Sub MSFGform16_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform16.ClickEvent

        On Error GoTo eHandler


        If islocked = True Then Exit Sub


        ' l_c swallows exactly one click and then resets, so that click neither commits nor opens
        ' the editor.
        If l_c = True Then
            l_c = False


            Exit Sub
        End If

        ' The editor only moves if the pending entry passed validation; otherwise the text box
        ' keeps focus on the bad cell.
        If txt_to_grid() Then
            placetxt((MSFGform16.Row), (MSFGform16.Col))

            ' placetxt has just set crow/ccol, so prerow/precol now name the cell being edited for
            ' the next txt_to_grid.
            precol = ccol
            prerow = crow
        End If

        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("MSFGform16_Click"), False, True)
    End Sub

    Private Sub MSFGform16_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFGform16.KeyDownEvent

        On Error GoTo eHandler


        If islocked = True Then Exit Sub

        If eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then
            placetxt((MSFGform16.Row), (MSFGform16.Col)) 'F2 key
        End If

        ' KeyData-derived shift of 0 means Delete with no modifier clears the current cell.
        If eventArgs.keyCode = System.Windows.Forms.Keys.Delete And eventArgs.shift = 0 Then 'DEL key
            MSFGform16.Text = ""
            cmdupdate.Enabled = True

            ' The last row is the blank entry row, and Rows > 2 keeps at least the header plus one
            ' data row, so neither is ever removed here.
            If Not MSFGform16.Row = MSFGform16.Rows - 1 Then
                If Trim(MSFGform16.get_TextMatrix(MSFGform16.Row, 1)) = "" And Trim(MSFGform16.get_TextMatrix(MSFGform16.Row, 2)) = "" And Trim(MSFGform16.get_TextMatrix(MSFGform16.Row, 3)) = "" And Trim(MSFGform16.get_TextMatrix(MSFGform16.Row, 4)) = "" And Trim(MSFGform16.get_TextMatrix(MSFGform16.Row, 5)) = "" Then
                    If MSFGform16.Rows > 2 Then
                        MSFGform16.RemoveItem(MSFGform16.Row)
                        slno_change()
                    End If
                End If
            End If
        End If

        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("MSFGform16_KeyDown"), False, True)
    End Sub

    Private Sub MSFGform16_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFGform16.KeyPressEvent
        On Error GoTo eHandler

        ' Runs before the lock test, so form-level key handling still happens while the form is
        ' locked.
        FormKeyPressEvent(eventArgs.keyAscii)


        If islocked = True Then Exit Sub

        ' Any other key opens the editor and resends the same character, so the first keystroke
        ' lands in the text box instead of being lost.
        If eventArgs.keyAscii <> System.Windows.Forms.Keys.Escape And eventArgs.keyAscii <> System.Windows.Forms.Keys.Enter And eventArgs.keyAscii <> System.Windows.Forms.Keys.Space And eventArgs.keyAscii <> System.Windows.Forms.Keys.Back Then
            placetxt((MSFGform16.Row), (MSFGform16.Col))
            SendKeysNew((Chr(eventArgs.keyAscii)), False)


        Else


            If eventArgs.keyAscii = System.Windows.Forms.Keys.Enter Then
                'ENTER KEY

                If Not (MSFGform16.Col = MSFGform16.Cols - 1) Then
                    MSFGform16.Col = MSFGform16.Col + 1
                Else
                    If Not MSFGform16.Row = MSFGform16.Rows - 1 Then
                        MSFGform16.Row = MSFGform16.Row + 1
                        MSFGform16.Col = 1
                    End If
                End If
                Dim rslt As Integer = MSFGform16.CellTop
            End If
        End If

        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("MSFGform16_KeyPress"), False, True)
    End Sub

    Private Function txt_to_grid() As Boolean

        On Error GoTo eHandler
        ' Defaults to True, so the function also succeeds when no editor is showing or an error is
        ' logged.
        txt_to_grid = True

        If prerow > MSFGform16.Rows - 1 And prerow < 1 Then Exit Function


        If txtform16grid.Visible = True Then

            If entry_validity(precol) Then
                ' The text is written back only if the cell being committed is still the one
                ' placetxt opened.
                If prerow = crow And precol = ccol Then
                    MSFGform16.set_TextMatrix(prerow, precol, txtform16grid.Text)
                End If
                txtform16grid.Visible = False

                ' An entirely blank row is removed unless it is the last (entry) row; slno_change
                ' then runs again.
                If Trim(MSFGform16.get_TextMatrix(prerow, 1)) = "" And Trim(MSFGform16.get_TextMatrix(prerow, 2)) = "" And Trim(MSFGform16.get_TextMatrix(prerow, 3)) = "" And Trim(MSFGform16.get_TextMatrix(prerow, 4)) = "" And Trim(MSFGform16.get_TextMatrix(prerow, 5)) = "" Then
                    If Not prerow = MSFGform16.Rows - 1 Then
                        MSFGform16.RemoveItem(prerow)
                        slno_change()
                    End If
                End If

                ' Typing into the last row appends a fresh blank row, but only while Rows < 26, so
                ' the grid never grows past 26 rows including the header.
                If prerow = MSFGform16.Rows - 1 And MSFGform16.Rows < 26 And Not Trim(MSFGform16.get_TextMatrix(prerow, precol)) = "" Then
                    MSFGform16.Rows = MSFGform16.Rows + 1
                    slno_change()
                End If
            Else
                ' On a failed check the editor stays visible with focus and the caller gets False.
                txtform16grid.Focus()
                txtform16grid.SelectionLength = 0
                txt_to_grid = False
                Exit Function


            End If

        End If

        Exit Function
eHandler:
        msglog(Err.Description & Space(10) & ("txt_to_grid"), False, True)

    End Function


    Private Function entry_validity(ByRef col As Integer) As Boolean
        On Error GoTo eHandler
        entry_validity = True
        Dim s As String
        Dim s1 As String

        ' Column 1 is reformatted as currency; columns 2 and 4 must parse as dates, while any
        ' other column is accepted unchanged.
        If col = 1 Then
            txtform16grid.Text = currformat((txtform16grid.Text), True, "", False, False)

        ElseIf col = 2 Or col = 4 Then

            ' datevalidity normalises the typed value and the DLL check decides whether the result
            ' is a date; a blank entry is allowed.
            s = datevalidity(txtform16grid.Text, 0, 0)

            If CommonObj.is_date_fromDLL(s) = False And Not (Trim(txtform16grid.Text) = "") Then
                ' Message 110 is shown and the whole text is selected so the user can retype;
                ' returning False keeps the editor open.
                Call MsgWelrezo("110", "", "", "")
                txtform16grid.SelectionStart = 0 : txtform16grid.SelectionLength = Len(txtform16grid.Text)
                txtform16grid.Focus() : entry_validity = False : Exit Function
            End If

            If CommonObj.is_date_fromDLL(s) = True Then
                ' A valid date replaces the typed text with the normalised form from datevalidity.
                txtform16grid.Text = s
            End If
        End If
        Exit Function

eHandler:
        s1 = (Err.Description & Space(10) & ("entry_validity"))
        Call msglog(s1, False, True)
    End Function


    Private Sub placetxt(ByRef row As Integer, ByRef col As Integer)

        On Error GoTo eHandler
        ' Cell coordinates are in twips relative to the grid, so the grid's own position is
        ' converted to twips, added, and the sum converted back to pixels; the 30-twip inset keeps
        ' the box inside the cell border.
        txtform16grid.Left = VB6.TwipsToPixelsX(MSFGform16.CellLeft + VB6.PixelsToTwipsX(MSFGform16.Left) + 30)
        txtform16grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform16.Top) + MSFGform16.CellTop)
        txtform16grid.Width = VB6.TwipsToPixelsX((MSFGform16.CellWidth - 30))
        txtform16grid.Height = VB6.TwipsToPixelsY(MSFGform16.CellHeight)
        txtform16grid.Visible = True

        txtform16grid.Font = VB6.FontChangeSize(txtform16grid.Font, (MSFGform16.CellFontSize))

        ' Column 1 strips the thousands separators via val_clear_coma so the raw number is edited;
        ' entry_validity reformats it on commit.
        If col = 1 Then
            txtform16grid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right

            If Not MSFGform16.Text = "" Then
                MSFGform16.Text = val_clear_coma(MSFGform16.Text)
            End If
        ElseIf col = 3 Or col = 5 Then
            txtform16grid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Else
            txtform16grid.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        End If

        txtform16grid.Text = MSFGform16.Text

        ' These record the cell the editor belongs to; txt_to_grid compares them with
        ' prerow/precol before writing back.
        crow = row
        ccol = col

        txtform16grid.Focus()
        ' The caret goes to the end of the copied text instead of selecting it.
        txtform16grid.SelectionStart = Len(txtform16grid.Text)
        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("placetxt"), False, True)
    End Sub

    Private Sub MSFGform16_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform16.Scroll
        On Error GoTo eHandler


        ' On scroll a valid entry is written to the grid's current cell and the editor hidden,
        ' since it would no longer sit over its cell; an invalid one leaves the editor open.
        If txtform16grid.Visible = True Then
            If entry_validity(precol) Then
                MSFGform16.Text = txtform16grid.Text
                txtform16grid.Visible = False
            End If
        End If

        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("MSFGform16_Scroll"), False, True)
    End Sub

    Private Sub txtemployernam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtemployernam.TextChanged
        Dim index As Integer = txtemployernam.GetIndex(eventSender)
        On Error GoTo eHandler
        If IsInitializing = True Then Exit Sub

        ' Every box except index 5 makes the update button depend only on whether box 0 has text.
        If index <> 5 Then
            If Trim(txtemployernam(0).Text) <> "" Then
                cmdupdate.Enabled = True
            Else
                cmdupdate.Enabled = False
            End If
        End If

        ' Edits mark the file as changed only while the form is unlocked.
        If islocked = False Then Call setflags_forfile_edit(False)

        Exit Sub

eHandler:
        msglog(Err.Description & Space(10) & ("txtemployernam_Change"), False, True)
    End Sub

    Private Sub txtemployernam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtemployernam.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' KeyData carries the modifier bits above the key code, so dividing by &H10000 gives 1 for
        ' Shift, 2 for Control and 4 for Alt.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim index As Integer = txtemployernam.GetIndex(eventSender)
        On Error GoTo eHandler

        ' Boxes 1 and 5 keep arrow keys for moving within their text and only treat them as Tab
        ' moves while empty.
        If index <> 1 And index <> 5 Then


            If KeyCode = System.Windows.Forms.Keys.Down Then


                SendKeysNew(("{tab}"), ((False)))

            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then

                SendKeysNew(("+{tab}"), ((False)))

            End If
        Else

            If Trim(txtemployernam(index).Text) = "" Then

                If KeyCode = System.Windows.Forms.Keys.Down Then
                    SendKeysNew(("{tab}"), ((False)))

                ElseIf KeyCode = System.Windows.Forms.Keys.Up Then

                    SendKeysNew(("+{tab}"), ((False)))

                End If
            End If

        End If


        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True

        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & ("txtemployernam_KeyDown"), False, True)
    End Sub
	
    Private Sub txtemployernam_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtemployernam.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim index As Integer = txtemployernam.GetIndex(eventSender)
        On Error GoTo eHandler
        Dim ind As Integer
        Dim str As String
        Dim rtr, start, ll As Integer

        If index = 5 Or index = 1 Then 'if employer name..0 to 4 is to include only length 5 one in key press//TOTAAL THE NAMAL MAKE SURE THA THIS NUMBER NEEDS TO BE SHIFTED AS PER NO OF ISSUES CHANGES

            ' Counts carriage returns that are not the final character; each search resumes two
            ' places past the last CR, which also steps over the LF of a CR-LF pair.
            ind = 1 : rtr = 0 : str = Trim(txtemployernam(index).Text) : ll = Len(str)

            For start = ind To ll
                ind = InStr(start, str, vbCr)

                If Not (ind > 0) Then Exit For


                ' For "A" CR "B" CR "C" the CRs at 2 and 4 are both before position 5, so rtr
                ' becomes 2 and the next Enter acts as Tab.
                If (ind > 0 And ind < ll) Then rtr = rtr + 1


                ind = ind + 1
                start = ind
            Next start


            If rtr >= 2 And KeyAscii = System.Windows.Forms.Keys.Enter Then
                KeyAscii = 0


                SendKeysNew(("{tab}"), ((False)))
            End If
        Else
            ''''to simulate while pressing enter that tab has to be pressed
            If KeyAscii = System.Windows.Forms.Keys.Enter Then SendKeysNew(("{tab}"), ((False)))

            If index = 3 Then
                ''show tool tip for the pan no
                str = My.Forms.frmmain.pankeypress(txtemployernam(index), KeyAscii)
                If Not Trim(str) = "" Then

                    My.Forms.frmmain.showXmltooltip(str, (pictooltip), (lbltooltip), (txtemployernam(index)), Nothing, Nothing, Nothing, 1, 0)
                Else
                    pictooltip.Visible = False
                    lbltooltip.Visible = False


                End If
            End If
        End If

        GoTo EventExitSub
eHandler:
        str = (Err.Description & Space(10) & ("txtemployernam_KeyPress"))
        Call msglog(str, False, True)

EventExitSub:
        ' KeyAscii is written back here so a zeroed key is marked handled and never reaches the
        ' text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Function IS_PAN(ByRef txt As TextBox) As Boolean
        On Error GoTo eHandler
        Dim rtstr As String
        Dim rtpart As String
        Dim ret As String

        rtstr = Replace(txt.Text, " ", "")


        ' Spaces are removed and the first ten characters rewritten as 5-4-1 groups in upper case,
        ' so "abcde1234f" becomes "ABCDE 1234 F"; characters past the tenth are dropped.
        If Trim(rtstr) <> "" Then txt.Text = UCase(Mid(rtstr, 1, 5)) + " " + UCase(Mid(rtstr, 6, 4)) + " " + UCase(Mid(rtstr, 10, 1))


        ' Empty input passes; shorter input fails with message 996, and every failing path returns
        ' the default False.
        If Len(rtstr) = 0 Then IS_PAN = True : Exit Function
        If Len(rtstr) < 10 Then Call MsgWelrezo("996", "", "", "") : txt.SelectionStart = 0 : txt.SelectionLength = Len(txt.Text) : txt.Focus() : Exit Function


        rtpart = Mid(rtstr, 1, 5)


        ' The first five characters must all be non-numeric, or message 995 is shown and that
        ' group is selected.
        If IsNumeric(Mid(rtstr, 1, 1)) = True Or IsNumeric(Mid(rtstr, 2, 1)) = True Or IsNumeric(Mid(rtstr, 3, 1)) = True Or IsNumeric(Mid(rtstr, 4, 1)) = True Or IsNumeric(Mid(rtstr, 5, 1)) = True Then
            Call MsgWelrezo("995", "", "", "") : txt.SelectionStart = 0 : txt.SelectionLength = Len(rtpart) : txt.Focus() : Exit Function
        End If
        rtpart = Mid(rtstr, 6, 4)


        If IsNumeric(Mid(rtpart, 1, 1)) <> True Or IsNumeric(Mid(rtpart, 2, 1)) <> True Or IsNumeric(Mid(rtpart, 3, 1)) <> True Or IsNumeric(Mid(rtpart, 4, 1)) <> True Then
            ' Start offsets 6 and 11 point at the second and third groups in the spaced text, for
            ' example "1234" and "F" in "ABCDE 1234 F".
            Call MsgWelrezo("996", "", "", "") : txt.SelectionStart = 6 : txt.SelectionLength = Len(rtpart) : txt.Focus() : Exit Function
        End If

        rtpart = Mid(rtstr, 10, 1)
        If IsNumeric(Mid(rtpart, 1, 1)) = True Then
            Call MsgWelrezo("996", "", "", "") : txt.SelectionStart = 11 : txt.SelectionLength = Len(rtpart) : txt.Focus() : Exit Function
        End If


        IS_PAN = True
        Exit Function

eHandler:
        ret = (Err.Description & Space(10) & ("IS_PAN"))
        Call msglog(ret, False, True)
    End Function

    Private Sub txtform16grid_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtform16grid.TextChanged
        On Error GoTo eHandler
        If IsInitializing = True Then Exit Sub
        If islocked = True Then Exit Sub
        ' precol 0 means no data column has been edited yet, so the update button is left as it
        ' is.
        If precol <> 0 Then
            If Trim(txtemployernam(0).Text) <> "" Then
                cmdupdate.Enabled = True
            Else
                cmdupdate.Enabled = False
            End If
        End If

        If islocked = False Then Call setflags_forfile_edit(False)

        Exit Sub

eHandler:
        msglog(Err.Description & Space(10) & ("txtform16grid_Change"), False, True)
    End Sub

    Private Sub txtform16grid_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtform16grid.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo eHandler
        Dim rsltt As Integer

        ' Only unmodified Up or Down commits the entry and returns focus to the grid before moving
        ' the row.
        If Shift = 0 Then
            If KeyCode = System.Windows.Forms.Keys.Up Or KeyCode = System.Windows.Forms.Keys.Down Then
                If txt_to_grid() Then
                    MSFGform16.Focus()
                End If
            End If

            If KeyCode = System.Windows.Forms.Keys.Up Then
                ' Row 1 is the top data row, so Up never lands on the header; Down stops at the
                ' last row.
                If Not MSFGform16.Row = 1 Then
                    MSFGform16.Row = MSFGform16.Row - 1
                End If
            ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
                If Not MSFGform16.Row = MSFGform16.Rows - 1 Then
                    MSFGform16.Row = MSFGform16.Row + 1
                    rsltt = MSFGform16.CellTop
                End If
            End If
        End If

        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub

eHandler:
        msglog(Err.Description & Space(10) & ("txtform16grid_KeyDown"), False, True)
    End Sub
End Class
