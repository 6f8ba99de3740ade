' Runs the grid's floating text editor (txtinput) over the selected cell of msfg1 at rowsel and
' colsel. On each text change it resizes the editor to fit the cell, may run I/O conversion, caps
' the value against the row's limit, writes the text into the cell, filters non-numeric input by
' the row's validity code, and passes changed values to makeinputfinal. Click, DoubleClick and
' Enter handle caret position, sub-window navigation and focus state. The handlers share the
' form's row and column selection, placetxtflag, changeflag and txtContent, and every handler logs
' errors through msglog.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Compatibility
Imports AxwingridCAERPV1
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region "'VARIABLE DECLARATIONS'"
#End Region
	
	
	Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
		
		On Error GoTo ErrHandler
		dim io_search_allowed as boolean
		Dim searchstr As String
		Dim limitindex As Integer
		Dim xindexstr As String
        Dim m As Double
		Dim mystr As String
        Dim x As Integer
        Dim saveavoid As Byte
        Dim iorecord As String = ""

        ' Leaves early while the form is initializing or locked, so no grid cell is written in
        ' those states.
        If IsInitializing Then
            Exit Sub
        End If

        If islocked Then
            Exit Sub
        End If

        ' The pictooltip font is made to match txtinput so that txtsettings measures the text as
        ' the editor draws it.
        If txtinput.Visible Then
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, txtinput.Font.Name)
            pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, txtinput.Font.SizeInPoints)
            pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, txtinput.Font.Bold)
            pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, txtinput.Font.Italic)
            ' Room left = CellWidth minus the editor's offset from the cell's left edge, in twips.
            ' With a cell of 1500 and an offset of 15, room is 1485. Text measuring 2000 widens
            ' the editor to 2000; otherwise an editor wider than 1485 shrinks to 1485.
            If txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), pictooltip, False, True))
            Else
                If VB6.PixelsToTwipsX(txtinput.Width) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                    txtinput.Width = VB6.TwipsToPixelsX(msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)))
                End If
            End If
        End If

        'due to the following if two statements temporary fix done
        If UCase(Trim(txtinput.Text)) = "TXTINPUT" Then Exit Sub
        If placetxtflag Then
            ' While placetxtflag is set (text placed by code), nothing further is processed.
            Exit Sub
        End If
        ''TO AUTOMATICALLY CONVERT I AND O IN O PROCESSING
        'ADDED IN VERSION TELVANIX087 30 JULY 2015
        If txtinput.Visible Then
            If IsIOCell(msfg1, rowsel, colsel, iorecord, "", "", "", "", "") = True Then
                If (iorecord = "O" Or iorecord = "") Then
                    Dim l As Integer
                    'IF The IO SKIP EXISTS then dont do anything if I or O
                    l = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                    If l > 0 Then
                        If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), l + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (l + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",") > 0 Then
                            io_search_allowed = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If

                    End If

                    If io_search_allowed = False Then
                        If isiocolornrcell(msfg1, rowsel, colsel, "", "") = True Then
                            io_search_allowed = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                    'To resolve the blink and trailing of the >ttL>tv
                    If Not io_search_allowed Then
                        ' Only when neither test allowed conversion is the user asked. A No answer
                        ' clears and hides the editor, sets IORetainOutput to 1 and returns before
                        ' anything is written to the grid.
                        If MsgWelrezo("171", "", "", "") = MsgBoxResult.No Then

                            ' Setting Text raises TextChanged again. placetxtflag is held True
                            ' around it so that nested call leaves at once.
                            placetxtflag = True
                            txtinput.Text = ""
                            placetxtflag = False
                            txtinput.Visible = False
                            IORetainOutput = 1
                            Exit Sub
                        Else
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                End If
            End If
        Else
            If IsIOCell(msfg1, rowsel, colsel, iorecord, "", "", "", "", "") = True Then
                If (iorecord = "O" Or iorecord = "") Then

                    ' With the editor hidden, conversion to "I" runs directly.
                    ' AvoidIOProcessFormula is forced to 1 for the call and then restored to its
                    ' saved value.
                    saveavoid = AvoidIOProcessFormula
                    AvoidIOProcessFormula = 1
                    Call convert_IO_Click_event(msfg1, rowsel, colsel, "I", False, "")
                    AvoidIOProcessFormula = saveavoid
                End If
            End If
        End If


        ' The limit check applies outside column 1 when column 15 contains "LIMIT".
        If colsel <> 1 Then
            If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 15))), "LIMIT") > 0 Then
                searchstr = Trim(msfg1.TextMatrix(rowsel, 19))
                ' A column 19 value containing "." is resolved to a row index through
                ' searchforindex. The limit is then read from that row, at the column named in its
                ' column 12. A "-" or blank value gives row 0.
                If InStr(1, searchstr, ".") > 0 Then
                    If Len(Trim(msfg1.TextMatrix(rowsel, 8))) <> Len(searchstr) Then
                        If searchstr = "-" Or searchstr = "" Then
                            xindexstr = 0
                        Else
                            limitindex = ReturnSearchHead(msfg1, rowsel, searchstr)
                            xindexstr = searchforindex(msfg1, searchstr, rowsel, limitindex, False, 0, "")
                        End If
                    Else
                        ' This is a string comparison, not a numeric one. It picks 10 or 2 as the
                        ' index argument passed to searchforindex.
                        If Trim(msfg1.TextMatrix(rowsel, 8)) > searchstr Then
                            xindexstr = searchforindex(msfg1, searchstr, rowsel, 10, False, 0, "")
                        Else
                            xindexstr = searchforindex(msfg1, searchstr, rowsel, 2, False, 0, "")
                        End If
                    End If
                    m = Val(Trim(msfg1.TextMatrix(xindexstr, Val(Trim(msfg1.TextMatrix(xindexstr, 12))))))
                    If Math.Abs(Val(Trim(txtinput.Text))) > m Then
                        Call MsgWelrezo("172", "validlimit", CStr(m), "")
                        txtinput.Text = CStr(m)
                    End If
                Else
                    ' The limit is compared with the absolute value. With a limit of 500, input
                    ' "-700" becomes "500". The message is skipped when column 17 contains "+",
                    ' but the value is still capped.
                    m = Val(Trim(msfg1.TextMatrix(rowsel, 19)))
                    If Math.Abs(Val(Trim(txtinput.Text))) > m Then
                        If InStr(1, msfg1.TextMatrix(rowsel, 17), "+") > 0 Then
                            'It is adjusted in under
                        Else
                            Call MsgWelrezo("172", "validlimit", CStr(m), "")
                        End If
                        txtinput.Text = CStr(m)
                    End If
                End If
            End If
            'for clearing the user defined system result(s)
            If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 0 Then
                ' "USER" is removed first. If the character just before the first "R" equals
                ' colsel and the input is blank, the cell one column to the right is cleared, so
                ' "2R" with colsel 2 clears column 3. Only one digit is read.
                If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 1 AndAlso Val(Mid$(Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) = colsel And Trim(txtinput.Text) = "" Then
                    msfg1.TextMatrix(rowsel, Val(Mid$(Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) + 1) = ""
                End If
            End If

        End If


        ' mystr is a validity code computed from columns 11 and 15. Its first letter decides the
        ' list and filter behaviour below, and it is computed again after the cell is written.
        mystr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)

        setflags_forfile_edit(False)


        If Trim(msfg1.TextMatrix(rowsel, 11)) <> "1" Then
            ' The first digit of column 8 selects which rssalaryitems recordset feeds the list
            ' box.
            x = Val(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1))

            If Mid(Trim(mystr), 1, 1) <> "D" Then
                If Not avoid_change_list Then
                    Call selectfromlist(msfg1, txtinput.Text, lstsalaryitems, rssalaryitems(x), rowsel, colsel, False, False, False, False)
                    Call displaylistbox()
                End If
            End If
        End If
        traverseflag = False
        ' changeflag is set only outside column 1, when the trimmed text differs from txtContent.
        ' It is never reset here, so a commit stays pending across later keystrokes.
        If 1 <> colsel Then
            If txtContent <> Trim(txtinput.Text) Then
                changeflag = True
            End If
        End If
        'edited for a local user input value(for ttl, tvl, uses)
        If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, msfg1.TextMatrix(rowsel, 19), "USER") = 0 Then
            ' The cell text up to and including its first ":" is kept, so "TTL: 40" with input
            ' "55" becomes "TTL: 55". Otherwise the first letter is upper-cased.
            msfg1.TextMatrix(rowsel, colsel) = Mid(msfg1.TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.TextMatrix(rowsel, colsel), ":")) & " " & Trim(txtinput.Text)
        Else
            msfg1.TextMatrix(rowsel, colsel) = UCase(VB.Left(Trim(txtinput.Text), 1)) & Mid(Trim(txtinput.Text), 2)
        End If

        mystr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        If Mid(Trim(mystr), 1, 1) = "N" OrElse Mid(Trim(mystr), 1, 1) = "K" OrElse Mid(Trim(mystr), 1, 1) = "B" Then
            If Mid(Trim(mystr), 1, 2) <> "KC" Then
                If Trim(txtinput.Text) = "-" Then txtinput.Text = ""
            End If
        End If


        ' The cell has already been written by this point. Non-numeric text exits before the undo
        ' save and the commit. The text is cleared unless it contains C, L or T or starts with
        ' "=".
        If Mid(Trim(mystr), 1, 1) = "N" OrElse Mid(Trim(mystr), 1, 1) = "M" OrElse Mid(Trim(mystr), 1, 1) = "B" Then
            If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 15))), "N") > 0 OrElse Mid(Trim(mystr), 1, 1) = "B" Then
                If Not IsNumeric(Trim(txtinput.Text)) And Not Trim(txtinput.Text) = "-" And Not Trim(txtinput.Text) = "" Then
                    If Not (InStr(1, txtinput.Text, "C") > 0 Or InStr(1, txtinput.Text, "L") > 0 Or InStr(1, txtinput.Text, "T") > 0 Or InStr(1, txtinput.Text, "=") = 1) Then txtinput.Text = ""
                    Exit Sub

                End If
            End If
        End If
        If Mid(Trim(mystr), 1, 1) = "K" Then
            If Not IsNumeric(Trim(txtinput.Text)) Then txtinput.Text = ""
        End If


        'for undo saved
        If UndoEventInProgress = 0 Then NewValue_forUndoSave = txtinput.Text
        If changeflag Then Call makeinputfinal(msfg1, rowsel, colsel, "txtinput_Change")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_Change", False, True)
    End Sub
	
	
	
	
	Private Sub txtinput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Click
		
		On Error GoTo ErrHandler
		Dim ll As String
		Dim j As Integer
		
		' In a column 1 list cell without ":", a caret placed before the first double space is
		' moved past it. For "CODE  Name", InStr returns 5, so any caret below 6 moves to 6, just
		' before "N".
		If colsel = 1 Then
			j = 1
			ll = DefaultListCheck(msfg1, rowsel, 1, 0)
			If InStr(j, ll, "LIST") > 0 Then
				If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") = 0 Then
					If (txtinput.SelectionStart < InStr(1, LTrim(txtinput.Text), "  ") + 1) Then
						If Not InStr(1, LTrim(txtinput.Text), "  ") = 0 Then
							txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
						End If
					End If
				End If
			End If
		End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtinput_Click", False, True)
	End Sub

    Private Sub txtinput_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.DoubleClick

        On Error GoTo ErrHandler
        Dim currentlimit As String
        Dim mystr As String
        currentlimit = ""

        ' A non-empty validation message is shown and the whole text is selected for correction,
        ' without opening the sub-window.
        mystr = check_current_cell_validation(msfg1, txtinput, "", 0, False, False, False, False, True, False, "")
        If mystr <> "" Then
            Call MsgBoxvb6(mystr, MsgBoxStyle.Information, "Welrezo")
            txtinput.Focus()
            txtinput.SelectionStart = 0
            txtinput.SelectionLength = Len(txtinput.Text)
            Exit Sub
        End If
        currentlimit = Trim(msfg1.TextMatrix(rowsel, 17))
        ' Any "+" suffix is removed, so "L5+2" is passed on as "L5". The ">bv" marker is appended
        ' to proc_stack before navigating.
        If InStr(1, currentlimit, "+") > 0 Then
            currentlimit = Mid(currentlimit, 1, InStr(1, currentlimit, "+") - 1)
        End If
        proc_stack = proc_stack & ">bv"
        Call gotosubwindow(msfg1, "", currentlimit)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_DblClick", False, True)
    End Sub

    Private Sub txtinput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Enter

        On Error GoTo ErrHandler

        ' On entry the sub-window column count is reset to totalcolumns and the caret goes to the
        ' end of the text. dontgolostfocus is cleared only while the list box is hidden.
        totalsubwindowcolumns = totalcolumns
        txtinput.SelectionStart = Len(txtinput.Text)
        If Not lstsalaryitems.Visible Then
            dontgolostfocus = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_GotFocus", False, True)
    End Sub
End Class
