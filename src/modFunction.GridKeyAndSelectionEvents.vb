' Drives keyboard and selection handling for an editing grid whose hidden columns carry per-row
' metadata: column 11 lists input columns, 10 and 20 describe column controls, 9, 14 and 17 gate
' row copying, 12 and 23 steer colouring, and 27 holds text tags. Key-down codes route to the
' editing textbox, item lists, child or linked windows, row copy, cut and paste, find, and links,
' while typed characters are filtered and, for input cells, moved into the textbox. Row or column
' moves recolour the selected text, and selection changes collapse the selection and hide
' tooltips. The handlers share module-level state such as rowsel, colsel, GST_Software and the
' filemodule edit flags, and each sub logs and swallows its own errors.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module modFunction
    ''' <summary>
    ''' Handles a key-down on the grid by key and modifier, where Shift 1 is the Shift key and 2 is
    ''' Ctrl. Branches that hand off to the textbox, a linked window or the mouse handler return
    ''' early; every other path, including keys no branch matches, ends by calling
    ''' frm.makeinvisible.
    ''' </summary>
    Public Sub grid_keydown_event(ByRef KeyCode As Integer, ByRef Shift As Integer, ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)

        On Error GoTo gridkeydown_err 'error trap added on 26 jun 08
        Dim curRow, curCol, index As Integer
        Dim newtxt As String

        Dim fbtGrid As AxwingridCAERPV1.Axwingrid
        Dim frm1 As Object
        Dim X As Boolean
        ' frm1 is the grid's own form, used only to reach its msfg_fbt grid for F11.
        frm1 = msfg1.FindForm

        ' Row and column are read once, so the branches below act on the cell that had focus when
        ' the key went down.
        curRow = msfg1.Row
        curCol = msfg1.Col
        ' Shift+Enter and plain Enter move to the previous or next input cell and return at once,
        ' skipping makeinvisible.
        If Shift = 1 And KeyCode = Keys.Enter Then
            previousinputbox(msfg1, txtinput, curRow, curCol)
            Exit Sub
        ElseIf Shift = 0 And KeyCode = Keys.Enter Then
            nextinputbox(msfg1, txtinput, curRow, curCol, False, False, False)
            Exit Sub
        Else
            If KeyCode = Keys.F3 And Shift = 0 Then
                ' The row's column 11 and 15 entries and the current column go to
                ' checkfordatavalidity; the first letter of its result is the cell type tested
                ' next.
                newtxt = checkfordatavalidity(Trim(msfg1.TextMatrix(msfg1.Row, 11)), Trim(msfg1.TextMatrix(msfg1.Row, 15)), msfg1.Col)
                ' An L or W cell in a column with a "P" control in column 10 gets no list; any
                ' other cell has its list filled from rssublist, then checkforaddrow runs.
                If Not ((Mid(Trim(newtxt), 1, 1) = "L" Or Mid(Trim(newtxt), 1, 1) = "W") And ThisColHasControl(msfg1.TextMatrix(msfg1.Row, 10), "P", msfg1.Col, "", False)) Then
                    Add_items_to_List(msfg1, rssublist, (msfg1.Row), (msfg1.Col), Nothing)
                    checkforaddrow(msfg1, 0)
                End If
            ElseIf Shift = 0 And KeyCode = Keys.F2 Then
                ' F2 opens the editor only when the column number appears in column 11 and the
                ' input position found is this column; it then replays F4 into the textbox handler
                ' as if F4 were pressed there.
                If InStr(1, Trim(msfg1.TextMatrix(curRow, 11)), CStr(curCol)) > 0 Then
                    index = checkwhetherinputposition(msfg1, curRow, curCol)
                    If index = curCol Then
                        placetxtinput(msfg1, txtinput, curRow, curCol)
                        textbox_KeyDown_event(Keys.F4, 0&, frm, msfg1, txtinput) ' code added on 20 mAY 09
                        Exit Sub
                    End If
                End If
            ElseIf Shift = 0 And KeyCode = Keys.F4 Then
                ' F4 runs the same test with Is_str_Existing split on commas and
                ' checkwhetherinputexists, then passes its own key on to the textbox.
                If Is_str_Existing(msfg1.TextMatrix(curRow, 11), curCol, ",") Then
                    index = checkwhetherinputexists(msfg1, curRow, curCol)
                    If index = curCol Then
                        placetxtinput(msfg1, txtinput, curRow, curCol)
                        textbox_KeyDown_event(KeyCode, 0&, frm, msfg1, txtinput)
                        Exit Sub
                    End If
                End If
            ElseIf Shift = 0 And KeyCode = Keys.Delete Then
                'function added on 29-mar-2006 for copying a text into ctrl column using delete key
                If InStr(1, Trim(msfg1.TextMatrix(curRow, 11)), CStr(curCol)) > 0 Then
                    index = checkwhetherinputexists(msfg1, curRow, curCol)
                    ' X starts True so an empty cell needs no unlock prompt; a non-empty cell must
                    ' pass UnlockWithMsg mode 2 first.
                    X = True ' code added on 09 feb 08
                    If index = curCol And msfg1.Text <> "" Then
                        X = UnlockWithMsg(frm, 2, False, False)
                    End If
                    If index = curCol And X = True Then 'code modified on 09 feb 08
                        If msfg1.Text <> "" Then
                            placetxtinput(msfg1, txtinput, curRow, curCol)
                            txtinput.Focus()
                            txtinput.SelectionLength = 0
                            filemodule.traverseflag = False
                            filemodule.changeflag = True   ' code added on 19 jun 08
                            ' In SendKeys notation these are Ctrl+Shift+Home then Backspace: with
                            ' the selection emptied just above, they select from the caret back to
                            ' the start of the textbox and erase it.
                            SendKeysNew("^+{HOME}", False)
                            SendKeysNew("{BS}", False)
                            Exit Sub
                        End If
                    End If
                End If
            ElseIf Shift = 0 And KeyCode = Keys.F11 Then
                ' F11 works only on the forms named FRMFBT and FRMFORMS, compared in upper case.
                If UCase(msfg1.FindForm.Name) = "FRMFBT" Or UCase(msfg1.FindForm.Name) = "FRMFORMS" Then

                    AddToLast100EventsGrid("GkyF11")

                    index = checkwhetherinputexists(msfg1, curRow, curCol)
                    ' Column 1 passes even when it is not an input position; rowsel and colsel are
                    ' stored first so both routes below see the cell F11 was pressed on.
                    If index = curCol Or curCol = 1 Then

                        '*** Code added on 16 Jan 2009
                        rowsel = msfg1.Row
                        colsel = msfg1.Col
                        ' A row whose column 27 tags contain $%LW$% (case-insensitive) goes to its
                        ' linked window and appends ">dv" to proc_stack; any other row passes the
                        ' form's msfg_fbt grid to gotochildsubwindow.
                        If InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 27)), "$%LW$%", CompareMethod.Text) > 0 Then
                            Call load3cdlinkwindowrows(msfg1)
                            proc_stack = proc_stack & ">" & "dv"
                            LinkdedWindow_PrepareGridToLocate(Trim(msfg1.TextMatrix(msfg1.Row, 27)), False)
                            Exit Sub
                        End If
                        'End code added on 16 Jan 2009----

                        fbtGrid = frm1.msfg_fbt
                        gotochildsubwindow(msfg1, fbtGrid) ' code modified on 03062008 for gotochildsubwindow
                    End If
                End If
            ElseIf (Shift = 0 And KeyCode = Keys.Apps) Then
                Dim ret_val As Integer
                ret_val = -1
                ' The Apps key fakes a right-button press (button 2) ten units inside the cell's
                ' top-left corner, so the keyboard takes the same path as a right-click on this
                ' cell.
                grid_mousedown_event(2, ret_val, msfg1.CellLeft + 10, msfg1.CellTop + 10, frm, msfg1, txtinput)
                ' ret_val is primed with -1; when it comes back 0 the sub ends before
                ' makeinvisible.
                If ret_val = 0 Then Exit Sub 'added on 13112007 right click single click anomaly
            ElseIf (Shift = 2 And KeyCode = Keys.C) Then
                Dim FlagForAllow As Boolean
                '*** code added on 03-Aug-2011 for allowing to copy

                FlagForAllow = True
                ' Copy, paste and cut are refused when GST_Software is 1 on frmfbt and that form's
                ' main grid has $%NOEDIT$% in column 27 of row rowselsub, whichever grid raised
                ' the key.
                If (GST_Software = 1 And frm Is frmfbt) Then
                    If (InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0) Then
                        FlagForAllow = False
                    End If
                End If
                If FlagForAllow = True Then
                    ' Copy needs column 0 of a row with "0" in column 9, a next row that matches
                    ' in column 14 or also has "0" in column 9, and no "+" in column 17.
                    If msfg1.Col = 0 Then
                        If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                            If msfg1.TextMatrix(msfg1.Row, 14) = msfg1.TextMatrix(msfg1.Row + 1, 14) Or msfg1.TextMatrix(msfg1.Row + 1, 9) = "0" Then
                                If (InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 17)), "+") = 0) Then
                                    rightclick_copy_row(msfg1, "SUB", 0, False)
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf (Shift = 2 And KeyCode = Keys.V) Then
                Dim FlagForAllow As Boolean

                FlagForAllow = True
                If (GST_Software = 1 And frm Is frmfbt) Then
                    ' code added on 14 feb 08
                    If (InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0) Then
                        FlagForAllow = False
                    End If
                End If
                If FlagForAllow = True Then
                    If msfg1.Col = 0 Then
                        If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                            ' Paste needs column 0, "0" in column 9, a non-empty pastestr, and
                            ' pastecheck equal to this row's column 14, both trimmed.
                            If Trim(pastecheck) = Trim(msfg1.TextMatrix(msfg1.Row, 14)) And pastestr <> "" Then
                                rightclick_paste_row(msfg1, "SUB", 0, False)
                            End If
                        End If
                    End If
                End If
            ElseIf (Shift = 2 And KeyCode = Keys.X) Then
                Dim FlagForAllow As Boolean

                ' code added on 05 Aug 2011 for matching with the requirement of GST

                FlagForAllow = True
                If (GST_Software = 1 And frm Is frmfbt) Then
                    ' code added on 14 febv08
                    If (InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0) Then
                        FlagForAllow = False
                    End If
                End If
                If FlagForAllow = True Then
                    If msfg1.Col = 0 Then
                        If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                            ' Cut is stricter than copy: the next row must both match in column 14
                            ' and have "0" in column 9.
                            If msfg1.TextMatrix(msfg1.Row, 14) = msfg1.TextMatrix(msfg1.Row + 1, 14) And msfg1.TextMatrix(msfg1.Row + 1, 9) = "0" Then
                                rightclick_cut_row(msfg1, "SUB")
                            End If
                        End If
                    End If
                End If
            ElseIf (Shift = 2 And KeyCode = Keys.F) Then
                ' Find opens on any FRMFBT grid, but on FRMFORMS only for the grid named MSFG_FBT.
                If (UCase(msfg1.FindForm.Name) = "FRMFBT") Or (UCase(msfg1.FindForm.Name) = "FRMFORMS" And UCase(getGridname(msfg1)) = "MSFG_FBT") Then
                    FrmFind.fndshow(My.Forms.FrmFind, msfg1, 1, "")
                End If
            ElseIf KeyCode = Keys.K And Shift = 2 Then
                OpenLinkOrPath(msfg1, 0, frm)
            End If
        End If

        frm.makeinvisible()
        Exit Sub
gridkeydown_err: 'error trap added on 26 jun 08
        ' The error is logged with the sub name and not raised further.
        msglog(Err.Description & Space(10) & "grid_keydown_event", False, True)
    End Sub
    ''' <summary>
    ''' Filters a typed character on the grid and, for an input cell, moves it into the editing
    ''' textbox. KeyAscii is set to 0 on refusal; it is ByRef, so the caller sees the change.
    ''' </summary>
    Public Sub grid_keypress_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef KeyAscii As Integer, ByRef frm As Object, ByRef txtinput As System.Windows.Forms.TextBox)
        Dim index As Byte
        Dim inputindex As Integer
        Dim newtxt As String
        Dim curRow, curCol As Integer


        On Error GoTo gridkeypress_err 'error trap added on 26 jun 08
        ' Copy and paste keystrokes are claimed first; when KeyPress_Copypaste reports them
        ' handled nothing else runs.
        If KeyPress_Copypaste(KeyAscii, frm, msfg1, txtinput, False, (msfg1.Row), (msfg1.Col)) = True Then Exit Sub

        ' Below 48 only '-' (45), space (32) and Escape (27) go on; every other low code ends here.
        If KeyAscii < 48 Then 'code added on 26-jun-2006 to enter in spaces or other characters only on a numeric control
            If KeyAscii <> 45 And KeyAscii <> Keys.Space And KeyAscii <> Keys.Escape Then
                Exit Sub
            End If
        End If
        curRow = msfg1.Row
        curCol = msfg1.Col

        ' code added on 20 feb 07 to ensure that the select control list (dropdown list) is no longer there on the form
        If KeyAscii = Keys.Escape Then
            ' Escape hides the item list, the textbox and any visible tooltip, then passes the
            ' Else below without effect since Escape is excluded there.
            frm.lstsalaryitems.Visible = False
            txtinput.Visible = False
            If frm.lbltooltip.visible = True Then
                frm.pictooltip.Visible = False
                frm.lbltooltip.visible = False
            End If
        End If
        ' end here

        If KeyAscii = Keys.Space Then
            ' Space only toggles a check box in a column whose column 10 entry has a "C" control,
            ' once UnlockWithMsg mode 1 allows it; Space always ends the sub here, so it is never
            ' typed into a cell.
            If ThisColHasControl(msfg1.TextMatrix(curRow, 10), "C", curCol, "", False) = True Then
                If UnlockWithMsg(frm, 1, False, False) Then
                    If GST_Software = 1 Then '******* Code added on 11 Jan 2010
                        ' index is looked up only when GST_Software is 1, from the "^col|" entry
                        ' of the upper-cased column 20; otherwise its default 0 goes to
                        ' gstr9c_tick_import_msg.
                        index = Val(GetOrSetArgValue(UCase(msfg1.TextMatrix(curRow, 20)), "^" & curCol & "|", "^", "±C±", False, ""))
                    End If
                    SwtchChkBox(msfg1, curRow, curCol, -1, True)

                    '******** Gross row, Bifur row
                    gstr9c_tick_import_msg(msfg1, curRow, curCol, index)
                End If
            End If
            Exit Sub
        Else
            ' Any other key starts an edit, provided column 11 lists this column and the input
            ' position resolves to it.
            If (KeyAscii <> Keys.Enter And KeyAscii <> Keys.Escape) Then
                If InStr(1, Trim(msfg1.TextMatrix(curRow, 11)), CStr(curCol)) > 0 Then
                    inputindex = checkwhetherinputposition(msfg1, curRow, curCol)
                    If inputindex = curCol Then
                        ' A refused unlock, or a No to message 678, zeroes KeyAscii and stops
                        ' before the textbox is placed.
                        If UnlockWithMsg(frm, 1, False, False) = False Then
                            KeyAscii = 0
                            Exit Sub
                        End If
                        'code added for Alert msg when Single Lineipt form not filled  start here 14-Dec-09
                        'code added on nov 25th for twh import msg
                        If UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
                            If TBimportedVal(msfg1, frm) = True Then ' function to check whether the import from TWH/TBS/Excel etc, is enabled or not
                                ' On FRMFORMS the import prompt shows only when TBimportedVal is
                                ' true and column 27 lacks the $%NO_TB_IMP$% tag.
                                If InStr(1, msfg1.TextMatrix(curRow, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                                    If (MsgWelrezo("678", "msgStr", "", "") = vbNo) Then
                                        KeyAscii = 0
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        'code end here

                        placetxtinput(msfg1, txtinput, curRow, curCol)
                        ' From here the global rowsel and colsel are read instead of curRow and
                        ' curCol; the checks below rely on them naming this cell.
                        newtxt = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                        CheckAndChangeLockedCellToEdit(msfg1, newtxt, rowsel, colsel)
                        ' For cell types N, M, D, K, J and B beyond column 1, the textbox is
                        ' emptied and IORetainOutput cleared before the key is forwarded.
                        If Mid(Trim(newtxt), 1, 1) = "N" OrElse Mid(Trim(newtxt), 1, 1) = "M" OrElse Mid(Trim(newtxt), 1, 1) = "D" _
                        OrElse Mid(Trim(newtxt), 1, 1) = "K" OrElse Mid(Trim(newtxt), 1, 1) = "J" OrElse Mid(Trim(newtxt), 1, 1) = "B" Then
                            If colsel > 1 Then
                                filemodule.IORetainOutput = 0 'made 0 because the input output should not be retained in this case
                                txtinput.Text = ""
                                If filemodule.IORetainOutput = 1 Then
                                    filemodule.IORetainOutput = 0
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' When the trimmed cell text is wider than the cell less 240 and column 17
                        ' is blank or "-", the textbox is reset too: emptied beyond column 1, or
                        ' set to "0" with the caret after it in columns 0 and 1.
                        If txtsettings(Trim(msfg1.Text), frm.pictooltip, False, True) > msfg1.CellWidth - 240 And (msfg1.TextMatrix(rowsel, 17) = "" Or msfg1.TextMatrix(rowsel, 17) = "-") Then ' condition added on 10 apr 08
                            filemodule.IORetainOutput = 0 'made 0 because the input output should not be retained in this case
                            If colsel > 1 Then
                                txtinput.Text = ""
                            Else
                                txtinput.Text = "0"
                                txtinput.SelectionStart = Len(txtinput.Text)
                            End If
                            If filemodule.IORetainOutput = 1 Then
                                filemodule.IORetainOutput = 0
                                Exit Sub
                            End If
                        End If

                        ' After forwarding the key, the textbox takes filemodule.txtContent; text
                        ' with a colon keeps what starts two characters after the first colon, so
                        ' "Qty: 5" (colon at 4) yields Mid from 6, "5".
                        textbox_KeyPress_event(KeyAscii, frm, msfg1, txtinput)
                        If InStr(1, filemodule.txtContent, ":") > 0 Then
                            txtinput.Text = Mid(filemodule.txtContent, InStr(1, filemodule.txtContent, ":") + 2)
                        Else
                            txtinput.Text = filemodule.txtContent
                        End If
                        ' The caret goes to the end, and the flags mark the cell as changed rather
                        ' than merely traversed.
                        txtinput.SelectionStart = Len(txtinput.Text)
                        filemodule.traverseflag = False
                        filemodule.changeflag = True   ' code added on 19 jun 08
                    End If
                End If
            End If
        End If
        Exit Sub
gridkeypress_err: 'error trap added on 26 jun 08
        msglog(Err.Description & Space(10) & "grid_keypress_event", False, True)
    End Sub

    ''' <summary>
    ''' Recolours the selected-cell text when the current cell moves: it matches the selection
    ''' background, so it does not show, on the top-left cell and on the row's target column, and is
    ''' OLE colour 225 elsewhere. Each branch assigns only when the colour differs.
    ''' </summary>
    Public Sub grid_rowcolchange_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo gridchange_err 'error trap added on 26 jun 08
        Dim ret_colstr As String
        Dim controlactive As String
        ' no_rwcl_chg set to 1 skips all recolouring.
        If no_rwcl_chg = 1 Then Exit Sub 'code added on 09 jan 08
        If msfg1.Row = 0 And msfg1.Col = 0 Then
            If Not msfg1.ForeColorSel.Equals(msfg1.BackColorSel) Then
                msfg1.ForeColorSel = msfg1.BackColorSel
            End If
            Exit Sub
        End If
        controlactive = Trim(msfg1.TextMatrix(msfg1.Row, 23))
        ' Column 23 holding "-", "" or "LIST", or the cursor in column 0 or 1, always gets colour
        ' 225.
        If controlactive = "-" Or controlactive = "" Or controlactive = "LIST" Or msfg1.Col = 0 Or msfg1.Col = 1 Then 'code modified on 09 jan 08
            If ColorTranslator.ToOle(msfg1.ForeColorSel) = 225 Then Exit Sub
            msfg1.ForeColorSel = ColorTranslator.FromOle(225)
            Exit Sub
        End If
        ret_colstr = Trim(msfg1.TextMatrix(msfg1.Row, 12))
        ' The last comma-separated entry of column 12 names the target column; for "3,5,7"
        ' InStrRev finds the comma at 4, Mid from 5 gives "7", so only column 7 matches. With no
        ' comma InStrRev gives 0 and the whole entry is read.
        If msfg1.Col = Val(Trim(Mid(ret_colstr, InStrRev(ret_colstr, ",") + 1))) Then
            If msfg1.ForeColorSel.Equals(msfg1.BackColorSel) Then Exit Sub
            msfg1.ForeColorSel = msfg1.BackColorSel
        Else
            If ColorTranslator.ToOle(msfg1.ForeColorSel) = 225 Then Exit Sub
            msfg1.ForeColorSel = ColorTranslator.FromOle(225)
        End If
        Exit Sub
gridchange_err: 'error trap added on 26 jun 08
        msglog(Err.Description & Space(10) & "grid_rowcolchange_event", False, True)
    End Sub

    ''' <summary>
    ''' Runs on a selection change: while Gridfocus is False it shrinks the selection to the current
    ''' cell, then expands any shrunken column for the cell, hides the tooltip and repositions the
    ''' item list.
    ''' </summary>
    Public Sub grid_selchange_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef frm As Object)
        On Error GoTo gridselchange_err 'error trap added on 30 auguest 08
        If Gridfocus = False Then
            ' With GST_Software 1 inside a child window only ColSel is reset, so a multi-row
            ' selection keeps its rows.
            If GST_Software = 1 And inchildwindow = True Then 'code modified CA CODE 28jun2011
                msfg1.ColSel = msfg1.Col 'added for setting colsel row after right click 13jun08
            Else
                msfg1.RowSel = msfg1.Row
                msfg1.ColSel = msfg1.Col 'added for setting colsel row after right click 13jun08
            End If
        End If
        Call expandshrinkedcolumns(msfg1, msfg1.Row, msfg1.Col)
        frm.pictooltip.Visible = False
        frm.lbltooltip.visible = False
        Call lstsalaryitems_position(False, frm.lbltooltip)
        Exit Sub
gridselchange_err: 'error trap added on 30 auguest 08
        msglog(Err.Description & Space(10) & "grid_selchange_event", False, True)
    End Sub

End Module
