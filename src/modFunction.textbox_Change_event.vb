' Handles a text change in the edit box laid over the current grid cell (rowsel, colsel). First it
' checks whether editing may go ahead, then sizes the box to its text, and then switches the cell
' between its "I" and "O" modes. Next it caps the value against a row limit and writes the text
' into the grid. After that it applies numeric rules chosen by the row's validity code, and
' finally marks the edit and calls makeinputfinal. Module-level flags carry state across these
' steps: placetxtflag, changeflag, IORetainOutput and AvoidIOProcessFormula.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports CommonUpdate
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks
Partial Module modFunction
    Public Sub textbox_Change_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef frm As Object)
        ' Any runtime error jumps to errhand, which logs the error text tagged with this routine's
        ' name and skips every remaining step.
        On Error GoTo errhand
        Dim y As Object
        Dim iocolumn As String
        Dim index As Integer
        Dim tmp_change As Boolean
        Dim tmp_str As String
        Dim skip_pos As Integer
        Dim tmpinput As String
        Dim cell_unlocked As Boolean
        Dim list_text As String

        ' During an Excel import (flgExcelImport > 0), the UnlockWithMsg check is skipped in
        ' GST_Software 1 mode, or in mode 0 when special_sw_name is "92E".
        If flgExcelImport > 0 And GST_Software = 1 Then GoTo next_change
        If flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E" Then GoTo next_change
        y = msfg1.FindForm()
        ' A False result stops the routine before anything in the grid or the box changes.
        If UnlockWithMsg(y, 0, True, False) = False Then Exit Sub
next_change:
        iocolumn = ""

        ' If the box still holds its own name "TXTINPUT" (trimmed, any case), it has no real entry
        ' and is ignored.
        If UCase(Trim(txtinput.Text)) = "TXTINPUT" Then Exit Sub
        ' placetxtflag is set True around each programmatic clear of txtinput.Text below, so any
        ' nested run of this handler caused by that clear returns here instead of treating the
        ' blank as an entry.
        If placetxtflag Then Exit Sub

        ' A selected row beyond the grid's row count has no cell to edit.
        If rowsel > msfg1.Rows Then Exit Sub
        If txtinput.Visible Then

            ' The tooltip picture gets the box's font so that txtsettings measures the text width
            ' in the same font the box uses.
            frm.pictooltip.Font = VB6.FontChangeName(frm.pictooltip.Font, txtinput.Font.Name)
            frm.pictooltip.Font = VB6.FontChangeSize(frm.pictooltip.Font, txtinput.Font.SizeInPoints)
            frm.pictooltip.Font = VB6.FontChangeBold(frm.pictooltip.Font, txtinput.Font.Bold)
            frm.pictooltip.Font = VB6.FontChangeItalic(frm.pictooltip.Font, txtinput.Font.Italic)

            ' The room left in the cell is CellWidth minus the box's offset from the cell's left
            ' edge, in twips. For example, a 2000-twip cell with the box 150 twips in leaves 1850.
            ' If the text is wider than that, the box either grows to the text or, on
            ' frmforms/frmfbt (mode 0) or frmfbt (mode 1), is laid out again by displayTxtBox.
            If txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                If (frm.Name <> "frmforms" And frm.Name <> "frmfbt" And GST_Software = 0) Or (frm.Name <> "frmfbt" And GST_Software = 1) Then
                    txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), frm.pictooltip, False, True))
                Else
                    ' The caret position is saved before displayTxtBox and restored afterwards, so
                    ' typing continues at the same place.
                    index = txtinput.SelectionStart
                    displayTxtBox(txtinput, msfg1)
                    txtinput.SelectionStart = 0
                    txtinput.SelectionStart = index
                End If
            Else
                ' When the text fits but the box is still wider than the remaining cell space, the
                ' box shrinks back to that space.
                If VB6.PixelsToTwipsX(txtinput.Width) > msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) Then
                    txtinput.Width = VB6.TwipsToPixelsX(msfg1.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)))
                    If ((frm.Name = "frmforms" Or frm.Name = "frmfbt") And GST_Software = 0) Or (frm.Name = "frmfbt" And GST_Software = 1) Then
                        displayTxtBox(txtinput, msfg1)
                    End If
                End If
            End If

            ' IsIOCell returns the cell's mode through iocolumn. Typing into an "O" or blank-mode
            ' cell converts it to input through frm.mnu_convert_input_Click, either silently or
            ' after a confirmation, unless a rule below rejects the entry.
            If IsIOCell(msfg1, rowsel, colsel, iocolumn, "", "", "", "", "") = True Then
                If iocolumn = "O" Or iocolumn = "" Then

                    'GSTFLEX
                    If GST_Software = 1 And (msfg1.Cols > 35) Then
                        ' Rows whose column 35 "FR" value is "|1STRW|" skip the GSTFLEX check.
                        If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(rowsel, 35)), "FR", 0))) = "|1STRW|" Then GoTo PLACE_NR
                        ' The text after "GSTFLEX" plus two more characters, up to the first ")",
                        ' is split on "|". For example, "GSTFLEX(?a|b|3`4|d|e|8`9)" gives six
                        ' parts. Element 2 lists the columns to test, and element 5 lists the
                        ' guarded columns, both separated by backticks. If fewer parts are
                        ' present, the indexing raises an error that goes to errhand.
                        tmp_str = get_formula(msfg1, rowsel, 0)
                        If InStr(1, tmp_str, "GSTFLEX", CompareMethod.Text) > 0 Then
                            tmp_str = Mid(tmp_str, InStr(1, tmp_str, "GSTFLEX", CompareMethod.Text) + Len("GSTFLEX") + 2)
                            tmp_str = Mid(tmp_str, 1, InStr(1, tmp_str, ")") - 1)
                            Dim Array_limit_first, Array_limit_second As Integer
                            Dim assc() As String
                            assc = Split(tmp_str, "|")
                            If tmp_str = "" Then
                                Array_limit_first = -1
                            Else
                                Array_limit_first = UBound(assc)
                            End If
                            Dim colarray_index() As String
                            Dim colstr As String
                            colstr = assc(2)
                            colarray_index = Split(colstr, "`")
                            If colstr = "" Then
                                Array_limit_second = -1
                            Else
                                Array_limit_second = UBound(colarray_index)
                            End If
                            Dim flg_found As Boolean
                            frow = 0
                            Dim index_col As Integer
                            ' flg_found becomes True as soon as any listed column in the current
                            ' row is blank.
                            For index_col = LBound(colarray_index) To Array_limit_second
                                If Trim(msfg1.TextMatrix(rowsel, colarray_index(index_col))) = "" Then
                                    flg_found = True
                                    Exit For
                                End If
                            Next
                            ' The backtick wrapping makes the match exact: with colsel 8, "`8`" is
                            ' found in "`8`9`", while 18 is not matched by 8. If every listed
                            ' column is filled, the entry is refused: the text is cleared, the box
                            ' hidden, IORetainOutput set and message 1719 shown.
                            If InStr(1, "`" & assc(5) & "`", "`" & colsel & "`") > 0 And Not flg_found Then

                                placetxtflag = True
                                txtinput.Text = ""
                                placetxtflag = False
                                txtinput.Visible = 0
                                IORetainOutput = 1
                                MsgWelrezo("1719", "", "", "")
                                Erase assc
                                Erase colarray_index
                                Exit Sub
                            End If
                            Erase assc
                            Erase colarray_index
                        End If
                    End If
PLACE_NR:
                    ' Column 27 can hold a comma list between the first and last "$%IO_SKIP$%"
                    ' markers. For "$%IO_SKIP$%3,5$%IO_SKIP$%", Mid extracts "3,5", which becomes
                    ' ",3,5,". With colsel 5 this matches ",5,", so the cell is converted to input
                    ' without asking.
                    skip_pos = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                    If skip_pos > 0 Then

                        If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), skip_pos + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (skip_pos + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",", CompareMethod.Text) > 0 Then
                            tmp_change = True
                            frm.mnu_convert_input_Click(Nothing, New System.EventArgs())
                        End If
                    End If
                    If tmp_change = False Then
                        ' A cell that isiocolornrcell accepts is also converted silently.
                        If isiocolornrcell(msfg1, rowsel, colsel, "", "") = True Then
                            tmp_change = True
                            frm.mnu_convert_input_Click(Nothing, New System.EventArgs())
                        End If
                    End If
                    If tmp_change = False Then
                        ' Otherwise message 704 decides: answering No discards the typed text the
                        ' same way the GSTFLEX refusal does, and any other answer converts the
                        ' cell.
                        If MsgWelrezo("704", "", "", "") = vbNo Then
                            placetxtflag = True
                            txtinput.Text = ""
                            placetxtflag = False
                            txtinput.Visible = 0
                            IORetainOutput = 1
                            Exit Sub
                        Else
                            frm.mnu_convert_input_Click(Nothing, New System.EventArgs())
                        End If
                    End If
                End If
            End If
        Else
            ' With the box hidden, the cell's mode is toggled instead. When is_convert_to_output
            ' is true, an "I" cell goes to "O"; otherwise an "O" or blank cell goes to "I".
            ' AvoidIOProcessFormula is forced to 1 only for the call and then restored to the
            ' caller's value.
            If IsIOCell(msfg1, rowsel, colsel, iocolumn, "", "", "", "", "") = True Then
                If is_convert_to_output(msfg1) Then
                    If iocolumn = "I" Then
                        Dim tmpflg As Byte
                        tmpflg = AvoidIOProcessFormula
                        AvoidIOProcessFormula = 1
                        convert_IO_Click_event(msfg1, rowsel, colsel, "O", False, "")
                        AvoidIOProcessFormula = tmpflg
                    End If
                Else
                    If iocolumn = "O" Or iocolumn = "" Then
                        Dim tmpflg As Byte
                        tmpflg = AvoidIOProcessFormula
                        AvoidIOProcessFormula = 1
                        convert_IO_Click_event(msfg1, rowsel, colsel, "I", False, "")
                        AvoidIOProcessFormula = tmpflg
                    End If
                End If
            End If
        End If
        ' Column 1 edits skip the limit check and the column 19 clearing.
        If colsel = 1 Then GoTo process_complete
        ' A "LIMIT" tag in column 15 means column 19 holds the limit. If column 19 contains ".",
        ' it names another row. That row is found with searchforindex, and its limit is read from
        ' the column whose number is stored in that row's column 12.
        If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 15))), "LIMIT") > 0 Then
            Dim sl As String
            Dim start_index, issplexists As Integer
            Dim dblSplitLimit As Double
            sl = Trim(msfg1.TextMatrix(rowsel, 19))
            If InStr(1, sl, ".", CompareMethod.Binary) > 0 Then

                ' The search start depends on lengths. If column 8 and the reference differ in
                ' length, ReturnSearchHead picks the start. If they are equal, the search starts
                ' at 10 when column 8 sorts after the reference as text, otherwise at 2. A "-" or
                ' empty reference uses row 0.
                If Not Len(Trim(msfg1.TextMatrix(rowsel, 8))) = Len(sl) Then
                    If sl = "-" Or sl = "" Then
                        issplexists = 0
                    Else
                        start_index = ReturnSearchHead(msfg1, rowsel, sl)
                        issplexists = searchforindex(msfg1, sl, rowsel, start_index, False, 0, "")
                    End If
                Else
                    If (Trim(msfg1.TextMatrix(rowsel, 8)) > sl) Then
                        issplexists = searchforindex(msfg1, sl, rowsel, 10, False, 0, "")
                    Else
                        issplexists = searchforindex(msfg1, sl, rowsel, 2, False, 0, "")
                    End If
                End If
                dblSplitLimit = Val(Trim(msfg1.TextMatrix(issplexists, Val(Trim(msfg1.TextMatrix(issplexists, 12))))))
                ' The absolute value is compared, so with a limit of 500 an entry of -600 is
                ' replaced by 500, not by -500.
                If Math.Abs(Val(Trim(txtinput.Text))) > dblSplitLimit Then
                    MsgWelrezo("172", "validlimit", CStr(dblSplitLimit), "")
                    txtinput.Text = dblSplitLimit
                End If
            Else
                dblSplitLimit = Val(Trim(msfg1.TextMatrix(rowsel, 19)))
                If Math.Abs(Val(Trim(txtinput.Text))) > dblSplitLimit Then
                    ' When column 17 contains "+", the value is still capped but message 172 is
                    ' not shown.
                    If Not InStr(1, msfg1.TextMatrix(rowsel, 17), "+") > 0 Then
                        MsgWelrezo("172", "validlimit", CStr(dblSplitLimit), "")
                    End If
                    txtinput.Text = dblSplitLimit
                End If
            End If

        End If

        'b -> T 19 , user.. so copy null
        If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 0 Then
            ' After "USER" is removed, only the single character just before the first "R" is read
            ' as a column number. For example, with "3R", colsel 3 and an empty box, column 4 of
            ' the row is cleared.
            If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 1 AndAlso Val(Mid(Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) = colsel And Trim(txtinput.Text) = "" Then
                msfg1.TextMatrix(rowsel, Val(Mid(Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") - 1, 1)) + 1) = ""
            End If
        End If
process_complete:
        ' Every path that is not refused reaches this point, including column 1 edits.
        setflags_forfile_edit(False)

        ' tmpinput is the validity code built from columns 11 and 15. Its leading letters select
        ' the numeric rules further down.
        tmpinput = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        If CheckAndChangeLockedCellToEdit(msfg1, tmpinput, rowsel, colsel) Then
            cell_unlocked = True
        End If

        ' Unless flg_avoid_list is set, the sub-list is filtered by the entry. For an unlocked
        ' cell such as "Basic: 100" with "200" typed, the filter text keeps everything up to the
        ' colon, giving "Basic: 200". Otherwise the first letter is capitalized.
        If flg_avoid_list = False Then
            If cell_unlocked Then
                If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, msfg1.TextMatrix(rowsel, 19), "USER") = 0 Then
                    list_text = Mid(msfg1.TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.TextMatrix(rowsel, colsel), ":")) & " " & Trim(txtinput.Text)
                Else
                    list_text = UCase(Left(Trim(txtinput.Text), 1)) & Mid(Trim(txtinput.Text), 2)
                End If
                selectfromlist(msfg1, list_text, frm.lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
            Else
                selectfromlist(msfg1, txtinput.Text, frm.lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
            End If
        End If

        If bDontDisplayListBox = 0 Then displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 0, Nothing)
        ' traverseflag is cleared only when the text now differs from txtContent.
        If txtContent <> Trim(txtinput.Text) Then traverseflag = False
        changeflag = True
        ' The entry flag is set for the child grid or the main grid, depending on inchildwindow.
        If inchildwindow = False Then
            dataentered = True
        Else
            dataenteredinchildgrid = True
        End If

        ' The cell keeps its "label:" prefix the same way as the list text. Cells whose code
        ' starts with "AE" keep the typed case; other codes capitalize the first character.
        If InStr(1, msfg1.TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, msfg1.TextMatrix(rowsel, 19), "USER") = 0 Then
            msfg1.TextMatrix(rowsel, colsel) = Mid(msfg1.TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.TextMatrix(rowsel, colsel), ":")) & " " & Trim(txtinput.Text)

        Else
            If Mid(Trim(tmpinput), 1, 2) <> "AE" Then
                msfg1.TextMatrix(rowsel, colsel) = UCase(Left(Trim(txtinput.Text), 1)) & Mid(Trim(txtinput.Text), 2)
            Else
                msfg1.TextMatrix(rowsel, colsel) = Trim(txtinput.Text)
            End If
        End If

        ' For N, K, J and B codes other than KC, a lone "-" is cleared from the box after the grid
        ' cell has already been written.
        If Mid(Trim(tmpinput), 1, 1) = "N" OrElse Mid(Trim(tmpinput), 1, 1) = "K" OrElse Mid(Trim(tmpinput), 1, 1) = "J" OrElse Mid(Trim(tmpinput), 1, 1) = "B" Then
            If Mid(Trim(tmpinput), 1, 2) <> "KC" Then
                If Trim(txtinput.Text) = "-" Then
                    txtinput.Text = ""
                End If
            End If
        End If
        ' N and M codes with "N" in column 15, and every B code, need numeric text or "-". Any
        ' other text ends the routine before makeinputfinal. The box is cleared unless the text
        ' contains C, L or T or starts with "=".
        If Mid(Trim(tmpinput), 1, 1) = "N" OrElse Mid(Trim(tmpinput), 1, 1) = "M" OrElse Mid(Trim(tmpinput), 1, 1) = "B" Then
            If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 15))), "N") > 0 OrElse Mid(Trim(tmpinput), 1, 1) = "B" Then
                If Not IsNumeric(Trim(txtinput.Text)) = True And Not Trim(txtinput.Text) = "-" Then
                    If Not (InStr(1, txtinput.Text, "C") > 0 Or InStr(1, txtinput.Text, "L") > 0 Or InStr(1, txtinput.Text, "T") > 0 Or InStr(1, txtinput.Text, "=") = 1) Then txtinput.Text = ""
                    Exit Sub
                End If
            End If
        End If

        ' KC codes accept a number or "-"; other K and J codes accept only a number, and anything
        ' else is cleared.
        If Mid(Trim(tmpinput), 1, 1) = "K" Or Mid(Trim(tmpinput), 1, 1) = "J" Then
            If (Mid(Trim(tmpinput), 1, 2) = "KC") Then
                If Not IsNumeric(Trim(txtinput.Text)) = True And Not Trim(txtinput.Text) = "-" Then
                    txtinput.Text = ""
                End If
            Else
                If Not IsNumeric(Trim(txtinput.Text)) = True Then
                    txtinput.Text = ""
                End If
            End If
        End If
        ' While an undo is running, the undo value is not overwritten.
        If UndoEventInProgress = 0 Then
            NewValue_forUndoSave = txtinput.Text
        End If
        If changeflag = True Then
            makeinputfinal(msfg1, rowsel, colsel, "textbox_change_event")
        End If

        ' The same import cases that skipped the unlock check also skip the WM_CLOSE reset below.
        If (GST_Software = 1 And flgExcelImport > 0) Then GoTo exit_change
        If flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E" Then GoTo exit_change

        'ADDED FOR EXCEL IMPORT
        If changeflag = True Then
            ' On FRMFORMS, the main grid's row 1 WM_CLOSE cell is cleared from "YES" only when
            ' TBimportedVal is true, the export button did not start the change, and column 27
            ' lacks "$%NO_TB_IMP$%".
            If UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
                If TBimportedVal(msfg1, frm) = True Then
                    If UCase(Trim(frmmain.msfg1.TextMatrix(1, WM_CLOSE))) = "YES" Then
                        If fromExportBtn = 0 Then
                            If InStr(1, msfg1.TextMatrix(rowsel, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                                frmmain.msfg1.TextMatrix(1, WM_CLOSE) = ""
                            End If
                        End If
                    End If
                End If
            End If
        End If
exit_change:

        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "textbox_change_event", False, True)
    End Sub

End Module
