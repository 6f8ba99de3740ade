' Validates clipboard text before it goes into a text box on the main form, and pastes it only if
' every check passes. The text is cleaned (tabs, line breaks, accents) and screened for forbidden
' characters. It is then merged with the box's current text and checked by a rule chosen by which
' box it is: the filing date box, or a txtname index. A failure shows a message through
' showXmltooltip and leaves the box unchanged. Success replaces the text and puts the caret after
' the pasted part; the function never assigns a return value.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	'This function is used for special validations of data on paste (while pasting data from top of form/right click)
	Function TextBoxPaste_HomePage(ByRef frm As Object, ByRef txtinput As System.Windows.Forms.TextBox) As Object
        Dim msgval As String
        Dim lenclipboard As Integer
		Dim present_value, valstring As String
		Dim present_index As Integer
		Dim temp_present_value, date_string As String
		Dim startindex As Integer
		Dim boolpanflg As Boolean
		On Error GoTo ErrHandler
		msgval = ""
		'change_na_individual
		If GST_Software = 1 Then
			If GetTxtIndex(txtinput, "", "") = 17 And UCase(Trim(gettxtboxname(txtinput))) = "TXTNAME" Then
				Exit Function
			ElseIf GetTxtIndex(txtinput, "", "") = 18 And UCase(Trim(gettxtboxname(txtinput))) = "TXTNAME" Then 
				Exit Function
			ElseIf GetTxtIndex(txtinput, "", "") = 23 And UCase(Trim(gettxtboxname(txtinput))) = "TXTNAME" Then 
				Exit Function
			ElseIf GetTxtIndex(txtinput, "", "") = 20 And UCase(Trim(gettxtboxname(txtinput))) = "TXTNAME" Then 
				Exit Function
			End If
		End If
		present_value = My.Computer.Clipboard.GetText(System.Windows.Forms.TextDataFormat.Text)
		present_value = Replace(present_value, vbTab, Space(1))
		' Only txtname(4) keeps line breaks. For example "a" CR LF "b" becomes "a" LF LF "b", then
		' "a" LF "b", then "a" CR LF "b". Any lone CR or LF also ends up as CR LF.
		If txtinput Is frmmain.txtname(4) Then
			present_value = Replace(present_value, vbCr, vbLf)
			present_value = Replace(present_value, vbLf & vbLf, vbLf)
			present_value = Replace(present_value, vbLf, vbCrLf)
			valstring = ":^$?"
		Else
			present_value = Replace(present_value, vbCrLf, Space(1))
			present_value = Replace(present_value, vbCr, Space(1))
			present_value = Replace(present_value, vbLf, Space(1))
			' Square brackets are allowed only in index 0, and only when Allow_squarebracket_check
			' agrees.
			If GetTxtIndex(txtinput, "", "") = 0 And Allow_squarebracket_check() Then
				valstring = ":^$?" & "|"
			Else
				valstring = ":^$?" & "[]|"
			End If
		End If
		' Accents are stripped before the empty check, so lenclipboard below counts the stripped
		' text.
		present_value = removeAccents(present_value, False)
		If present_value = "" Then
			Exit Function
		End If
		Dim charflg As Byte
		Dim strerr As String
		charflg = 0
		' A positive result from achpres counts as a forbidden character found.
		If achpres(present_value, valstring, charflg) > 0 Then
			' Spaces out the forbidden list for the message. Each character becomes three
			' characters, which is why the index moves by 3, so ":^$?" ends as ":  ^  $  ?".
			present_index = 1
			While present_index <= Len(valstring)
				valstring = Replace(valstring, Mid(valstring, present_index, 1), Mid(valstring, present_index, 1) & Space(2), 1, -1, VB.CompareMethod.Text)
				present_index = present_index + 3
			End While
			msgval = "Following characters are not allowed in the text" & vbCrLf & Space(10) & Trim(valstring)
			Call frm.showXmltooltip(msgval, frm.pictooltip, frm.lbltooltip, txtinput)
			Exit Function
		End If
		startindex = txtinput.SelectionStart
		lenclipboard = Len(present_value)
		' Builds the box's text as it would look after the paste, with the pasted text replacing
		' the selection. For example, "ABCDE" with SelectionStart 1, SelectionLength 2 and pasted
		' "xy" gives "AxyDE", and the caret later lands at 1 + 2 = 3.
		present_value = Mid(txtinput.Text, 1, txtinput.SelectionStart) & present_value & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
		' Hides any tooltip left from an earlier failed paste before the new checks run.
		frm.pictooltip.Visible = False
		frm.lbltooltip.visible = False
		' The filing date box has its own path and exits here, so none of the index-based checks
		' below apply to it.
		If txtinput Is frmmain.txtfildate Then
			charflg = 0
			Dim charfl As Byte
			charfl = 0
			date_string = datevalidity(Trim(present_value), charflg, charfl)
			If CommonObj.is_date_fromDLL(date_string) = False Then
				msgval = "YES"
				Call MsgWelrezo("998", "", "", msgval)
			Else
                ' Takes the number before the first "-" in txtname(2), less one. For "2024-25"
                ' that gives 2023, so the date may not fall before 1-Apr-2023.
                temp_present_value = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
				If CDate(date_string) < CDate("1-Apr-" & temp_present_value) Then
					msgval = "YES"
					Call MsgWelrezo("522", "year1", temp_present_value, msgval)
				End If
			End If
			If msgval <> "" Then
				Call frm.showXmltooltip(msgval, frm.pictooltip, frm.lbltooltip, txtinput)
			Else
				Call setflags_forfile_edit(False)
				txtinput.Text = present_value
				txtinput.SelectionStart = startindex + lenclipboard
				txtinput.SelectionLength = 0
			End If
			Exit Function
		ElseIf GetTxtIndex(txtinput, "", "") = 8 Then 
			present_value = Replace(present_value, " ", "")
            msgval = special_lostfocus_validations(frmmain.msfg1, present_value, "G", True, True, "", 0, False)
			If Trim(msgval) = "" Then
				' ay_First_part is compared as a string, which orders four-digit years correctly.
				If ay_First_part >= "2050" And GST_Software = 0 Then
					If frmmain.chkState.CheckState = CheckState.Checked Then
                        msgval = "Please enter 'Zip code' in 'Assessee info.' table of 'ITR Data entry' window."
                    End If
				End If
			End If
		ElseIf GetTxtIndex(txtinput, "", "") = 9 Or GetTxtIndex(txtinput, "", "") = 14 Then 
            msgval = special_lostfocus_validations(frmmain.msfg1, present_value, "I", True, True, "", 0, False)
		ElseIf GetTxtIndex(txtinput, "", "") = 6 Then 
			' Removes spaces, uppercases and regroups the text as 5, 4 and the rest, so
			' "abcde1234f" becomes "ABCDE 1234 F".
			present_value = UCase(Replace(present_value, " ", ""))
			present_value = Mid(present_value, 1, 5) & Space(1) & Mid(present_value, 6, 4) & Space(1) & Mid(present_value, 10)
            msgval = special_lostfocus_validations(frmmain.msfg1, present_value, "E", True, True, "", 1, False)
		ElseIf GetTxtIndex(txtinput, "", "") = 11 Then 
			present_value = UCase(Replace(present_value, " ", ""))
			' Regroups the text as 2, 10 and the rest, so "AB1234567890X" becomes "AB 1234567890
			' X".
			present_value = Mid(present_value, 1, 2) & Space(1) & Mid(present_value, 3, 10) & Space(1) & Mid(present_value, 13)
            ' The formula yields D for "Tax Deductor", C for "Tax Collector", otherwise empty. The
            ' validation type passed on is therefore "TD", "TC" or "TZ".
            strerr = UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Deductor)?D:[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Collector)?C:]]")))
            If Trim(strerr) = "" Then
                strerr = "TZ"
            Else
                strerr = "T" & strerr
            End If
            msgval = special_lostfocus_validations(frmmain.msfg1, present_value, strerr, True, True, "", 1, False)
        ElseIf GetTxtIndex(txtinput, "", "") = 15 Or GetTxtIndex(txtinput, "", "") = KEY_NOTIFY Then 
			present_value = Replace(present_value, " ", "")
            msgval = special_lostfocus_validations(frmmain.msfg1, present_value, "KS", True, True, "", 1, False)
        ElseIf GetTxtIndex(txtinput, "", "") = 22 Or GetTxtIndex(txtinput, "", "") = 21 Then
            If ay_First_part >= "2050" And GST_Software = 0 Then
                If Trim(frmmain.txtname(8).Text) = "" And frmmain.chkState.CheckState = CheckState.Unchecked Then
                    msgval = "Please enter Pin Code. Based on Pin Code, list applicable 'Place / Locality' & 'Post office' will be shown."
                End If
            End If
        End If
        If GetTxtIndex(txtinput, "", "") = 3 Then
            Dim charfl As Byte
            charfl = 0
            charflg = 0
            date_string = datevalidity(Trim(present_value), charfl, charflg)
            If CommonObj.is_date_fromDLL(date_string) = True Then
                ' A two-digit year raises the flag only for individual status. A four-digit year
                ' raises it when the date falls after 31 March of ay_First_part.
                If Val(Mid(date_string, InStrRev(date_string, "-") + 1)) < 100 Then
                    If UCase(Trim(select_status)) = "INDIVIDUAL" Then
                        boolpanflg = True
                    End If
                Else
                    If DateDiff(VB.DateInterval.Day, CDate("31-Mar-" & ay_First_part), CDate(date_string)) > 0 Then
                        boolpanflg = True
                    End If
                End If
            End If
            If CommonObj.is_date_fromDLL(date_string) = True Then
                ' When flagged, and the trailing number of the typed text differs from the parsed
                ' year, the century is forced to 19. For example "05-Jun-2085" becomes
                ' "05-Jun-1985".
                If boolpanflg = True And (Val(Mid(present_value, Len(present_value) - 3)) <> Year(CDate(date_string))) Then
                    date_string = Mid(date_string, 1, Len(date_string) - 4) & "19" & Mid(date_string, Len(date_string) - 1)
                    present_value = date_string
                End If
            End If
            If CommonObj.is_date_fromDLL(date_string) = False Then
                If Trim(present_value) <> "" Then
                    msgval = "YES"
                    Call MsgWelrezo("998", "", "", msgval)
                End If
            Else
                ' Years up to 1900 are rejected for individual status.
                If Val(Mid(date_string, InStrRev(date_string, "-") + 1)) <= 1900 And UCase(Trim(select_status)) = "INDIVIDUAL" Then
                    msgval = "YES"
                    Call MsgWelrezo("545", "", "", msgval)
                Else
                    If Val(Mid(date_string, InStrRev(date_string, "-") + 1)) <= 1000 And UCase(Trim(select_status)) = "INDIVIDUAL" Then
                        msgval = "YES"
                        Call MsgWelrezo("1087", "", "", msgval)
                    Else
                        ' A date on or after today is rejected. Otherwise the normalized
                        ' date_string is what gets pasted.
                        If (DateDiff(VB.DateInterval.Day, CDate(VB6.Format(date_string, "dd-mmm-yyyy")), CDate(VB6.Format(VB.Today, "dd-mmm-yyyy"))) <= 0) And Val(Mid(date_string, InStrRev(date_string, "-") + 1)) > 1900 Then
                            msgval = "YES"
                            Call MsgWelrezo("546", "Caption", frmmain.Label1(5).Text, msgval)
                        Else
                            present_value = date_string
                        End If
                    End If
                End If
            End If
        End If
        ' The message path leaves the box and caret untouched. The other path writes the merged
        ' text and places the caret just after the pasted characters.
        If msgval <> "" Then
            Call frmmain.showXmltooltip(msgval, frm.pictooltip, frm.lbltooltip, txtinput, Nothing, Nothing, Nothing, 0, 0)
        Else
            txtinput.Text = present_value
            txtinput.SelectionStart = startindex + lenclipboard
            txtinput.SelectionLength = 0
        End If
        Exit Function
ErrHandler:
        ' Any runtime error ends up here and is logged with the function name. The text box is not
        ' updated.
        Call msglog(Err.Description & Space(10) & "TextBoxPaste_HomePage", False, True)
    End Function

End Module
