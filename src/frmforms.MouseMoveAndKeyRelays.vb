' Routes key presses, key releases and mouse events from the form's grids, toolbars and list box
' into shared handlers, and moves the cursor between the stacked MSFGform1 grids. An Escape press
' works in one of two grids: msfg_fbt while it is visible inside the child window, and
' MSFGform1(gridid) otherwise. In that grid it restores the edited value, commits or closes the
' lstsalaryitems list, closes the tooltip, or tidies rows and refocuses. The flag no_rwcl_chg must
' be set around every programmatic Row change so the row/col handler does not react to its own
' moves. Every handler logs failures through msglog, tagged with its own name.
Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    Private Sub msfgxmlerr_KeyPressEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgxmlerr.KeyPressEvent
        On Error GoTo ErrHandler
        ' keyascii is passed ByRef, so when FormKeyPressEvent sets it to 0 the change is written
        ' back into the grid's event arguments.
        Me.FormKeyPressEvent(eventArgs.keyAscii)
        Exit Sub
ErrHandler:
        ' The log text is the error description, ten spaces, then the handler name.
        Dim errmsg As String = Err.Description & Space(10) + "msfgxmlerr_KeyPressEvent"
        msglog(errmsg, False, True)
    End Sub


    Private Sub msfgxmlerr_KeyUpEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgxmlerr.KeyUpEvent
        On Error GoTo ErrHandler
        ' Key-up handling is left entirely to FormKeyUpEvent; the key code check below exits
        ' either way.
        Me.FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)

        If eventArgs.keyCode = 0 Then Exit Sub
        Exit Sub
ErrHandler:
        Dim errmsg As String = Err.Description & Space(10) + "msfgxmlerr_KeyUpEvent"
        msglog(errmsg, False, True)
    End Sub
    ''' <summary>
    ''' Reacts only to Escape (Keys.Escape, 27); any other key passes through unchanged.
    ''' </summary>
    Private Sub FormKeyPressEvent(ByRef keyascii As Integer)
        On Error GoTo ErrHandler
        If keyascii = Keys.Escape Then
            ' Both branches run the same steps; they differ only in the grid they act on.
            If msfg_fbt.Visible And inchildwindow = True Then
                If txtinput.Visible Then
                    ' A True result means the cell's earlier value was restored. The key is then
                    ' consumed, the tooltip is hidden and focus returns to the grid, with nothing
                    ' else handled for this press.
                    If oldvalue_for_escapepress(msfg_fbt, txtinput, lstsalaryitems, rowsel, colsel) Then
                        keyascii = 0
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                        If msfg_fbt.Visible Then msfg_fbt.Focus()
                        Exit Sub
                    End If
                End If
                If lstsalaryitems.Visible Then   ' 20100604 for listbox in lockedcell
                    Dim parentid As String
                    ' Columns 11 and 15 of the current row give the cell's parent id. The id marks
                    ' a locked column when its trimmed, upper-cased first letter is "L", so " lx"
                    ' counts as locked.
                    parentid = checkfordatavalidity(Trim(msfg_fbt.TextMatrix(rowsel, 11)), Trim(msfg_fbt.TextMatrix(rowsel, 15)), -1)
                    Call CheckAndChangeLockedCellToEdit(msfg_fbt, parentid, rowsel, colsel)
                    Dim IsLockedColumn As Boolean = VB.Left(VB.UCase(Trim(parentid)), 1) = "L"
                    Dim ctrlstring As String = ""
                    ' And does not short-circuit, so ThisColHasControl runs even when the column
                    ' is not locked.
                    If IsLockedColumn And ThisColHasControl(msfg_fbt.TextMatrix(rowsel, 10), "P", colsel, ctrlstring, False) Then
                        If Trim(msfg_fbt.TextMatrix(rowsel, colsel)) <> "" Then
                            ' With text in the cell, a True result from LockedListLostfocus
                            ' commits the list choice by sending a synthetic Enter (ChrW(13)) to
                            ' the list's key handler.
                            If LockedListLostfocus(msfg_fbt, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                                Call lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(ChrW(13)), False)
                            Else
                                ' If LockedListFocusIfEmpty returns True, the list keeps focus and
                                ' the press ends here.
                                If LockedListFocusIfEmpty(msfg_fbt, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then Exit Sub
                            End If
                        Else
                            If LockedListFocusIfEmpty(msfg_fbt, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then Exit Sub
                        End If
                    End If
                    ' Any other outcome closes the list and puts txtinput back over the cell.
                    lstsalaryitems.Visible = False
                    Call placetxtinput(msfg_fbt, txtinput, rowsel, colsel)
                Else
                    ' The first Escape only closes a visible tooltip. Without a tooltip, the row
                    ' set is tidied first and focus then returns to the input cell, in that order.
                    If lbltooltip.Visible Then
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                    Else
                        Call checkforaddrow(msfg_fbt, 0)
                        Call removeblankrow(msfg_fbt, False, False, 0, False)
                        Call focusinputcell(msfg_fbt, txtinput, rowsel, colsel, False)
                    End If
                End If
            Else
                If txtinput.Visible Then
                    ' Same steps as the child-window branch, applied to the grid selected by
                    ' gridid.
                    If oldvalue_for_escapepress(MSFGform1(gridid), txtinput, lstsalaryitems, rowsel, colsel) Then
                        keyascii = 0
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                        If MSFGform1(gridid).Visible Then MSFGform1(gridid).Focus()
                        Exit Sub
                    End If
                End If
                If lstsalaryitems.Visible Then   ' 20100604 for listbox in lockedcell
                    Dim parentid As String
                    parentid = checkfordatavalidity(Trim(MSFGform1(gridid).TextMatrix(rowsel, 11)), Trim(MSFGform1(gridid).TextMatrix(rowsel, 15)), -1)
                    Call CheckAndChangeLockedCellToEdit(MSFGform1(gridid), parentid, rowsel, colsel)
                    Dim IsLockedColumn As Boolean = VB.Left(VB.UCase(Trim(parentid)), 1) = "L"
                    Dim ctrlstring As String = ""
                    If IsLockedColumn And ThisColHasControl(MSFGform1(gridid).TextMatrix(rowsel, 10), "P", colsel, ctrlstring, False) Then
                        If Trim(MSFGform1(gridid).TextMatrix(rowsel, colsel)) <> "" Then
                            If LockedListLostfocus(MSFGform1(gridid), rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                                Call lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(ChrW(13)), False)
                            Else

                                If LockedListFocusIfEmpty(MSFGform1(gridid), txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then Exit Sub
                            End If
                        Else
                            If LockedListFocusIfEmpty(MSFGform1(gridid), txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then Exit Sub
                        End If
                    End If
                    lstsalaryitems.Visible = False
                    Call placetxtinput(MSFGform1(gridid), txtinput, rowsel, colsel)

                Else
                    If lbltooltip.Visible Then
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                    Else


                        Call checkforaddrow(MSFGform1(gridid), 0)
                        Call removeblankrow(MSFGform1(gridid), False, False, 0, False)
                        Call focusinputcell(MSFGform1(gridid), txtinput, rowsel, colsel, False)
                    End If
                End If

            End If

        End If
        Exit Sub
ErrHandler:
        Dim errmsg As String = Err.Description & Space(10) + "frmforms_KeyPress"
        msglog(errmsg, False, True)
    End Sub

    ''' <summary>
    ''' Hovering anywhere on the form hides the grid tooltip label.
    ''' </summary>
    Private Sub frmforms_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            Dim errmsg1 As String = Err.Description + Space(10) + "frmforms_MouseMove"
            msglog(errmsg1, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' The three toolbars share this handler, which hides the tooltip label.
    ''' </summary>
    Private Sub Toolbar_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Toolbar1.MouseMove, Toolbar2.MouseMove, Toolbar3.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            Dim errmsg1 As String = Err.Description + Space(10) + "frmforms_Toolbar_MouseMove"
            msglog(errmsg1, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' The header frame hides the tooltip label in the same way.
    ''' </summary>
    Private Sub frahead_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles frahead.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            Dim errmsg1 As String = Err.Description + Space(10) + "frmforms_frahead_MouseMove"
            msglog(errmsg1, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler for all 18 listed buttons: nine on Toolbar1, seven on Toolbar2 and two on
    ''' Toolbar3.
    ''' </summary>
    Private Sub ToolbarButton_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Toolbar1_Button1.MouseMove, _Toolbar1_Button2.MouseMove, _Toolbar1_Button3.MouseMove, _Toolbar1_Button4.MouseMove, _Toolbar1_Button5.MouseMove, _Toolbar1_Button6.MouseMove, _Toolbar1_Button7.MouseMove, _Toolbar1_Button8.MouseMove, _Toolbar1_Button9.MouseMove, _Toolbar2_Button1.MouseMove, _Toolbar2_Button2.MouseMove, _Toolbar2_Button3.MouseMove, _Toolbar2_Button4.MouseMove, _Toolbar2_Button5.MouseMove, _Toolbar2_Button6.MouseMove, _Toolbar2_Button7.MouseMove, _Toolbar3_Button1.MouseMove, _Toolbar3_Button2.MouseMove
        Try
            lblgtooltip.Visible = False

        Catch ex As Exception
            Dim errmsg1 As String = Err.Description + Space(10) + "frmforms_ToolbarButton_MouseMove"
            msglog(errmsg1, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Index is the position of the grid in the MSFGform1 collection. Reaching the last row moves
    ''' into the next grid, and reaching row 0 moves into the previous grid; any other row updates
    ''' scrolling and fires the shared row/col event.
    ''' </summary>
    Public Sub MSFGform1_RowColChange_new(ByVal Index As Integer)
        Try
            Dim i As Integer
            ' Does nothing until loading has set load_val, or while this method is moving a Row
            ' itself (no_rwcl_chg = 1), which stops re-entrant calls.
            If load_val = 0 Or no_rwcl_chg = 1 Then Exit Sub  '20100604 it needs to be added for tab problem in fd '24052010  & no_rwcl_chg = 1  added for 100 % cpu utilization 
            ' The last row (Rows - 1) is never kept as the current row: the cursor moves to the
            ' next grid, or back one row in the final grid.
            If MSFGform1(Index).Row = MSFGform1(Index).Rows - 1 Then
                If Index <> MSFGform1.Count - 1 Then
                    set_initial_values_in_grid(Index + 1)
                    MSFGform1(Index + 1).Visible = True
                    no_rwcl_chg = 1    '20100711 it prevent the table key process 
                    ' Finds the first row with nonzero height between 1 and Rows - 2. If Rows is 5
                    ' and rows 1 to 3 are hidden, the loop ends with i = 4. If Rows is 2 the loop
                    ' never runs and i stays 1.
                    For i = 1 To MSFGform1(Index + 1).Rows - 2
                        If MSFGform1(Index + 1).get_RowHeight(i) > 0 Then Exit For
                    Next
                    MSFGform1(Index + 1).Row = i
                    ' get_next_focus_col picks the target column from the source and target grids.
                    MSFGform1(Index + 1).Col = get_next_focus_col(MSFGform1(Index), MSFGform1(Index + 1))
                    no_rwcl_chg = 0    '20100711 it prevent the table key process 
                    MSFGform1(Index + 1).Focus()
                    ' Returns without firing grid_rowcolchange_event for either grid.
                    set_scrollval(Index + 1)
                    Exit Sub
                Else
                    no_rwcl_chg = 1     '20100711 it prevent the table key process 
                    MSFGform1(Index).Row = MSFGform1(Index).Row - 1
                    no_rwcl_chg = 0    '20100711 it prevent the table key process 
                End If
            ElseIf MSFGform1(Index).Row = 0 Then
                If Index > 0 Then
                    set_initial_values_in_grid(Index - 1)
                    ' Places the previous grid directly above the current one: its Top is the
                    ' current Top minus its own Height, converted to twips and back.
                    MSFGform1(Index - 1).Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform1(Index).Top) - VB6.PixelsToTwipsY(MSFGform1(Index - 1).Height)))
                    MSFGform1(Index - 1).Visible = True

                    no_rwcl_chg = 1    '20100711 it prevent the table key process 
                    ' Searches backwards for the last visible row. If every row is hidden, the
                    ' loop ends with i = 0.
                    For i = MSFGform1(Index - 1).Rows - 2 To 1 Step -1
                        If MSFGform1(Index - 1).get_RowHeight(i) > 0 Then Exit For
                    Next
                    MSFGform1(Index - 1).Row = i
                    MSFGform1(Index - 1).Col = get_next_focus_col(MSFGform1(Index), MSFGform1(Index - 1))
                    no_rwcl_chg = 0    '20100711 it prevent the table key process 

                    MSFGform1(Index - 1).Focus()
                    set_scrollval(Index - 1)
                    Exit Sub
                Else
                    ' In the first grid, row 0 is not allowed, so the cursor is pushed down to row
                    ' 1.
                    no_rwcl_chg = 1
                    MSFGform1(Index).Row = MSFGform1(Index).Row + 1
                    no_rwcl_chg = 0    '20100711 it prevent the table key process 
                End If
            End If
            ' Reached only when the cursor stays in the same grid.
            set_scrollval(Index)
            grid_rowcolchange_event(MSFGform1(Index))

        Catch ex As Exception
            Dim errmsg As String = Err.Description & Space(10) + "MSFGform1_RowColChange_new"
            msglog(errmsg, False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Forwards with False as the third argument, the same value the Escape handling uses for its
    ''' synthetic Enter.
    ''' </summary>
    Private Sub lstsalaryitems_KeyPressRelay(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstsalaryitems.KeyPress

        lstsalaryitems_KeyPress(eventSender, eventArgs, False)

    End Sub
    Private Sub lstsalaryitems_MouseUpRelay(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstsalaryitems.MouseUp

        ' Forwards the mouse-up to the three-argument handler, again with False.
        lstsalaryitems_MouseUp(eventSender, eventArgs, False)

    End Sub


End Class
