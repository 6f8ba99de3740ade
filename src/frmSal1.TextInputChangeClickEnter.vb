' Handles typing, clicking and focus on the txtinput editor that floats over the msfg1 grid in
' frmSal1. On each text change the handler does several steps in order. It widens or narrows the
' editor to fit its text and turns an output cell at (rowsel, colsel) into an input cell. It
' clamps the value to a limit taken from column 19, then writes the text back into the grid.
' Finally it filters the text by the type code from checkfordatavalidity and passes it to
' makeinputfinal. The click and enter handlers only move the caret, and all three handlers share
' form-level state such as rowsel, colsel, placetxtflag and changeflag.
#Region "Imports"

Imports VB = Microsoft.VisualBasic

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TelvaNix.modFunction
Imports TelvaNix.filemodule
Imports TelvaNix.modFunction4
Imports TelvaNix.modFunction3
Imports TelvaNix.modTB

#End Region

Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form

    Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
        Dim IsKC As Boolean
		Dim sql As String
		Dim indcolno As Integer
        Dim headcolno As Integer
        Dim input_cell_type, IsCNCell As String
        Dim tempstring, sListName, sPartNo, sI As String
        Dim iCheckKey, iStrPos As Integer
        Dim strPartSpecific, str_extract, lcLimit, sMsg, sSwitch, sHead As String
        Dim lcLimitNumeric As Double
        Dim OrigIO_Scan As Byte
        Dim IsTextBoxChanged As Boolean
        Dim avoidIO_spcl As Boolean
        On Error GoTo changerror
        Const conMethodName As String = "txtinput_TextChanged"
        If IsInitializing = True Then Exit Sub

        If Not UnlockWithMsg(Me, 0, True, False) Then Exit Sub

        ' The literal "TXTINPUT" in any case, or a raised placetxtflag, stops all processing
        ' before the grid is touched.
        If VB.UCase(VB.Trim(txtinput.Text)) = "TXTINPUT" Or placetxtflag = True Then Exit Sub
        If rowsel > msfg1.Rows Then Exit Sub
        cmdSave.Enabled = True
        tempstring = ""

        ' The editor's font is copied onto pictooltip so that txtsettings measures the text in the
        ' same font the editor shows.
        If txtinput.Visible = True Then
            'Just a precaution
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, txtinput.Font.Name)
            pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, txtinput.Font.SizeInPoints)
            pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, txtinput.Font.Bold)
            pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, txtinput.Font.Italic)
            ' The free width is CellWidth minus the editor's offset from the cell's left edge. For
            ' example, a 1500-twip cell with a 100-twip offset leaves 1400. Text measuring 2000
            ' widens the editor to 2000 only if that still ends 600 twips inside the form.
            If txtsettings(VB.LTrim(txtinput.Text), pictooltip, False, True) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                If txtsettings(VB.LTrim(txtinput.Text), pictooltip, False, True) <= VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600 Then
                    txtinput.Width = VB6.TwipsToPixelsX(txtsettings(VB.LTrim(txtinput.Text), pictooltip, False, True))
                End If
            ElseIf VB6.PixelsToTwipsX(txtinput.Width) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                If txtsettings(VB.LTrim(txtinput.Text), pictooltip, False, True) <= VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600 Then
                    txtinput.Width = VB6.TwipsToPixelsX(msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)))
                End If
            End If
            ' IsIOCell returns the cell's I/O flag through tempstring, and "O" or an empty flag
            ' means the cell must be made an input before the typed value is kept.
            If IsIOCell(msfg1, rowsel, colsel, tempstring, "", "", "", "", "") = True Then
                If tempstring = "O" Or tempstring = "" Then

                    ' Column 27 may carry a comma list of columns between the first and last
                    ' "$%IO_SKIP$%" markers. Wrapping both the list and colsel in commas makes the
                    ' match exact: for the list "3,12", colsel 3 matches but 1 or 2 does not.
                    ' Listed columns are converted without a prompt.
                    indcolno = InStr(1, msfg1.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                    If indcolno > 0 Then
                        If InStr(1, "," & Mid(msfg1.get_TextMatrix(rowsel, 27), indcolno + Len("$%IO_SKIP$%"), InStrRev(msfg1.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", , CompareMethod.Text) - (indcolno + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",", CompareMethod.Binary) > 0 Then
                            avoidIO_spcl = True
                            mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If

                    If avoidIO_spcl = False Then
                        If isiocolornrcell(msfg1, rowsel, colsel, "", "") = True Then
                            avoidIO_spcl = True
                            mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If

                    ' When neither silent case applies, message "171" is shown. A No answer
                    ' empties and hides the editor and resets IORetainOutput before anything is
                    ' written to the grid.
                    If avoidIO_spcl = False Then
                        'The block below checks that we really can say that the cell is an input cell.
                        If MsgWelrezo("171", "", "", "") = vbNo Then
                            placetxtflag = True
                            txtinput.Text = ""
                            placetxtflag = False
                            txtinput.Visible = False
                            IORetainOutput = 1 'Reset the ability to toggle the I/O
                            Exit Sub
                        End If
                        Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                    End If

                End If
            End If
        Else
            'If we at least have selected the cell, then if it is an O cell, then we shall make it
            'input anyway
            If IsIOCell(msfg1, rowsel, colsel, tempstring, "", "", "", "", "") = True Then
                If tempstring = "O" Or tempstring = "" Then
                    ' With the editor hidden the cell is converted directly. AvoidIOProcessFormula
                    ' is forced to 1 only for this call, and the earlier value is restored
                    ' afterwards.
                    OrigIO_Scan = AvoidIOProcessFormula
                    AvoidIOProcessFormula = 1
                    convert_IO_Click_event(msfg1, rowsel, colsel, "I", False, "")
                    AvoidIOProcessFormula = OrigIO_Scan
                End If
            End If
        End If
        ' Column 1 skips the limit and head-cell steps.
        If colsel = 1 Then
            GoTo ChangeExit
        End If
        'checking the limit keyword here
        If InStr(1, VB.UCase(VB.Trim(msfg1.get_TextMatrix(rowsel, 15))), "LIMIT") > 0 Then
            lcLimit = VB.Trim(msfg1.get_TextMatrix(rowsel, 19))
            If InStr(1, lcLimit, ".") > 0 Then
                If Len(VB.Trim(msfg1.get_TextMatrix(rowsel, 8))) <> Len(lcLimit) Then
                    ' A "-" or empty limit gives headcolno 0, so the limit is read from row 0. If
                    ' column 8 has the same length as the limit, a string comparison chooses
                    ' search key 10 or 2.
                    If lcLimit = "-" Or lcLimit = "" Then
                        headcolno = 0
                    Else
                        iCheckKey = ReturnSearchHead(msfg1, rowsel, lcLimit)
                        headcolno = searchforindex(msfg1, lcLimit, rowsel, iCheckKey, False, 0, "")
                    End If
                Else
                    If VB.Trim(msfg1.get_TextMatrix(rowsel, 8)) > lcLimit Then
                        headcolno = searchforindex(msfg1, lcLimit, rowsel, 10, False, 0, "")
                    Else
                        headcolno = searchforindex(msfg1, lcLimit, rowsel, 2, False, 0, "")
                    End If
                End If
                ' Val reads only leading numeric text, so "250 max" yields 250 and text with no
                ' leading number yields 0.
                lcLimitNumeric = Val(VB.Trim(msfg1.get_TextMatrix(headcolno, Val(VB.Trim(msfg1.get_TextMatrix(headcolno, 12))))))
                ' The absolute value is compared, so -300 against 250 is over the limit and is
                ' replaced by the positive limit 250.
                If Math.Abs(Val(VB.Trim(txtinput.Text))) > lcLimitNumeric Then
                    sMsg = "172"
                    sSwitch = "validlimit"
                    str_extract = lcLimitNumeric
                    sListName = ""
                    MsgWelrezo(sMsg, sSwitch, str_extract, sListName)
                    txtinput.Text = lcLimitNumeric
                End If
            Else
                lcLimitNumeric = Val(VB.Trim(msfg1.get_TextMatrix(rowsel, 19)))
                If Math.Abs(Val(VB.Trim(txtinput.Text))) > lcLimitNumeric Then
                    ' A "+" in column 17 only suppresses the message; the value is still clamped.
                    If InStr(1, msfg1.get_TextMatrix(rowsel, 17), "+") <= 0 Then
                        'do not display this message if end user wants to over-ride the limit by representing Head cell as a composite cell
                        sMsg = "172"
                        sSwitch = "validlimit"
                        str_extract = lcLimitNumeric
                        sListName = ""
                        MsgWelrezo(sMsg, sSwitch, str_extract, sListName)
                    End If
                    txtinput.Text = lcLimitNumeric

                End If
            End If
        End If
        'If this is a cell in which user has manually input a value, it is no longer a index driven cell
        If InStr(1, Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), "R") > 0 Then
            'Only if the given column type is in the HEAD cell and the value is being deleted, then we renove
            ' the user input value from input cell details.
            If InStr(1, Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), "R") > 1 AndAlso Val(Mid(Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) = colsel And VB.Trim(txtinput.Text) = "" Then
                msfg1.set_TextMatrix(rowsel, CInt(Val(Mid(Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.get_TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) + 1), "")
            End If
        End If
        '
ChangeExit:
        setflags_forfile_edit(False)

        'cell locking feature
        Dim temp, return_string As String
        ' The first one or two letters of temp (N, M, K, J, B, KC, AE) drive every filter below.
        ' When CheckAndChangeLockedCellToEdit returns True, selectfromlist receives composed text
        ' instead of the raw editor text.
        temp = checkfordatavalidity(VB.Trim(msfg1.get_TextMatrix(rowsel, 11)), VB.Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
        If CheckAndChangeLockedCellToEdit(msfg1, temp, rowsel, colsel) Then IsTextBoxChanged = True

        'cell locking feature

        'Call the selectfromlist procedure after both lockedcell,calculated cell and partno checks
        If flg_avoid_list = False Then
            If IsTextBoxChanged = True Then
                If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, msfg1.get_TextMatrix(rowsel, 19), "USER") = 0 Then
                    ' A cell such as "Basic: 100" with no USER in column 19 keeps its prefix up to
                    ' the colon, so typing 200 gives "Basic: 200". Other text is trimmed and its
                    ' first letter is capitalised.
                    return_string = Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & VB.Trim(txtinput.Text)
                Else
                    return_string = UCase(VB.Left(VB.Trim(txtinput.Text), 1)) & Mid(VB.Trim(txtinput.Text), 2)
                End If
                selectfromlist(msfg1, return_string, lstSalaryItems, rssublist, rowsel, colsel, False, False, False, False)
            Else
                selectfromlist(msfg1, txtinput.Text, lstSalaryItems, rssublist, rowsel, colsel, False, False, False, False)
            End If

        End If
        ' delete_button_pressed suppresses the list box for one change only and is cleared here.
        If delete_button_pressed = False Then
            If bDontDisplayListBox = 0 Then
                Call displaylistbox_common(msfg1, lstSalaryItems, txtinput, pictooltip, 0, Nothing)
            End If
        Else
            delete_button_pressed = False
        End If

        'traverseflag sets automatically in frmlist_list_click event on by the system and turned off by the system on leaving the cell
        'this below condition basically checks if someone has traversed using the list box
        If txtContent <> Trim(txtinput.Text) Then
            traverseflag = False
        End If
        ' changeflag is set here and is the gate for makeinputfinal at the end.
        changeflag = True
        dataentered = True
        If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, msfg1.get_TextMatrix(rowsel, 19), "USER") = 0 Then
            msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & VB.Trim(txtinput.Text))
        Else
            ' Codes starting with AE keep the text exactly as typed; other codes have the first
            ' letter capitalised.
            If Mid(VB.Trim(temp), 1, 2) <> "AE" Then
                msfg1.set_TextMatrix(rowsel, colsel, UCase(VB.Left(VB.Trim(txtinput.Text), 1)) & Mid(VB.Trim(txtinput.Text), 2))
            Else
                msfg1.set_TextMatrix(rowsel, colsel, VB.Trim(txtinput.Text))
            End If
        End If
        ' For N, K, J and B codes, but not KC, a lone "-" is cleared after the grid write. The
        ' nested change event then writes the emptied text.
        If Mid(VB.Trim(temp), 1, 1) = "N" OrElse Mid(VB.Trim(temp), 1, 1) = "K" OrElse Mid(VB.Trim(temp), 1, 1) = "J" OrElse Mid(VB.Trim(temp), 1, 1) = "B" Then
            If Mid(VB.Trim(temp), 1, 2) <> "KC" Then
                If VB.Trim(txtinput.Text) = "-" Then
                    txtinput.Text = ""
                End If
            End If
        End If
		' For M, for N when column 15 contains N, and for B, text that is non-numeric, not "-" and
		' not empty ends the handler before the undo value is saved and before makeinputfinal.
		' Such text is also cleared unless it contains C, L or T or starts with "=".
		If Mid(VB.Trim(temp), 1, 1) = "N" OrElse Mid(VB.Trim(temp), 1, 1) = "M" OrElse Mid(VB.Trim(temp), 1, 1) = "B" Then
            If InStr(1, VB.UCase(VB.Trim(msfg1.get_TextMatrix(rowsel, 15))), "N") > 0 OrElse Mid(VB.Trim(temp), 1, 1) = "B" Then

                If Not IsNumeric(VB.Trim(txtinput.Text)) And VB.Trim(txtinput.Text) <> "-" And VB.Trim(txtinput.Text) <> "" Then
                    'In case we have +C or C or =
                    If Not (InStr(1, txtinput.Text, "C") > 0 Or InStr(1, txtinput.Text, "L") > 0 Or InStr(1, txtinput.Text, "T") > 0 Or InStr(1, txtinput.Text, "=") = 1) Then
                        txtinput.Text = ""
                    End If
                    Exit Sub
                End If
            End If
        End If

        ' KC accepts only numbers or "-". J text starting with "=" is kept. Any other K or J text
        ' must be numeric or it is cleared.
        If Mid(VB.Trim(temp), 1, 1) = "K" Or Mid(VB.Trim(temp), 1, 1) = "J" Then
            If Mid(VB.Trim(temp), 1, 2) = "KC" Then
                If Not IsNumeric(VB.Trim(txtinput.Text)) And VB.Trim(txtinput.Text) <> "-" Then
                    txtinput.Text = ""
                End If
            Else
                If Mid(VB.Trim(temp), 1, 1) = "J" And InStr(1, txtinput.Text, "=") = 1 Then
                Else
                    If Not IsNumeric(VB.Trim(txtinput.Text)) Then
                        txtinput.Text = ""
                    End If
                End If
            End If
        End If

        ' The undo value is recorded only while no undo is being replayed, so a replay does not
        ' overwrite it.
        If UndoEventInProgress = 0 Then
            NewValue_forUndoSave = txtinput.Text
        End If
        If changeflag = True Then makeinputfinal(msfg1, rowsel, colsel, "frmsal1_txtinput_Change")
        Exit Sub


' A runtime error logs its description with the handler name and skips the remaining steps, so the
' grid may be left partly updated.
changerror: 
        msglog((Err.Description & Space(10) & "txtinput_Change"), False, True)
    End Sub

    Private Sub txtinput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Click
        Const conMethodName As String = "txtinput_Click"
        On Error GoTo clickerror

        ' For column 1 list cells whose grid text has no colon, a click before the first double
        ' space is moved past it. In "Basic  Pay" the double space starts at position 6, so the
        ' caret goes to index 7, just before "Pay".
        If colsel = 1 Then
            If InStr(1, DefaultListCheck(msfg1, rowsel, colsel, 0), "LIST") > 0 And InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") = 0 Then
                If txtinput.SelectionStart < InStr(1, VB.LTrim(txtinput.Text), "  ") + 1 And InStr(1, VB.LTrim(txtinput.Text), "  ") <> 0 Then
                    'if we have "-" then in the beginning then it is improper, we should also take care of it here
                    txtinput.SelectionStart = InStr(1, VB.LTrim(txtinput.Text), "  ") + 1
                End If
            End If
        End If

        Exit Sub
clickerror: 
        msglog((Err.Description & Space(10) & "txtinput_Click"), False, True)
    End Sub

    Private Sub txtinput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Enter
        'Place your cursor at the end of text so that people are directed to edit only the last part of a cell's value
        'and do not change any spaces or something in the beginning for a part respresentative label which has been
        'intended so.
        On Error GoTo enterror
        ' Places the caret after the last character, so that typing starts at the end of any
        ' prepared label.
        txtinput.SelectionStart = VB.Len(txtinput.Text)
        Exit Sub

enterror:
        msglog((Err.Description & Space(10) & "txtinput_GotFocus"), False, True)
    End Sub

End Class
