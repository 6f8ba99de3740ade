' Handles input for the amount boxes on this form: tax, interest, fee and the txtSc charge box
' accept only digits and at most one decimal point with two places. Each change removes minus
' signs and writes the sum of the four boxes into txttotal through currformat. Up/Down arrows and
' Enter move focus by sending Tab or Shift+Tab through SendKeysNew. The change handlers do nothing
' while IsInitializing is True, so values loaded into the boxes do not trigger a recalculation.
' Errors are passed to msglog with the handler's name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmchallan0021
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control array of name boxes; txtname_KeyDown uses GetIndex to find which element raised the
    ''' event, and element 1 gets multi-line arrow handling.
    ''' </summary>
    Public WithEvents txtname As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	
	''' <summary>
	''' Validates the date when focus leaves; an empty box is accepted unchanged.
	''' </summary>
	Private Sub txtdated_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdated.Leave
        On Error GoTo txtdated_LostFocus_Err
		
        If Trim(txtdated.Text) = "" Then Exit Sub
		
		' The trimmed text is converted by datevalidity(..., 0, 0) and then checked by
		' CommonObj.is_date_fromDLL; if the check passes, the converted value replaces what was
		' typed.
		If CommonObj.is_date_fromDLL( datevalidity( Trim(txtdated.Text), 0, 0))  = False Then
            If Trim(txtdated.Text) <> "" Then
                MsgWelrezo("998")
                ' Focus is returned and the whole text is selected, so the next keystroke
                ' overwrites the rejected date.
                txtdated.Focus()
                txtdated.SelectionStart = 0
                txtdated.SelectionLength = Len(txtdated.Text)
            End If
		Else
			' datevalidity is called a second time here, on the same trimmed input, to get the
			' value that is written back.
			txtdated.Text = datevalidity(Trim(txtdated.Text), 0, 0)
		End If
        Exit Sub

txtdated_LostFocus_Err: 
        msglog(Err.Description & Space(10) & "txtdated_LostFocus_EH")
	End Sub
	
    ''' <summary>
    ''' Runs on every edit of the fee box, including edits made by this handler's own Text
    ''' assignments; it checks the text, cuts it to two decimals, strips minus signs and recomputes
    ''' the total.
    ''' </summary>
    Private Sub txtfee_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfee.TextChanged
        On Error GoTo txtfee_Change_Err
        Dim curpos As Integer

        If IsInitializing = True Then Exit Sub

        ' The caret position is saved before the Text assignments below move it, and restored at
        ' the end.
        curpos = txtfee.SelectionStart
        If txtfee.Text <> "" Then
            ' IsNumeric accepts a leading minus, so "-5" passes here and the sign is then removed
            ' by the Replace below.
            If Not IsNumeric(Trim(txtfee.Text)) Then
                txtfee.Text = ""
                MsgWelrezo("1890")
                Exit Sub
            End If
        End If
        If InStr(1, txtfee.Text, ".") > 0 Then
            ' Keeps the text up to two places after the first dot: for "12.345" the dot is at 3,
            ' so Mid(text, 1, 5) gives "12.34".
            txtfee.Text = Mid(txtfee.Text, 1, InStr(1, txtfee.Text, ".") + 2)
        End If
        txtfee.Text = Replace(txtfee.Text, "-", "")
        txtfee.SelectionStart = Len(txtfee.Text)
        ' Val returns 0 for an empty box and stops at the first non-numeric character, so a blank
        ' box adds nothing to the sum; the result is formatted with currformat(..., True).
        txttotal.Text = currformat(Val(txttax.Text) + Val(txtinterest.Text) + Val(txtfee.Text) + Val(txtSc.Text), True)
        txtfee.SelectionStart = curpos
        Exit Sub

txtfee_Change_Err: 
        msglog(Err.Description & Space(10) & "txtfee_Change")
    End Sub

    ''' <summary>
    ''' Shift holds the modifier bits from the high word of KeyData; only KeyCode is tested here, so
    ''' arrows move focus with or without modifiers.
    ''' </summary>
    Private Sub txtfee_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtfee.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo txtfee_KeyDown_Err
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SendKeysNew("{tab}")
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
            SendKeysNew("+{tab}")
        End If
        ' A KeyDown with key code 0 is not passed on to KeyPress.
        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txtfee_KeyDown_Err: 
        msglog("Error " & Err.Number & " (" & Err.Description & ") in procedure txtfee_KeyDown, line " & Erl() & ".")
    End Sub

    ''' <summary>
    ''' Filters each typed character: KeyAscii is set to 0 to reject it, and the exit block writes
    ''' it back to the event.
    ''' </summary>
    Private Sub txtfee_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtfee.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo txtfee_KeyPress_Err
        ' Keys.Return has the value 13, which is also the character code for Enter, so Enter moves
        ' to the next control.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}")
        Else
            ' Allows digits 48 to 57, Backspace and a dot (46) only when the text has no dot yet;
            ' any other character, including a minus sign, becomes 0.
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or (KeyAscii = 46 And InStr(txtfee.Text, ".") = 0)) Then KeyAscii = 0
        End If
        ' Limits decimals: InStr is 1-based and SelectionStart is 0-based, so SelectionStart >=
        ' dot position means the caret is after the dot. With "12.3" the caret at 4 sees one
        ' decimal and the key is kept; with "12.34" two decimals exist and the key is dropped.
        ' Digits typed before the dot are still allowed.
        If InStr(1, txtfee.Text, ".") > 0 And KeyAscii <> System.Windows.Forms.Keys.Back Then
            If txtfee.SelectionStart >= InStr(1, txtfee.Text, ".") Then
                If Len(Mid(txtfee.Text, InStr(1, txtfee.Text, ".") + 1)) > 1 Then
                    KeyAscii = 0
                End If
            End If
        End If
        ' Turns the error handler off before jumping to the shared exit, so an error raised in the
        ' write-back block is not caught here.
        On Error GoTo 0
        GoTo DeAdCodeCln_txtfee_KeyPress_Exit

txtfee_KeyPress_Err: 
        msglog("Error " & Err.Number & " (" & Err.Description & ") in procedure txtfee_KeyPress, line " & Erl() & ".")
' Both the normal path and the error path reach this block, so the filtered character is always
' written back to the event.
DeAdCodeCln_txtfee_KeyPress_Exit: 

        eventArgs.KeyChar = Chr(KeyAscii)
        ' Handled = True makes the TextBox drop the character; a rejected key becomes Chr(0) and
        ' is not inserted.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Works the same way as the fee handler: validate, cut to two decimals, strip minus signs and
    ''' recompute txttotal from all four boxes.
    ''' </summary>
    Private Sub txtinterest_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinterest.TextChanged
        On Error GoTo txtinterest_Change_Err
        Dim curpos As Integer

        If IsInitializing = True Then Exit Sub

        curpos = txtinterest.SelectionStart
        If txtinterest.Text <> "" Then
            If Not IsNumeric(Trim(txtinterest.Text)) Then
                txtinterest.Text = ""
                MsgWelrezo("1890")
                Exit Sub
            End If
        End If
        If InStr(1, txtinterest.Text, ".") > 0 Then
            txtinterest.Text = Mid(txtinterest.Text, 1, InStr(1, txtinterest.Text, ".") + 2)
        End If
        txtinterest.Text = Replace(txtinterest.Text, "-", "")
        txtinterest.SelectionStart = Len(txtinterest.Text)
        txttotal.Text = currformat(Val(txttax.Text) + Val(txtinterest.Text) + Val(txtfee.Text) + Val(txtSc.Text), True)
        txtinterest.SelectionStart = curpos
        Exit Sub

txtinterest_Change_Err: 
        msglog(Err.Description & Space(10) & "txtinterest_Change")
    End Sub

    ''' <summary>
    ''' Up sends Shift+Tab and Down sends Tab, moving between fields the same way as the other
    ''' amount boxes.
    ''' </summary>
    Private Sub txtinterest_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinterest.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo txtinterest_KeyDown_Err
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SendKeysNew("{tab}")
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
            SendKeysNew("+{tab}")
        End If
        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txtinterest_KeyDown_Err: 
        msglog(Err.Description & Space(10) & "txtinterest_KeyDown")
    End Sub

    ''' <summary>
    ''' Applies the same rules as the fee box: digits, Backspace, one dot and at most two decimals
    ''' when the caret is after the dot.
    ''' </summary>
    Private Sub txtinterest_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinterest.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo txtinterest_KeyPress_Err
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}")
        Else
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or (KeyAscii = 46 And InStr(txtinterest.Text, ".") = 0)) Then KeyAscii = 0
        End If
        If InStr(1, txtinterest.Text, ".") > 0 And KeyAscii <> System.Windows.Forms.Keys.Back Then
            If txtinterest.SelectionStart >= InStr(1, txtinterest.Text, ".") Then
                If Len(Mid(txtinterest.Text, InStr(1, txtinterest.Text, ".") + 1)) > 1 Then
                    KeyAscii = 0
                End If
            End If
        End If
        GoTo DeAdCodeCln_txtinterest_KeyPress_Exit

txtinterest_KeyPress_Err: 
        msglog(Err.Description & Space(10) & "txtinterest_KeyPress")
DeAdCodeCln_txtinterest_KeyPress_Exit: 

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Up/Down without modifiers move focus, except in element 1, where they move focus only from
    ''' its first or last line so that arrows can still move the caret between lines.
    ''' </summary>
    Private Sub txtname_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtname.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim Index As Integer = txtname.GetIndex(eventSender)
        On Error GoTo txtname_KeyDown_Err
        If Index <> 1 Then
            If KeyCode = System.Windows.Forms.Keys.Up And Shift = 0 Then
                SendKeysNew("+{tab}")
            ElseIf KeyCode = System.Windows.Forms.Keys.Down And Shift = 0 Then 
                SendKeysNew("{tab}")
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Up And Shift = 0 Then
                ' Up leaves the box only when the caret is on the first line. For "ab" & vbNewLine
                ' & "cd" the first newline is at 3, so carets 0 to 2 give 3 > caret and Shift+Tab
                ' is sent; caret 4 stays and moves up a line.
                If InStr(1, txtname(Index).Text, vbNewLine) > txtname(Index).SelectionStart Or InStr(1, txtname(Index).Text, vbNewLine) = 0 Then
                    SendKeysNew("+{tab}")
                End If
            ElseIf KeyCode = System.Windows.Forms.Keys.Down And Shift = 0 Then 
                ' Down leaves the box when the caret is past the last newline, when there is no
                ' newline, or when the text ends with vbNewLine (InStrRev = Len - 1, because the
                ' two-character newline is last). With "ab" & vbNewLine & "cd", caret 4 gives 3 <
                ' 4 and Tab is sent.
                If InStrRev(txtname(Index).Text, vbNewLine) < txtname(Index).SelectionStart Or InStrRev(txtname(Index).Text, vbNewLine) = 0 Or InStrRev(txtname(Index).Text, vbNewLine) = Len(txtname(Index).Text) - 1 Then
                    SendKeysNew("{tab}")
                End If
            End If
        End If
        ' A KeyDown with key code 0 is not passed on to KeyPress in the name boxes either.
        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txtname_KeyDown_Err: 
        msglog(Err.Description & Space(10) & "frmchallan0021_txtname_KeyDown")
    End Sub
	
    ''' <summary>
    ''' Follows the same steps as the fee handler, but the caret is restored without first being
    ''' moved to the end of the text.
    ''' </summary>
    Private Sub txtSc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSc.TextChanged
        On Error GoTo txtsc_Change_Err

        If IsInitializing = True Then Exit Sub

        Dim curpos As Integer
        curpos = txtSc.SelectionStart
        If txtSc.Text <> "" Then
            If Not IsNumeric(Trim(txtSc.Text)) Then
                txtSc.Text = ""
                MsgWelrezo("1890")
                Exit Sub
            End If
        End If
        ' Cuts the text to two decimal places, as in the other amount boxes.
        If InStr(1, txtSc.Text, ".") > 0 Then
            txtSc.Text = Mid(txtSc.Text, 1, InStr(1, txtSc.Text, ".") + 2)
        End If
        txtSc.Text = Replace(txtSc.Text, "-", "")
        ' Every amount box recomputes the same four-term sum, so txttotal matches whichever box
        ' changed last.
        txttotal.Text = currformat(Val(txttax.Text) + Val(txtinterest.Text) + Val(txtfee.Text) + Val(txtSc.Text), True)
        txtSc.SelectionStart = curpos
        Exit Sub

txtsc_Change_Err: 
        msglog(Err.Description & Space(10) & "txtsc_Change")
    End Sub

    ''' <summary>
    ''' Up sends Shift+Tab and Down sends Tab, like the other amount boxes.
    ''' </summary>
    Private Sub txtsc_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSc.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo txtsc_KeyDown_Err

        If KeyCode = System.Windows.Forms.Keys.Down Then
            SendKeysNew("{tab}")
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            SendKeysNew("+{tab}")
        End If

        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txtsc_KeyDown_Err: 
        msglog(Err.Description & Space(10) & "txtsc_KeyDown")
    End Sub

    ''' <summary>
    ''' Applies the same character filter and two-decimal limit as the fee and interest boxes.
    ''' </summary>
    Private Sub txtsc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSc.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo txtsc_KeyPress_Err

        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}")
        Else
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or (KeyAscii = 46 And InStr(txtSc.Text, ".") = 0)) Then KeyAscii = 0
        End If

        If InStr(1, txtSc.Text, ".") > 0 And KeyAscii <> System.Windows.Forms.Keys.Back Then
            If txtSc.SelectionStart >= InStr(1, txtSc.Text, ".") Then
                If Len(Mid(txtSc.Text, InStr(1, txtSc.Text, ".") + 1)) > 1 Then
                    KeyAscii = 0
                End If
            End If
        End If
        GoTo DeAdCodeCln_txtsc_KeyPress_Exit

txtsc_KeyPress_Err: 
        msglog(Err.Description & Space(10) & "txtsc_KeyPress")
DeAdCodeCln_txtsc_KeyPress_Exit: 

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Same validation, truncation and total recalculation as the other amount boxes, applied to
    ''' the tax value.
    ''' </summary>
    Private Sub txttax_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttax.TextChanged
        On Error GoTo txttax_Change_Err

        If IsInitializing = True Then Exit Sub

        Dim curpos As Integer
        curpos = txttax.SelectionStart
        If txttax.Text <> "" Then
            If Not IsNumeric(Trim(txttax.Text)) Then
                txttax.Text = ""
                MsgWelrezo("1890")
                Exit Sub
            End If
        End If
        If InStr(1, txttax.Text, ".") > 0 Then
            txttax.Text = Mid(txttax.Text, 1, InStr(1, txttax.Text, ".") + 2)
        End If
        txttax.Text = Replace(txttax.Text, "-", "")
        txttotal.Text = currformat(Val(txttax.Text) + Val(txtinterest.Text) + Val(txtfee.Text) + Val(txtSc.Text), True)
        txttax.SelectionStart = curpos
        Exit Sub

txttax_Change_Err: 
        msglog(Err.Description & Space(10) & "txttax_Change")
    End Sub

    ''' <summary>
    ''' Up sends Shift+Tab and Down sends Tab, like the other amount boxes.
    ''' </summary>
    Private Sub txttax_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txttax.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo txttax_KeyDown_Err
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SendKeysNew("{tab}")
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
            SendKeysNew("+{tab}")
        End If
        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txttax_KeyDown_Err: 
        msglog(Err.Description & Space(10) & "txttax_KeyDown")

    End Sub

    ''' <summary>
    ''' Applies the same character filter and two-decimal limit as the other amount boxes.
    ''' </summary>
    Private Sub txttax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txttax.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo txttax_KeyPress_Err
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}")
        Else
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or (KeyAscii = 46 And InStr(txttax.Text, ".") = 0)) Then KeyAscii = 0
        End If
        If InStr(1, txttax.Text, ".") > 0 And KeyAscii <> System.Windows.Forms.Keys.Back Then
            If txttax.SelectionStart >= InStr(1, txttax.Text, ".") Then
                If Len(Mid(txttax.Text, InStr(1, txttax.Text, ".") + 1)) > 1 Then
                    KeyAscii = 0
                End If
            End If
        End If
        GoTo DeAdCodeCln_txttax_KeyPress_Exit

txttax_KeyPress_Err: 
        msglog(Err.Description & Space(10) & "txttax_KeyPress")
DeAdCodeCln_txttax_KeyPress_Exit: 

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Removes any minus sign from the total, including one that comes from the currformat value
    ''' written by the amount handlers.
    ''' </summary>
    Private Sub txttotal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttotal.TextChanged
        On Error GoTo txttotal_Change_Err

        If IsInitializing = True Then Exit Sub

        ' This assignment changes Text and so raises TextChanged again; on the second pass there
        ' is no minus sign left, so Replace changes nothing.
        txttotal.Text = Replace(txttotal.Text, "-", "")
        Exit Sub

txttotal_Change_Err: 
        msglog(Err.Description & Space(10) & "txttotal_Change")
    End Sub

    ''' <summary>
    ''' Disables the total box as soon as it receives focus, so it cannot be edited directly; its
    ''' value comes only from the amount handlers.
    ''' </summary>
    Private Sub txttotal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttotal.Enter
        On Error GoTo txttotal_GotFocus_Err
        txttotal.Enabled = False
        Exit Sub

txttotal_GotFocus_Err: 
        msglog(Err.Description & Space(10) & "txttotal_GotFocus")
    End Sub

    Private Sub txttotal_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txttotal.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo txttotal_KeyDown_Err
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SendKeysNew("{tab}")
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
            SendKeysNew("+{tab}")
        End If
        If KeyCode = 0 Then
            ''Filter out API calls keycodes
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub

txttotal_KeyDown_Err: 
        msglog(Err.Description & Space(10) & "txttotal_KeyDown")

    End Sub

    ''' <summary>
    ''' The total box accepts only digits and Backspace, with no decimal point; Enter still moves
    ''' focus forward.
    ''' </summary>
    Private Sub txttotal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txttotal.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo txttotal_KeyPress_Err
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}")
        Else
            If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back) Then KeyAscii = 0
        End If
        GoTo DeAdCodeCln_txttotal_KeyPress_Exit

txttotal_KeyPress_Err: 
        msglog(Err.Description & Space(10) & "txttotal_KeyPress")
DeAdCodeCln_txttotal_KeyPress_Exit: 

        ' As in the other KeyPress handlers, a rejected key is written back as Chr(0) and marked
        ' Handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Re-enables the total box when focus leaves, undoing the Enter handler, so it stays visible
    ''' as an active field.
    ''' </summary>
    Private Sub txttotal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttotal.Leave
        On Error GoTo txttotal_LostFocus_Err
        txttotal.Enabled = True
        Exit Sub

txttotal_LostFocus_Err: 
        msglog(Err.Description & Space(10) & "txttotal_LostFocus")
    End Sub
End Class
