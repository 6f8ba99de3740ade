' Handles the form's events and lays out its stack of grids: load, activation, resize, keyboard,
' mouse wheel, sub-table navigation, and a recalculation pass over rows flagged in certain tables.
' Load runs form_load_manual, then resize, then sets frmforms_loadcompleted, which Activated
' consumes once to attach the form to MDIItax. Handlers share module-level state such as gridid,
' rowselsub, colselsub, inchildwindow and AvoidfrmformActv, and save and restore it around nested
' calls. Every handler sends errors to msglog, tagged with its own name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans every grid in MSFGform1 for rows whose column 17 holds a "+". The text before the
    ''' first "+" is the key. If the key is in the chosen pipe-delimited list, the row is pushed
    ''' through subwindowtomain and processformula. For example, "BadDebts+2" gives the key
    ''' "BadDebts", which matches "|BadDebts|", and the scan then looks for a row whose column 0 is
    ''' "BadDebts+2".
    ''' </summary>
    Private Sub PincodeErrorcorrection_VC()

        On Error GoTo ErrorHandler
        Dim colsel As Integer
        Dim str_column_name As String = ""
        Dim i, j, rcount As Integer
        Dim a, lookupval As String
        Dim c_savecolid As Integer
        Dim c_inchildwindow As Boolean
        Dim c_prestb, c_prerow As Integer

        '** code check for GST *****
        If GST_Software <> 0 Then Exit Sub
        If ay_First_part <> 2021 Then Exit Sub


        ' Both the value and the token are wrapped in slashes, so only a whole token matches.
        ' "6.9.7/7.0" becomes "/6.9.7/7.0/", which contains "/6.9.7/", but "16.9.7" does not.
        Dim str_EvcPresentVersion As String = Trim(frmmain.msfg1.get_TextMatrix(1, 30)) 'is VC tobe executed
        If InStr(1, "/" & str_EvcPresentVersion & "/", "/6.9.7/") = 0 Then Exit Sub

        ' The form name picks which flag in row 3, column 31 is checked and which list of table
        ' names applies. Both comparisons ignore case.
        If UCase(frmforms_form_name) <> "FORM3CD" Then
            If InStr(1, frmmain.msfg1.get_TextMatrix(3, 31), "#ITR$YES|", CompareMethod.Text) > 0 Then
                str_column_name = "|Amalgamation|AssetImmovable|AssetInterests|AssetOtherProperty|AssetProperty|BadDebts|DetailsofAOPmembers|DetailsofPartners|Holding Co Details|Income&Expenditure|Management details|"
            End If
        Else
            If InStr(1, frmmain.msfg1.get_TextMatrix(3, 31), "#3CD$YES|", CompareMethod.Text) > 0 Then
                str_column_name = "|3ca3cbinfo|3cd50C|3cdNoTDS|69D_BorrowingonHundi|BooksMaintained|"
            End If
        End If
        ' If neither flag is set, no list was chosen and the grids are not scanned.
        If "" = str_column_name Then Exit Sub
        ' Saves the active grid so it can be restored after the loop.
        c_savecolid = gridid
        For rcount = 0 To MSFGform1.Count - 1
            AddToLast100EventsGrid("PNCDVC")
            For j = 0 To MSFGform1.Item(rcount).Rows - 1
                If InStr(1, MSFGform1.Item(rcount).get_TextMatrix(j, 17), "+") > 0 Then
                    lookupval = Mid(MSFGform1.Item(rcount).get_TextMatrix(j, 17), 1, InStr(1, MSFGform1.Item(rcount).get_TextMatrix(j, 17), "+") - 1)

                    If InStr(1, str_column_name, "|" & lookupval & "|", CompareMethod.Text) > 0 Then
                        ' Switches the active grid state to grid rcount before its cells are
                        ' changed. The original grid is put back at the end.
                        If Not gridid = rcount Then set_initial_values_in_grid(rcount)
                        a = MSFGform1.Item(rcount).get_TextMatrix(j, 17)

                        ' colsel is the number after the last comma in column 11, so "2,5,7" gives
                        ' 7. A non-numeric value or one above 32767 jumps to the error handler.
                        colsel = CShort(Mid(MSFGform1.Item(rcount).get_TextMatrix(j, 11), InStrRev(MSFGform1.Item(rcount).get_TextMatrix(j, 11), ",") + 1))
                        ' The search starts at row j itself, so a row whose column 0 equals its
                        ' own column 17 text matches itself.
                        For i = j To MSFGform1.Item(rcount).Rows - 1
                            If a = MSFGform1.Item(rcount).get_TextMatrix(i, 0) Then

                                'Used to break if this is inchildwindow problem with totals
                                c_inchildwindow = inchildwindow : inchildwindow = True
                                ' Saves the sub-window row and column globals and points them at
                                ' this row. They are put back in the same pairing right after
                                ' subwindowtomain.
                                c_prestb = rowselsub : c_prerow = colselsub
                                rowselsub = j : colselsub = colsel
                                ' The same grid is passed as both source and target, with j as the
                                ' row and i as the matched row.
                                subwindowtomain(MSFGform1.Item(rcount), MSFGform1.Item(rcount), j, colsel, False, i)
                                'used to break if this is inchildwindow problem with totals
                                inchildwindow = c_inchildwindow
                                rowselsub = c_prestb : colselsub = c_prerow

                                ' processformula is given rowsel, so it is set to the flagged row
                                ' first.
                                rowsel = j
                                processformula(MSFGform1.Item(rcount), rowsel, False, False, False, False, False, False, "", 0)
                                ' Only the first matching row is processed for each flagged row.
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next
        If Not gridid = c_savecolid Then
            set_initial_values_in_grid(c_savecolid)
        End If
        Exit Sub
' An error ends the whole scan. The remaining grids are not visited.
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "PincodeErrorcorrection_VC")
        msglog(sub_err, False, True)
        Return
    End Sub

    'To Set Grid's Height and Top
    Private Sub set_grid_height_and_top()

        ' Stacks the grids under the frahead header. Each grid's height is the sum of its row
        ' heights in twips, and each grid's top is the bottom of the grid before it, so grids must
        ' be processed in index order.
        On Error GoTo ErrorHandler
        Dim i, j, gridheight As Integer
        MSFGform1.Item(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.frahead.Top) + VB6.PixelsToTwipsY(Me.frahead.Height))
        For i = 0 To MSFGform1.Count - 1
            gridheight = 0
            For j = 0 To MSFGform1.Item(i).Rows - 1
                gridheight = gridheight + MSFGform1.Item(i).get_RowHeight(j)
            Next
            ' Grids listed in the comma-separated HscrollGridsList get 250 extra twips for a
            ' horizontal scrollbar. With "1,2", grid 2 with three 300-twip rows becomes 1150
            ' twips.
            If InStr(1, "," & HscrollGridsList & ",", "," & i & ",") > 0 Then gridheight = gridheight + 250
            MSFGform1.Item(i).Height = VB6.TwipsToPixelsY(gridheight)
            If i > 0 Then
                MSFGform1.Item(i).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform1.Item(i - 1).Top) + VB6.PixelsToTwipsY(MSFGform1.Item(i - 1).Height))
            End If
        Next
        Exit Sub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "set_grid_height_and_top")
        msglog(sub_err, False, True)
        Return
    End Sub
    Private Sub cmdcloseframe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcloseframe.Click

        On Error GoTo ErrorHandler
        ' Closing the frame does exactly what clicking picok does.
        picok_Click(Me.picok, New System.EventArgs())
        Exit Sub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "CmdCloseFrame_Click")

        msglog(sub_err, False, True)

        Return
    End Sub
    Private Sub msfg_fbt_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg_fbt.MouseMoveEvent

        On Error GoTo ErrorHandler

        ' The position passed is Control.MousePosition, which is in screen coordinates, not the
        ' grid's client coordinates.
        grid_mousemove_event(Me, msfg_fbt, lblgtooltip, eventArgs.button, eventArgs.shift, VB.Val(eventSender.MousePosition.X), VB.Val(eventSender.MousePosition.Y), False, False, False)

        Exit Sub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "msfg_fbt_MouseMove frmforms")

        msglog(sub_err, False, True)
    End Sub
    Private Sub msfg_fbt_MouseWheelEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseWheelEvent) Handles msfg_fbt.MouseWheelEvent

        On Error GoTo ErrorHandler
        ' While the grid shows a horizontal scrollbar, the wheel is ignored. Otherwise only a
        ' forward turn (positive delta) calls the scroll handler.
        If msfg_fbt.get_ScrollBarVisible(wingridCAERPV1.ScrollBarsSettings.ScrollBarHorizontal) = True Then
            'do Nothing because it HScroll has focus
            Exit Sub
        Else
            'delta represents the relative amount that the mouse wheel has been rotated
            If eventArgs.delta > 0 Then
                msfg_fbt_Scroll(msfg_fbt, New System.EventArgs())
                'No Else needed because vertical scroll is handled by the default behavior of MSHFlexGrid
            End If
        End If
        Exit Sub

ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "msfg_fbt_MouseWheel")
        msglog(sub_err, False, True)
    End Sub
    Private Sub MSFGform1_MouseWheelEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseWheelEvent) Handles MSFGform1.MouseWheelEvent
        Dim index As Integer = MSFGform1.GetIndex(eventSender)

        On Error GoTo ErrorHandler
        ' A zero delta is rejected here because the next calculation divides by its absolute
        ' value.
        If eventArgs.delta = 0 Then Exit Sub

        Dim lines As Integer = WHEEL_SCROLL_LINES
        ' Moves VScroll1 by the sign of delta times WHEEL_SCROLL_LINES/3, rounded down by Int.
        ' With 3 lines, a forward turn lowers the value by 1 and a backward turn raises it by 1.
        Dim newValue As Integer = VScroll1.Value - Int((eventArgs.delta / Math.Abs(eventArgs.delta)) * lines / 3)

        If newValue < 0 Then
            newValue = 0
        End If
        ' Clamps to Maximum − LargeChange + 1, the highest value a scrollbar reaches through user
        ' scrolling. With Maximum 100 and LargeChange 10, that is 91.
        If newValue > (VScroll1.Maximum - VScroll1.LargeChange + 1) Then
            newValue = VScroll1.Maximum - VScroll1.LargeChange + 1
        End If

        VScroll1.Value = newValue

        Exit Sub

ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "MSFGform1_MouseWheel")

        msglog(sub_err, False, True)
    End Sub
    Private Sub picNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picNext.Click

        On Error GoTo ErrorHandler
        ' The button stays disabled while navigating so repeated clicks cannot start overlapping
        ' navigations. It is re-enabled on both the normal and the error path.
        picNext.Enabled = False

        NavigateTo_Subtbl(True)
        picNext.Enabled = True
        Exit Sub
ErrorHandler:
        '1.4.0.80.06.03---------------start---------------
        picNext.Enabled = True
        Dim sub_err As String = (err.Description & Space(10) & "picNext_Click")
        msglog(sub_err, False, True)
        Return
        '1.4.0.80.06.03----------------end----------------
    End Sub
    Private Sub picPrev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picPrev.Click

        On Error GoTo ErrorHandler
        ' Same guard as picNext, navigating backward.
        picPrev.Enabled = False

        NavigateTo_Subtbl(False)
        picPrev.Enabled = True
        Exit Sub
ErrorHandler:
        '1.4.0.80.06.03-----------------start---------------
        picPrev.Enabled = True
        Dim sub_err As String = (err.Description & Space(10) & "picPrev_Click")
        msglog(sub_err, False, True)
        Return
        '1.4.0.80.06.03--------------end---------------
    End Sub

    Private Sub frmforms_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try

            If AvoidfrmActivated = 1 Then Exit Sub
            ' Load sets frmforms_loadcompleted to 1 and this clears it, so the rest runs once per
            ' completed load.
            If frmforms_loadcompleted = 0 Then Exit Sub
            frmforms_loadcompleted = 0

            ' If the flag is already set, one activation is skipped and the flag is cleared.
            If AvoidfrmformActv = True Then AvoidfrmformActv = False : Exit Sub
            Dim c_savstate As Boolean = AvoidfrmformActv
            ' The flag stays set while MdiParent is assigned and the form refreshes. It is then
            ' restored to its earlier value, which is always False at this point.
            AvoidfrmformActv = True
            Me.MdiParent = MDIItax
            Me.Refresh()
            AvoidfrmformActv = c_savstate

        Catch ex As Exception
            Dim sub_err As String = (err.Description & Space(10) & "frmforms_Activated")
            msglog(sub_err, False, True)
        End Try
    End Sub
    Private Sub frmforms_Deactivate(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate

        On Error GoTo ErrorHandler
        midChildTabAvoid()
        Exit Sub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "Form_Deactivate")
        msglog(sub_err, False, True)
        Return
    End Sub
    Private Sub frmforms_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Dividing KeyData by 65536 shifts the modifier bits down to 1 for Shift, 2 for Ctrl and 4
        ' for Alt. Ctrl+Shift therefore gives 3.
        Dim Shift As Integer = eventArgs.KeyData \ 65536

        On Error GoTo ErrorHandler
        FormKeyDownEvent(KeyCode, Shift)

        ' A KeyCode of 0 after the shared handler marks the key as handled.
        If KeyCode = 0 Then eventArgs.Handled = True
        Exit Sub

ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "frmforms_KeyDown")

        msglog(sub_err, False, True)
        Return
    End Sub

    Private Sub frmforms_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo ErrorHandler
        ' KeyAscii is written back to KeyChar on every exit, including after an error, because the
        ' error handler falls through to EventExitSub.
        FormKeyPressEvent(KeyAscii)

        GoTo EventExitSub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "frmforms_KeyPress")

        msglog(sub_err, False, True)
EventExitSub:
        ' A KeyAscii of 0 also marks the key as handled, so it is not processed further.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub frmforms_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ 65536

        On Error GoTo ErrorHandler
        FormKeyUpEvent(KeyCode, Shift)

        Exit Sub

ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "frmforms_KeyUp")

        msglog(sub_err, False, True)
    End Sub

    Public Sub frmforms_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo ErrorHandler
        ' Appends a marker to proc_stack before the manual load runs.
        proc_stack = proc_stack + ">cw"
        ' The order matters: controls are built, then sized, and only then is the flag set that
        ' lets Activated proceed.
        form_load_manual()

        'Setting Height and Width of FORMS
        frmforms_Resize(eventSender, eventArgs)
        frmforms_loadcompleted = 1
        Exit Sub
ErrorHandler:
        Dim sub_err As String = (err.Description & Space(10) & "frmforms_Load")

        msglog(sub_err, False, True)
    End Sub

    Private Sub frmforms_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        ' Adjusting is Static, so it persists between calls. It blocks re-entry, because setting
        ' Height and Width below raises Resize again. It is cleared on both exits.
        Static Adjusting As Boolean

        On Error GoTo ErrorHandler
        If IsfrmformsLoad = 0 Then Exit Sub
        If IsInitializing Then Exit Sub
        If IsConvertorImport() Or (importall = 8) Then Exit Sub

        If Adjusting Then Exit Sub
        Adjusting = True

        Dim i As Integer
        Dim loopcount As Integer
        ' If MDIItax is under 400 twips tall, the code waits up to 200 rounds of a 10 ms sleep
        ' plus DoEvents for it to grow.
        If VB6.PixelsToTwipsY(MDIItax.Height) < 400 Then
            loopcount = 1
            Do
                Sleep(10)
                If VB6.PixelsToTwipsY(MDIItax.Height) > 400 Then Exit Do
                Application.DoEvents()
                loopcount = loopcount + 1
                If loopcount > 200 Then Exit Do
            Loop
        End If

        Me.Height = frmmain.Height '11625
        Me.Width = frmmain.Width '9330.001
        ' If the parent is still that small after waiting, the form takes the primary screen's
        ' width and its height minus 300 twips.
        If VB6.PixelsToTwipsY(MDIItax.Height) < 400 Then
            Me.Height = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - 300))
            Me.Width = Screen.PrimaryScreen.Bounds.Width
        End If
        Me.Top = frmmain.Top
        If VB6.PixelsToTwipsY(Me.Top) > VB6.PixelsToTwipsY(frmmain.Top) Then Me.Top = frmmain.Top
        Me.Left = frmmain.Left

        VScroll1.Height = Me.Height
        ' The scrollbar sits at the right edge, shifted 2 pixels outward.
        VScroll1.Left = (Me.Width - VScroll1.Width) + 2
        VScroll1.Top = VB6.TwipsToPixelsY(15)

        Frame1.Left = Me.Left
        Frame1.Top = Me.Top
        Frame1.Height = Me.Height
        Frame1.Width = Me.Width

        frahead.Top = 0
        frahead.Left = 0
        frahead.Width = VScroll1.Left

        ' Toolbar widths assume every item is as wide as the first. A toolbar with no items raises
        ' an error and goes to the handler.
        Toolbar1.Width = (Toolbar1.Items.Count * Toolbar1.Items.Item(0).Width) + 1
        ' Centers Toolbar1 in the header, then moves it 150 twips left. With a 9000-twip header
        ' and a 3000-twip toolbar, Left is 4500 − 1500 − 150 = 2850 twips.
        Toolbar1.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frahead.Width) / 2) - (VB6.PixelsToTwipsX(Toolbar1.Width) / 2) - 150)

        Toolbar3.Width = (Toolbar3.Items.Count * Toolbar3.Items.Item(0).Width) + 2
        ' Right-aligns Toolbar3 against the scrollbar, with a 50-twip overlap. Toolbar2 follows
        ' directly after Toolbar1.
        Toolbar3.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(VScroll1.Left) - VB6.PixelsToTwipsX(Toolbar3.Width) + 50)

        Toolbar2.Width = (Toolbar2.Items.Count * Toolbar2.Items.Item(0).Width)
        Toolbar2.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Toolbar1.Left) + VB6.PixelsToTwipsX(Toolbar1.Width))
        Toolbar1.Top = VB6.TwipsToPixelsY(20)
        Toolbar2.Top = Toolbar1.Top
        Toolbar3.Top = Toolbar1.Top

        fraheadline.X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frahead.Left))
        fraheadline.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frahead.Width))

        fraheadline.Y1 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frahead.Height) - 10)
        fraheadline.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frahead.Height) - 10)


        For i = 0 To MSFGform1.Count - 1
            MSFGform1.Item(i).Left = Me.Left
            ' This width equals VScroll1.Left, so each grid ends where the scrollbar begins.
            MSFGform1.Item(i).Width = (Me.Width - VScroll1.Width) + 2
            MSFGform1.Item(i).GridColor = ColorTranslator.FromOle(gridbkcolor)
        Next i
        Call lblkey_setres()

        frmerrmax.Left = VB6.TwipsToPixelsX(100)
        frmerrmax.Top = VB6.TwipsToPixelsY(430)
        ' The earlier Left setting is overwritten. frmerrmax ends at half the form width, 430
        ' twips from the top.
        frmerrmax.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2)
        Adjusting = False
        Exit Sub
ErrorHandler:
        ' Clears the guard on the error path too, so later resizes are not blocked.
        Adjusting = False
        Dim sub_err As String = (err.Description & Space(10) & "frmforms_Resize")

        msglog(sub_err, False, True)
    End Sub
End Class
