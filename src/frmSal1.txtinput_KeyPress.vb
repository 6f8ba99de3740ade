' Decides, for each key pressed in the txtinput editor over grid msfg1, whether the key reaches
' the text box, is swapped for another character, or is dropped. The cell's format string comes
' from checkfordatavalidity, which reads columns 11 and 15 of the selected row, and its first one
' or two letters choose the rules. N and B take digits plus T, L or C markers, M takes signed
' amounts, the K variants and J are numeric, D variants fill in the year, L goes through
' locked-list helpers and W refuses all typing. Dropping a key means setting KeyAscii to 0, and
' the exithere block writes KeyAscii back into the event. Enter commits the cell and moves the
' editor on, using shared form state such as rowsel, colsel, changeflag, traverseflag and
' placetxtflag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb


Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the character is inserted. Every path ends at exithere, where the possibly
    ''' rewritten KeyAscii replaces eventArgs.KeyChar. Setting it to 0 anywhere below drops the key,
    ''' and setting it to another code substitutes that character.
    ''' </summary>
    Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        ' The checks below use character codes: 48 to 57 are the digits, 45 is minus, 46 is the
        ' dot, and 67, 76 and 84 are upper-case C, L and T.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        ' Until the date handling switches handlers, any runtime error jumps to processerror. That
        ' block only logs the error and then lets the key through with whatever KeyAscii held at
        ' the failure.
        On Error GoTo processerror

        Dim substrflag As Boolean
        Dim monthfilled As Boolean
        Dim blnListDisplayed As Boolean

        Dim datafmt As String
        Dim intflg As Byte
        Dim dr1, dr2 As String
        Dim txtmsg As String
        Dim minuspresent As Short
        Dim tempstring As String
        Dim minday, maxday As String
        Dim presentday As Integer
        Dim colstring As Integer
        Dim lbltooltip2 As Label
        ' FindForm gives the form that hosts the grid. It is held as Object, so its lblCaption is
        ' read late-bound further down.
        Dim frmparent As Object = msfg1.FindForm()

        tempstring = ""
        ' Shown whenever a dot is refused in the N, B, J and M formats.
        Dim dotmsg As String = "You have pressed dot (.)." & vbCrLf & "The same is ignored as decimals not allowed."

        ' The tooltip from the previous keystroke is cleared first, so any message raised below
        ' belongs to this key.
        pictooltip.Visible = False
        lbltooltip.Visible = False
        Call lstsalaryitems_position(0, lbltooltip)

        ' KeyPress_Copypaste fully handles copy and paste keys. When it returns true, nothing else
        ' here runs.
        If KeyPress_Copypaste(KeyAscii, Me, msfg1, txtinput) Then
            GoTo exithere
        End If
        ' Every rule below branches on the leading letters of datafmt. For example, "KS" and "KC"
        ' share the decimal rules, while "KT" limits length instead. It is read again after calls
        ' that can change the cell's lock state.
        datafmt = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), (Trim(msfg1.TextMatrix(rowsel, 15))))
        ' IsCellFormula receives the format so it can consume formula keys before any format
        ' filtering.
        If IsCellFormula(KeyAscii, txtinput, datafmt, msfg1, Me) Then
            GoTo exithere
        End If
        'IF uccase has come directly
        If KeyAscii = Asc("C") Or KeyAscii = Asc("T") Or KeyAscii = Asc("L") Or KeyAscii = Asc("c") _
                    Or KeyAscii = Asc("t") Or KeyAscii = Asc("l") Or (KeyAscii > 47 And KeyAscii < 58) _
                Or KeyAscii = System.Windows.Forms.Keys.Back Or KeyAscii = 46 Or KeyAscii = 45 Or (colsel = 1 And KeyAscii <> System.Windows.Forms.Keys.Return And KeyAscii <> System.Windows.Forms.Keys.Escape) Then
            ' Only keys that can change a value reach this block: C, T or L in either case,
            ' digits, backspace, dot, minus, or any key but Enter and Escape in column 1.
            ' UnlockWithMsg must allow editing, otherwise the key is dropped.
            If UnlockWithMsg(Me) = False Then
                KeyAscii = 0
                GoTo exithere
            End If

            datafmt = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), (Trim(msfg1.TextMatrix(rowsel, 15))))
            ' A locked cell is switched to edit mode before its upper bound is read.
            Call CheckAndChangeLockedCellToEdit(msfg1, datafmt, rowsel, colsel)
            pictooltip.Visible = False
            lbltooltip.Visible = False
            Call lstsalaryitems_position(0, lbltooltip)
            ' get_maxlimit returns the column's bound, possibly followed by "&" and more text. An
            ' empty result leaves intflg at 0, which skips the value check.
            dr1 = get_maxlimit(msfg1, datafmt)
            ' The value bound applies only to the N and B formats.
            If Mid(Trim(datafmt), 1, 1) = "N" Or Mid(Trim(datafmt), 1, 1) = "B" Then
                If Trim(dr1) <> "" Then
                    intflg = 1
                Else
                    intflg = 0
                End If
            Else
                intflg = 0
            End If


            If intflg Then
                ' Markers are upper-cased so that the bound check and evalrs see a single
                ' spelling.
                If KeyAscii = Asc("c") Or KeyAscii = Asc("t") Or KeyAscii = Asc("l") Then
                    KeyAscii = Asc(UCase(Chr(KeyAscii)))
                End If
                'CHEck the entered digit wid the amntmx
                If (KeyAscii > 47 And KeyAscii < 58) _
                        Or (KeyAscii = Asc("C") Or KeyAscii = Asc("T") Or KeyAscii = Asc("L")) Then
                    ' txtdummy receives the text as it would look after the key: the part before
                    ' the selection, the new character, then the part after the selection. For
                    ' example, text "450" with the "5" selected (SelectionStart 1, length 1) and
                    ' key "9" gives "490".
                    txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                    ' frmmain.evalrs works on the scratch copy, so the real box stays untouched
                    ' while the resulting amount is compared.
                    frmmain.evalrs(txtdummy)
                    If InStr(1, dr1, "&") > 0 Then
                        ' Only the part before the first "&" is the numeric bound, so "5000&x"
                        ' becomes "5000".
                        dr1 = Mid(dr1, 1, InStr(1, dr1, "&") - 1)
                    End If
                    ' Val compares numbers. With bound 5000, a prospective "5001" is refused and
                    ' the typed character never appears.
                    If Val(Trim(txtdummy.Text)) > Val(dr1) Then
                        txtmsg = "Value should be lesser than or equal to " & dr1 & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                        ' When ay_First_part is 2018 or more, ReturnToolTipText_Spacescolumn may
                        ' supply column-specific text that replaces the default message. An empty
                        ' result keeps the default.
                        If ay_First_part >= 2018 Then
                            dr2 = ReturnToolTipText_Spacescolumn(msfg1)
                            If Trim(dr2) <> "" Then
                                txtmsg = dr2
                            End If
                        End If
                        Call showtooltip(msfg1, txtmsg, pictooltip, lbltooltip)
                        KeyAscii = 0
                    End If
                End If
            End If

            ' K formats other than KT get the same bound check for digits, without calling evalrs.
            ' KT limits length further down instead.
            If Mid(Trim(datafmt), 1, 1) = "K" Then
                If Mid(Trim(datafmt), 1, 2) <> "KT" Then
                    dr1 = get_maxlimit(msfg1, datafmt)
                    If Trim(dr1) <> "" Then
                        'CHEck the entered digit wid the amntmx
                        If KeyAscii > 47 And KeyAscii < 58 Then
                            txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                            If InStr(1, dr1, "&") > 0 Then
                                dr1 = Mid(dr1, 1, InStr(1, dr1, "&") - 1)
                            End If
                            If Val(Trim(txtdummy.Text)) > Val(dr1) Then
                                txtmsg = "Value should be lesser than or equal to " & dr1 & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                                If ay_First_part >= 2018 Then
                                    dr2 = ReturnToolTipText_Spacescolumn(msfg1)
                                    If Trim(dr2) <> "" Then
                                        txtmsg = dr2
                                    End If
                                End If
                                Call showtooltip(msfg1, txtmsg, pictooltip, lbltooltip)
                                KeyAscii = 0
                            End If
                        End If
                    End If
                End If
            End If

            ' List replacement applies when ay_First_part is below 2016, or when the column lacks
            ' the "P" control listed in column 10 of the row. List cells that have that control
            ' are handled in the L branch instead.
            If ay_First_part < 2016 Or ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) = False Then
                ' The list column is column 1, or column 3 when column 19 of the row contains "F".
                ' DefaultListCheck must report "LIST" for that column, and it must be the column
                ' being edited.
                If ((UCase(Trim((DefaultListCheck(msfg1, rowsel, 1)))) = "LIST") And (colsel = 1) And (InStr(1, msfg1.TextMatrix(rowsel, 19), "F") = 0)) _
                        Or (UCase(Trim((DefaultListCheck(msfg1, rowsel, 3)))) = "LIST") And (colsel = 3) And InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0 Then


                    ' The boundary here is the position of the first double space in the
                    ' left-trimmed text. If that position is not past the last character and the
                    ' caret is after it, the key is accepted and only widens the box. The
                    ' exception is a backspace with the caret exactly after both spaces, which
                    ' falls through to the replacement prompt. With no double space, InStr gives
                    ' 0, so any caret past the first character also takes this path.
                    If InStr(1, LTrim(txtinput.Text), "  ") <= Len(LTrim(txtinput.Text)) - 1 And _
                            txtinput.SelectionStart >= InStr(1, LTrim(txtinput.Text), "  ") + 1 Then
                        If txtinput.SelectionStart <> InStr(1, LTrim(txtinput.Text), "  ") + 1 Or KeyAscii <> Asc(vbBack) Then
                            Call txtbox_width_set(datafmt, KeyAscii)
                            GoTo exithere
                        End If
                    End If
                    ' A cell value containing ":" is also kept: every key except a backspace at
                    ' the very start is accepted without the prompt.
                    If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") > 0 Then
                        If txtinput.SelectionStart = 0 And KeyAscii = Asc(vbBack) Then
                        Else
                            Call txtbox_width_set(datafmt, KeyAscii)
                            GoTo exithere
                        End If
                    End If

                    'upto this user might have entered number or some
                    If MsgWelrezo("283") = vbNo Then
                        KeyAscii = 0
                        ' On No, two trailing spaces are added if none exist and the editor is
                        ' hidden, which leaves the grid cell unchanged.
                        If InStr(1, LTrim(txtinput.Text), "  ") = 0 Then
                            txtinput.Text = txtinput.Text & "  "
                            txtinput.SelectionStart = Len(LTrim(txtinput.Text)) + 2
                        End If
                        txtinput.SelectionStart = Len(LTrim(txtinput.Text))
                        txtinput.Visible = False
                        GoTo exithere
                    End If
                    ' On Yes, DefaultListCheck runs with a fourth argument of 2 on the list column
                    ' tested above. The row's related cells are then reset: columns 6 and 7
                    ' emptied, columns 17 and 34 set to "-", and the list cell itself cleared.
                    If InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0 Then
                        Call DefaultListCheck(msfg1, rowsel, 3, 2)
                    Else
                        Call DefaultListCheck(msfg1, rowsel, 1, 2)
                    End If
                    msfg1.TextMatrix(rowsel, 6) = ""
                    msfg1.TextMatrix(rowsel, 7) = ""
                    msfg1.TextMatrix(rowsel, 34) = "-"
                    msfg1.Row = rowsel
                    If InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0 Then
                        msfg1.Col = 3
                    Else
                        msfg1.Col = 1
                    End If
                    msfg1.TextMatrix(rowsel, 17) = "-"
                    msfg1.Text = ""
                    ' placetxtflag is raised only around this assignment and lowered right after.
                    ' The same pattern appears when Enter copies the list choice.
                    placetxtflag = True
                    txtinput.Text = ""
                    placetxtflag = False
                    ' Blank rows are removed, the row's formulas recomputed and the editor placed
                    ' back on the cell. KeyAscii is left unchanged, so the triggering key is still
                    ' typed into the cleared editor and starts the new value.
                    Call removeblankrow(msfg1, False, False)
                    Call processformula(msfg1, rowsel)
                    Call placetxtinput(msfg1, txtinput, rowsel, colsel)
                    GoTo exithere
                End If
            End If
        End If
        ' Escape closes the editor and returns focus to the grid only when neither the list nor a
        ' tooltip is open.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If lstsalaryitems.Visible = False And lbltooltip.Visible = False Then
                txtinput.Visible = False
                msfg1.Focus()
            End If
        End If
        ' ':', '^', '$' and '?' are never accepted; the comparison ignores case.
        If InStr(1, ":^$?", Chr(KeyAscii), CompareMethod.Text) > 0 Then
            KeyAscii = 0
            'LBL show adding.
        End If
        ' If rowsel is beyond the grid's row count, processing ends with the key left as it is.
        If rowsel > msfg1.Rows Then
            GoTo exithere
        End If
        datafmt = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), (Trim(msfg1.TextMatrix(rowsel, 15))))
        Call CheckAndChangeLockedCellToEdit(msfg1, datafmt, rowsel, colsel)
        ' From here up to the Enter handling, runtime errors land on innererrorhandle instead of
        ' processerror.
        On Error GoTo innererrorhandle
        ' In date formats, once checkMonth_TofillYear reports the month as finished, the key,
        ' tempstring and a year are appended here. The key is then suppressed because it is
        ' already part of the new text.
        If Mid(Trim(datafmt), 1, 1) = "D" Then
            txtinput.Text = LTrim(txtinput.Text)
            monthfilled = False
            monthfilled = checkMonth_TofillYear(KeyAscii, Me, txtinput, presentday, tempstring, msfg1)

            If monthfilled Then
                ' minday is the text before the first "-" in header cell (0, 3) of frmmain's grid.
                ' For a header "Y-Z" it is "Y", and the D branches use it as the base year.
                minday = Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)
                ' The month text is cut from the prospective text: it starts after presentday
                ' characters and drops the final character. It is then parsed with a fixed day 24
                ' and year 2004 only to get the month number. Example: text "5-ma", key "r",
                ' tempstring "-" and presentday 2 give "5-mar-" and the slice "mar", so presentday
                ' becomes 3.
                presentday = Month(VB6.Format(CDate("24" & "-" & Mid(txtinput.Text & Chr(KeyAscii) & tempstring, presentday + 1, Len(txtinput.Text & Chr(KeyAscii) & tempstring) - (presentday + 1)) & "-2004"), "dd-mmm-yyyy"))
                ' For DS and DE, when today's year equals minday, months 1 to 3 get minday + 1 and
                ' later months get minday. When today's year is later, a month more than one past
                ' today's month gets the previous year, otherwise the current year. An earlier
                ' current year falls back to minday.
                If Mid(Trim(datafmt), 1, 2) = "DS" Or Mid(Trim(datafmt), 1, 2) = "DE" Then
                    'NEED TO CncSIDER ONLY SYSTE to know if no sys date will be Jan 1, 1980
                    On Error GoTo Derr0
                    maxday = VB6.Format(Today(), "dd-mmm-yyyy")
                    maxday = Mid(maxday, InStrRev(maxday, "-") + 1)
                    If Val(maxday) = Val(minday) Then
                        If presentday < 4 Then
                            dr2 = Val(minday) + 1
                        Else
                            dr2 = minday
                        End If
                    ElseIf Val(maxday) > Val(minday) Then
                        If presentday > Val(Month(Today())) + 1 Then
                            dr2 = Val(maxday) - 1
                        Else
                            dr2 = maxday
                        End If
                    Else
                        dr2 = minday
                    End If
                    txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & dr2
Derr0:
                    ' On failure, "Invalid Date." is shown, the whole entry is selected, the key
                    ' is dropped and changeflag is set.
                    If Err.Number <> 0 Then
                        Call showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip)
                        Err.Clear()
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        changeflag = True
                        GoTo exithere
                    End If
                    On Error GoTo processerror
                    ' The selection covers tempstring plus the four appended year digits, so the
                    ' next keystrokes overwrite the suggested year. In "5-mar-YYYY" it selects
                    ' "-YYYY".
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(datafmt), 1, 2) = "DQ" Then
                    'NEED TO CncSIDER ONLY SYSTEM date
                    On Error GoTo Derr1
                    ' DQ takes its base year from the first four characters of header cell (0, 22)
                    ' and adds one for months 1 to 3.
                    maxday = Mid(Trim(frmmain.msfg1.TextMatrix(0, 22)), 1, 4)
                    If presentday < 4 Then
                        dr2 = Val(maxday) + 1
                    Else
                        dr2 = maxday
                    End If
                    txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & dr2
Derr1:
                    ' Same failure handling as Derr0.
                    If Err.Number <> 0 Then
                        Call showtooltip(msfg1, "Invalid Date.", pictooltip, lbltooltip)
                        Err.Clear()
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        changeflag = True
                        GoTo exithere
                    End If
                    On Error GoTo processerror
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(datafmt), 1, 2) = "DU" Then
                    ' DU gives minday for months 1 to 3 and minday - 1 from April on. CShort makes
                    ' the header text numeric, and since subtraction binds tighter than &, it is
                    ' done before the concatenation.
                    If presentday < 4 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                ElseIf Mid(Trim(datafmt), 1, 2) = "DV" Then
                    ' DV moves the split one month later: minday for months 1 to 4, minday - 1
                    ' afterwards.
                    If presentday < 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                ElseIf Mid(Trim(datafmt), 1, 2) = "DX" Then
                    ' DX accepts only months 4 and 5, which get minday. Any other month is refused
                    ' with a range message, which GetMsg_SpacesCol replaces when it returns text,
                    ' and the whole entry is selected.
                    If presentday = 4 Or presentday = 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                        txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                        txtinput.SelectionLength = 4 + Len(tempstring)
                        txtinput.Focus()
                        KeyAscii = 0
                    Else
                        txtmsg = "Date should present in between 01.04." & CDbl(minday) - 1 & " And 31.05." & minday
                        dr2 = GetMsg_SpacesCol(msfg1, False)
                        If Trim(dr2) <> "" Then
                            txtmsg = dr2
                        End If
                        Call showtooltip(msfg1, txtmsg, pictooltip, lbltooltip)
                        KeyAscii = 0
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        GoTo exithere
                    End If
                ElseIf Mid(Trim(datafmt), 1, 2) = "DY" Then
                    ' DY gives minday from June on and minday + 1 for months 1 to 5.
                    If presentday > 5 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) + 1
                    End If
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                    KeyAscii = 0
                ElseIf Mid(Trim(datafmt), 1, 2) = "DC" Then
                    ' DC uses the same split as DU.
                    If presentday < 4 Then
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1))
                    Else
                        txtinput.Text = txtinput.Text & Chr(KeyAscii) & tempstring & CShort(Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)) - 1
                    End If
                    KeyAscii = 0
                    txtinput.SelectionStart = Len(txtinput.Text) - (4 + Len(tempstring))
                    txtinput.SelectionLength = 4 + Len(tempstring)
                    txtinput.Focus()
                End If
            End If
        End If
        ' Its text decides the "TDS:" handling both on Enter and in list cells.
        lbltooltip2 = frmparent.lblCaption

innererrorhandle:
        ' Normal flow also reaches this label, and with Err.Number 0 the block is skipped. On an
        ' error, message "1000" is shown and the whole text is selected. KeyAscii is not cleared,
        ' so the key then replaces the selection.
        If Err.Number <> 0 Then
            txtmsg = "1000"
            dr1 = ""
            dr2 = ""
            tempstring = ""
            Call MsgWelrezo(txtmsg)
            txtinput.SelectionStart = 0
            txtinput.SelectionLength = Len(txtinput.Text)
            txtinput.Focus()
            GoTo exithere
        End If

        On Error GoTo processerror
        ' Enter commits instead of editing, and every path in this block exits right after.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            Call lstsalaryitems_position(0, lbltooltip)
            ' With the drop-down open, the trimmed highlighted item becomes the value and is
            ' passed to subformname with rssalaryitems(7) and rssublist. intflg is set to 1 for a
            ' non-empty choice when the cell has no picture and the caption does not start with
            ' "TDS:".
            If lstsalaryitems.Visible = True Then
                placetxtflag = True
                txtinput.Text = Trim(lstsalaryitems.Text)
                placetxtflag = False
                If Not (Trim(txtinput.Text) = "") And (msfg1.CellPicture = "" And UCase(Mid(Trim(lbltooltip2.Text), 1, 4)) <> "TDS:") Then
                    intflg = 1
                End If
                subformname(msfg1, rssalaryitems(7), Trim(txtinput.Text), txtinput, lstsalaryitems, False, intflg, rssublist)
                dataentered = True
                GoTo exithere
            Else
                ' Without the list, Enter first runs CheckValidation_Subwindow. It then applies
                ' the format-specific checks and row bookkeeping, and finally moves the editor.
                Call CheckValidation_Subwindow()
                lstsalaryitems.Visible = False
                datafmt = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), (Trim(msfg1.TextMatrix(rowsel, 15))))
                Call CheckAndChangeLockedCellToEdit(msfg1, datafmt, rowsel, colsel)
                If Mid(Trim(datafmt), 1, 2) = "DU" Or Mid(Trim(datafmt), 1, 2) = "DC" _
                    Or Mid(Trim(datafmt), 1, 2) = "DS" Or Mid(Trim(datafmt), 1, 2) = "DX" _
                    Or Mid(Trim(datafmt), 1, 2) = "DY" Or Mid(Trim(datafmt), 1, 2) = "DV" _
                    Or Mid(Trim(datafmt), 1, 2) = "DQ" Then
                    ' A date entry 3 to 5 characters long qualifies when Len minus achpres over
                    ' "/-. " lies between 1 and 2, and check_condition_cdbl(13, last two
                    ' characters, "GREATERTHAN") succeeds. The handler then calls itself with the
                    ' character at position achpres as the key, so the year completion above runs,
                    ' and the outer call stops.
                    If Len(txtinput.Text) > 2 And Len(txtinput.Text) < 6 Then
                        If Not (Len(txtinput.Text) - achpres(txtinput.Text, "/-. ") > 0 And Len(txtinput.Text) - achpres(txtinput.Text, "/-. ") < 3) _
                                OrElse Not (check_condition_cdbl(13, Mid(txtinput.Text, Len(txtinput.Text) - 1, 2), "GREATERTHAN")) Then
                            intflg = 0
                        Else
                            intflg = 1
                        End If
                        If intflg Then
                            txtinput_KeyPress(txtinput, New KeyPressEventArgs(Chr(Asc(Mid(txtinput.Text, achpres(txtinput.Text, "/-. "), 1)))))
                            GoTo exithere
                        End If
                    End If
                ElseIf Mid(Trim(datafmt), 1, 2) = "DA" Then
                    ' When datevalidity returns text, DA_validtaion also runs. A non-empty result
                    ' keeps focus in the editor and ends Enter without moving.
                    If Not datevalidity(txtinput.Text) = "" Then
                        If DA_validtaion(msfg1, txtinput.Text) <> "" Then
                            KeyAscii = 0
                            txtinput.Focus()
                            txtinput.SelectionLength = 0
                            GoTo exithere
                        End If
                    End If
                End If
                'End of check

                If Mid(Trim(datafmt), 1, 1) = "M" OrElse Mid(Trim(datafmt), 1, 1) = "N" _
                        OrElse Mid(Trim(datafmt), 1, 1) = "J" _
                        OrElse Mid(Trim(datafmt), 1, 1) = "B" Then
                    ' Amount formats M, N, J and B are evaluated in place by frmmain.evalrs before
                    ' the cell is left.
                    frmmain.evalrs(txtinput)
                End If
                ' A new row is considered only when traverseflag is False. Blank rows are removed
                ' either way.
                If traverseflag = False Then
                    checkforaddrow(msfg1)
                End If
                'check for row deletion
                Call removeblankrow(msfg1, False, False)
                pictooltip.Visible = False
                lbltooltip.Visible = False
                Call lstsalaryitems_position(0, lbltooltip)
                ' dontgolostfocus is raised before the move. movewhere False moves forward with
                ' nextinputbox, and True moves back with previousinputbox.
                dontgolostfocus = True
                If movewhere = False Then
                    Call nextinputbox(msfg1, txtinput, rowsel, colsel, False, False)
                Else
                    Call previousinputbox(msfg1, txtinput, rowsel, colsel)
                End If
            End If
            GoTo exithere
        End If

        ' Every key other than Enter resizes the editor for the format before further filtering.
        Call txtbox_width_set(datafmt, KeyAscii)

        If ay_First_part >= 2018 Then
            If KeyAscii <> System.Windows.Forms.Keys.Back Then 'if previou s'key is not backspace, but current key is backspace, then column width will be reduced give erroneous results as the actual entry is not checked properly.
                ' first_inputcol_blank decides whether the row's first input column is still
                ' empty, and if so the key is dropped. substrflag then skips the previous-cell
                ' check.
                If first_inputcol_blank(msfg1, rowsel, colsel, pictooltip, lbltooltip) Then
                    substrflag = True
                    KeyAscii = 0
                End If
            End If
        Else
            ' The leading column is 1, or 3 when header column 19 holds "F" and the row's column
            ' 11 lists 3 as a comma-separated item. "1,3" is wrapped as ",1,3,", so ",3," matches
            ' whole items only and "13" would not match.
            intflg = 1
            If InStr(1, msfg1.TextMatrix(0, 19), "F") > 0 Then
                If InStr(1, "," & msfg1.TextMatrix(rowsel, 11) & ",", ",3,") > 0 Then
                    intflg = 3
                End If
            End If
            ' Typing in another column while the leading column is blank is refused, with a
            ' tooltip naming that column. Backspace is still allowed, but substrflag is set either
            ' way.
            If colsel <> intflg Then
                If Trim(msfg1.TextMatrix(rowsel, intflg)) = "" Then
                    substrflag = True
                    If KeyAscii <> System.Windows.Forms.Keys.Back Then
                        KeyAscii = 0
                        If intflg = 1 Then
                            Call showtooltip(msfg1, "Enter details in the first column of this row", pictooltip, lbltooltip)
                        Else
                            Call showtooltip(msfg1, "Enter details in the particulars column on this row", pictooltip, lbltooltip)
                        End If
                    End If
                End If
            End If
        End If

        'CHECK FOR AUTOMATIC DATA MOVEMENT FROM PREVIOUS CELL TO PRESENT CELL
        If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 0 And Not substrflag Then
            ' Column 19, with "USER" removed, may name a source column as the digit just before
            ' its first R, e.g. "2R" means column 2. If that column is earlier and still blank,
            ' the key is refused and the hint names the kind of data expected there.
            tempstring = Replace(msfg1.TextMatrix(rowsel, 19), "USER", "")
            ' Only the single digit before R is read, so only source columns 0 to 9 can be named.
            ' InStr > 1 makes sure a character precedes the R.
            If InStr(1, tempstring, "R") > 1 AndAlso Val(Mid(tempstring, InStr(1, tempstring, "R") - 1, 1)) < colsel AndAlso Trim(msfg1.TextMatrix(rowsel, Val(Mid(tempstring, InStr(1, tempstring, "R") - 1, 1)))) = "" Then
                If KeyAscii <> System.Windows.Forms.Keys.Back Then
                    KeyAscii = 0
                    ' colsel is switched to the source column only for the checkfordatavalidity
                    ' call and restored right after. txtdummy just holds the returned format,
                    ' whose first letter picks the hint text.
                    colstring = colsel
                    colsel = Val(Mid(tempstring, InStr(1, tempstring, "R") - 1, 1))
                    txtdummy.Text = checkfordatavalidity((Trim(msfg1.TextMatrix(rowsel, 11))), (Trim(msfg1.TextMatrix(rowsel, 15))))

                    colsel = colstring
                    If Mid(txtdummy.Text, 1, 1) = "D" Then
                        Call showtooltip(msfg1, "Enter date in Previous cell", pictooltip, lbltooltip)
                    ElseIf Mid(txtdummy.Text, 1, 1) = "N" OrElse Mid(txtdummy.Text, 1, 1) = "M" _
                             OrElse Mid(txtdummy.Text, 1, 1) = "K" _
                             OrElse Mid(txtdummy.Text, 1, 1) = "J" _
                            OrElse Mid(txtdummy.Text, 1, 1) = "B" Then
                        Call showtooltip(msfg1, "Enter amount in Previous cell", pictooltip, lbltooltip)
                    ElseIf Mid(txtdummy.Text, 1, 1) = "A" Or Mid(txtdummy.Text, 1, 1) = "L" Or Mid(txtdummy.Text, 1, 1) = "W" Then
                        Call showtooltip(msfg1, "Enter details in Previous cell", pictooltip, lbltooltip)
                    End If
                End If
            End If
        End If

        ' Minus is dropped for the N, K, J and B formats, except KC, which takes a leading sign
        ' below.
        If Mid(Trim(datafmt), 1, 1) = "N" OrElse Mid(Trim(datafmt), 1, 1) = "K" _
                OrElse Mid(Trim(datafmt), 1, 1) = "J" _
                OrElse Mid(Trim(datafmt), 1, 1) = "B" Then
            If Mid(Trim(datafmt), 1, 2) <> "KC" Then
                If KeyAscii = 45 Then
                    KeyAscii = 0
                End If
            End If
        End If

        tempstring = ""
        ' The following block applies to N and B only; other formats and backspace skip it.
        If Not (Mid(Trim(datafmt), 1, 1) = "N" Or Mid(Trim(datafmt), 1, 1) = "B") Or KeyAscii = Keys.Back Then
        Else
            ' With no selection, N text longer than 12 characters and B text longer than 13 take
            ' no more keys. A selection lets the key replace it instead.
            If Mid(Trim(datafmt), 1, 1) = "N" And Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
                KeyAscii = 0
            ElseIf Mid(Trim(datafmt), 1, 1) = "B" And Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 Then
                KeyAscii = 0
            End If
            ' Digits, backspace and a single leading minus pass unchanged. Anything else is
            ' upper-cased, and only T, L or C may continue.
            If Not (KeyAscii = System.Windows.Forms.Keys.Back Or (KeyAscii >= 48 And KeyAscii <= 57) Or (InStr(1, txtinput.Text, "-") <= 0 And KeyAscii = 45 And txtinput.SelectionStart = 0)) Then
                KeyAscii = Asc(UCase(Chr(KeyAscii)))
                If Not (KeyAscii = 84 Or KeyAscii = 76 Or KeyAscii = 67) Then
                    If KeyAscii = 46 Then
                        MsgBoxvb6(dotmsg, MsgBoxStyle.Information)
                    End If
                    KeyAscii = 0
                End If
                ' Marker order: once T is present nothing more is taken, after L only T is taken,
                ' and C is taken only once.
                If InStr(1, txtinput.Text, "T") > 0 Then
                    KeyAscii = 0
                ElseIf InStr(1, txtinput.Text, "L") > 0 And KeyAscii <> 84 Then
                    KeyAscii = 0
                ElseIf InStr(1, txtinput.Text, "C") > 0 And KeyAscii = 67 Then
                    KeyAscii = 0
                End If


                ' Markers may only be typed at the end of the text. Each accepted marker raises
                ' MaxLength to leave room after it: four more characters after T, six after L, and
                ' eight in total when C starts an empty box.
                If txtinput.SelectionStart = Len(txtinput.Text) Then
                    Select Case KeyAscii
                        Case 84
                            ' T is refused when it comes more than two characters after an L, or
                            ' when there is a C but no L and the caret is past position 3. It is
                            ' also refused when there is no L, C or minus and the caret is past
                            ' position 2. Example: "12" with the caret at 2 accepts T, while "123"
                            ' refuses it.
                            If InStr(1, txtinput.Text, "L") > 0 And (txtinput.SelectionStart - InStr(1, txtinput.Text, "L") > 2 Or txtinput.SelectionStart - InStr(1, txtinput.Text, "L") < 0) Or InStr(1, txtinput.Text, "L") = 0 And InStr(1, txtinput.Text, "C") <> 0 And txtinput.SelectionStart > 3 Or InStr(1, txtinput.Text, "L") = 0 And InStr(1, txtinput.Text, "C") = 0 And InStr(1, txtinput.Text, "-") = 0 And txtinput.SelectionStart > 2 Then
                                KeyAscii = 0
                            Else
                                txtinput.MaxLength = Len(txtinput.Text) + 4
                            End If
                        Case 76
                            If txtinput.SelectionStart > 3 Then
                                KeyAscii = 0
                            Else
                                txtinput.MaxLength = Len(txtinput.Text) + 6
                            End If
                        Case 67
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
                ' When achpres returns 0 for "TLC", MaxLength goes back to 2000, which lifts any
                ' limit set by an earlier marker.
                If achpres(txtinput.Text, "TLC") = 0 Then
                    txtinput.MaxLength = 2000
                End If
            End If
        End If


        ' J takes at most 13 characters without a selection, one dot, and otherwise only digits, a
        ' dot or a leading minus.
        If Mid(Trim(datafmt), 1, 1) = "J" And KeyAscii <> System.Windows.Forms.Keys.Back Then
            If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
                KeyAscii = 0
            End If
            If InStr(1, txtinput.Text, ".") > 0 And KeyAscii = 46 Then
                KeyAscii = 0
            End If

            If KeyAscii <> System.Windows.Forms.Keys.Back And (KeyAscii < 48 Or KeyAscii > 57) And (InStr(1, txtinput.Text, "-") > 0 Or KeyAscii <> 45 Or Not (txtinput.SelectionStart = 0)) And KeyAscii <> 46 Then
                KeyAscii = 0
            End If

            ' Any character IsNumeric rejects ends processing here, including a key already set to
            ' 0 above. A dot also shows dotmsg.
            If Not (IsNumeric(Chr(KeyAscii))) Then
                If KeyAscii = 46 Then
                    MsgBoxvb6(dotmsg, MsgBoxStyle.Information)
                End If
                KeyAscii = 0
                GoTo exithere
            End If

        ElseIf Mid(Trim(datafmt), 1, 1) = "M" And KeyAscii <> System.Windows.Forms.Keys.Back Then
            ' M allows a minus only as the first character. If a minus already exists, the new one
            ' must replace a selection starting at 0; otherwise the caret must be at 0. A refused
            ' minus shows MsgWelrezo("175").
            If KeyAscii = 45 Then
                If InStr(1, txtinput.Text, "-") > 0 Then
                    If Not (txtinput.SelectionStart = 0 And txtinput.SelectionLength > 0) Then
                        Call MsgWelrezo("175")
                        KeyAscii = 0
                    End If
                Else
                    If txtinput.SelectionStart > 0 Then
                        Call MsgWelrezo("175")
                        KeyAscii = 0
                    End If
                End If
            End If
            ' The length cap is 13 characters, or 14 when the text holds a minus.
            If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-") = 0 Then
                KeyAscii = 0
            ElseIf Len(Trim(txtinput.Text)) > 13 And txtinput.SelectionLength < 1 And InStr(1, txtinput.Text, "-") > 0 Then
                KeyAscii = 0
            End If

            ' Keys other than digits and minus end processing here.
            If Not (IsNumeric(Chr(KeyAscii))) And Not (KeyAscii = 45) Then
                If KeyAscii = 46 Then
                    MsgBoxvb6(dotmsg, MsgBoxStyle.Information)
                End If
                KeyAscii = 0
                GoTo exithere
            End If

        ElseIf Mid(Trim(datafmt), 1, 1) = "K" And KeyAscii <> System.Windows.Forms.Keys.Back Then
            ' KS, KC and KA count on dr2, the text with any selection removed, because the
            ' selection is about to be replaced. minuspresent holds the allowed number of decimal
            ' places: 4 for KA, 2 otherwise.
            If Mid(Trim(datafmt), 1, 2) = "KS" Or Mid(Trim(datafmt), 1, 2) = "KC" Or Mid(Trim(datafmt), 1, 2) = "KA" Then
                If txtinput.SelectionLength > 0 Then
                    dr2 = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
                Else
                    dr2 = txtinput.Text
                End If
                If Mid(Trim(datafmt), 1, 2) = "KA" Then
                    minuspresent = 4
                Else
                    minuspresent = 2
                End If
                ' intflg is the 1-based position of the existing dot in dr2, or 0 if there is
                ' none.
                intflg = InStr(1, dr2, ".")
                ' A dot is taken only when there is none yet and no more than the allowed decimal
                ' places would follow it. In KS, "12345" with the caret at 3 leaves "45" after it,
                ' giving "123.45".
                If KeyAscii = 46 Then
                    If intflg = 0 Then
                        If Len(Trim(Mid(dr2, txtinput.SelectionStart + 1))) > minuspresent Then
                            KeyAscii = 0
                        End If
                    Else
                        KeyAscii = 0
                    End If
                Else
                    If intflg = 0 Then
                        ' Without a dot, KC takes a minus only at caret 0 and limits the text to
                        ' 13 characters, or 14 with a minus. KS and KA cap it at 13.
                        If Mid(Trim(datafmt), 1, 2) = "KC" Then 'Do not upgrade to Kx
                            If KeyAscii = 45 Then
                                If txtinput.SelectionStart > 0 Then
                                    KeyAscii = 0
                                End If
                            ElseIf Len(Trim(dr2)) > 12 And txtinput.SelectionLength < 1 And InStr(1, dr2, "-") = 0 Then
                                KeyAscii = 0
                            ElseIf Len(Trim(dr2)) > 13 And txtinput.SelectionLength < 1 And InStr(1, dr2, "-") > 0 Then
                                KeyAscii = 0
                            End If
                        ElseIf Len(Trim(dr2)) > 12 Then
                            KeyAscii = 0
                        End If
                    Else
                        ' Past the dot, Mid(dr2, intflg) includes the dot itself. So in KS, "1.2"
                        ' (".2", length 2) takes one more digit, and "1.23" (length 3) takes none.
                        If txtinput.SelectionStart >= intflg Then
                            If Len(Trim(Mid(dr2, intflg))) > minuspresent Then
                                KeyAscii = 0
                            End If
                        Else
                            ' Before the dot, the same limits apply to the integer part to its
                            ' left.
                            If Mid(Trim(datafmt), 1, 2) = "KC" Then 'Do not upgrade to Kx
                                If KeyAscii = 45 Then
                                    If txtinput.SelectionStart > 0 Then
                                        KeyAscii = 0
                                    End If
                                ElseIf Len(Trim(Mid(dr2, 1, intflg - 1))) > 12 And txtinput.SelectionLength < 1 And InStr(1, dr2, "-") = 0 Then
                                    KeyAscii = 0
                                ElseIf Len(Trim(Mid(dr2, 1, intflg - 1))) > 13 And txtinput.SelectionLength < 1 And InStr(1, dr2, "-") > 0 Then
                                    KeyAscii = 0
                                End If
                            Else
                                If Len(Trim(Mid(dr2, 1, intflg - 1))) > 12 Then
                                    KeyAscii = 0
                                End If
                            End If
                        End If
                    End If
                End If
                ' Final filter for these formats: only digits, a dot, or a minus at caret 0 when
                ' none exists get through.
                If KeyAscii <> System.Windows.Forms.Keys.Back And (KeyAscii < 48 Or KeyAscii > 57) And (InStr(1, txtinput.Text, "-") > 0 Or KeyAscii <> 45 Or Not (txtinput.SelectionStart = 0)) And KeyAscii <> 46 Then
                    KeyAscii = 0
                End If
            ElseIf Not Mid(Trim(datafmt), 1, 2) = "KT" Then
                ' Other K formats except KT: 13 characters, one dot, a leading minus.
                If Len(Trim(txtinput.Text)) > 12 And txtinput.SelectionLength < 1 Then
                    KeyAscii = 0
                End If

                If InStr(1, txtinput.Text, ".") > 0 And KeyAscii = 46 Then
                    KeyAscii = 0
                End If

                If KeyAscii <> System.Windows.Forms.Keys.Back And (KeyAscii < 48 Or KeyAscii > 57) And (InStr(1, txtinput.Text, "-") > 0 Or KeyAscii <> 45 Or Not (txtinput.SelectionStart = 0)) And KeyAscii <> 46 Then
                    KeyAscii = 0
                End If
            Else
                ' KT accepts digits only, and its get_maxlimit value is a length. With a limit of
                ' 6, a seventh digit is refused whatever its value.
                If KeyAscii < 48 Or KeyAscii > 57 Then
                    KeyAscii = 0
                Else
                    dr1 = get_maxlimit(msfg1, datafmt)
                    If Not dr1 = "" Then
                        If InStr(1, dr1, "&") > 0 Then
                            dr1 = Mid(dr1, 1, InStr(1, dr1, "&") - 1)
                        End If
                        txtdummy.Text = Mid(txtinput.Text, 1, txtinput.SelectionStart) & Chr(KeyAscii) & Mid(txtinput.Text, txtinput.SelectionStart + 1 + txtinput.SelectionLength)
                        If Len(Trim(txtdummy.Text)) > Val(dr1) Then
                            txtmsg = "Length should not be greater than " & dr1 & "." & vbCrLf & "So last entered digit '" & Chr(KeyAscii) & "' not accepted"
                            If ay_First_part >= 2018 Then
                                dr2 = ReturnToolTipText_Spacescolumn(msfg1)
                                If Trim(dr2) <> "" Then
                                    txtmsg = dr2
                                End If
                            End If
                            Call showtooltip(msfg1, txtmsg, pictooltip, lbltooltip)
                            KeyAscii = 0
                        End If
                    End If
                End If
            End If

        ElseIf Mid(Trim(datafmt), 1, 1) = "L" Then
            ' With the "P" control, tempstring takes Pre_Text_Change_Event's result for the key
            ' and is passed to LockedListKeyPress. Without that control, every key is dropped.
            If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) = True Then
                tempstring = Pre_Text_Change_Event(txtinput, KeyAscii)
                If KeyAscii = System.Windows.Forms.Keys.Escape Then
                    ' On Escape, if LockedListLostfocus returns true, the list is committed as if
                    ' Enter were pressed in lstsalaryitems. Otherwise the key is dropped when
                    ' LockedListFocusIfEmpty returns true.
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                        lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(ChrW(Keys.Return)), False) 'use this call only....dnt earse.
                    Else
                        If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist) Then
                            KeyAscii = 0
                        End If
                    End If
                Else
                    ' If LockedListKeyPress returns true, the key goes on. Otherwise it is dropped
                    ' and help is shown. Below 2019, a "±FS±" marker in column 20 brings up
                    ' tooltiphelpselect. From 2019, displaytooltip runs when column 24 of
                    ' msfg1.RowSel is neither blank nor "-", and a generic hint appears only if
                    ' nothing else was shown.
                    If LockedListKeyPress(msfg1, tempstring, rssublist, rowsel, colsel) Then 'to fill other lockedcol (when not to be filled)
                    Else
                        KeyAscii = 0
                        If ay_First_part < 2019 Then
                            If InStr(1, msfg1.TextMatrix(rowsel, 20), "±FS±") > 0 Then
                                Call tooltiphelpselect(msfg1, pictooltip, lbltooltip)
                                If Trim(lbltooltip.Text) <> "" Then
                                    pictooltip.BringToFront()
                                End If
                            End If
                        Else
                            If Trim(msfg1.TextMatrix(rowsel, colsel)) = "" Or ay_First_part >= 2019 Then
                                If Not Trim(msfg1.TextMatrix(msfg1.RowSel, 24)) = "" And Not Trim(msfg1.TextMatrix(msfg1.RowSel, 24)) = "-" Then
                                    Call displaytooltip(msfg1, msfg1.RowSel, pictooltip, lbltooltip, blnListDisplayed)
                                End If
                            End If
                            If Not (blnListDisplayed) And Not lbltooltip.Visible Then
                                Call showtooltip(msfg1, "Please select item from the list", pictooltip, lbltooltip)
                            End If
                            blnListDisplayed = False 'back to false
                        End If
                    End If
                End If
            Else
                KeyAscii = 0
            End If
            ' And binds tighter than Or, so this runs for a dropped key with empty tempstring, or
            ' for Escape. For a "TDS:" caption, F4 is replayed through txtinput_KeyDown, and on
            ' Escape the list and editor are hidden. The key is dropped in both branches.
            If tempstring = "" And KeyAscii = 0 Or KeyAscii = System.Windows.Forms.Keys.Escape Then
                If UCase(Mid(Trim(lbltooltip2.Text), 1, 4)) = "TDS:" Then
                    txtinput_KeyDown(txtinput, New KeyEventArgs(Keys.F4))
                    If KeyAscii = System.Windows.Forms.Keys.Escape Then
                        If lstsalaryitems.Visible = True Then
                            lstsalaryitems.Visible = False
                        End If
                        If txtinput.Visible = True Then
                            txtinput.Visible = False
                        End If
                    End If
                    KeyAscii = 0
                Else
                    KeyAscii = 0
                End If
            End If
        ElseIf Mid(UCase(Trim(datafmt)), 1, 1) = "W" Then
            ' W cells take no typing at all, backspace included.
            KeyAscii = 0
        End If

        If KeyAscii Then
            ' Surviving keys get a final pass through special_keypress_validations, and a
            ' non-empty result is shown as a tooltip.
            dr1 = special_keypress_validations(txtinput, KeyAscii, datafmt, msfg1)
            If dr1 <> "" Then
                Call showtooltip(msfg1, dr1, pictooltip, lbltooltip)
            End If
        End If

        If KeyAscii Then
            ' txtContent keeps the last accepted character.
            txtContent = Chr(KeyAscii)
        End If

        ' Every key that gets this far, accepted or dropped, sets changeflag and clears
        ' traverseflag. Early exits skip both.
        traverseflag = False
        changeflag = True
        GoTo exithere
processerror:
        ' The error is logged through MsgLog with the handler's name, and control falls into
        ' exithere.
        Call MsgLog(Err.Description & Space(10) & "txtinput_KeyPress", False, True)

exithere:
        ' Writing back Chr(0) together with Handled = True stops the TextBox from inserting
        ' anything.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


End Class
