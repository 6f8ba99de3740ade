' Filters each key typed into the floating grid editor textbox by the cell's type code, which is
' obtained from checkfordatavalidity using columns 11 and 15 of the selected row. Setting the
' ByRef KeyAscii to 0 cancels the key, and many branches do that. Date cells get the year filled
' in once the month is typed, and Enter commits the cell and moves to the next or previous cell.
' Amount cells get limits on length, sign, decimals and maximum value. The method reads and sets
' shared state: rowsel, colsel, changeflag, traverseflag and the data-entered flags.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction

    ''' <summary>
    ''' KeyAscii is ByRef, so the caller sees the filtered key, and 0 means the key is dropped. frm
    ''' is late bound because its pictooltip, lbltooltip, lstsalaryitems and txtdummy members are
    ''' reached by name. The row and column being edited come from the globals rowsel and colsel,
    ''' not from parameters.
    ''' </summary>
    Public Sub textbox_KeyPress_event(ByRef KeyAscii As Integer, ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox)
        ' Any error not caught by the local date handlers reaches L15, where it is logged and the
        ' method returns. The key is left as it was at the moment of the error.
        On Error GoTo L15
        Dim SetlistInShowoutputProc As Byte
        Dim fllink As Boolean
        Dim chkdate1 As Boolean
        Dim chkmontoyear As Integer
        Dim listext As Boolean ' To set flag for list extension
        Dim Str1 As String
        Dim Str2 As String = ""
        ' KeyAscii 10 is a line feed (Ctrl+Enter). In GST mode it is dropped on the frmfbt form
        ' only, so it never reaches the Enter handling further down.
        If KeyAscii = 10 Then
            If GST_Software = 1 Then
                If frm.Name = "frmfbt" Then
                    KeyAscii = 0
                End If
            End If
        End If
        Dim ronum, str10 As String
        Dim cha As Integer
        Dim placeDot As Integer
        Dim special_pr_valid As String
        Dim tooltip As String
        Dim errormsg As String
        Dim Year As String
        Dim GSTcol As Integer
        Dim currow As Integer
        Dim rowOptions As String
        Dim returncolumns, reftocol_sw As Integer
        Dim str3 As String
        Dim k As Boolean
        Dim txtvisible As Boolean
        Dim msg As String
        Dim allowentry As Boolean
        ' The same message is shown from the N/B, J and M branches whenever a dot is refused.
        Dim s As String = "You have pressed dot (.)." & vbCrLf & "The same is ignored as decimals not allowed."
        ' The tooltip is hidden on every keystroke, so a message shown for an earlier key does not
        ' linger once the user types again.
        frm.pictooltip.Visible = False
        frm.lbltooltip.visible = False
        Call lstsalaryitems_position(0, frm.lbltooltip)
        ' If the copy/paste helper handles the key, nothing else here runs.
        If KeyPress_Copypaste(KeyAscii, frm, msfg1, txtinput, True, -1, -1) Then Exit Sub
        ' The pre-checks below only run for the letters C, T and L (either case), digits,
        ' Backspace, dot, minus, or any key except Enter and Escape while column 1 is selected.
        ' Other keys skip straight to the Escape and Enter handling.
        If KeyAscii = Keys.C Or KeyAscii = Keys.T Or KeyAscii = Keys.L Or (KeyAscii = Asc("c") Or KeyAscii = Asc("t") Or KeyAscii = Asc("l")) Or (KeyAscii > 47 And KeyAscii < 58) Or KeyAscii = Keys.Back Or KeyAscii = 46 Or KeyAscii = 45 Or (colsel = 1 And KeyAscii <> Keys.Enter And KeyAscii <> Keys.Escape) Then

            ' On FRMFORMS, a row flagged by TBimportedVal is asked about before it is edited,
            ' unless column 27 carries the marker text. Answering No drops the key.
            If UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
                If KeyAscii <> Keys.Enter And KeyAscii <> Keys.Escape Then
                    If TBimportedVal(msfg1, frm) = True Then
                        If InStr(1, msfg1.TextMatrix(rowsel, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                            msg = "678"
                            If MsgWelrezo(msg, "msgStr", "", "") = vbNo Then
                                KeyAscii = 0
                                Exit Sub
                            End If

                        End If
                    End If
                End If
            End If

            ' When UnlockWithMsg returns False the cell is treated as not editable and the key is
            ' discarded.
            If UnlockWithMsg(msfg1.FindForm, 0, True, False) = False Then
                KeyAscii = 0
                Exit Sub
            End If
            ' ronum is the cell's type code. Its first one or two letters pick the branch in every
            ' later block. CheckAndChangeLockedCellToEdit gets it before the filters run.
            ronum = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
            'for This RONUM dAta is validity
            CheckAndChangeLockedCellToEdit(msfg1, ronum, rowsel, colsel)
            frm.pictooltip.Visible = False
            frm.lbltooltip.visible = False
            Call lstsalaryitems_position(0, frm.lbltooltip)
            special_pr_valid = get_maxlimit(msfg1, ronum)
            ' N and B cells with a non-empty maximum from get_maxlimit are checked against that
            ' maximum. Lowercase c, t and l are uppercased first so that later tests against the
            ' Keys constants match.
            If (Mid(Trim(ronum), 1, 1) = "N" Or Mid(Trim(ronum), 1, 1) = "B") And (Trim(special_pr_valid) <> "") Then

                If KeyAscii = Asc("c") Or KeyAscii = Asc("t") Or KeyAscii = Asc("l") Then KeyAscii = Asc(UCase(Chr(KeyAscii)))

                If (KeyAscii > 47 And KeyAscii < 58) Or (KeyAscii = Keys.C Or KeyAscii = Keys.T Or KeyAscii = Keys.L) Then
                    ' Builds the text as it would be after this key: the part before the caret,
                    ' then the new character, then the part after the current selection, so a
                    ' selection is treated as replaced. This is written into txtdummy so the real
                    ' textbox stays unchanged if the key is refused.
                    frm.txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                    frmmain.evalrs(CType(frm.txtdummy, TextBox))
                    ' Only the part of the limit before the first "&" is the number. For example,
                    ' a limit of "500&x" is compared as 500.
                    If InStr(1, special_pr_valid, "&", CompareMethod.Binary) > 0 Then
                        special_pr_valid = Mid(special_pr_valid, 1, InStr(1, special_pr_valid, "&", CompareMethod.Binary) - 1)
                    End If
                    If Val(Trim(frm.txtdummy.Text)) > Val(special_pr_valid) Then
                        tooltip = "Value should be lesser than or equal to " & special_pr_valid & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                        ' When ay_First_part is 2018 or later, a message from
                        ' ReturnToolTipText_Spacescolumn replaces the generic text, provided it is
                        ' not blank.
                        If ay_First_part >= 2018 Then
                            errormsg = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
                            If Trim(errormsg) <> "" Then tooltip = errormsg
                        End If
                        showtooltip(msfg1, tooltip, frm.pictooltip, frm.lbltooltip, False)
                        KeyAscii = 0
                    End If
                End If
            End If

            ' For KS, KC and KA cells, Str1 is the text with any selected part removed. The checks
            ' below therefore look at what remains after the key replaces the selection.
            If Mid(Trim(ronum), 1, 1) = "K" And KeyAscii <> Keys.Back Then
                If Mid(Trim(ronum), 1, 2) = "KS" Or Mid(Trim(ronum), 1, 2) = "KC" Or Mid(Trim(ronum), 1, 2) = "KA" Then
                    If txtinput.SelectionLength > 0 Then
                        Str1 = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
                    Else
                        Str1 = txtinput.Text
                    End If
                    ' cha is the number of decimal places allowed: 4 for KA, 2 for KS and KC.
                    If Mid(Trim(ronum), 1, 2) = "KA" Then
                        cha = 4
                    Else
                        cha = 2
                    End If
                    placeDot = InStr(1, Str1, ".")
                    ' A dot is accepted only if there is no dot yet and at most cha characters
                    ' follow the caret. For example, with KS, Str1 "12345" and the caret at 2, Mid
                    ' gives "345", which is 3 characters, more than 2, so the dot is dropped. With
                    ' the caret at 3, "45" passes.
                    If KeyAscii = 46 Then
                        If placeDot = 0 Then
                            If Len(Trim(Mid(Str1, txtinput.SelectionStart + 1))) > cha Then
                                KeyAscii = 0
                            End If
                        Else
                            KeyAscii = 0
                        End If
                    Else
                        ' With no dot present, the integer part is capped. Once 13 characters are
                        ' present a further key is dropped. For KC, the cap rises to 14 when a
                        ' minus is present, and a minus is only accepted at position 0.
                        If placeDot = 0 Then
                            If Mid(Trim(ronum), 1, 2) = "KC" Then
                                If KeyAscii = 45 Then
                                    If txtinput.SelectionStart > 0 Then
                                        KeyAscii = 0
                                    End If
                                Else
                                    If Len(Trim(Str1)) > 12 And txtinput.SelectionLength < 1 And InStr(1, Str1, "-") = 0 Then
                                        KeyAscii = 0
                                    Else
                                        If Len(Trim(Str1)) > 13 And txtinput.SelectionLength < 1 And InStr(1, Str1, "-") > 0 Then
                                            KeyAscii = 0
                                        End If
                                    End If
                                End If
                            Else
                                If Len(Trim(Str1)) > 12 Then KeyAscii = 0
                            End If
                        Else
                            ' Typing after the dot: Mid(Str1, placeDot) includes the dot itself.
                            ' So ".34" (length 3) already exceeds cha = 2 and a third decimal is
                            ' refused.
                            If txtinput.SelectionStart >= placeDot Then
                                If Len(Trim(Mid(Str1, placeDot))) > cha Then
                                    KeyAscii = 0
                                End If
                            Else
                                ' Typing before the dot applies the same 13/14-character cap as
                                ' above, but only to the part before the dot.
                                If Mid(Trim(ronum), 1, 2) = "KC" Then
                                    If KeyAscii = 45 Then
                                        If txtinput.SelectionStart > 0 Then
                                            KeyAscii = 0
                                        End If
                                    Else
                                        If Len(Trim(Mid(Str1, 1, placeDot - 1))) > 12 And txtinput.SelectionLength < 1 And InStr(1, Str1, "-") = 0 Then
                                            KeyAscii = 0
                                        Else
                                            If Len(Trim(Mid(Str1, 1, placeDot - 1))) > 13 And txtinput.SelectionLength < 1 And InStr(1, Str1, "-") > 0 Then
                                                KeyAscii = 0
                                            End If
                                        End If
                                    End If
                                Else
                                    If Len(Trim(Mid(Str1, 1, placeDot - 1))) > 12 Then KeyAscii = 0
                                End If
                            End If

                        End If
                    End If
                    ' A final whitelist for KS, KC and KA. Only Backspace, digits, a dot, or a
                    ' minus at the start when none exists yet survive.
                    If Not (KeyAscii = Keys.Back Or (KeyAscii >= Keys.D0 And KeyAscii <= Keys.D9) Or (InStr(1, txtinput.Text, "-") <= 0 And KeyAscii = 45 And txtinput.SelectionStart = 0) Or KeyAscii = 46) Then
                        KeyAscii = 0
                    End If
                Else
                    ' Other K codes except KT get the same maximum-value check as N and B, without
                    ' the uppercasing or evalrs step.
                    If Mid(Trim(ronum), 1, 2) <> "KT" Then
                        special_pr_valid = get_maxlimit(msfg1, ronum)
                        If Trim(special_pr_valid) <> "" Then
                            If KeyAscii > 47 And KeyAscii < 58 Then
                                frm.txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                                If InStr(1, special_pr_valid, "&", CompareMethod.Binary) > 0 Then
                                    special_pr_valid = Mid(special_pr_valid, 1, InStr(1, special_pr_valid, "&", CompareMethod.Binary) - 1)
                                End If
                                If Val(Trim(frm.txtdummy.Text)) > Val(Trim(special_pr_valid)) Then
                                    tooltip = "Value should be lesser than or equal to " & Trim(special_pr_valid) & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                                    If ay_First_part >= 2018 Then
                                        errormsg = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
                                        If Trim(errormsg) <> "" Then tooltip = errormsg
                                    End If
                                    showtooltip(msfg1, tooltip, frm.pictooltip, frm.lbltooltip, False)
                                    KeyAscii = 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' On FRMFORMS and FRMFBT outside a child window, textitemchange_forsubwindow sees the
            ' key first. If it sets the key to 0, processing stops.
            If (UCase(msfg1.FindForm.Name) = "FRMFORMS" Or UCase(msfg1.FindForm.Name) = "FRMFBT") And inchildwindow = False Then
                Call textitemchange_forsubwindow(KeyAscii, msfg1, txtinput)
                If KeyAscii = 0 Then Exit Sub
            End If
            ' This block applies to list-type cells: column 1 when row option column 19 has no
            ' "F", or column 3 when it does. It is skipped when ay_First_part is 2016 or later and
            ' the column has a "P" control.
            If ay_First_part < 2016 Or Not ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                If (UCase(Trim(DefaultListCheck(msfg1, rowsel, 1, 0))) = "LIST" And colsel = 1 And (InStr(1, msfg1.TextMatrix(rowsel, 19), "F")) = 0) Or (UCase(Trim(DefaultListCheck(msfg1, rowsel, 3, 0))) = "LIST" And colsel = 3 And (InStr(1, msfg1.TextMatrix(rowsel, 19), "F")) > 0) Then
                    ' A key typed after the first double space is left to normal handling. For
                    ' example, in "A  B" the double space is at 2, so a caret at 3 or later exits
                    ' here, except Backspace at 3, which would delete into the separator. With no
                    ' double space, any caret past the first character exits.
                    If InStr(1, LTrim(txtinput.Text), "  ") <= Len(LTrim(txtinput.Text)) - 1 And txtinput.SelectionStart >= InStr(1, LTrim(txtinput.Text), "  ") + 1 Then
                        If Not (txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1 And KeyAscii = Keys.Back) Then
                            If UCase(msfg1.FindForm.Name) = "FRMFBT" Then Call txtbox_width_set(msfg1, ronum, KeyAscii, frm)
                            Exit Sub
                        End If
                    End If
                    ' Cell text containing ":" also leaves the key to normal handling, except
                    ' Backspace at the very start.
                    If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") > 0 Then
                        If Not (txtinput.SelectionStart = 0 And KeyAscii = Keys.Back) Then
                            If UCase(msfg1.FindForm.Name) = "FRMFBT" Then Call txtbox_width_set(msfg1, ronum, KeyAscii, frm)
                            Exit Sub
                        End If
                    End If
                    ' Otherwise the user is asked (message 695). Answering No keeps the list text:
                    ' a double-space separator is added if missing and the editor is hidden.
                    ' Answering Yes removes the list and reopens the editor on the same cell.
                    msg = "695"
                    If MsgWelrezo(msg, "", "", "") = vbNo Then
                        KeyAscii = 0
                        If InStr(1, LTrim(txtinput.Text), "  ") = 0 Then
                            txtinput.Text = txtinput.Text & "  "
                            txtinput.SelectionStart = Len(LTrim(txtinput.Text)) + 2
                        End If
                        txtinput.SelectionStart = Len(LTrim(txtinput.Text))
                        txtinput.Visible = False
                        Exit Sub
                    End If
                    removelist(msfg1, txtinput)
                    placetxtinput(msfg1, txtinput, rowsel, colsel)
                    Exit Sub
                End If
            End If
        End If

        ' Escape hides the editor and returns focus to the grid, but only when neither the item
        ' list nor the tooltip is showing.
        If KeyAscii = Keys.Escape Then
            If frm.lstsalaryitems.Visible = False And frm.lbltooltip.Visible = False Then
                txtinput.Visible = False
                msfg1.Focus()
            End If

        End If
        ' The characters ":", "^", "$" and "?" are never accepted into any cell.
        If InStr(1, ":^$?", Chr(KeyAscii), CompareMethod.Text) > 0 Then KeyAscii = 0

        ' A selected row past the grid's row count ends processing here. This comes before the
        ' TextMatrix reads below.
        If rowsel > msfg1.Rows Then Exit Sub
        ' ronum is read again because the earlier read only happened for keys that passed the gate
        ' at the top.
        ronum = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        CheckAndChangeLockedCellToEdit(msfg1, ronum, rowsel, colsel)
        ' From here, errors in the date handling go to L3 unless a branch switches to its own
        ' label.
        On Error GoTo L3
        'To place date in date colums.mean to default
        If Mid(Trim(ronum), 1, 1) = "D" Then
            ' Leading spaces are removed so that the positions returned by the month helpers match
            ' the text.
            txtinput.Text = LTrim(txtinput.Text)
            Dim placedate As Boolean
            placedate = False
            ' GST DG cells try checkDate_TofillMonth first. The year-filling path runs only when
            ' that helper leaves chkdate1 False. checkMonth_TofillYear sets chkmontoyear (where
            ' the month starts) and Str2 (the text after the month).
            If GST_Software = 1 And Mid(Trim(ronum), 1, 2) = "DG" Then
                checkDate_TofillMonth(KeyAscii, txtinput, chkdate1)
            End If
            If chkdate1 = False Then placedate = checkMonth_TofillYear(KeyAscii, frm, txtinput, chkmontoyear, Str2, msfg1, False)
            If placedate Then
                ' Year is the text before the first "-" in header cell (0,3) of the main grid.
                Year = Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)
                ' Turns the typed month into a month number by parsing a fixed day and year around
                ' it. For example, with text "15-Ma", key "r", Str2 "-" and chkmontoyear 3, the
                ' combined text is "15-Mar-". Mid from position 4 for 3 characters gives "Mar",
                ' and parsing "24-Mar-2004" gives month 3.
                chkmontoyear = Month(VB6.Format(CDate("24-" & Mid(txtinput.Text & Chr(KeyAscii) & Str2, chkmontoyear + 1, Len(txtinput.Text & Chr(KeyAscii) & Str2) - (chkmontoyear + 1)) & "-2004"), "dd-mmm-yyyy"))

                Dim newyear As String
                ' DS and DE choose the year from today's year. If it equals Year, months 1–3 get
                ' Year+1 and later months get Year. If today's year is later, a month more than
                ' one past the current month gets today's year minus 1, and otherwise today's
                ' year. In any other case Year is used.
                If Mid(Trim(ronum), 1, 2) = "DS" Or Mid(Trim(ronum), 1, 2) = "DE" Then
                    ' L0 is reached both on error and by plain fall-through. Err.Number tells the
                    ' two cases apart.
                    On Error GoTo L0
                    Dim newdateforyear As String
                    newdateforyear = VB6.Format(Today, "dd-mmm-yyyy")
                    newdateforyear = Mid(newdateforyear, InStrRev(newdateforyear, "-") + 1)
                    If Val(newdateforyear) = Val(Year) Then
                        If chkmontoyear < 4 Then
                            newyear = Val(Year) + 1
                        Else
                            newyear = Year

                        End If
                    Else
                        If Val(newdateforyear) > Val(Year) Then
                            If chkmontoyear > Val(Month(Today)) + 1 Then
                                newyear = Val(newdateforyear) - 1
                            Else
                                newyear = newdateforyear
                            End If
                        Else
                            newyear = Year
                        End If
                    End If

                    ' The key and Str2 are appended directly, with the year after them. The key is
                    ' then set to 0 so the textbox does not insert the character a second time.
                    txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & newyear
L0:
                    ' Any failure while working out the year shows "Invalid Date." and selects the
                    ' whole text for retyping. changeflag is still set.
                    If Err.Number <> 0 Then
                        showtooltip(msfg1, "Invalid Date.", frm.pictooltip, frm.lbltooltip, False)
                        Err.Clear()
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        changeflag = True
                        Exit Sub
                    End If
                    On Error GoTo L15
                    ' The filled-in separator and four-digit year are left selected, so typing
                    ' replaces them if the guess is wrong.
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(ronum), 1, 2) = "DG" Or Mid(Trim(ronum), 1, 2) = "DH" Then
                    On Error GoTo L1
                    If chkmontoyear < 4 Then
                        newyear = Val(Year) + 1
                    Else
                        newyear = Year
                    End If
                    txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & newyear
L1:
                    If Err.Number <> 0 Then
                        showtooltip(msfg1, "Invalid Date.", frm.pictooltip, frm.lbltooltip, False)
                        Err.Clear()
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        changeflag = True
                        Exit Sub
                    End If
                    On Error GoTo L15
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                    KeyAscii = 0
                    'requirement dt: 22.02.08
                ElseIf Mid(Trim(ronum), 1, 2) = "DQ" Then
                    On Error GoTo L2
                    ' DQ takes its base year from the first four characters of header cell (0,22)
                    ' instead of cell (0,3).
                    Year = Mid(Trim(frmmain.msfg1.TextMatrix(0, 22)), 1, 4)

                    If chkmontoyear < 4 Then
                        newyear = Val(Year) + 1
                    Else
                        newyear = Year
                    End If
                    txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & newyear

L2:
                    If Err.Number <> 0 Then
                        showtooltip(msfg1, "Invalid Date.", frm.pictooltip, frm.lbltooltip, False)
                        Err.Clear()
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        changeflag = True
                        Exit Sub
                    End If
                    On Error GoTo L15
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(ronum), 1, 2) = "DU" Then
                    If chkmontoyear < 4 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                ElseIf Mid(Trim(ronum), 1, 2) = "DV" Then
                    If chkmontoyear < 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                ElseIf Mid(Trim(ronum), 1, 2) = "DX" Then
                    If chkmontoyear = 4 Or chkmontoyear = 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                        txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                        txtinput.SelectionLength = 4 + Len(Str2)
                        txtinput.Focus()
                        KeyAscii = 0
                    Else
                        tooltip = "Date should present in between 01.04." & (Year - 1) & " And 31.05." & Year
                        errormsg = GetMsg_SpacesCol(msfg1, False, "", "")
                        If Trim(errormsg) <> "" Then tooltip = errormsg
                        showtooltip(msfg1, tooltip, frm.pictooltip, frm.lbltooltip, False)
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(ronum), 1, 2) = "DY" Then
                    If chkmontoyear > 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) + 1
                    End If
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(ronum), 1, 2) = "DC" Then
                    If chkmontoyear < 4 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & Str2 & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(Str2))
                    txtinput.SelectionLength = 4 + Len(Str2)
                    txtinput.Focus()
                End If
            End If
        End If
' L3 catches errors from the date block, for example when CDate cannot parse the month text. It
' shows message 696, selects the text and returns.
L3:
        If Err.Number <> 0 Then
            msg = "696"
            MsgWelrezo(msg, "", "", "")
            txtinput.SelectionStart = 0
            txtinput.SelectionLength = Len(txtinput.Text)
            txtinput.Focus()
            Exit Sub
        End If
        On Error GoTo L15
        '***********************
        If KeyAscii = Keys.Enter Then
            k = True
            frm.pictooltip.Visible = False
            frm.lbltooltip.visible = False
            Call lstsalaryitems_position(0, frm.lbltooltip)
            If frm.lstsalaryitems.Visible = True Then
                ' placetxtflag is True only while the list text is copied into the textbox.
                placetxtflag = True
                txtinput.Text = Trim(frm.lstsalaryitems.Text)
                placetxtflag = False
                ' SetlistInShowoutputProc is 1 only for a non-blank choice in a cell with no
                ' picture, and it is passed on to subformname.
                If Trim(txtinput.Text) <> "" And msfg1.CellPicture = "" Then
                    SetlistInShowoutputProc = 1
                End If
                currow = rowsel
                txtvisible = False
                ' Visibility is captured before subformname runs. This decides whether
                ' txtinput_leaveEvents must be called afterwards.
                txtvisible = txtinput.Visible
                Call subformname(msfg1, rssalaryitems(7), Trim(txtinput.Text), txtinput, frm.lstsalaryitems, False, SetlistInShowoutputProc, rssublist, False, Nothing, False, -1, k)
                Call Inpvaldn_basedonFormula(msfg1, currow, True, False, False, -1, "")
                ' The entry is marked in the flag for the grid being edited: the main grid, or the
                ' child grid when inchildwindow is set.
                If Not inchildwindow Then
                    dataentered = True
                Else
                    dataenteredinchildgrid = True
                End If
                KeyAscii = 0
                If txtvisible Then
                    Call txtinput_leaveEvents(UCase(frm.Name), txtinput, False, False)
                End If
                Exit Sub
            Else
                CheckValidation_Subwindow(msfg1)
                frm.lstsalaryitems.Visible = False
                ronum = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                'for This RONUM dAta is validity
                CheckAndChangeLockedCellToEdit(msfg1, ronum, rowsel, colsel)
                ' For these date types, a short entry of 3–5 characters with 1–2 characters after
                ' a separator re-runs this method, with the separator character as the key. The
                ' month-to-year filling above then completes the date before Enter is handled.
                If Mid(Trim(ronum), 1, 2) = "DU" Or Mid(Trim(ronum), 1, 2) = "DC" Or Mid(Trim(ronum), 1, 2) = "DS" Or Mid(Trim(ronum), 1, 2) = "DX" Or Mid(Trim(ronum), 1, 2) = "DY" Or Mid(Trim(ronum), 1, 2) = "DV" Or Mid(Trim(ronum), 1, 2) = "DQ" Then
                    If Len(txtinput.Text) > 2 And Len(txtinput.Text) < 6 Then
                        If Len(txtinput.Text) - achpres(txtinput.Text, "/-. ", 0) > 0 And Len(txtinput.Text) - achpres(txtinput.Text, "/-. ", 0) < 3 And check_condition_cdbl(13, Mid(txtinput.Text, Len(txtinput.Text) - 1, 2), "GREATERTHAN") Then
                            textbox_KeyPress_event(Asc(Mid(txtinput.Text, achpres(txtinput.Text, "/-. ", 0), 1)), frm, msfg1, txtinput)
                            KeyAscii = 0
                            Exit Sub
                        End If
                    End If
                ElseIf Mid(Trim(ronum), 1, 2) = "DA" Then

                    ' A DA cell holding a date that datevalidity reports on is kept open when
                    ' DA_validtaion returns a message. The key is dropped and focus stays on the
                    ' editor.
                    If datevalidity(txtinput.Text, 0, 0) <> "" Then
                        If DA_validtaion(msfg1, txtinput.Text) <> "" Then
                            KeyAscii = 0
                            txtinput.Focus()
                            txtinput.SelectionLength = 0
                            Exit Sub
                        End If
                    End If
                End If

                ' Amount-type cells (M, N, J, B) are evaluated by evalrs before the editor moves
                ' on.
                If Mid(Trim(ronum), 1, 1) = "M" OrElse Mid(Trim(ronum), 1, 1) = "N" OrElse Mid(Trim(ronum), 1, 1) = "J" OrElse Mid(Trim(ronum), 1, 1) = "B" Then
                    frmmain.evalrs(txtinput)
                End If
                ' checkforaddrow runs only when the move was not triggered by traversal.
                ' removeblankrow then tidies the grid.
                If traverseflag = False Then
                    checkforaddrow(msfg1, 0)
                End If
                Call removeblankrow(msfg1, False, False, 0, False)
                frm.pictooltip.Visible = False
                frm.lbltooltip.visible = False
                Call lstsalaryitems_position(0, frm.lbltooltip)
                ' dontgolostfocus is set before moving so the focus change caused by nextinputbox
                ' or previousinputbox can be told apart from the user leaving.
                dontgolostfocus = True
                ' When movehere is 1, Enter moves to the previous cell instead of the next.
                If frm.movehere <> 1 Then ' txtinput leave first
                    nextinputbox(msfg1, txtinput, rowsel, colsel, False, False, False)
                Else
                    previousinputbox(msfg1, txtinput, rowsel, colsel)
                End If
                KeyAscii = 0
                Exit Sub
            End If
        End If
        '***********************
        frm.pictooltip.Font = VB6.FontChangeName(frm.pictooltip.Font, txtinput.Font.Name)
        frm.pictooltip.Font = VB6.FontChangeSize(frm.pictooltip.Font, txtinput.Font.SizeInPoints)
        frm.pictooltip.Font = VB6.FontChangeBold(frm.pictooltip.Font, txtinput.Font.Bold)
        frm.pictooltip.Font = VB6.FontChangeItalic(frm.pictooltip.Font, txtinput.Font.Italic)
        If Mid(Trim(ronum), 1, 1) <> "M" And Mid(Trim(ronum), 1, 1) <> "N" And Mid(Trim(ronum), 1, 1) <> "K" And Mid(Trim(ronum), 1, 1) <> "B" Then
            ' Non-amount cells whose text is near the editor's width (within 200 twips) either
            ' grow the editor or limit input. This only applies when no text is selected.
            If txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True) > VB6.PixelsToTwipsX(txtinput.Width) - 200 And txtinput.SelectionLength = 0 Then
                If (Trim(msfg1.TextMatrix(rowsel, 17)) = "" Or Trim(msfg1.TextMatrix(rowsel, 17)) = "-" Or colsel <> 1) And Not (Mid(Trim(ronum), 1, 1) = "D") Then
                    If KeyAscii = Keys.Back Then
                        ' Outside frmfbt (and outside frmforms when not in GST mode), Backspace
                        ' shrinks the editor to the text width. On those two forms the width is
                        ' capped at the form width minus 600 twips.
                        If ((frm.Name <> "frmforms" And frm.Name <> "frmfbt" And GST_Software = 0) Or (frm.Name <> "frmfbt" And GST_Software = 1)) Then
                            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True))
                        Else
                            If txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True) >= VB6.PixelsToTwipsX(frm.Width - txtinput.Left) - 600 Then
                                txtinput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frm.Width - txtinput.Left) - 600)
                            Else
                                txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True))
                            End If
                        End If
                    Else
                        ' Other keys widen the editor by the width of the typed character until it
                        ' would reach the form's right edge less 600 twips. At that point the key
                        ' is dropped, except on frmfbt and, when not in GST mode, frmforms.
                        If txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True) >= VB6.PixelsToTwipsX(frm.Width - txtinput.Left) - 600 Then
                            If ((frm.Name <> "frmforms" And frm.Name <> "frmfbt" And GST_Software = 0) Or (frm.Name <> "frmfbt" And GST_Software = 1)) Then KeyAscii = 0
                        Else
                            txtinput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtinput.Width) + txtsettings(Chr(KeyAscii), frm.pictooltip, False, True))
                        End If
                    End If
                Else
                    ' For rows whose column 17 holds a value in column 1, a wide editor takes no
                    ' more characters. Date cells are the exception and get an 11-character
                    ' MaxLength instead.
                    If KeyAscii <> Keys.Back Then
                        If Mid(Trim(ronum), 1, 1) <> "D" Then
                            KeyAscii = 0
                        Else
                            txtinput.MaxLength = 11
                        End If
                    End If
                End If
            End If
        End If

        ' When ay_First_part is 2018 or later, first_inputcol_blank decides whether the row's
        ' leading column must be filled first. In that case the key is dropped and fllink blocks
        ' the R-option check below.
        If ay_First_part >= 2018 Then
            If KeyAscii <> Keys.Back Then
                allowentry = first_inputcol_blank(msfg1, rowsel, colsel, frm.pictooltip, frm.lbltooltip, True, "")
                If allowentry = True Then
                    fllink = True
                    KeyAscii = 0
                End If
            End If
        Else
            'For Version Below 2018 4.4.9 change
            returncolumns = 1
            If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
                ' On FRMFBT the option string is read from the current row, and on other forms
                ' from row 0.
                reftocol_sw = rowsel
            Else
                reftocol_sw = 0
            End If
            'if blank column is first and if user enters in the second blank column during traverse - so return to first columns
            If InStr(1, msfg1.TextMatrix(reftocol_sw, 19), "F") > 0 Then
                ' With the "F" option and 3 in the comma list in column 11, the required column
                ' becomes 3. For example, "1,3,5" becomes ",1,3,5," and contains ",3,".
                If InStr(1, "," & msfg1.TextMatrix(rowsel, 11) & ",", ",3,") > 0 Then
                    returncolumns = 3
                End If
            End If
            ' Typing in another column while the required column is blank is refused with a
            ' tooltip. GST, GSTANNUAL and GSTCOMPOSITION switches are exempt, but fllink is still
            ' set.
            If colsel <> returncolumns And Trim(msfg1.TextMatrix(rowsel, returncolumns)) = "" Then
                fllink = True
                If KeyAscii <> Keys.Back Then
                    If Not ((special_sw_name = "GST" Or special_sw_name = "GSTANNUAL") Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION") Then
                        KeyAscii = 0
                        If returncolumns = 1 Then
                            showtooltip(msfg1, "Enter details in the first column of this row", frm.pictooltip, frm.lbltooltip, False)
                        Else
                            showtooltip(msfg1, "Enter details in the particulars column on this row", frm.pictooltip, frm.lbltooltip, False)
                        End If
                    End If
                End If
            End If
        End If


        ' An "R" in the row options, after "USER" is removed, names the single-digit column before
        ' it. That column must be filled before any later column. For example, "USER2R" gives
        ' "2R", so typing in column 3 while column 2 is blank is refused.
        If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 0 And fllink = False Then
            rowOptions = Replace(msfg1.TextMatrix(rowsel, 19), "USER", "")
            If InStr(1, rowOptions, "R") > 1 AndAlso Val(Mid(rowOptions, InStr(1, rowOptions, "R") - 1, 1)) < colsel AndAlso Trim(msfg1.TextMatrix(rowsel, Val(Mid(rowOptions, InStr(1, rowOptions, "R") - 1, 1)))) = "" Then
                If KeyAscii <> Keys.Back Then
                    KeyAscii = 0
                    Dim col As Integer
                    col = colsel
                    ' colsel is switched to the referenced column only around
                    ' checkfordatavalidity, so the type code it returns belongs to that column. It
                    ' is then restored, and the code chooses the wording: date, amount or details.
                    colsel = Val(Mid(rowOptions, InStr(1, rowOptions, "R") - 1, 1))
                    frm.txtdummy.Text = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                    'checking data for validity of each row w.r.t R1 option.
                    colsel = col
                    If Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "D" Then
                        showtooltip(msfg1, "Enter date in Previous cell", frm.pictooltip, frm.lbltooltip, False)
                    ElseIf Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "N" OrElse Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "M" OrElse Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "K" OrElse Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "J" OrElse Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "B" Then
                        showtooltip(msfg1, "Enter amount in Previous cell", frm.pictooltip, frm.lbltooltip, False)
                    ElseIf Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "A" Or Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "L" Or Mid(UCase(Trim(frm.txtdummy.Text)), 1, 1) = "W" Then
                        showtooltip(msfg1, "Enter details in Previous cell", frm.pictooltip, frm.lbltooltip, False)
                    End If
                End If
            End If
        End If
        ' For N, K, J and B cells a minus is refused, except for KC cells.
        If Mid(Trim(ronum), 1, 1) <> "N" And Mid(Trim(ronum), 1, 1) <> "K" And Mid(Trim(ronum), 1, 1) <> "J" And Mid(Trim(ronum), 1, 1) <> "B" Then
        Else
            If Mid(Trim(ronum), 1, 2) <> "KC" Then
                If KeyAscii = 45 Then
                    KeyAscii = 0
                End If
            End If
        End If
        ' N cells take up to 13 characters and B cells up to 14. Anything other than a digit or a
        ' leading minus goes through the T/L/C suffix rules below.
        If ((Mid(Trim(ronum), 1, 1) = "N" Or Mid(Trim(ronum), 1, 1) = "B")) And KeyAscii <> Keys.Back Then
            If Mid(Trim(ronum), 1, 1) = "N" And Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
                KeyAscii = 0
            ElseIf Mid(Trim(ronum), 1, 1) = "B" And Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 Then
                KeyAscii = 0
            End If
            If Not (KeyAscii = Keys.Back Or (KeyAscii >= Keys.D0 And KeyAscii <= Keys.D9) Or (InStr(1, txtinput.Text, "-") <= 0 And KeyAscii = 45 And txtinput.SelectionStart = 0)) Then

                ' Only T, L and C survive as letters, and a refused dot shows message s. Once "T"
                ' is present nothing more is added. After "L" only "T" may follow, and "C" may
                ' appear only once.
                KeyAscii = Asc(UCase(Chr(KeyAscii)))
                If Not (KeyAscii = Keys.T Or KeyAscii = Keys.L Or KeyAscii = Keys.C) Then
                    If KeyAscii = 46 Then
                        MsgBoxvb6(s, MsgBoxStyle.Information, Nothing)
                    End If
                    KeyAscii = 0

                End If
                If InStr(1, txtinput.Text, "T") > 0 Then
                    KeyAscii = 0
                ElseIf InStr(1, txtinput.Text, "L") > 0 And KeyAscii <> 84 Then
                    KeyAscii = 0
                ElseIf InStr(1, txtinput.Text, "C") > 0 And KeyAscii = 67 Then
                    KeyAscii = 0
                End If
                ' The suffix letters are accepted only at the end of the text. "T" must come
                ' within two characters after an "L", or early in a plain or C-prefixed number,
                ' and it extends MaxLength by 4. "L" must come by position 3 and extends MaxLength
                ' by 6. "C" is allowed only in an empty cell, with MaxLength 8.
                If txtinput.SelectionStart = Len(txtinput.Text) Then
                    Select Case KeyAscii
                        Case Keys.T
                            If InStr(1, txtinput.Text, "L") > 0 And ((txtinput.SelectionStart - InStr(1, txtinput.Text, "L")) > 2 Or (txtinput.SelectionStart - InStr(1, txtinput.Text, "L")) < 0) Or _
                            InStr(1, txtinput.Text, "L") = 0 And InStr(1, txtinput.Text, "C") <> 0 And txtinput.SelectionStart > 3 Or _
                            InStr(1, txtinput.Text, "L") = 0 And InStr(1, txtinput.Text, "C") = 0 And InStr(1, txtinput.Text, "-") = 0 And txtinput.SelectionStart > 2 Then
                                KeyAscii = 0
                            Else
                                txtinput.MaxLength = Len(txtinput.Text) + 4
                            End If
                        Case Keys.L
                            If txtinput.SelectionStart > 3 Then
                                KeyAscii = 0
                            Else
                                txtinput.MaxLength = Len(txtinput.Text) + 6
                            End If
                        Case Keys.C
                            If Len(txtinput.Text) = 0 Then
                                txtinput.MaxLength = 8
                            Else
                                KeyAscii = 0
                            End If
                    End Select
                Else
                    KeyAscii = 0
                End If
            Else
                ' When a digit or minus is typed and no T, L or C is present, the MaxLength set by
                ' an earlier suffix is lifted back to 2000.
                If achpres(txtinput.Text, "TLC", 0) = 0 Then txtinput.MaxLength = 2000
            End If
        ElseIf Mid(Trim(ronum), 1, 1) = "J" And KeyAscii <> Keys.Back Then
            ' J cells cap length at 13 characters and allow one dot and a leading minus. Any key
            ' for which IsNumeric(Chr(KeyAscii)) is false is then cancelled, with message s for a
            ' dot.
            If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then KeyAscii = 0
            If InStr(1, txtinput.Text, ".") > 0 And KeyAscii = 46 Then KeyAscii = 0
            If Not (KeyAscii = Keys.Back Or (KeyAscii >= Keys.D0 And KeyAscii <= Keys.D9) Or (InStr(1, txtinput.Text, "-") <= 0 And KeyAscii = 45 And txtinput.SelectionStart = 0) Or KeyAscii = 46) Then
                KeyAscii = 0
            End If
            If Not IsNumeric(Chr(KeyAscii)) Then
                If KeyAscii = 46 Then
                    MsgBoxvb6(s, MsgBoxStyle.Information, Nothing)
                End If
                KeyAscii = 0
                Exit Sub

            End If
        ElseIf Mid(Trim(ronum), 1, 1) = "M" And KeyAscii <> Keys.Back Then
            ' In M cells, a minus is accepted only at the start: either when none exists yet, or
            ' when the selection begins at position 0 and replaces the existing one. Other minus
            ' keys show message 699.
            If KeyAscii = 45 Then
                If InStr(1, txtinput.Text, "-") > 0 Then
                    If Not (txtinput.SelectionStart = 0 And txtinput.SelectionLength > 0) Then
                        msg = "699"
                        MsgWelrezo(msg, "", "", "")
                        KeyAscii = 0
                    End If
                ElseIf txtinput.SelectionStart > 0 Then
                    msg = "699"
                    MsgWelrezo(msg, "", "", "")
                    KeyAscii = 0
                End If
            End If
            ' M cells take up to 13 characters without a minus and 14 with one. Non-numeric keys
            ' other than minus are dropped and the method returns.
            If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-") = 0 Then
                KeyAscii = 0
            ElseIf Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-") > 0 Then
                KeyAscii = 0
            End If
            If Not IsNumeric(Chr(KeyAscii)) And KeyAscii <> 45 Then
                If KeyAscii = 46 Then
                    MsgBoxvb6(s, MsgBoxStyle.Information, Nothing)
                End If
                KeyAscii = 0
                Exit Sub
            End If
        ElseIf Mid(Trim(ronum), 1, 1) = "K" And KeyAscii <> Keys.Back Then
            ' Plain K codes allow digits, one dot and a leading minus, up to 13 characters. KT
            ' allows digits only, limited in length rather than value by the get_maxlimit number.
            ' KC was handled earlier.
            If Mid(Trim(ronum), 1, 2) <> "KT" And Mid(Trim(ronum), 1, 2) <> "KC" Then
                If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then KeyAscii = 0
                If InStr(1, txtinput.Text, ".") > 0 And KeyAscii = 46 Then KeyAscii = 0
                If Not (KeyAscii = Keys.Back Or (KeyAscii >= Keys.D0 And KeyAscii <= Keys.D9) Or (InStr(1, txtinput.Text, "-") <= 0 And KeyAscii = 45 And txtinput.SelectionStart = 0) Or KeyAscii = 46) Then
                    KeyAscii = 0
                End If
            Else
                If Mid(Trim(ronum), 1, 2) <> "KC" Then
                    If Not (KeyAscii >= Keys.D0 And KeyAscii <= Keys.D9) Then
                        KeyAscii = 0
                    Else
                        special_pr_valid = get_maxlimit(msfg1, ronum)
                        If Trim(special_pr_valid) <> "" Then
                            If InStr(1, special_pr_valid, "&", CompareMethod.Binary) > 0 Then
                                special_pr_valid = Mid(special_pr_valid, 1, InStr(1, special_pr_valid, "&", CompareMethod.Binary) - 1)
                            End If
                            frm.txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                            ' For KT the limit counts characters. For example, a limit of "10"
                            ' refuses the key that would make the text 11 characters long.
                            If Len(Trim(frm.txtdummy.Text)) > Val(special_pr_valid) Then
                                tooltip = "Length should not be greater than " & special_pr_valid & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                                If ay_First_part >= 2018 Then
                                    errormsg = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
                                    If Trim(errormsg) <> "" Then tooltip = errormsg
                                End If
                                showtooltip(msfg1, tooltip, frm.pictooltip, frm.lbltooltip, False)
                                KeyAscii = 0
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf Mid(Trim(ronum), 1, 1) = "L" Then
            'start point select option is being messed up when user is providing any values apart from list made in control.ini
            'to check if there is any control setting for this cell.
            If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                ' L cells with a "P" control let LockedListKeyPress judge the text the key would
                ' produce. When it refuses, the list tooltip may be shown and the key is dropped.
                ' L cells without such a control take no typed keys.
                str3 = Pre_Text_Change_Event(txtinput, KeyAscii)
                If KeyAscii <> Keys.Escape Then
                    If LockedListKeyPress(msfg1, str3, rssublist, rowsel, colsel) = False Then
                        ' displaytooltip runs for an empty cell, or when ay_First_part is 2019 or
                        ' later and column 24 is neither blank nor "-". If listext stays False and
                        ' no tooltip appeared, a fallback hint is shown.
                        If (Trim(msfg1.TextMatrix(rowsel, colsel)) = "" Or (ay_First_part >= 2019 And Trim(msfg1.TextMatrix(rowsel, 24)) <> "" And Trim(msfg1.TextMatrix(rowsel, 24)) <> "-")) Then
                            Call displaytooltip(msfg1, rowsel, frm.pictooltip, frm.lbltooltip, listext)
                        End If
                        If (listext = False And ay_First_part >= 2019 And frm.lbltooltip.Visible = False) Then
                            showtooltip(msfg1, "Please select item from the list", frm.pictooltip, frm.lbltooltip, False)
                        End If
                        listext = False
                        KeyAscii = 0
                    End If
                End If
            Else
                KeyAscii = 0

            End If
        ElseIf Mid(Trim(ronum), 1, 1) = "W" Then
            ' W cells never accept typed keys. In GST mode the tooltip depends on the Origin
            ' column: missing, BOOKS or blank gives the locked-cell message (worded for a Delete
            ' or an Action column), and any other origin gets the imported-row message.
            If GST_Software = 1 Then
                GSTcol = GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(rowsel, 14)), "Origin", -1, -1)
                If GSTcol = -1 Then

                    If GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(rowsel, 14)), "Delete", -1, -1) <> -1 Then
                        Call showtooltip(msfg1, "As the return is processed in GST website, the cells (with pale yellow colour) are locked and cannot be edited." & "  To edit data in locked cell, select 'Yes' in 'Delete' column of that row and enter the correct details in another row.", frm.pictooltip, frm.lbltooltip, False)
                    Else
                        Call showtooltip(msfg1, "As the return is processed in GST website, the cells (with pale yellow colour) are locked and cannot be edited." & "  To edit data in locked cell, select 'Delete' in 'Action' column of that row and enter the correct details in another row.", frm.pictooltip, frm.lbltooltip, False)
                    End If

                ElseIf msfg1.TextMatrix(rowsel, GSTcol) = "BOOKS" Or msfg1.TextMatrix(rowsel, GSTcol) = "" Then

                    If GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(rowsel, 14)), "Delete", -1, -1) <> -1 Then
                        Call showtooltip(msfg1, "As the return is processed in GST website, the cells (with pale yellow colour) are locked and cannot be edited." & "  To edit data in locked cell, select 'Yes' in 'Delete' column of that row and enter the correct details in another row.", frm.pictooltip, frm.lbltooltip, False)
                    Else
                        Call showtooltip(msfg1, "As the return is processed in GST website, the cells (with pale yellow colour) are locked and cannot be edited." & "  To edit data in locked cell, select 'Delete' in 'Action' column of that row and enter the correct details in another row.", frm.pictooltip, frm.lbltooltip, False)
                    End If

                Else
                    ' Not doing this change for data entry software. As we do not want to change text.
                    Call showtooltip(msfg1, " Cannot edit the rows imported from GST website.", frm.pictooltip, frm.lbltooltip, False)

                End If
            Else
                ' Outside GST mode, str10 is seeded with "YES" and passed with message code 2078.
                ' Then str10 is shown as the tooltip.
                str10 = "YES"
                msg = "2078"
                MsgWelrezo(msg, "", "", str10)
                showtooltip(msfg1, str10, frm.pictooltip, frm.lbltooltip, False)
            End If
            KeyAscii = 0
        End If
        If KeyAscii <> 0 Then

            Dim chkinputboxtext As String
            ' Keys that survive every filter get a last check from special_keypress_validations.
            ' Any text it returns is shown as a tooltip.
            chkinputboxtext = special_keypress_validations(txtinput, KeyAscii, ronum, msfg1, True)
            If chkinputboxtext <> "" Then
                showtooltip(msfg1, chkinputboxtext, frm.pictooltip, frm.lbltooltip, False)
            End If
        End If
        ' txtContent keeps the last accepted character. It is not updated when the key was
        ' dropped.
        If KeyAscii <> 0 Then
            'Store last pressed key
            txtContent = Chr(KeyAscii)
        End If
        ' Reaching the end clears traverseflag and marks the cell as changed. The early exits
        ' above leave both untouched, apart from the date error paths, which set changeflag.
        traverseflag = False

        changeflag = True
        Exit Sub
L15:

        ' Any error routed here is written to the log with the method name appended.
        Call msglog(Err.Description & Space(10) & "textbox_keypress_event", False, True)
        Exit Sub
    End Sub

End Module
