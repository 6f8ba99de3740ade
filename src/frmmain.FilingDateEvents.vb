' Handles the filing-date text box on the main form. Keystrokes are filtered and may complete the
' year automatically. Leaving the box defaults or validates the date, and a right click opens a
' text-box menu. Both the key and leave handlers read a hyphenated year pair from txtname(2): the
' text before the hyphen is the first year and the text after it is the second. After a typed date
' is accepted, Leave calls ChkandCallProcessIndexes with "FILING_DATE" and then
' setChkboxBasedOnDOF.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	Private Sub txtfildate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtfildate.KeyPress
		' KeyAscii is copied back into the event at EventExitSub, and a value of 0 swallows the
		' key.
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim datestring, validstr, datepr As String
		Dim ivr As Integer
		Dim yearFilled As Boolean
		
		On Error GoTo ErrHandler
		
		datestring = ""
		
		' Keys.Cancel has code 3, the Ctrl+C character, so copying skips the read-only and unlock
		' checks.
		If KeyAscii = System.Windows.Forms.Keys.Cancel Then GoTo EventExitSub
		
		' Enter sends a Tab to move focus but still runs the rest of the handler.
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			ModFilter.SendKeysNew("{tab}", False)
		End If
		
		If KeyAscii <> System.Windows.Forms.Keys.Return Then
			If filemodule.ReadOnlyFile <> "" Then
				Call showXmltooltip("Data cannot be edited as the File is in 'Read-Only' mode. Another user has kept the file open for editing." & vbNewLine & " To open the file in edit mode, please request the other user to close the file.", pictooltip, lbltooltip, txtfildate, Nothing, Nothing, Nothing, 0, 0)
				KeyAscii = 0
				GoTo EventExitSub
			End If
			
			
            If UnlockWithMsg(Me, 1, False, False) = False Then
				KeyAscii = 0
				GoTo EventExitSub
			End If
			
		End If
		
		' Code 22 is Ctrl+V, so pasting goes through TextBoxPaste_HomePage instead of the default
		' paste.
		If KeyAscii = 22 Then
			Call TextBoxPaste_HomePage(Me, txtfildate)
			KeyAscii = 0
			GoTo EventExitSub
		End If
		
		' From here on, a failed conversion such as CDate on an unknown month name jumps to
		' InvalidDate instead of ErrHandler.
		On Error GoTo InvalidDate
		
		txtfildate.Text = LTrim(txtfildate.Text)
		
		
		yearFilled = False
		yearFilled = checkMonth_TofillYear(KeyAscii, Me, txtfildate, ivr, datestring, Nothing, True)
		If yearFilled Then
			
			datepr = Mid(txtname(2).Text, InStr(1, txtname(2).Text, "-") + 1, Len(txtname(2).Text))
			' Builds "24-<month>-2004" from the text after position ivr, leaving off the last
			' character, to get a month number. For example, "5-Jun" plus "-" with ivr 2 yields
			' "Jun" and month 6.
			ivr = Month(CDate(VB6.Format(CDate("24-" & Mid(txtfildate.Text & Chr(KeyAscii) & datestring, ivr + 1, Len(txtfildate.Text & Chr(KeyAscii) & datestring) - (ivr + 1)) & "-2004"), "dd-mmm-yyyy")))
			
			' datepr is the second year. April to December get the year before it, and January to
			' March keep it, so with range X-Y, Jun gives Y-1.
			If ivr > 3 Then
				validstr = Val(datepr) - 1
			Else
				validstr = datepr
			End If
			
			' The suggested year is moved forward so the completed date never falls before today.
			If validstr < Year(Today) Then
				validstr = Year(Today)
			End If
			
			If ivr < Month(Today) And validstr = Year(Today) Then
				validstr = validstr + 1
			End If
			
			' The day is the number before the first separator that achpres finds.
			If ivr = Month(Today) And validstr = Year(Today) And Val(Mid(txtfildate.Text, 1, achpres(txtfildate.Text, "./- ", 0) - 1)) < DateAndTime.Day(Today) Then
				validstr = validstr + 1
			End If
			
			txtfildate.Text = txtfildate.Text & Chr(KeyAscii) & datestring & validstr
			
			' The last 4 + Len(datestring) characters are the suffix and the four-digit year.
			' Resetting the length to 0 leaves the caret just after the typed key.
			txtfildate.SelectionStart = Len(txtfildate.Text) - (4 + Len(datestring))
			txtfildate.SelectionLength = 4 + Len(datestring)
			
			txtfildate.Focus()
			txtfildate.SelectionLength = 0
			
			KeyAscii = 0
			
		End If
		
		GoTo EventExitSub
		
InvalidDate: 
		MsgWelrezo("102", "", "", "")
		
		KeyAscii = 0
		
		txtfildate.SelectionStart = 0
		txtfildate.SelectionLength = Len(txtfildate.Text)
		GoTo EventExitSub
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "txtfildate_KeyPress", False, True)
		
EventExitSub: 
        ' Handled is set only when the key was swallowed, so the key is not inserted.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	Private Sub txtFilDate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfildate.Leave
		Dim yr, datestring As String
		
		Dim validdate As String
		
		On Error GoTo ErrHandler
		
		pictooltip.Visible = False
		lbltooltip.Visible = False
		
		' When dontgolostfocus is set, the handler skips all defaulting and validation.
		If dontgolostfocus Then
			Exit Sub
		End If
		
		' An empty box defaults to 1-Apr of the first year while today is still before that date,
		' and to today otherwise.
		If Trim(txtfildate.Text) = "" Then
			yr = Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-") - 1)
			If Today < CDate("1-Apr-" & yr) Then
				txtfildate.Text = VB6.Format("1-Apr-" & yr, "dd-mmm-yyyy")
			Else
				txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
			End If
			
			Call ChkandCallProcessIndexes("FILING_DATE", True, "", False)
			Exit Sub
		End If
		
		
		datestring = Trim(txtfildate.Text)
		
		validdate = datevalidity(datestring, 0, 0)
        If CommonObj.is_date_fromDLL(validdate) = False Then
            MsgWelrezo("998", "", "", "")
            txtfildate.Focus()
            txtfildate.SelectionStart = 0
            txtfildate.SelectionLength = Len(txtfildate.Text)
            Exit Sub
        Else
            ' The earliest accepted date is 1-Apr of the year before the first year. A range
            ' starting at Y rejects any date before 1-Apr of Y-1 with message 522.
            yr = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-") - 1)) - 1

            If CDate(validdate) < CDate("1-Apr-" & yr) Then
                MsgWelrezo("522", "year1", yr, "")
                txtfildate.Focus()
                txtfildate.SelectionStart = 0
                txtfildate.SelectionLength = Len(txtfildate.Text)
                Exit Sub
            Else

                txtfildate.Text = validdate
                Call ChkandCallProcessIndexes("FILING_DATE", True, "", False)
            End If
        End If


		
		Call setChkboxBasedOnDOF()
		
		Exit Sub
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "txtfildate_LostFocus_EH", False, True)
		
	End Sub
	
	Sub setChkboxBasedOnDOF()
		Dim fillingyear As String
		
		On Error GoTo ErrHandler
		
		' The checkbox is cleared whenever the date differs from today, unless the date is 1-Apr
		' of the first year and the checkbox is disabled.
		If VB6.Format(txtfildate.Text, "dd-mmm-yyyy") <> VB6.Format(Today, "dd-mmm-yyyy") Then
			fillingyear = Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-") - 1)
			If txtfildate.Text = VB6.Format("1-Apr-" & fillingyear, "dd-mmm-yyyy") And chkfillingdate.Enabled = False Then
			Else
                chkfillingdate.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
		End If
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "setChkboxBasedOnDOF", False, True)
		
	End Sub
	Private Sub txtFilDate_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtfildate.MouseDown
        ' MouseButtons.Right is &H200000, so dividing by &H100000 gives 2.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo EH
        If Button = 2 Then
            Call ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtfildate, 0, 0, False, True, False)
        End If

        Exit Sub
EH:
        Call msglog(Err.Description & Space(10) & "txtfildate_MouseDown", False, True)
    End Sub

    Private Sub txtinput_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtinput.PreviewKeyDown
        Try
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "txtinput_PreviewKeyDown", False, True)
        End Try
    End Sub
	
End Class
