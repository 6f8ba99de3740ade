' Scrolls a stack of grids (the MSFGform1 control array) under a fixed header frame with one
' vertical scroll bar, and routes events from a shared floating text box and checked list to the
' right grid. Each VScroll1 step equals three rowheight units in twips. set_scrollval moves the
' bar so the current cell stays in view, and VScroll1_Change lays the grids out again for a bar
' value. The input handlers pass work to shared routines, using msfg_fbt when inchildwindow is set
' and otherwise MSFGform1(gridid). Handlers catch their own errors and send them to msglog instead
' of raising them.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the current cell's position as the grid's Top plus CellTop, in twips. The visible band
    ''' runs from the header's height down to the scroll bar height minus the header height, and the
    ''' bar moves only when the cell falls outside that band.
    ''' </summary>
    Private Sub set_scrollval(ByVal indx As Integer)
        On Error GoTo err_handler
        Dim colmn As Integer
        Dim rw As Integer
        Dim current_scroll_val As Integer
        Dim temp_current_scroll_val As Integer
        colmn = MSFGform1(indx).Col
        rw = MSFGform1(indx).Row
        current_scroll_val = PixelsToTwipsY(MSFGform1(indx).Top) + MSFGform1(indx).CellTop

        '''below code is used when row moves from current visibility to downside direction
        If current_scroll_val > PixelsToTwipsY(VScroll1.Height) - PixelsToTwipsY(frahead.Height) Then
            ' Shows how far the cell sits below the band. With rowheight 300, one step is 900
            ' twips, so an overshoot of 2000 gives Round(2000/900 + 0.5) = Round(2.72) = 3 steps.
            ' An overshoot of 500 gives a single step.
            temp_current_scroll_val = current_scroll_val - (PixelsToTwipsY(VScroll1.Height) - PixelsToTwipsY(frahead.Height))
            If temp_current_scroll_val > 3 * rowheight Then
                ' Math.Round rounds halves to even, so an exact multiple such as 1800 gives
                ' Round(2.5) = 2 steps, not 3.
                temp_current_scroll_val = VScroll1.Value + System.Math.Round(temp_current_scroll_val / (3 * rowheight) + 0.5)
            Else
                temp_current_scroll_val = VScroll1.Value + 1
            End If
            ' A target past the largest reachable value (Maximum - LargeChange + 1) is dropped, so
            ' the bar does not move at all.
            If temp_current_scroll_val <= VScroll1.Maximum - VScroll1.LargeChange + 1 Then
                VScroll1.Value = temp_current_scroll_val
                ' Row and Col saved at entry are assigned back after the bar moves, with
                ' no_rwcl_chg held at 1 while that happens.
                no_rwcl_chg = 1
                MSFGform1(indx).Row = rw
                MSFGform1(indx).Col = colmn
                no_rwcl_chg = 0
                MSFGform1(indx).Focus()
            End If

            '''below code is used when row moves from current visibility to upside direction
        ElseIf current_scroll_val < PixelsToTwipsY(frahead.Height) Then
            ' Shows how far the cell sits above the header's bottom edge, for example 1200 twips
            ' when the cell top is at -300 and the header is 900 high. The step count then follows
            ' the same rule as the downward case.
            temp_current_scroll_val = 0 - current_scroll_val + PixelsToTwipsY(frahead.Height)
            If temp_current_scroll_val > 3 * rowheight Then
                temp_current_scroll_val = VScroll1.Value - System.Math.Round(temp_current_scroll_val / (3 * rowheight) + 0.5)
            Else
                temp_current_scroll_val = VScroll1.Value - 1
            End If
            ' A negative target is dropped, so the bar never moves above zero.
            If temp_current_scroll_val >= 0 Then
                VScroll1.Value = temp_current_scroll_val
                no_rwcl_chg = 1
                MSFGform1(indx).Row = rw
                MSFGform1(indx).Col = colmn
                no_rwcl_chg = 0
                If MSFGform1(indx).Visible = True Then
                    MSFGform1(indx).Focus()
                End If
            End If
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "set_scrollval")
    End Sub

    ''' <summary>
    ''' After the grid scrolls, the floating editors are hidden and the fold/unfold picture is
    ''' updated. The picture shows only when column 0 is visible and the value in row 2 of column 0
    ''' is not 3. Val gives 0 for text that is not a number, so such text still shows the picture.
    ''' </summary>
    Private Sub MSFGform1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.Scroll
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo ErrHandler

        If MSFGform1(Index).Visible = True Then
            'if grid becomes visible ,no row/column change,column header changes.dont lostfocus. 
            'dont navigate to subwindow while vscroll bar arrow points,dont lost focus.
            'pls see mdiform activate event.
            MSFGform1(Index).Focus()
        End If
        Call makeinvisible()
        dontgolostfocus = False
        If MSFGform1(Index).ColIsVisible(0) = False Then
            picFoldUnfold(Index).Visible = False
        Else

            If Val(MSFGform1(Index).TextMatrix(2, 0)) = 3 Then
                picFoldUnfold(Index).Visible = False
            Else
                picFoldUnfold(Index).Visible = True
            End If
        End If


        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFGform1_Scroll")

    End Sub

    Private Sub MSFGform1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.SelChange
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Selection changes are ignored until load_val is non-zero, and also on the first and last
        ' rows.
        If load_val = 0 Then Exit Sub
        If MSFGform1(Index).Row = 0 Or MSFGform1(Index).Row = MSFGform1(Index).Rows - 1 Then Exit Sub
        Call grid_selchange_event(MSFGform1(Index), Me)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFGform1_SelChange")
    End Sub

    Private Sub Pic_QM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_QM.Click
        On Error GoTo ErrHandler
        ' Opens the service menu action on frmmain with fixed arguments, passing this form.
        frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Me, False, "", False, "")

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Pic_QM_Click")
    End Sub

    Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
        On Error GoTo err_handler
        ' Text changes made while IsInitializing is True are ignored. Unlike the other text box
        ' handlers, this one also uses the child grid when IsConvertorImport returns True, even if
        ' msfg_fbt is hidden.
        If IsInitializing = True Then Exit Sub

        If inchildwindow = True And (msfg_fbt.Visible = True Or IsConvertorImport() = True) Then
            Call textbox_Change_event(msfg_fbt, txtinput, Me)
        Else
            Call textbox_Change_event(MSFGform1(gridid), txtinput, Me)
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_Change")
    End Sub

    Private Sub txtinput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Click
        On Error GoTo err_handler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            Call textbox_click_event(msfg_fbt, txtinput)
        Else
            Call textbox_click_event(MSFGform1(gridid), txtinput)
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_Click")
    End Sub

    Private Sub txtinput_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.DoubleClick
        On Error GoTo err_handler

        If inchildwindow = False Then
            ' A double click goes to the child sub-window only from the main grid. Inside the
            ' child window it does nothing.
            Call gotochildsubwindow(MSFGform1(gridid), msfg_fbt)
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_DblClick")
    End Sub

    Private Sub txtinput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Enter
        On Error GoTo err_handler

        ' On entry the caret is put after the last character, so typing adds to the existing text.
        txtinput.SelectionStart = Len(txtinput.Text)
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_GotFocus")
    End Sub

    Private Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Integer division of the modifier bits (Shift &H10000, Control &H20000, Alt &H40000)
        ' gives the VB6-style Shift mask 1, 2 or 4.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo err_handler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            Call textbox_KeyDown_event(KeyCode, Shift, Me, msfg_fbt, txtinput)
        Else
            Call textbox_KeyDown_event(KeyCode, Shift, Me, MSFGform1(gridid), txtinput)
        End If
        ' A KeyCode of 0 after the shared routine marks the key as consumed, so the text box does
        ' not also process it.
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_KeyDown")
    End Sub

    Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo err_handler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            Call textbox_KeyPress_event(KeyAscii, Me, msfg_fbt, txtinput)
        Else
            Call textbox_KeyPress_event(KeyAscii, Me, MSFGform1(gridid), txtinput)
        End If
        GoTo EventExitSub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_KeyPress")
' This label is reached both after success and after an error. Either way the possibly changed
' KeyAscii is written back, and 0 sets Handled so the character is discarded.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
        On Error GoTo err_handler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            Call textbox_LostFocus_event(msfg_fbt, txtinput, Me)
        Else
            Call textbox_LostFocus_event(MSFGform1(gridid), txtinput, Me)
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_LostFocus")
    End Sub

    Private Sub txtinput_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtinput.MouseDown
        ' Dividing by &H100000 maps MouseButtons Left, Right and Middle to 1, 2 and 4. The
        ' coordinates are converted to twips for the shared routine.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        On Error GoTo err_handler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            Call textbox_mousedown_event(Button, Shift, X, Y, Me, msfg_fbt, txtinput)
        Else
            Call textbox_mousedown_event(Button, Shift, X, Y, Me, MSFGform1(gridid), txtinput)
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "txtinput_MouseDown")
    End Sub

    Public Sub VScroll1_Change(ByVal newScrollValue As Integer)
        Dim totalheight As Integer
        On Error GoTo err_handler
        dontgolostfocus = False
        ' A jump of more than one step to the largest reachable value places the grids one step
        ' above it. A single step there leaves the grids and previous_scroll_val unchanged.
        If newScrollValue = VScroll1.Maximum - VScroll1.LargeChange + 1 Then
            If newScrollValue - previous_scroll_val > 1 Then
                newScrollValue = VScroll1.Maximum - VScroll1.LargeChange + 1 - 1
            Else
                Exit Sub
            End If
        End If
        ' Stores the value actually applied, which the next call compares against when the top
        ' value is reached.
        previous_scroll_val = newScrollValue
        Call makeinvisible()
        Dim i, scrollpos, j As Integer
        For i = 0 To MSFGform1.Count() - 1
            ' Every grid is hidden first. Only the grid where the view starts, and the grids after
            ' it, are shown again below.
            MSFGform1(i).Visible = False
        Next i
        ' Turns the bar value into a content offset in twips. For example, value 4 with rowheight
        ' 300 gives 4 * 300 * 3 = 3600.
        scrollpos = newScrollValue
        scrollpos = scrollpos * rowheight
        scrollpos = scrollpos * 3
        For i = 0 To MSFGform1.Count() - 1
            totalheight = totalheight + PixelsToTwipsY(MSFGform1(i).Height)
            ' The first grid whose running height passes the offset is the one cut by the top
            ' edge. Say the grids are 2000 and 3000 twips high and the offset is 3600. The total
            ' reaches 5000 at grid 1, so grid 1's Top becomes the header height minus 1600, and
            ' its first 1600 twips are hidden.
            If totalheight > scrollpos Then
                MSFGform1(i).Top = TwipsToPixelsY(PixelsToTwipsY(frahead.Height) - (PixelsToTwipsY(MSFGform1(i).Height) - (totalheight - scrollpos)))
                MSFGform1(i).Visible = True
                For j = i + 1 To MSFGform1.Count() - 1
                    ' Each later grid is stacked directly under the one before it, using that
                    ' grid's new Top and its Height.
                    MSFGform1(j).Top = TwipsToPixelsY(PixelsToTwipsY(MSFGform1(j - 1).Top) + PixelsToTwipsY(MSFGform1(j - 1).Height))
                    MSFGform1(j).Visible = True
                Next j
                Exit For
            End If
        Next i
        Call LoadFoldUnfoldPics(True)
        ' At this point i holds the index of the grid found in the loop, so focus goes to the
        ' topmost grid that is shown.
        If MSFGform1(i).Visible = True Then
            MSFGform1(i).Focus()
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "VScroll1_Change")
    End Sub

    ''' <summary>
    ''' Hides the floating editor controls. Both scroll paths call this before the grids move, so
    ''' none of these controls is left over a cell that has moved.
    ''' </summary>
    Public Sub makeinvisible()
        On Error GoTo err_handler
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        Lstfbt.Visible = False
        Fralstfbt.Visible = False
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "makeinvisible")
    End Sub

    Private Sub Lstfbt_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lstfbt.ItemCheck
        On Error GoTo err_handler

        ' Here the child grid is picked by inchildwindow alone, without checking whether msfg_fbt
        ' is visible.
        If inchildwindow = True Then
            Call Lstfbt_ItemCheck_event(eventArgs.Index, Lstfbt, msfg_fbt, txtinput, Fralstfbt, eventArgs, Me)
        Else
            Call Lstfbt_ItemCheck_event(eventArgs.Index, Lstfbt, MSFGform1(gridid), txtinput, Fralstfbt, eventArgs, Me)
        End If
        Exit Sub
err_handler:
        ' If the shared routine fails, the main grid is made visible again before the error is
        ' logged.
        MSFGform1(gridid).Visible = True
        Call msglog(Err.Description & Space(10) & "Lstfbt_ItemCheck")
    End Sub

    Private Sub Lstfbt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Lstfbt.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo err_handler

        If inchildwindow = True Then
            Call Lstfbt_KeyPress_event(KeyAscii, Lstfbt, txtinput, msfg_fbt, Fralstfbt)
        Else
            Call Lstfbt_KeyPress_event(KeyAscii, Lstfbt, txtinput, MSFGform1(gridid), Fralstfbt)
        End If
        GoTo EventExitSub
err_handler:
        Call msglog(Err.Description & Space(10) & "Lstfbt_KeyPress")
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Lstfbt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lstfbt.Leave
        On Error GoTo err_handler
        ' lstfbtleavestart blocks re-entry: a Leave that fires while the lost-focus routine is
        ' running returns at once. The flag is cleared on both the normal path and the error path.
        If lstfbtleavestart = 1 Then Exit Sub
        lstfbtleavestart = 1

        If inchildwindow = True Then
            Call Lstfbt_LostFocus_event(Lstfbt, msfg_fbt, txtinput, Fralstfbt, -1, False)
        Else
            Call Lstfbt_LostFocus_event(Lstfbt, MSFGform1(gridid), txtinput, Fralstfbt, -1, False)
        End If
        lstfbtleavestart = 0
        Exit Sub
err_handler:
        lstfbtleavestart = 0
        Call msglog(Err.Description & Space(10) & "Lstfbt_LostFocus")
    End Sub

    ''' <summary>
    ''' Runs only for the left button (Button = 1). It takes the chosen list item and checks the
    ''' row's data using columns 11 and 15. A result that starts with "W" clears and hides the
    ''' editors without writing anything.
    ''' </summary>
    Private Sub lstsalaryitems_MouseUp_event(ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal fromtxtinput_leave As Boolean = False)
        On Error GoTo err_handler

        Dim txt_vis As Boolean
        Dim len_focus As Byte
        Dim msg_retain As String
        Dim itm As String
        Dim rwsel, clsel As Integer
        Dim chkdataval As String
        Dim skip_IO_IO_data As Boolean
        Dim vIOstatuscode As String
        Dim ioGrantRent As Boolean
        Dim icol As Integer
        vIOstatuscode = ""
        ioGrantRent = True
        If Button = 1 Then
            itm = listselect(lstsalaryitems)

            rwsel = rowsel
            clsel = colsel
            chkdataval = checkfordatavalidity(Trim(msfg.TextMatrix(rowsel, 11)), Trim(msfg.TextMatrix(rowsel, 15)))
            If Mid(Trim(chkdataval), 1, 1) = "W" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
                txtinput.Visible = False
                lstsalaryitems.Visible = False
                Exit Sub
            End If
            ' The input/output cell checks apply only when ay_First_part is 2018 or later.
            If ay_First_part >= 2018 Then
                If IsIOCell(msfg, rowsel, colsel, vIOstatuscode, , , , , "") = True Then

                    If vIOstatuscode = "O" Or vIOstatuscode = "" Then ' used when re called from column change ,while lstsalaryitems_keydown of txtinput_leave
                        ' Column 27 of the row can hold a comma list of column numbers between two
                        ' "$%IO_SKIP$%" markers. With "$%IO_SKIP$%3,7$%IO_SKIP$%" the text between
                        ' the markers is "3,7". Wrapping both sides in commas means ",7," matches
                        ' colsel 7 but not colsel 17. A match converts the input without asking.
                        icol = InStr(1, msfg.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                        If icol > 0 Then
                            If InStr(1, "," & Mid(msfg.TextMatrix(rowsel, 27), icol + Len("$%IO_SKIP$%"), (InStrRev(msfg.TextMatrix(rowsel, 27), "$%IO_SKIP$%", , CompareMethod.Text) - (icol + Len("$%IO_SKIP$%")))) & ",", "," & colsel & ",", CompareMethod.Binary) > 0 Then
                                skip_IO_IO_data = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If skip_IO_IO_data = False Then

                            If isiocolornrcell(msfg, rowsel, colsel) = True Then
                                skip_IO_IO_data = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If

                        End If

                        If skip_IO_IO_data = False Then
                            ' If no skip rule applied, the user is asked. A No answer clears the
                            ' editors, sets IORetainOutput to 1 and stops. Any other answer
                            ' converts the input.
                            If MsgWelrezo("704") = MsgBoxResult.No Then ' Quit and continue
                                placetxtflag = True
                                txtinput.Text = ""
                                placetxtflag = False
                                txtinput.Visible = False
                                lstsalaryitems.Visible = False
                                IORetainOutput = 1
                                Exit Sub
                            Else
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                    End If


                End If
            End If
            If itm <> "" Then
                msfg.Row = rwsel
                msfg.Col = clsel
                ' len_focus is set to 1 only when a non-empty item was chosen and the cell has no
                ' picture. It is then passed on to subformname.
                If msfg.CellPicture = "" Then
                    len_focus = 1
                End If
            End If
            txt_vis = False
            ' Saves the text box visibility before subformname runs, because subformname is given
            ' txtinput and the later leave step depends on the earlier state.
            txt_vis = txtinput.Visible
            Call subformname(msfg, rssalaryitems(7), itm, txtinput, lstsalaryitems, False, len_focus, rssublist, , , , , ioGrantRent)
            Call Inpvaldn_basedonFormula(msfg, rwsel)
            ' Marks which grid got new data: the main grid's flag or the child grid's flag.
            If inchildwindow = False Then
                dataentered = True
            Else
                dataenteredinchildgrid = True
            End If
            msfg.Row = rowsel
            msfg.Col = colsel
            ' The leave events run only if the text box was visible before the item was applied,
            ' and are skipped when the caller passes fromtxtinput_leave as True.
            If txt_vis = True And Not fromtxtinput_leave Then
                Call txtinput_leaveEvents(UCase(Me.Name), txtinput, False)
            End If
        End If
        Exit Sub
err_handler:
        msg_retain = Err.Description & Space(10) & "lstsalaryitems_MouseUp_event"
        Call msglog(msg_retain)
    End Sub

    Public Sub child_grid_load(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Dim l_val As Integer
        On Error GoTo err_handler
        ' Sets the column count from the year and totalsubwindowcolumns. For 2015 or later, five
        ' or fewer sub-window columns give 35 columns and eight give 36 + 3 = 39. Before 2015,
        ' four give 35 + 4 - 3 = 36.
        If ay_First_part >= 2015 Then
            If totalsubwindowcolumns <= 5 Then
                msfg.Cols = 35
            Else
                msfg.Cols = 36 + totalsubwindowcolumns - 5
            End If
        Else
            msfg.Cols = 35 + totalsubwindowcolumns - 3
        End If
        ' After ColWidth(-1) is set to 0, only column 0 (200) and the extra columns from index 36
        ' upward (1150 each) get widths here. For eight sub-window columns those are columns 36,
        ' 37 and 38.
        msfg.ColWidth(-1) = 0
        msfg.ColWidth(0) = 200

        If (totalsubwindowcolumns > 5) Then
            For l_val = 1 To totalsubwindowcolumns - 5
                msfg.ColWidth(35 + l_val) = 1150
            Next l_val
        End If

        scrolltype = ""

        ' Places the child grid 300 twips below and to the right of the current main grid and
        ' makes it 600 twips narrower, leaving a 300-twip margin on each side.
        msfg.Top = TwipsToPixelsY(PixelsToTwipsY(MSFGform1(filemodule.gridid).Top) + 300)
        msfg.Left = TwipsToPixelsX(PixelsToTwipsX(MSFGform1(filemodule.gridid).Left) + 300)
        msfg.Width = TwipsToPixelsX(PixelsToTwipsX(MSFGform1(filemodule.gridid).Width) - 600)
        ' The list and text box are brought to the front so they draw over the child grid when
        ' they are shown later.
        lstsalaryitems.BringToFront()
        txtinput.BringToFront()
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        txtinput.Visible = False

        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "child_grid_load")
    End Sub
End Class
