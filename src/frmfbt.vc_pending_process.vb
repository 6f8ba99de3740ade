' Works through a queue of pending entries kept as text in one cell of frmmain.msfg1, where the
' special software name picks the cell. The entries are parsed into a temporary two-column grid
' (code, category) loaded into the frmmain.MsfgInter control array, then sorted and deduplicated.
' For each msfg1 row whose column 17 prefix matches a code, the row is opened through
' grid_keydown_event, the matching msfg_fbt rows are recalculated with processformula, and
' picok_Click is invoked. When GST_Software is 1, GST codes are recalculated directly on msfg1.
' Afterwards the queue cell is cleared or partly consumed, the file is saved if anything was
' processed, and the temporary grid is unloaded.
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid whose rows are searched by category and recalculated for each opened msfg1 row; for
    ''' ay_First_part of 2022 or later its Redraw is switched off for the batch and then restored.
    ''' </summary>
    Public WithEvents msfg_fbt As AxwingridCAERPV1.Axwingrid

    ''' <summary>
    ''' Moves the pending "code,category" entries for the current software into a temporary
    ''' two-column grid, then opens and recalculates each matching schedule row, and saves if
    ''' anything was processed. Any error jumps to ErrHandler, which restores Redraw and logs.
    ''' </summary>
    Private Sub vc_pending_process()
        'Code Added oon 27 June 2016------------------------Start-----------------------------
        On Error GoTo ErrHandler
        Dim cellarray() As String
        Dim numoframs As Integer
        Dim rowarray() As String
        Dim numofrows As Integer
        Dim arrayvar() As String
        Dim numofparts As Integer
        Dim numoftimes As Integer
        Dim found As Integer
        Dim grid_row As Integer
        Dim compare_string As String

        Dim ctr As Integer
        Dim category As String
        Dim mstring As String
        Dim loop_ctr As Integer

        Dim rowwork As Integer
        Dim number_after As String, counter_var As Integer
        Dim grid_index As Integer
        Dim temp_saving As Boolean
        Dim pending_process As Boolean
        Dim my_redraw1 As Boolean
        Dim my_redraw2 As Boolean
        'Code added for change in Redraw funda -- Start
        my_redraw1 = msfg1.Redraw
        my_redraw2 = msfg_fbt.Redraw
        'Code added for change in Redraw funda -- End
        Dim mstrForm As Integer
        Dim mstrGridCol As Integer
        ' The software name selects the row and column of frmmain.msfg1 that hold the queue; any
        ' other name leaves without doing anything.
        If UCase(Trim(special_sw_name)) = "WTX" Then
            mstrForm = 6
            mstrGridCol = 26
        ElseIf UCase(Trim(special_sw_name)) = "92E" Then
            mstrForm = 7
            mstrGridCol = 2
        ElseIf UCase(Trim(special_sw_name)) = "GST" Then
            mstrForm = 8
            mstrGridCol = 4
        ElseIf UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
            mstrForm = 8
            mstrGridCol = 6
        Else
            Exit Sub
        End If

        ' An empty queue cell means nothing is pending, so no grid is loaded and no save happens.
        If Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)) <> "" Then

            ' The new index is one past the current upper bound, so no existing instance is
            ' reused; the same index is unloaded at the end and in ErrHandler.
            numoftimes = frmmain.MsfgInter.UBound + 1
            frmmain.MsfgInter.Load(numoftimes)
            frmmain.MsfgInter(numoftimes).Name = getArrayGridname(frmmain.MsfgInter(numoftimes).Name, numoftimes)
            ' The grid starts with no rows and two columns: code in column 0 and category in
            ' column 1.
            frmmain.MsfgInter(numoftimes).Rows = 0
            frmmain.MsfgInter(numoftimes).Cols = 2
            With frmmain.MsfgInter(numoftimes)

                If GST_Software <> 1 Then
                    ' Items are separated by "|" and each item is split at its first comma, e.g.
                    ' "A,X|B,Y*1" gives rows (A, X) and (B, Y*1); items with no comma are dropped.
                    cellarray = Split(Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)), "|")
                    ' Setting -1 for a blank cell makes the loop run zero times instead of reading
                    ' an empty item.
                    If Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)) = "" Then
                        numoframs = -1
                    Else
                        numoframs = UBound(cellarray)
                    End If
                    For ctr = 0 To numoframs
                        If InStr(1, cellarray(ctr), ",") > 0 Then
                            .Rows = .Rows + 1
                            .TextMatrix(.Rows - 1, 0) = Mid(cellarray(ctr), 1, InStr(1, cellarray(ctr), ",") - 1)
                            .TextMatrix(.Rows - 1, 1) = Mid(cellarray(ctr), InStr(1, cellarray(ctr), ",") + 1)
                        End If
                    Next

                ElseIf UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                    ' GSTANNUAL uses the same flat "|" list of "code,category" items as the
                    ' non-GST case.
                    cellarray = Split(Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)), "|")
                    If Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)) = "" Then
                        numoframs = -1
                    Else
                        numoframs = UBound(cellarray)
                    End If


                    For ctr = 0 To numoframs
                        If InStr(1, cellarray(ctr), ",") > 0 Then
                            .Rows = .Rows + 1
                            .TextMatrix(.Rows - 1, 0) = Mid(cellarray(ctr), 1, InStr(1, cellarray(ctr), ",") - 1)
                            .TextMatrix(.Rows - 1, 1) = Mid(cellarray(ctr), InStr(1, cellarray(ctr), ",") + 1)
                        End If
                    Next


                Else
                    'Code Added on 8 June 2010 - Start
                    rowarray = Split(Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)), "^")
                    If Trim(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol)) = "" Then
                        numofrows = -1
                    Else
                        numofrows = UBound(rowarray)
                    End If
                    ' In this format, groups are separated by "^", each group holds parts
                    ' separated by "`", and each part is a "|" list; only part number_after-1 of
                    ' each group is consumed. number_after is cut from column 8 of the selected
                    ' row, starting at the position of the first "*" in column 14 and running up
                    ' to the next "." after it. For example, "*" at position 3 and column 8
                    ' "xy2.0" give "2", so part index 1 is read.
                    counter_var = InStr(1, Trim(frmmain.msfg1.TextMatrix(rowselmain, 14)), "*")
                    number_after = frmmain.msfg1.TextMatrix(rowselmain, 8)
                    number_after = Mid(number_after, counter_var, InStr(counter_var, number_after, ".") - counter_var)

                    For ctr = LBound(rowarray) To numofrows
                        ' Empty groups are skipped but kept in rowarray, so the Join writes them
                        ' back in the same positions.
                        If rowarray(ctr) <> "" Then
                            arrayvar = Split(rowarray(ctr), "`")

                            If rowarray(ctr) = "" Then
                                numofparts = -1
                            Else
                                numofparts = UBound(arrayvar)
                            End If

                            For grid_index = LBound(arrayvar) To numofparts
                                If grid_index = Val(number_after) - 1 Then

                                    cellarray = Split(arrayvar(grid_index), "|")
                                    If arrayvar(grid_index) = "" Then
                                        numoframs = -1
                                    Else
                                        numoframs = UBound(cellarray)
                                    End If

                                    For counter_var = 0 To numoframs
                                        If InStr(1, cellarray(counter_var), ",") > 0 Then
                                            .Rows = .Rows + 1
                                            .TextMatrix(.Rows - 1, 0) = Mid(cellarray(counter_var), 1, InStr(1, cellarray(counter_var), ",") - 1)
                                            .TextMatrix(.Rows - 1, 1) = Mid(cellarray(counter_var), InStr(1, cellarray(counter_var), ",") + 1)
                                        End If
                                    Next

                                    ' The consumed part is blanked rather than removed, which
                                    ' keeps the separators and the positions of the remaining
                                    ' parts for later calls.
                                    arrayvar(grid_index) = ""
                                    Exit For
                                End If
                            Next
                            rowarray(ctr) = Join(arrayvar, "`")
                        End If
                    Next
                    ' The queue cell is rewritten with only the consumed parts emptied.
                    frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol) = Join(rowarray, "^")
                    'Code Added on 8 June 2010 - End
                    If Trim(Replace(Replace(frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol), "`", ""), "^", "")) = "" Then
                        ' When only "`" and "^" separators remain, the cell is cleared so the next
                        ' call sees nothing pending.
                        frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol) = ""
                    End If
                End If
                ' Sorting columns 0-1 ascending as strings makes identical code,category pairs
                ' adjacent for the duplicate removal below. It also groups each code's entries
                ' together, which the matching loops rely on.
                If .Rows > 0 Then
                    If .Rows > 1 Then
                        .Row = 0
                        .Col = 0
                        .RowSel = .Rows - 1
                        .ColSel = 1
                        .Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
                    End If
                    ctr = 0
                    mstring = UCase(Trim(.TextMatrix(ctr, 0)))
                    category = UCase(Trim(.TextMatrix(ctr, 1)))
                    ' When the next row has the same trimmed, upper-cased code and category, the
                    ' current row is removed and ctr stays put, so the new next row is compared.
                    ' For example, (a,x),(A,x),(b,y) becomes (A,x),(b,y).
                    While (Not ctr + 1 > .Rows - 1)
                        If UCase(Trim(.TextMatrix(ctr + 1, 0))) = mstring And UCase(Trim(.TextMatrix(ctr + 1, 1))) = category Then
                            .RemoveItem(ctr)
                        Else
                            ctr = ctr + 1
                            mstring = UCase(Trim(.TextMatrix(ctr, 0)))
                            category = UCase(Trim(.TextMatrix(ctr, 1)))
                        End If
                    End While
                    ' msfg1 is scanned from the top and the scan stops at the first row whose
                    ' column 0 contains "+", so only rows above it are considered.
                    For rowwork = 0 To msfg1.Rows - 1
                        If InStr(1, msfg1.TextMatrix(rowwork, 0), "+") > 0 Then
                            Exit For
                        Else
                            If InStr(1, msfg1.TextMatrix(rowwork, 17), "+") > 0 Then
                                ' The key is the column 17 text before the first "+", trimmed and
                                ' upper-cased, e.g. "abc+1" gives "ABC".
                                compare_string = UCase(Trim(Mid(msfg1.TextMatrix(rowwork, 17), 1, (InStr(1, msfg1.TextMatrix(rowwork, 17), "+") - 1))))
                                ctr = 0
                                grid_row = -1
                                ' The search leaves ctr on the first entry with this code; because
                                ' the grid is sorted, the following loop continues from there over
                                ' the contiguous entries with the same code.
                                While Not ctr > .Rows - 1
                                    If UCase(Trim(.TextMatrix(ctr, 0))) = compare_string Then
                                        grid_row = ctr
                                        Exit While
                                    End If
                                    ctr = ctr + 1
                                End While

                                If grid_row <> -1 Then
                                    pending_process = True
                                    msfg1.Row = rowwork
                                    msfg1.Col = 1
                                    ' Key code 122 is passed to grid_keydown_event for column 1 of
                                    ' this row before msfg_fbt is worked on.
                                    grid_keydown_event(122, 0, msfg1.FindForm(), msfg1, txtinput)
                                    fradummy.Visible = False
                                    setborder4activecell(msfg_fbt, True)

                                    ' Below 2022 Redraw stays as it is; from 2022 the current
                                    ' value is saved and drawing is switched off until the entries
                                    ' for this code are done.
                                    If ay_First_part < 2022 Then
                                    Else
                                        temp_saving = msfg_fbt.Redraw
                                        msfg_fbt.Redraw = False
                                    End If

                                    ' The loop walks the contiguous entries for this code and
                                    ' leaves at the first row with a different code.
                                    While Not ctr > .Rows - 1
                                        If UCase(Trim(.TextMatrix(ctr, 0))) = compare_string Then
                                            'This if condition is used for opening sub categories in FBT & Income FBT Schedule - Start
                                            If InStr(1, .TextMatrix(ctr, 1), "*") > 0 Then
                                                ' A category containing "*" marks a block.
                                                ' searchforcategory gives its first row, with 0
                                                ' meaning not found. Each row is recalculated with
                                                ' the third argument True until the next row's
                                                ' column 14 differs from the category; that last row
                                                ' is then recalculated again with False. If the
                                                ' block runs to the grid's last row, no False call
                                                ' is made.
                                                category = Trim(.TextMatrix(ctr, 1))

                                                found = searchforcategory(msfg_fbt, category, 0, 1, "")

                                                If found <> 0 Then
                                                    For loop_ctr = found To msfg_fbt.Rows - 1
                                                        msfg_fbt.Row = loop_ctr
                                                        'This code is added to increase the speed of the call to processformula-------Start
                                                        processformula(msfg_fbt, loop_ctr, True, False, False, False, False, False, "", 0)
                                                        'This code is added to increase the speed of the call to processformula-------End

                                                        If (loop_ctr + 1) <= msfg_fbt.Rows - 1 Then
                                                            If Trim(msfg_fbt.TextMatrix(loop_ctr + 1, 14)) <> category Then
                                                                'This code is added to increase the speed of the call to processformula-------Start
                                                                processformula(msfg_fbt, loop_ctr, False, False, False, False, False, False, "", 0)
                                                                'This code is added to increase the speed of the call to processformula-------End
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Else
                                                'This if condition is used for opening sub categories in FBT & Income FBT Schedule - End
                                                found = searchforindex(msfg_fbt, Trim(.TextMatrix(ctr, 1)), 0, 1, False, 1, "")
                                                ' A plain category is located by searchforindex,
                                                ' where -1 means not found, and that single row gets
                                                ' one recalculation with all flags False.
                                                If found <> -1 Then
                                                    'Code changed to reduce the number of recalculation of the grid-------Start
                                                    processformula(msfg_fbt, found, False, False, False, False, False, False, "", 0)
                                                    'Code changed to reduce the number of recalculation of the grid-------End
                                                End If
                                            End If
                                        Else
                                            Exit While
                                        End If
                                        ctr = ctr + 1
                                    End While

                                    If ay_First_part < 2022 Then
                                    Else
                                        msfg_fbt.Redraw = temp_saving
                                    End If
                                    ' called_from_code is set before picok_Click is invoked
                                    ' directly, finishing the work on this opened row before the
                                    ' scan moves to the next msfg1 row.
                                    called_from_code = 1
                                    picok_Click(picok, New System.EventArgs())
                                End If
                            End If
                        End If
                    Next

                    'Code added to Open Input FBT Schedule for GST-------Start
                    If GST_Software = 1 Then
                        ' The search finds the first entry whose code is GST, GSTANNUAL or
                        ' GSTCOMPOSITION; the loop after it stops at the first code outside these
                        ' three.
                        ctr = 0
                        grid_row = -1
                        While Not ctr > .Rows - 1
                            If UCase(Trim(.TextMatrix(ctr, 0))) = "GST" Or UCase(Trim(.TextMatrix(ctr, 0))) = "GSTANNUAL" Or UCase(Trim(.TextMatrix(ctr, 0))) = "GSTCOMPOSITION" Then
                                grid_row = ctr
                                Exit While
                            End If
                            ctr = ctr + 1
                        End While

                        If grid_row <> -1 Then
                            pending_process = True
                            'This if condition is used for opening sub categories in FBT & Input FBT Schedule -for GST - Start
                            If ay_First_part < 2022 Then
                            Else
                                ' Here the recalculation runs on msfg1, so msfg1's Redraw, not
                                ' msfg_fbt's, is suspended from 2022 on.
                                temp_saving = msfg1.Redraw
                                msfg1.Redraw = False
                            End If
                            While Not ctr > .Rows - 1
                                If UCase(Trim(.TextMatrix(ctr, 0))) = "GST" Or UCase(Trim(.TextMatrix(ctr, 0))) = "GSTANNUAL" Or UCase(Trim(.TextMatrix(ctr, 0))) = "GSTCOMPOSITION" Then
                                    'This if condition is used for opening sub categories in FBT & Input FBT Schedule for GST - Start
                                    If InStr(1, .TextMatrix(ctr, 1), "*") > 0 Then
                                        category = Trim(.TextMatrix(ctr, 1))

                                        found = searchforcategory(msfg1, category, 0, 1, "")

                                        If found <> 0 Then
                                            For loop_ctr = found To msfg1.Rows - 1
                                                msfg1.Row = loop_ctr
                                                'This code is added to increase the speed of the call to processformula-------Start
                                                processformula(msfg1, loop_ctr, True, False, False, False, False, False, "", 0)
                                                'This code is added to increase the speed of the call to processformula-------End

                                                If (loop_ctr + 1) <= msfg1.Rows - 1 Then
                                                    If Trim(msfg1.TextMatrix(loop_ctr + 1, 14)) <> category Then
                                                        'This code is added to increase the speed of the call to processformula-------Start
                                                        processformula(msfg1, loop_ctr, False, False, False, False, False, False, "", 0)
                                                        'This code is added to increase the speed of the call to processformula-------End
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Else
                                        'This if condition is used for opening sub categories in FBT & Input FBT Schedule for GST - End
                                        found = searchforindex(msfg1, Trim(.TextMatrix(ctr, 1)), 0, 1, False, 1, "")
                                        If found <> -1 Then
                                            ' A found row whose column 20 contains "$%SW$%" and
                                            ' whose column 17 has no "+" is first opened with key
                                            ' code 122 and confirmed through picok_Click. Every
                                            ' found row is then recalculated.
                                            If InStr(1, msfg1.TextMatrix(found, 20), "$%SW$%") > 0 Then
                                                If InStr(1, msfg1.TextMatrix(found, 17), "+") = 0 Then
                                                    'Code added on 6 sep 2011 during switchforms for reducing time taken by grid sites - Start
                                                    msfg1.Row = found
                                                    msfg1.Col = 1
                                                    grid_keydown_event(122, 0, msfg1.FindForm(), msfg1, txtinput)
                                                    fradummy.Visible = False
                                                    'Code added on 6 sep 2011 during switchforms for reducing time taken by grid sites - End
                                                    called_from_code = 1
                                                    picok_Click(picok, New System.EventArgs())
                                                End If
                                            End If
                                            processformula(msfg1, found, False, False, False, False, False, False, "", 0)
                                        End If
                                    End If

                                Else
                                    Exit While
                                End If
                                ctr = ctr + 1
                            End While

                            If ay_First_part < 2022 Then
                            Else
                                msfg1.Redraw = temp_saving
                            End If
                            'Code added to Open Input FBT Schedule for GST-------End

                        End If
                    End If

                End If
            End With
            ' The flat formats are cleared in full here. The "^"-grouped format was already
            ' rewritten with only the consumed parts removed, so it is left as it is.
            If GST_Software <> 1 Or UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                frmmain.msfg1.TextMatrix(mstrForm, mstrGridCol) = ""
            End If
            ' setflags_forfile_edit(False) runs whenever changes_saved is set, but mnusave_Click
            ' runs only if at least one row was processed.
            If changes_saved Then
                setflags_forfile_edit(False)
                If pending_process Then
                    mnusave_Click(mnusave, New System.EventArgs())
                End If
            End If
            ' The temporary grid loaded at the start is released on the normal path.
            frmmain.MsfgInter.Unload(numoftimes)
        End If
        ' Leaving here keeps the normal path from falling into ErrHandler.
        Exit Sub
ErrHandler:

        ' The Redraw values captured on entry are restored only for 2022 and later, the same years
        ' in which drawing is switched off.
        If ay_First_part < 2022 Then
        Else
            msfg1.Redraw = my_redraw1
            msfg_fbt.Redraw = my_redraw2
        End If

        msglog(Err.Description & Space(10) & "vc_pending_process", False, True)
        ' numoftimes is 0 if the error came before the grid was loaded, and the upper-bound check
        ' skips an index that is not loaded, so only the grid loaded by this call is unloaded.
        If numoftimes > 0 AndAlso numoftimes <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(numoftimes)
        'Code Added oon 27 June 2016------------------------End-----------------------------
    End Sub

End Class
