' Implements the grid's right-click row actions (copy, cut, insert, delete and paste) and places a
' text box over a cell. Copy and cut turn a row into the shared pastestr string: every cell text
' followed by a tab, prefixed by "Copy" or by the row's column-8 key and "?". They also store the
' row's column-14 value in pastecheck. Paste reads the prefix to choose between inserting a copy
' and moving the cut row. Insert and paste set no_rwcl_chg to 1 and turn off Redraw while they
' rebuild rows, and reset both on the normal and error paths. Each routine logs errors through
' msglog with its own name appended instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports AxwingridCAERPV1
Partial Module modFunction
	
	
    ''' <summary>
    ''' Copies the chosen row (Rownum when positive, else the current grid row) into pastestr, e.g.
    ''' cells A and B give "CopyA&lt;tab&gt;B&lt;tab&gt;". Each blocking check shows a numbered
    ''' message and returns. The module-level rowsel is set as a side effect.
    ''' </summary>
    Public Sub rightclick_copy_row(ByVal msfg1 As AxWinGrid, ByRef windName As String, Optional ByRef Rownum As Integer = 0, Optional ByRef FromFormula As Boolean = False)
        On Error GoTo errhand


        Dim colcnt As Integer
        Dim cus_col As Integer
        Dim str_pastex As String
        Dim x1 As String
        Dim x2 As String
        Dim dummy_x As String
        Dim dummy_x1 As String
        ' Clearing this first means every early exit leaves nothing to paste, so a later paste
        ' finds an empty string and does nothing.
        pastestr = ""
        str_pastex = "Copy"

        If Rownum > 0 Then
            rowsel = Rownum
        Else
            rowsel = msfg1.Row
        End If
        cus_col = msfg1.Col


        ' ---------- Do not allow copy action if CanDeleteOrCopy() condition fails ----------
        ' ---------- Similar to Delete option’s availability(As company does not want to retain any copy of any comment that has been rejected/auto rejected) ----------
        If GST_Software = 1 Then
            ' Calls from a formula skip the GST permission check; other callers get message 1633
            ' and no copy when it fails.
            If Not FromFormula Then
                If Not ModFilter.CheckDelCopyRCMenuEnabled(msfg1, rowsel, False) Then
                    x1 = "1633" 'Copy not allowed
                    x2 = ""
                    dummy_x = ""
                    dummy_x1 = ""
                    MsgWelrezo(x1, x2, dummy_x, dummy_x1)
                    Exit Sub
                End If
            End If
        End If
        ' -------------------------------------------------------------

        If Not CanCopyCurrowItems(msfg1, rowsel) Then
            dummy_x1 = "719"
            dummy_x = ""
            x2 = ""
            x1 = ""
            MsgWelrezo(dummy_x1, dummy_x, x2, x1)
            Exit Sub
        End If

        ' On the MAIN window a row whose column 17 contains "+" is refused with message 720, and
        ' focus and the cursor go back to the original cell.
        If (InStr(1, msfg1.TextMatrix(rowsel, 17), "+") > 0) And (windName = "MAIN") Then
            dummy_x1 = "720"
            dummy_x = ""
            x2 = ""
            x1 = ""
            MsgWelrezo(dummy_x1, dummy_x, x2, x1)
            msfg1.Focus()
            msfg1.Row = rowsel
            msfg1.Col = cus_col
            Exit Sub
        End If

        ' Rows carrying "±U±" in column 20 are refused without a message; only the cursor is
        ' restored.
        If InStr(1, msfg1.TextMatrix(rowsel, 20), "±U±") > 0 Then
            msfg1.Focus()
            msfg1.Row = rowsel
            msfg1.Col = cus_col
            Exit Sub
        End If

        For colcnt = 0 To msfg1.Cols - 1
            str_pastex = str_pastex & msfg1.TextMatrix(rowsel, colcnt) & Chr(9)
        Next
        pastestr = str_pastex
        msfg1.Col = 1
        msfg1.Col = cus_col

        ' Column 14 is the same column insert uses to find the end of a group of rows.
        pastecheck = msfg1.TextMatrix(rowsel, 14)

        Exit Sub
errhand:
        dummy_x1 = Err.Description & Space(10) & "rightclick_copy_row"
        msglog(dummy_x1, False, True)

    End Sub

    ''' <summary>
    ''' Inserts a blank row at cus_row by letting addrow create one at the end of the row's group
    ''' and then moving it up. Returns False when UnlockWithMsg refuses, and paste then abandons the
    ''' paste. A nonzero renumber_flex_row skips renumbering, the warning check and the formula
    ''' check, so a caller can run them after filling the row.
    ''' </summary>
    Public Function rightclick_insert_row(ByVal msfg1 As AxWinGrid, ByRef windName As String, Optional ByRef renumber_flex_row As Byte = 0, Optional ByRef Rownum As Integer = 0, Optional ByRef avoid_filter As Boolean = False, Optional ByRef from_copypasterow As Boolean = False) As Boolean
        On Error GoTo errhand
        Dim colcnt As Integer
        Dim cus_row As Integer
        Dim cus_col As Integer
        Dim oldredraw As Boolean
        Dim nrowcnt As Integer
        Dim str_insert As String = ""
        Dim cur_ln_currency As String
        Dim dummy_x1 As String
        'If processing is on, then add operation can't be carried out.
        If UnlockWithMsg(msfg1.FindForm, 1, 0, 0) = False Then
            Exit Function
        End If

        oldredraw = msfg1.Redraw
        msfg1.Redraw = False
        samecolwidth = False
        no_rwcl_chg = 1
        If Rownum > 0 Then
            cus_row = Rownum
        Else
            cus_row = msfg1.Row
        End If
        cus_col = msfg1.Col
        rightclick_insert_row = True
        cur_ln_currency = msfg1.TextMatrix(cus_row, 14)


        If Not avoid_filter Then
        End If

        With msfg1
            'Find the first row of same FormNo FileNo and Currency
            For nrowcnt = cus_row To .Rows - 1
                If .TextMatrix(nrowcnt, 14) <> cur_ln_currency Or Trim(.TextMatrix(nrowcnt, 9)) = "*" Then Exit For
            Next
            .Row = nrowcnt - 1
            .Col = cus_col
            rowsel = .Row
            addrow(msfg1, 0, False, False, from_copypasterow)

            ' The row above the current one after addrow is saved as tab-joined text, removed and
            ' re-added at cus_row, so the new row lands where the user clicked and the rows below
            ' shift down.
            For colcnt = 0 To .Cols - 1
                str_insert = str_insert & .TextMatrix(.Row - 1, colcnt) & Chr(9)
            Next

            'This is added to remove the row with opt 7 (Reject) from the oflnremovedrw string.
            Call ChkRemovalRow(msfg1, (.Row - 1), "rightclick_insert_row")
            .RemoveItem(.Row - 1)
            .Row = cus_row
            .AddItem(str_insert, cus_row)
            formatgrid(msfg1, cus_row, "ADDROW", -1)
            If windName = "MAIN" Then .TextMatrix(cus_row, WM_CLOSE) = "-"
            .RowHeight(cus_row) = rowheight

            'Restore the heading indication
            getheadstartrows(frmmain.msfg1, False)
            'Tax Adj. renumbering to be done only when the correction is in F file.
            If InStr(1, UCase(.TextMatrix(cus_row, 19)), "F") > 0 And windName <> "MAIN" Then
                gen_SlNo(msfg1, .TextMatrix(cus_row, 14), 1)
            End If

            ' Paste passes 1 here and runs renumbering and the formula steps itself once the cells
            ' are filled.
            If renumber_flex_row = 0 Then renumber_flex_rows(msfg1, cus_row, False)
            If renumber_flex_row = 0 Then ChkNDisplayRowEditWarnMsg(msfg1, cus_row)

            If renumber_flex_row = 0 Then Call chck_processformula_reqd(msfg1, cus_row)
            .Row = cus_row
            .Col = cus_col
        End With

        ' The undo grid is cleared after every structural change, and redraw is put back to its
        ' state on entry.
        no_rwcl_chg = 0
        setflags_forfile_edit(False)
        ClearUndoGrid(msfg1.FindForm, False, Nothing)
        msfg1.Redraw = oldredraw


        Exit Function
errhand:
        ' The error path also restores the flag and Redraw so the grid is not left frozen.
        no_rwcl_chg = 0
        msfg1.Redraw = oldredraw
        dummy_x1 = Err.Description & Space(10) & "rightclick_insert_row"
        msglog(dummy_x1, False, True)

    End Function

    ''' <summary>
    ''' Deletes the current row or, in GST mode with a multi-row selection of one category,
    ''' batch-deletes after confirmation. A single row is deleted only when its column 9 is "0": the
    ''' cell named first in column 11 is blanked and removeblankrow drops the row. Other rows are
    ''' left unchanged.
    ''' </summary>
    Public Sub rightclick_delete_row(ByVal msfg1 As AxWinGrid, ByRef windName As String)
        On Error GoTo errhand
        Dim dummy_x1 As String
        Dim dummy_x As String
        Dim x2 As String
        Dim x1 As String

        If Not UnlockWithMsg(msfg1.FindForm, 2, False, False) Then Exit Sub

        Call AddToLast100EventsGrid("RCDltRw")

        no_rwcl_chg = 1

        rowsel = msfg1.Row
        Dim bIsMultipleRowSelected As Boolean = False

        ' ----------------------- Multi-row selection mechanism for GST Summary ----------------------

        If GST_Software = 1 Then

            ' Row and RowSel differ when the selection spans rows; a selection that fails the
            ' category check gets message 2020 and nothing is deleted.
            If msfg1.Row <> msfg1.RowSel Then

                If chksamecategoryrowsselected(msfg1, msfg1.Row, msfg1.RowSel) Then

                    dummy_x1 = "2019" ' Batch delete of (non-footer) entries? Click 'Yes' to proceed.
                    dummy_x = ""
                    x2 = ""
                    x1 = ""

                    If MsgWelrezo(dummy_x1, dummy_x, x2, x1) = MsgBoxResult.No Then
                        no_rwcl_chg = 0
                        Exit Sub
                    Else
                        bIsMultipleRowSelected = True
                    End If

                Else

                    dummy_x1 = "2020" ' Batch delete is available only if non-footer and same category. Modify your selection.
                    dummy_x = ""
                    x2 = ""
                    x1 = ""
                    Call MsgWelrezo(dummy_x1, dummy_x, x2, x1)
                    no_rwcl_chg = 0
                    Exit Sub

                End If

            End If

        End If ' If GST_Software = 1

        ' ---------------------------------------------------------------------


        ' ---------- Show deletion block message if CanDeleteOrCopy() condition fails ----------
        ' ---------- Do not allow deletion action (As company does not want to retain any copy of any comment that has been rejected)  ----------

        If GST_Software = 1 And bIsMultipleRowSelected = False Then

            If Not ModFilter.CheckDelCopyRCMenuEnabled(msfg1, rowsel, True) Then

                ' Message 1632 names the 'Delete' column when the row's GST layout has one, else
                ' the 'Action' column with its Delete/Reject values.
                delete_blockmsg(msfg1, "1632", "ColName|ColVal", If(GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(rowsel, 14)), "Delete", -1, -1) <> -1, "'Delete'|'Yes'", "'Action'|'Delete'/ 'Reject'"))
                no_rwcl_chg = 0
                Exit Sub

            End If

        End If

        ' -------------------------------------------------------------------------------------------------------

        If bIsMultipleRowSelected Then
            MultiplerwDelete(msfg1)
        Else

            If Trim(msfg1.TextMatrix(rowsel, 9)) = "0" Then
                ' Only the first entry of column 11 is read, so "3,5" gives column 3 and
                ' "12,4" gives column 12.
                colsel = CShort(Split(Trim(msfg1.TextMatrix(rowsel, 11)), ",")(0))

                Call setflags_forfile_edit(False)


                ' While in subhead deleting subhead and last row line even if row is filled.
                ' MAIN window (Normal file page), FBT and Form window can be open
                If InStr(1, msfg1.TextMatrix(rowsel, 17), "+") > 0 And (windName = "MAIN" Or (UCase(msfg1.FindForm.Name) = "FRMFBT") Or (UCase(msfg1.FindForm.Name) = "FRMFORMS")) Then
                    ' For "+" rows in the MAIN, FBT or Forms window the deletion is handed to the
                    ' grid's DEL key handling: the menu is tagged "DEL", colsel is selected, {DEL}
                    ' is sent, and the routine returns before blank-row removal.
                    frmmain.mnurightclick.Tag = "DEL"
                    msfg1.Col = colsel
                    msfg1.Focus()
                    Call SendKeysNew("{DEL}", False)
                    no_rwcl_chg = 0
                    Exit Sub
                End If
                ' Emptying that cell makes the row blank, which is what lets removeblankrow delete
                ' it before the rows are renumbered from rowsel.
                msfg1.TextMatrix(rowsel, colsel) = ""
                'Added to remove blank row

                Call removeblankrow(msfg1, True, False, 0, False)
                renumber_flex_rows(msfg1, rowsel, False)
                ChkNDisplayRowEditWarnMsg(msfg1, rowsel)
                Call chck_processformula_reqd(msfg1, rowsel)
            End If
        End If

        no_rwcl_chg = 0

        ClearUndoGrid(msfg1.FindForm, False, Nothing)

        Exit Sub
errhand:

        no_rwcl_chg = 0
        dummy_x1 = Err.Description & Space(10) & "rightclick_delete_row"
        msglog(dummy_x1, False, True)

    End Sub

    ''' <summary>
    ''' Works like copy but runs no permission checks, and pastestr begins with the column-8 text
    ''' and "?" instead of "Copy", e.g. key K7 with cells A and B gives
    ''' "K7?A&lt;tab&gt;B&lt;tab&gt;". Paste uses that key to find and remove the original row.
    ''' </summary>
    Public Sub rightclick_cut_row(ByVal msfg1 As AxWinGrid, ByRef windName As String)
        On Error GoTo errhand
        Dim cus_col As Integer
        Dim colcnt As Integer
        Dim str_pastex As String
        Dim dummy_x1 As String


        pastestr = ""

        rowsel = msfg1.Row
        cus_col = msfg1.Col


        str_pastex = msfg1.TextMatrix(msfg1.Row, 8) & "?"


        For colcnt = 0 To msfg1.Cols - 1
            str_pastex = str_pastex & msfg1.TextMatrix(rowsel, colcnt) & Chr(9)
        Next
        pastestr = str_pastex

        msfg1.Col = 1
        msfg1.Col = cus_col

        pastecheck = msfg1.TextMatrix(rowsel, 14)

        Exit Sub
errhand:
        dummy_x1 = Err.Description & Space(10) & "rightclick_cut_row"
        msglog(dummy_x1, False, True)

    End Sub

    ''' <summary>
    ''' Pastes pastestr at Rownum or the current row. With a "Copy" prefix it inserts a row and
    ''' fills only the columns listed in the new row's column 11. With a key prefix it finds the
    ''' original row, inserts, fills every column, then removes the original. On normal completion
    ''' pastestr and pastecheck are cleared, so each copy or cut pastes once.
    ''' </summary>
    Public Sub rightclick_paste_row(ByVal msfg1 As AxWinGrid, ByRef windName As String, Optional ByRef Rownum As Integer = 0, Optional ByRef from_copypasterow As Boolean = False)
        On Error GoTo errhand
        Dim pcolcnt As Integer
        Dim cus_col As Integer
        Dim oldGridfocus As Boolean
        Dim cpstr As String
        Dim cps1str As String
        Dim pstr As String
        Dim oldredraw As Boolean
        Dim cus_row As Integer
        Dim prow As Integer
        Dim x1 As String
        Dim dummy_x1 As String
        oldGridfocus = Gridfocus

        If UnlockWithMsg(msfg1.FindForm, 1, 0, 0) = False Then
            Exit Sub
        End If

        oldredraw = msfg1.Redraw
        msfg1.Redraw = False
        samecolwidth = False
        no_rwcl_chg = 1

        ' Focus is taken except for GST calls that pass an explicit row.
        If Not (Rownum <> 0 And GST_Software = 1) Then
            msfg1.Focus()
        End If


        pstr = pastestr
        cus_col = msfg1.Col

        If pstr <> "" Then
            If Rownum > 0 Then
                cus_row = Rownum
            Else
                cus_row = msfg1.Row
                ' Rownum is ByRef, so the caller's variable receives the row actually used.
                Rownum = cus_row
            End If

            If UCase(Mid(pstr, 1, 4)) = "COPY" Then
                If Not rightclick_insert_row(msfg1, windName, 1, Rownum, False, from_copypasterow) Then
                    pastestr = ""
                    pastecheck = ""
                    no_rwcl_chg = 0
                    Exit Sub
                End If
                'Restore the flexgrid
                pstr = Mid(pstr, 5)

                If (Trim(msfg1.TextMatrix(cus_row, 11)) <> "-") Or (Trim(msfg1.TextMatrix(cus_row, 11)) <> "") Then
                    ' Wrapping the list in commas makes matches whole numbers: "3,12" becomes
                    ' ",3,12,", which contains ",3," and ",12," but not ",1,". Column 8 is never
                    ' overwritten on this path.
                    cpstr = "," & Trim(msfg1.TextMatrix(cus_row, 11)) & ","
                    ' Each pass takes one tab-ended field, with pcolcnt counting from 0, so field
                    ' n goes to column n; text after the last tab is ignored.
                    Do While InStr(1, pstr, Chr(9)) > 0
                        cps1str = Mid(pstr, 1, InStr(1, pstr, Chr(9)) - 1)
                        If pcolcnt <> 8 Then If InStr(1, cpstr, "," & pcolcnt & ",") > 0 Then msfg1.TextMatrix(cus_row, pcolcnt) = cps1str
                        pstr = Mid(pstr, InStr(1, pstr, Chr(9)) + 1)
                        pcolcnt = pcolcnt + 1
                    Loop
                End If

                If InStr(1, UCase(msfg1.TextMatrix(cus_row, 19)), "F") > 0 And windName <> "MAIN" Then
                    gen_SlNo(msfg1, msfg1.TextMatrix(cus_row, 14), 1)
                End If
                formatgrid(msfg1, cus_row, windName, -1)
                Call renumber_flex_rows(msfg1, cus_row, False)
                Processformula_calledproc = "rightclick_paste_row1"
                ' Processformula_calledproc names this caller only for the duration of the call
                ' and is cleared right after.
                Call processformula(msfg1, cus_row, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
                Call ModFilter.GST_AllSameGranularityRows_ProcessFormula(msfg1, cus_row, True, 0, "")

                Call ChkNDisplayRowEditWarnMsg(msfg1, cus_row)
                If windName = "MAIN" Then msfg1.TextMatrix(cus_row, WM_CLOSE) = "-"

                msfg1.Col = 1
                msfg1.Row = cus_row
                msfg1.Col = cus_col
            Else
                If InStr(1, pstr, "?") > 0 Then
                    'Search for the key(pmatchstr) in column 8
                    prow = searchforindex(msfg1, Mid(pstr, 1, InStr(1, pstr, "?") - 1), 0, 0, False, 0, "")
                    ' Proceeds only when the key is found and the target is a different row;
                    ' otherwise it falls through to the cleanup.
                    If prow <> 0 And cus_row <> prow Then
                        If Not rightclick_insert_row(msfg1, windName, 1, 0, False, from_copypasterow) Then
                            pastestr = ""
                            pastecheck = ""
                            no_rwcl_chg = 0
                            Exit Sub
                        End If
                        'Restore the flexgrid
                        pstr = Mid(pstr, InStr(1, pstr, "?") + 1)
                        If cus_row = prow Then GoTo nopaste
                        ' Inserting at cus_row above the original pushes it down one row, e.g. a
                        ' cut of row 10 pasted at row 4 leaves the original at row 11.
                        If cus_row < prow Then
                            prow = prow + 1
                        End If
                        ' Unlike the copy path, every field is written, including column 8.
                        Do While InStr(1, pstr, Chr(9)) > 0
                            cps1str = Mid(pstr, 1, InStr(1, pstr, Chr(9)) - 1)
                            msfg1.TextMatrix(cus_row, pcolcnt) = cps1str
                            pstr = Mid(pstr, InStr(1, pstr, Chr(9)) + 1)
                            pcolcnt = pcolcnt + 1
                        Loop
                        formatgrid(msfg1, cus_row, windName, -1)

                        If UCase(windName) = "MAIN" Then
                            cpstr = msfg1.TextMatrix(cus_row, 17)
                            If InStr(1, cpstr, "+") > 0 Then
                                ' x1 takes column 11 up to one character past its first comma; the
                                ' number before that comma becomes ColSel.
                                x1 = Mid(msfg1.TextMatrix(cus_row, 11), 1, InStr(1, msfg1.TextMatrix(cus_row, 11), ",") + 1)

                                'Skip macro match process (from this code call) in next processformula call
                                Gridfocus = True
                                msfg1.ColSel = CInt(Mid(x1, 1, InStr(1, x1, ",") - 1))
                                Gridfocus = False
                                ' The selected cell gets the subwindowcreatdedindication back
                                ' colour.
                                msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                            End If
                        End If 'If UCase(windName) = "MAIN"
                        msfg1.Row = prow
                        rowsel = msfg1.Row
                        ' The original is removed the same way delete does it; when it sat above
                        ' cus_row, the pasted row moves up by one.
                        If Trim(msfg1.TextMatrix(rowsel, 9)) = "0" Then

                            colsel = CShort(Split(Trim(msfg1.TextMatrix(rowsel, 11)), ",")(0))
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            Call removeblankrow(msfg1, True, True, 0, False)
                            If cus_row > prow Then
                                cus_row = cus_row - 1
                            End If
                        End If
                        renumber_flex_rows(msfg1, cus_row, False)
                        Processformula_calledproc = "rightclick_paste_row2"
                        Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        Processformula_calledproc = ""
                        Call ModFilter.GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
                        Call ChkNDisplayRowEditWarnMsg(msfg1, rowsel)
                        pastestr = ""
                        msfg1.Row = cus_row
                        msfg1.Col = 1
                        msfg1.Col = cus_col
                    End If
                End If
            End If
        End If

nopaste:
        Call setflags_forfile_edit(False)
        pastestr = ""
        pastecheck = ""
        no_rwcl_chg = 0

        msfg1.Redraw = oldredraw

        Exit Sub
errhand:
        ' Gridfocus is restored to its value on entry, since the error may occur while it is set
        ' to True.
        Gridfocus = oldGridfocus
        no_rwcl_chg = 0
        msfg1.Redraw = oldredraw
        dummy_x1 = Err.Description & Space(10) & "rightclick_paste_row"
        msglog(dummy_x1, False, True)

    End Sub

    ''' <summary>
    ''' Moves txtdummy over the given cell and shows it, selecting that cell as a side effect. Cell
    ''' offsets and widths are in twips, so the grid's pixel position is converted to twips, the
    ''' offset is added, and the sum is converted back to pixels.
    ''' </summary>
    Public Sub placelabel(ByVal msfg1 As AxWinGrid, ByVal row As Integer, ByVal col As Integer, ByVal txtdummy As System.Windows.Forms.TextBox)
        On Error GoTo errhand
        Dim dummy_x1 As String
        msfg1.Row = row
        msfg1.Col = col

        txtdummy.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft))
        txtdummy.Width = CInt(VB6.TwipsToPixelsX(msfg1.CellWidth))
        txtdummy.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop))

        txtdummy.Visible = True

        Exit Sub
errhand:

        dummy_x1 = Err.Description & " placelabel "
        msglog(dummy_x1, False, True)

    End Sub

End Module
