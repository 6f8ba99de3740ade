' Filters, reorders and navigates the trial balance grid MSFgTrialBal, whose rows carry a dotted
' index in column 11, a name in column 6 and a kind flag in column 18 ("N" maps to "led", "Y" to
' "grp", and "H" rows are skipped by cursor moves). The two row-moving routines save
' ExitRowColChange, set it True while they change Row and Col, and then restore it. Headings are
' copied in from msfgDefaultTbt, and repeated names are resolved against msfgmainsdf. Each routine
' traps its own errors and logs the message with its own name through msglog.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    'Function name   : mnuUnmappedledgers_Click
    'Description     : This subroutine displays Unmapped ledgers with parent ledgers .
    Private Sub mnuUnmappedledgers_Click()
        Dim temp As Integer
        Dim no_of_digit_in_index As Integer
        Dim temp_ledgerflag As Integer
        Dim appendtag As String
        Dim append As String
        Dim tempname_str As String
        Dim temp_ExitRowColChange As Boolean

        On Error GoTo safeerrorcon

        tempname_str = ""
        If MSFgTrialBal.ColWidth(27) > 0 Then mnuMapResName_Click()

        If (MSFgTrialBal.Rows - 1 < FIXED_ROWS) Then Exit Sub

        ' The SHOWHIDEPYFIG menu text is blanked during the mnuviewall_Click call and then put
        ' back, so that call sees an empty text and the menu keeps its caption afterwards.
        appendtag = mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text
        mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ""
        mnuviewall_Click()
        mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = appendtag

        ' The grid is hidden while row heights change and is shown again after the loop.
        MSFgTrialBal.Visible = False

        temp_ExitRowColChange = ExitRowColChange
        ExitRowColChange = True
        ' Walks bottom-up so that child rows, which sit below their parents, add their ancestors
        ' to tempname_str before the parent rows are reached.
        For temp = MSFgTrialBal.Rows - 1 To FIXED_ROWS Step -1
            If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(temp, 11))) Then

                If UCase(Trim(MSFgTrialBal.TextMatrix(temp, 18))) = "N" Then
                    If mapExist(temp, MSFgTrialBal) = False Then
                        temp_ledgerflag = 1
                        ' Counts the dots in the index. For "1.2.3" the count is 5 - 3 = 2, so the
                        ' loop below runs twice and records "|1.2|" and then "|1|".
                        no_of_digit_in_index = Len(Trim(MSFgTrialBal.TextMatrix(temp, 11))) - Len(Replace(Trim(MSFgTrialBal.TextMatrix(temp, 11)), ".", ""))
                        append = Trim(MSFgTrialBal.TextMatrix(temp, 11))
                        Do While no_of_digit_in_index > 0
                            no_of_digit_in_index = no_of_digit_in_index - 1
                            ' Cuts the last ".segment". The Replace then strips the bars left from
                            ' the previous pass, so "|1.2|" becomes "|1" and then "1".
                            append = Mid(append, 1, InStrRev(append, ".") - 1)
                            append = Replace(append, "|", "")
                            ' Bar delimiters keep "|1|" from matching inside "|11|" in the InStr
                            ' test.
                            append = "|" + append + "|"
                            If InStr(1, tempname_str, append) = 0 Then
                                tempname_str = tempname_str + append
                            End If
                        Loop
                    Else
                        MSFgTrialBal.RowHeight(temp) = 0
                    End If
                Else
                    append = Trim(MSFgTrialBal.TextMatrix(temp, 11))
                    append = "|" + append + "|"
                    If tempname_str <> "" Then
                        If InStr(1, tempname_str, append) > 0 Then
                            MSFgTrialBal.RowHeight(temp) = rowheight
                        Else
                            MSFgTrialBal.RowHeight(temp) = 0
                        End If
                    Else
                        MSFgTrialBal.RowHeight(temp) = 0
                    End If
                End If


            End If
            ' The row whose index equals FIXED_ROWS is kept visible in every case.
            If Trim(MSFgTrialBal.TextMatrix(temp, 11)) = CStr(FIXED_ROWS) Then
                MSFgTrialBal.RowHeight(temp) = rowheight
            End If
        Next temp

        MSFgTrialBal.Visible = True
        MSFgTrialBal.Row = FIXED_ROWS
        MSFgTrialBal.Col = 4
        ' temp_ledgerflag stays 0 only when no unmapped ledger was found.
        If temp_ledgerflag = 0 Then
            mnuviewall_Click()
            MsgWelrezo("352", "", "", "")
        End If

        ExitRowColChange = temp_ExitRowColChange
        MSFgTrialBal.Focus()

        setMapValue_All_Indx()

        Exit Sub
safeerrorcon:
        Call msglog(Err.Description & Space(10) & "mnuUnmappedledgers_Click_frmTB", False, True)

    End Sub

    'Function name: sorting_trailbal
    'Argument     : string
    'Functionality: this subroutine is used to sort tail balance according to index and ledger name
    'CHANGE HISTORY
    '1. 29/10/2004:Sorting should be stable on ledger so that default sorting is retained

    Private Sub sorting_trailbal(ByRef priority_str As String)
        On Error GoTo safeerrcon

        Dim CurrentRow As Integer
        Dim ForwardRow As Integer
        Dim index_search As String
        Dim str As String
        Dim char_count As Integer
        Dim current_index As String
        Dim priority_index As Integer
        Dim priority_char As String
        Dim i, K, str_length As Integer
        Dim starting_row As Integer
        Dim space_row As Integer
        Dim end_row As Integer
        priority_index = 1
        i = 0
        current_index = ""

        starting_row = 8
        priority_char = Mid(priority_str, priority_index, 1)
        Do While priority_char <> ""
            ' i = 0 means a new priority character. It resets K and locates the head row, and
            ' starting_row becomes the row just after the head.
            If i = 0 Then
                K = 1
                current_index = getIndexForHead(priority_char)
                For CurrentRow = 8 To MSFgTrialBal.Rows - 1
                    If Trim(MSFgTrialBal.TextMatrix(CurrentRow, 11)) = current_index Then
                        starting_row = CurrentRow
                        Exit For
                    End If
                Next
                starting_row = starting_row + 1
            End If
            For CurrentRow = starting_row To MSFgTrialBal.Rows - 1
                str_length = Len(MSFgTrialBal.TextMatrix(CurrentRow, 11))

                str = MSFgTrialBal.TextMatrix(CurrentRow, 11)
                char_count = Len(Replace(str, ".", ""))
                ' Only rows whose index has exactly one dot are candidates. For example, "2.3"
                ' qualifies, while "2" and "2.3.1" do not.
                If str_length - char_count = 1 Then
                    index_search = current_index & "." & CStr(K)

                    If Trim(MSFgTrialBal.TextMatrix(CurrentRow, 11)) = index_search Then
                        K = K + 1
                        i = 1
                        space_row = CurrentRow
                        ' The block ends just before the next one-dot row, or at the last grid row
                        ' if none follows.
                        For ForwardRow = CurrentRow + 1 To MSFgTrialBal.Rows - 1
                            str_length = Len(MSFgTrialBal.TextMatrix(ForwardRow, 11))
                            str = MSFgTrialBal.TextMatrix(ForwardRow, 11)
                            char_count = Len(Replace(str, ".", ""))
                            If str_length - char_count = 1 Then
                                end_row = ForwardRow - 1
                                Exit For
                            End If
                        Next
                        If ForwardRow > MSFgTrialBal.Rows - 1 Then
                            end_row = MSFgTrialBal.Rows - 1
                        End If
                        ' AddItem at starting_row+offset pushes the original row down by one, so
                        ' it is read from space_row+1+offset, copied across every column and then
                        ' removed. Example: with head "2" at row 8 and "2.1" at row 11, the "2.1"
                        ' block moves up to row 9 onward.
                        For ForwardRow = 0 To end_row - space_row
                            MSFgTrialBal.AddItem("", starting_row + ForwardRow)
                            For char_count = 0 To MSFgTrialBal.Cols - 1
                                MSFgTrialBal.TextMatrix(starting_row + ForwardRow, char_count) = MSFgTrialBal.TextMatrix(space_row + 1 + ForwardRow, char_count)
                            Next
                            MSFgTrialBal.RemoveItem(space_row + 1 + ForwardRow)
                        Next
                        starting_row = starting_row + 1 + (end_row - space_row)
                        ' After a move, i stays 1, so the outer loop keeps the same priority
                        ' character and searches for the next K from the new starting_row.
                        Exit For
                    End If
                End If
                ' Reaching this line means the row did not match. A full pass with no match leaves
                ' i = 0, which advances to the next character, so numbering stops at the first
                ' missing K.
                i = 0
            Next
            If i = 0 Then
                priority_index = priority_index + 1
                priority_char = Mid(priority_str, priority_index, 1)
            End If
            If starting_row = MSFgTrialBal.Rows Then
                Exit Sub
            End If
        Loop


        Exit Sub
safeerrcon:
        Call msglog(Err.Description & Space(10) & "sorting_trailbal", False, True)

    End Sub
    'Function name: adding_heading
    'Argument     : String, boolean
    'functionality: This subroutine is used to append heading in tail balance in case any index is missing
    'Haven't introduced the heading which is not used further
    'modify: 10/07/2004
    'change: In case of more than one priority,the index is added in proper sub-group. Before this change, all the index were append at the bottom
    'change:9/12/04
    ''''CurrIndex is used as optional paramater in case of adding heading
    Private Sub adding_heading(ByRef priority_str As String, Optional ByRef headFirst As Boolean = True, Optional ByRef CurrIndex As String = "")
        Dim j, i, index_found, start_search As Integer
        Dim CurrentRow As Integer
        Dim space_row As Boolean

        Dim current_index, pre_index, ledger_name As String
        On Error GoTo safeerrorcon
        pre_index = ""
        i = 1
        j = Len(priority_str)
        ' The loop runs from the last character to the first. When j was 1, i becomes 0 and that
        ' pass is the final one.
        Do While i
            current_index = Mid(priority_str, j, 1)
            i = j - 1
            j = j - 1
            ledger_name = getIndexForHead(current_index)


            index_found = searchInGrid(msfgDefaultTbt, current_index, 20, "H", False, -1, -1, "")

            space_row = False
            ' space_row True means this heading is skipped.
            If CurrIndex <> "" Then
                If CurrIndex <> ledger_name Then
                    space_row = True
                End If
            End If
            If headFirst = False Then
                For CurrentRow = 8 To MSFgTrialBal.Rows - 1
                    If MSFgTrialBal.TextMatrix(CurrentRow, 11) = ledger_name Then
                        space_row = True ' the heading is already present in tail balance grid
                        Exit For
                    End If
                Next
                ' The first heading handled goes above the row indexed CStr(FIXED_ROWS). Each
                ' later one goes above the heading handled just before it. Example: for "AB", B is
                ' placed first and A lands above it, so the final order follows priority_str. The
                ' insertion point falls back to FIXED_ROWS when nothing is found.
                If Not space_row Then
                    If pre_index = "" Then
                        start_search = 0
                        For CurrentRow = 8 To MSFgTrialBal.Rows - 1
                            If MSFgTrialBal.TextMatrix(CurrentRow, 11) = CStr(FIXED_ROWS) Then
                                start_search = CurrentRow
                                Exit For
                            End If
                        Next
                        If start_search = 0 Then start_search = FIXED_ROWS
                    Else
                        start_search = 0
                        For CurrentRow = 8 To MSFgTrialBal.Rows - 1
                            If MSFgTrialBal.TextMatrix(CurrentRow, 11) = pre_index Then
                                start_search = CurrentRow
                                Exit For
                            End If
                        Next
                        If start_search = 0 Then start_search = FIXED_ROWS
                    End If
                End If
            Else
                ' With headFirst True, there is no check for a heading already present, and every
                ' insertion goes to FIXED_ROWS. Because the characters are processed last to
                ' first, this also ends in priority_str order.
                start_search = FIXED_ROWS
            End If
            If space_row = False Then
                MSFgTrialBal.AddItem("", start_search)

                Call copyColumns(MSFgTrialBal, start_search, msfgDefaultTbt, index_found)
            End If
            ' pre_index is updated even when the heading was skipped, so the next heading is
            ' placed above this one.
            pre_index = ledger_name
            If CurrIndex = ledger_name Then
                Exit Do
            End If
        Loop


        Exit Sub
safeerrorcon:
        Call msglog(Err.Description & Space(10) & "adding_heading", False, True)
    End Sub

    ''' <summary>
    ''' Returns the msfgmainsdf row to use for trial balance row j. When row m is marked "R", it
    ''' moves forward to a later row up to master_end that has the same name and a kind
    ''' ("grp"/"led") matching row j. If an error occurs, the function returns 0, the Integer
    ''' default, instead of m.
    ''' </summary>
    Private Function correct_repeat(ByVal j As Integer, ByVal reservedname_col As Integer, ByVal namecol As Integer, ByVal repeat_col As Integer, ByVal m As Integer, ByVal master_end As Integer, ByVal grpType As Integer, Optional ByRef str_arg As String = "", Optional ByVal curyear As Boolean = False) As Integer
        On Error GoTo safeerrorcon
        Dim CurrentRow As Integer
        Dim str As String = ""
        Dim temp_m As Integer

        temp_m = m
        If UCase(Trim(msfgmainsdf.TextMatrix(m, repeat_col))) = "R" Then
            If Trim(MSFgTrialBal.TextMatrix(j, 18)) = "" Then
                ' For current-year STOCK rows with no flag, the first other row with the same name
                ' decides: its "N" makes this row "Y"/grp, and its "Y" makes this row "N"/led. The
                ' flag is written back into column 18.
                If str_arg = "STOCK" Then
                    If curyear = True Then
                        For CurrentRow = 8 To MSFgTrialBal.Rows - 1
                            If j <> CurrentRow Then
                                If UCase(MSFgTrialBal.TextMatrix(j, 6)) = UCase(MSFgTrialBal.TextMatrix(CurrentRow, 6)) Then
                                    If UCase(Trim(MSFgTrialBal.TextMatrix(CurrentRow, 18))) = "N" Then
                                        MSFgTrialBal.TextMatrix(j, 18) = "Y"
                                        str = "grp"
                                    ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(CurrentRow, 18))) = "Y" Then
                                        MSFgTrialBal.TextMatrix(j, 18) = "N"
                                        str = "led"
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
                ' If the kind is still unknown, it is taken from check_grp_led.
                If Trim(MSFgTrialBal.TextMatrix(j, 18)) = "" Then
                    str = check_grp_led(j, reservedname_col, namecol, repeat_col, str_arg, curyear)
                End If
            Else
                ' A column 18 value other than N or Y leaves str empty.
                If UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) = "N" Then
                    str = "led"
                ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) = "Y" Then
                    str = "grp"
                End If
            End If
            ' If the kind already matches row m, m is returned unchanged. Otherwise m is returned
            ' when no later row matches both name and kind.
            If UCase(str) <> UCase(msfgmainsdf.TextMatrix(temp_m, grpType)) Then
                For CurrentRow = temp_m + 1 To master_end
                    If UCase(MSFgTrialBal.TextMatrix(j, 6)) = UCase(msfgmainsdf.TextMatrix(CurrentRow, namecol)) Then
                        If UCase(str) = UCase(msfgmainsdf.TextMatrix(CurrentRow, grpType)) Then
                            temp_m = CurrentRow
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        correct_repeat = temp_m
        Exit Function
safeerrorcon:
        Call msglog(Err.Description & Space(10) & "correct_repeat", False, True)
        Exit Function
    End Function


    ''' <summary>
    ''' Places cbPic at the right end of the focused cell for columns 10, 26 and 27. The conditions
    ''' are: the row is not a heading, row 4 of the column holds "L", the column is visible and the
    ''' index is normal.
    ''' </summary>
    Private Sub PlaceComboPictureInGrid(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef iCol As Integer, ByRef iRow As Integer)
        On Error GoTo safeErrorCon
        Dim iCounter As Byte

        'Puts the combo picture in the grid cell on focus
        If iRow >= FIXED_ROWS Then '8th row is the heading row, no combo should be shown there
            If (iCol = 10 Or iCol = 27 Or iCol = 26) And Not msfgMain.TextMatrix(iRow, 18) = "H" Then
                If msfgMain.TextMatrix(4, iCol) = "L" Then
                    If msfgMain.ColWidth(iCol) > 0 Then
                        If IsNormalIndex(msfgMain.TextMatrix(iRow, 11)) = True Then
                            ' The picture is hidden first, so it stays hidden if the row turns out
                            ' to be hidden.
                            cbPic.Visible = False
                            If Not msfgMain.RowHeight(iRow) > 0 Then Exit Sub
                            With msfgMain
                                ' Positions are computed in twips and converted back to pixels.
                                ' The picture's right edge sits an eighth of its width inside the
                                ' cell's right edge; for a 240-twip picture, its left edge is 270
                                ' twips before the cell's right edge.
                                cbPic.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Left) + .CellLeft + .CellWidth - VB6.PixelsToTwipsX(cbPic.Width) - (VB6.PixelsToTwipsX(cbPic.Width) / 8))
                                cbPic.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + .CellTop + (.CellHeight / 8))
                                cbPic.Visible = True
                                cbPic.BringToFront()
                            End With 'msfgMain
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
safeErrorCon:
        msfgMain.Redraw = True
        ' Error 6 (overflow) retries the failing statement with Resume. iCounter persists across
        ' retries within this call, so at most 51 retries happen before the routine gives up
        ' silently.
        If Err.Number = 6 Then
            iCounter = iCounter + 1
            If iCounter > 50 Then Exit Sub  'prevent infinite loop
            Resume
        Else
            Call msglog(Err.Description & Space(10) & "PlaceComboPictureInGrid", False, True)
        End If
    End Sub

    ''' <summary>
    ''' Moves the grid cursor to the next input cell: forward when UpFlag is False, otherwise
    ''' backward. Visible rows whose column 18 is not "H" are the only row targets. Column widths
    ''' and the type in column 20 are read from MSFgTrialBal, not from msfgMain.
    ''' </summary>
    Private Sub NextInputEvent(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal CurrentRow As Integer, ByVal CurrentCol As Integer, ByRef UpFlag As Boolean, ByRef tempstring As String)
        Dim FgTbCellTop As Double
        On Error GoTo safeerrorcon

        Dim j As Integer
        Dim temp_ExitRowColChange As Boolean
        temp_ExitRowColChange = ExitRowColChange
        ExitRowColChange = True

        If UpFlag = False Then
            ' In columns 10 and 26, the cursor keeps its column and moves to the next visible
            ' non-heading row.
            If CurrentCol = 10 Or CurrentCol = 26 Then
                For j = CurrentRow + 1 To msfgMain.Rows - 1
                    If msfgMain.RowHeight(j) > 0 Then
                        If (msfgMain.TextMatrix(j, 18) <> "H") Then
                            msfgMain.Row = j
                            Exit For
                        End If
                    End If
                Next
            Else
                If msfgMain.TextMatrix(CurrentRow, 18) <> "N" Or CurrentCol = 8 Or CurrentCol = 9 Then
                    ' This test reads msfgMain.Row, while the other conditions read CurrentRow.
                    If CurrentCol = 8 And Trim(msfgMain.TextMatrix(msfgMain.Row, 9)) <> "" And msfgMain.TextMatrix(CurrentRow, 18) = "N" Then
                        msfgMain.Col = 9
                    Else
                        For j = CurrentRow + 1 To msfgMain.Rows - 1
                            If msfgMain.RowHeight(j) > 0 Then
                                If (msfgMain.TextMatrix(j, 18) <> "H") Then
                                    msfgMain.Row = j
                                    If MSFgTrialBal.ColWidth(4) > 0 Then
                                        msfgMain.Col = 4
                                    Else
                                        msfgMain.Col = 6
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Else
                    ' And binds tighter than Or. Column 6 always qualifies, and column 4 qualifies
                    ' only while it is visible.
                    If CurrentCol = 6 Or CurrentCol = 4 And MSFgTrialBal.ColWidth(4) > 0 Then
                        ' On a ledger, the amount column that already holds text is chosen. If
                        ' both are empty, type A/E picks column 8 and L/I picks column 9. Any
                        ' other type leaves Col unchanged.
                        If msfgMain.TextMatrix(CurrentRow, 8) <> "" Then
                            msfgMain.Col = 8
                        ElseIf msfgMain.TextMatrix(CurrentRow, 9) <> "" Then
                            msfgMain.Col = 9
                        Else
                            If MSFgTrialBal.TextMatrix(CurrentRow, 20) = "A" Or MSFgTrialBal.TextMatrix(CurrentRow, 20) = "E" Then
                                msfgMain.Col = 8
                            ElseIf MSFgTrialBal.TextMatrix(CurrentRow, 20) = "L" Or MSFgTrialBal.TextMatrix(CurrentRow, 20) = "I" Then
                                msfgMain.Col = 9
                            End If
                        End If
                    End If
                End If
            End If

        Else
            If CurrentCol = 10 Or CurrentCol = 26 Then
                For j = CurrentRow - 1 To FIXED_ROWS Step -1
                    If msfgMain.RowHeight(j) > 0 Then
                        If msfgMain.TextMatrix(j, 18) <> "H" Then
                            msfgMain.Row = j
                            Exit For
                        End If
                    End If
                Next
            Else
                If CurrentCol = 6 Or CurrentCol = 4 And MSFgTrialBal.ColWidth(4) > 0 Then
                    ' Backward from the name column, the cursor lands on the previous visible
                    ' non-heading row. On a ledger it prefers column 9, then 8, then the column 20
                    ' type. On a group it lands on column 4, or on 6 when 4 is hidden.
                    For j = CurrentRow - 1 To FIXED_ROWS Step -1
                        If msfgMain.RowHeight(j) > 0 And msfgMain.TextMatrix(j, 18) <> "H" Then
                            msfgMain.Row = j
                            If msfgMain.TextMatrix(j, 18) = "N" Then
                                If msfgMain.TextMatrix(j, 9) <> "" Then
                                    msfgMain.Col = 9
                                ElseIf msfgMain.TextMatrix(j, 8) <> "" Then
                                    msfgMain.Col = 8
                                Else
                                    If MSFgTrialBal.TextMatrix(j, 20) = "A" Or MSFgTrialBal.TextMatrix(j, 20) = "E" Then
                                        msfgMain.Col = 8
                                    ElseIf MSFgTrialBal.TextMatrix(j, 20) = "L" Or MSFgTrialBal.TextMatrix(j, 20) = "I" Then
                                        msfgMain.Col = 9
                                    End If
                                End If
                            ElseIf msfgMain.TextMatrix(j, 18) = "Y" Then
                                If MSFgTrialBal.ColWidth(4) > 0 Then
                                    msfgMain.Col = 4
                                Else
                                    msfgMain.Col = 6
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' From column 9 on a ledger, the cursor steps back to column 8 if that holds
                    ' text. Otherwise it returns to the name column of the same row.
                    If CurrentCol = 9 And msfgMain.TextMatrix(msfgMain.Row, 8) <> "" And msfgMain.TextMatrix(CurrentRow, 18) = "N" Then
                        msfgMain.Col = 8
                    Else
                        If MSFgTrialBal.ColWidth(4) > 0 Then
                            msfgMain.Col = 4
                        Else
                            msfgMain.Col = 6
                        End If
                    End If
                End If
            End If
        End If

        ' This restore is skipped when the error handler runs.
        ExitRowColChange = temp_ExitRowColChange

        FgTbCellTop = msfgMain.CellTop
        Exit Sub
safeerrorcon:
        Call msglog(Err.Description & Space(10) & "NextInputEvent", False, True)
    End Sub
End Class
