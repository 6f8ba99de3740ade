' Handles the salary form's keyboard, resize, option-button, tooltip, item-list and grid events,
' and passes most work to shared routines such as FormKeyPressEvent, subformname, processformula
' and txtinput_leaveEvents. Choosing an item from lstsalaryitems with Return or a left click
' writes it into the current grid cell through subformname, then re-validates the row, marks the
' data as changed and enables saving. For years from 2019, an IO cell may first be turned into an
' input cell, or the user may cancel the entry. The handlers share rowsel, colsel, dataentered,
' placetxtflag and the visibility of txtinput. Every handler traps errors with On Error and logs
' the message together with its own name through msglog.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resize compares this with 1: when it is 1 and the window is Normal, the saved geometry in
    ''' frmSal_size is reapplied instead of running a layout pass.
    ''' </summary>
    Private frmsal1_already_activated As Byte
    ''' <summary>
    ''' Holds "Height,Width,Left,Top" joined by commas, written after each layout pass and split
    ''' back in the same order; for example "6000,9000,120,80".
    ''' </summary>
    Public frmSal_size As String
    ''' <summary>
    ''' Resize sets this to True around SetSubWindowResNew, so any Resize raised during that layout
    ''' call returns at once instead of nesting.
    ''' </summary>
    Dim aq As Boolean
    Public WithEvents mnuPasteExcel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_convert_input As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' When the grid shows no vertical scrollbar, an upward wheel turn (positive delta) calls the
    ''' grid's Scroll handler directly. A downward turn does nothing here.
    ''' </summary>
    Private Sub msfg1_MouseWheelEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseWheelEvent) Handles msfg1.MouseWheelEvent
        On Error GoTo ErrHandler
        If msfg1.get_ScrollBarVisible(wingridCAERPV1.ScrollBarsSettings.SBVert) = False Then
            If eventArgs.delta > 0 Then
                Call msfg1_Scroll(msfg1, New System.EventArgs())
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg1_MouseWheel", False, True)
    End Sub

    Private Sub optview_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optview.CheckedChanged
        ' CheckedChanged also fires for the button that loses its check, so only the newly checked
        ' button does any work.
        If eventSender.Checked Then
            Dim Index As Integer = optview.GetIndex(CType(eventSender, System.Windows.Forms.RadioButton))
            Dim x As Integer
            On Error GoTo ErrHandler

            If IsInitializing = True Then Exit Sub

            ' Only the chosen option is shown in bold, and all others are reset to regular.
            For x = 0 To optview.Count() - 1
                If x <> Index Then
                    optview(CShort(x)).Font = VB6.FontChangeBold(optview(CShort(x)).Font, False)
                Else
                    optview(CShort(x)).Font = VB6.FontChangeBold(optview(CShort(x)).Font, True)
                End If
            Next x
            ' Header cell (0, 7) holds "name=value" entries separated by "$", for example
            ' "Basic=A$Gross=B". Only a list that contains at least one "$" is searched.
            Dim OtherSal_All_Str As String = Trim(msfg1.TextMatrix(0, 7))
            Dim End_str As String
            Dim Text_ As String
            If OtherSal_All_Str <> "" Then
                If (InStr(1, OtherSal_All_Str, "$", CompareMethod.Binary) > 0) Then
                    ' The added "$" ends the last entry too. With "Basic=A$Gross=B$" and the
                    ' option "Gross", the first pass cuts "Basic=A", finds no match and keeps
                    ' "Gross=B$". The second pass cuts "Gross=B" and yields "B".
                    OtherSal_All_Str = OtherSal_All_Str & "$"
                    Do While (InStr(1, OtherSal_All_Str, "$", CompareMethod.Binary) > 0)
                        End_str = Mid(OtherSal_All_Str, 1, InStr(1, OtherSal_All_Str, "$", CompareMethod.Binary) - 1)
                        ' An entry with no "=" gives Mid a negative length, which raises an error
                        ' that ErrHandler logs.
                        Text_ = Mid(End_str, 1, InStr(1, End_str, "=", CompareMethod.Binary) - 1)
                        If Text_ = optview(Index).Text Then
                            ' A value equal to the one already in header cell (0, 6) changes
                            ' nothing. Otherwise the value is written there, the formula for row 0
                            ' is recomputed and the form is marked edited. The loop ends once a
                            ' name matches.
                            If Mid(End_str, InStr(1, End_str, "=", CompareMethod.Binary) + 1) <> Trim(msfg1.TextMatrix(0, 6)) Then
                                msfg1.TextMatrix(0, 6) = Mid(End_str, InStr(1, End_str, "=", CompareMethod.Binary) + 1)
                                rowsel = 0
                                processformula(msfg1, rowsel)
                                setflags_forfile_edit()
                                dataentered = True
                            End If
                            Exit Do
                        Else
                            ' Drops the entry just checked. The loop ends when no "$" is left,
                            ' which means no name matched.
                            OtherSal_All_Str = Mid(OtherSal_All_Str, InStr(1, OtherSal_All_Str, "$", CompareMethod.Binary) + 1)
                        End If
                    Loop
                End If
            End If
            Exit Sub
ErrHandler:
            Call msglog(Err.Description & Space(10) & "optView_Click", False, True)
        End If
    End Sub

    Private Sub frmSal1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler


        ' Whatever KeyAscii holds after this call is written back to the event.
        Call FormKeyPressEvent(KeyAscii)

        GoTo EventExitSub
' The error handler falls through into EventExitSub, so the key is still written back after an
' error has been logged.
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmSal1_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A key code of zero marks the key as handled, so the form does not process it further.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub frmSal1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Integer division by &H10000 drops the key code and keeps the modifier bits: Shift=1,
        ' Ctrl=2, Alt=4. For example, Ctrl+Shift gives &H30000 \ &H10000 = 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler

        Call FormKeyDownEvent(KeyCode, Shift)

        ' A KeyCode of zero after the shared handler marks the key as handled.
        If KeyCode = 0 Then eventArgs.Handled = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmSal1_KeyDown", False, True)
    End Sub

    Private Sub frmSal1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Same modifier mask as in KeyDown.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler


        Call FormKeyUpEvent(KeyCode, Shift)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmSal1_KeyUp", False, True)
    End Sub

    Private Sub frmSal1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrHandler
        ' Resize does nothing until the form-load flag is set, while the form is still
        ' initializing, and while it is minimized, so minimized geometry is never recorded.
        If IsFrmSalLoad = 0 Then Exit Sub
        If IsInitializing = True Then Exit Sub
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
        If frmsal1_already_activated = 1 And Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            Dim arr() As String
            ' With "6000,9000,120,80" this sets Height 6000, Width 9000, Left 120 and Top 80,
            ' converting the string parts implicitly.
            arr = Split(frmSal_size, ",")
            Me.Height = arr(0)
            Me.Width = arr(1)
            Me.Left = arr(2)
            Me.Top = arr(3)
            arr = Nothing
            Exit Sub
        Else
            If aq = True Then Exit Sub

            aq = True
            Call SetSubWindowResNew()

            aq = False
            ' The size is recorded only after the layout pass, so a later restore reapplies the
            ' laid-out geometry.
            frmSal_size = CStr(Me.Height) & "," & Me.Width & "," & Me.Left & "," & Me.Top
            Exit Sub
        End If

ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmSal1_Resize", False, True)
    End Sub

    Private Sub lbltooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbltooltip.Click
        On Error GoTo ErrHandler
        ' A click on the tooltip hides both the label and its picture, then passes 0 and the label
        ' to lstsalaryitems_position.
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "lbltooltip_Click", False, True)
    End Sub

    Private Sub lstsalaryitems_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstsalaryitems.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler

        ' Shift = 1 matches Shift alone, so Ctrl+Shift (3) is ignored. Codes 40 and 41 move focus
        ' to the input box and are sent on as Chr(40) "(" and Chr(41) ")". Clearing the selection
        ' first means the character is inserted at the caret instead of replacing selected text.
        If Shift = 1 Then
            If KeyCode = 40 Or KeyCode = 41 Then
                txtinput.Focus()
                txtinput.SelectionLength = 0
                SendKeysNew(CStr(Chr(KeyCode)))
            End If
        End If


        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "lstsalaryitems_KeyDown", False, True)
    End Sub

    ''' <summary>
    ''' Public, with an optional flag for callers on the txtinput leave path. When that flag is
    ''' True, the closing txtinput_leaveEvents call is skipped.
    ''' </summary>
    Public Sub lstsalaryitems_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs, Optional ByVal fromtxtinput_leave As Boolean = False)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler

        Dim formname_display As Object
        formname_display = msfg1.FindForm
        Dim selected_subform As String
        Dim Formulaflag As Byte
        Dim i, rowselection, colselection As Integer
        Dim valuein_inputcol, dataentry, rowcolumntext As String
        Dim pointer_at_few_chars As Boolean
        rowcolumntext = ""
        Dim assigndefualtvalue_sub As Boolean
        Dim cell_is_iocell As Boolean
        ' Escape is not Return, so it also reaches the Else branch below. When the input box is
        ' visible, the Escape character is forwarded there and the key is consumed.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            lstsalaryitems.Visible = False
            If txtinput.Visible = True Then
                txtinput.Focus()
            End If
            txtinput.SelectionLength = 0
        End If
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            cell_is_iocell = True
            setflags_forfile_edit()
            selected_subform = listselect(lstsalaryitems)

            ' The cell is saved before subformname runs. Afterwards the grid is pointed at this
            ' saved cell and then at the current rowsel and colsel.
            rowselection = rowsel
            colselection = colsel

            valuein_inputcol = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
            ' A validity result starting with "W" abandons the entry: the input box is cleared
            ' while placetxtflag is True, then the box and the list are hidden.
            If Mid(Trim(valuein_inputcol), 1, 1) = "W" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
                txtinput.Visible = False
                lstsalaryitems.Visible = False
                GoTo EventExitSub
            End If
            ' Years before 2019 skip the IO-cell checks entirely.
            If ay_First_part < 2019 Then

            Else
                ' For an IO cell whose rowcolumntext is "O" or empty, the cell is converted to
                ' input when its column is in the skip list or isiocolornrcell is True. Otherwise
                ' the user is asked with message 704, and No cancels the entry.
                If IsIOCell(msfg1, rowsel, colsel, rowcolumntext) = True Then
                    If rowcolumntext = "O" Or rowcolumntext = "" Then
                        ' Column 27 holds a comma list between "$%IO_SKIP$%" markers. For
                        ' "xx$%IO_SKIP$%3,5$%IO_SKIP$%", i=3, the text starts at 14 and the last
                        ' marker is at 17, so the cut is "3,5". Searching ",3,5," for ",5,"
                        ' matches column 5, while 15 would not match.
                        i = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                        If i > 0 Then
                            If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), i + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (i + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",", CompareMethod.Binary) > 0 Then
                                assigndefualtvalue_sub = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If assigndefualtvalue_sub = False Then
                            If isiocolornrcell(msfg1, rowsel, colsel) = True Then
                                assigndefualtvalue_sub = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If assigndefualtvalue_sub = False Then
                            If MsgWelrezo("704") = vbNo Then
                                placetxtflag = True
                                txtinput.Text = ""
                                placetxtflag = False
                                txtinput.Visible = False
                                lstsalaryitems.Visible = False
                                GoTo EventExitSub
                            Else
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                    End If
                End If
            End If
            Dim lblcaption_display As Label = formname_display.lblCaption
            ' Formulaflag becomes 1 only when a non-blank item was chosen, the cell has no
            ' picture, and the trimmed form caption does not start with "TDS:" in any case.
            If Not (Trim(selected_subform) = "") And (msfg1.CellPicture = "" And Not (UCase(Mid(Trim(lblcaption_display.Text), 1, 4)) = "TDS:")) Then
                Formulaflag = 1
            End If
            Dim isinputwindow_open As Boolean = False
            ' The input box's visibility is read before subformname runs, and the later leave
            ' handling depends on this earlier state.
            isinputwindow_open = txtinput.Visible
            subformname(msfg1, rssalaryitems(7), selected_subform, txtinput, lstsalaryitems, False, Formulaflag, rssublist, False, Nothing, False, -1, cell_is_iocell)
            ' The row is re-validated against its formula using the saved row, then marked as
            ' changed with saving enabled.
            Inpvaldn_basedonFormula(msfg1, rowselection)
            dataentered = True
            cmdsave.Enabled = True
            msfg1.Row = rowselection
            msfg1.Col = colselection
            msfg1.Row = rowsel
            msfg1.Col = colsel
            If isinputwindow_open = True Then
                If fromtxtinput_leave = False Then
                    txtinput_leaveEvents(UCase(Me.Name), txtinput, False)
                End If
            End If
        Else
            ' For any other key while the input box is visible, Backspace is sent as "{BS}", codes
            ' 40 and 41 are dropped and other keys are sent as their character. KeyAscii is then
            ' zeroed so the list does not handle the key as well.
            If txtinput.Visible = True Then
                txtinput.Focus()
                txtinput.SelectionLength = 0
                If KeyAscii <> System.Windows.Forms.Keys.Back Then
                    If KeyAscii <> 40 And KeyAscii <> 41 Then
                        SendKeysNew(CStr(Chr(KeyAscii)))
                    End If
                Else
                    SendKeysNew("{BS}")
                End If
                KeyAscii = 0
            End If
        End If
        GoTo EventExitSub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub lstsalaryitems_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstsalaryitems.MouseUp
        ' Dividing by &H100000 maps MouseButtons.Left (&H100000) to 1 and Right (&H200000) to 2,
        ' so only a left click continues.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler

        Dim formname_display As Object
        formname_display = msfg1.FindForm
        Dim selected_subform As String
        Dim Formulaflag As Byte
        Dim rowselection, colselection, i As Integer
        Dim valuein_inputcol, dataentry, rowcolumntext As String
        rowcolumntext = ""
        Dim pointer_at_few_chars As Boolean
        pointer_at_few_chars = False
        Dim cell_is_iocell As Boolean
        cell_is_iocell = True
        Dim assigndefualtvalue_sub As Boolean
        ' Follows the Return path of lstsalaryitems_KeyPress, but always calls
        ' txtinput_leaveEvents when the box was open and passes a flag showing whether the cell
        ' moved.
        If Button = 1 Then

            selected_subform = listselect(lstsalaryitems)
            rowselection = rowsel
            colselection = colsel
            valuein_inputcol = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)))
            If Mid(Trim(valuein_inputcol), 1, 1) = "W" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
                txtinput.Visible = False
                lstsalaryitems.Visible = False
                Exit Sub
            End If

            If ay_First_part < 2019 Then

            Else
                If IsIOCell(msfg1, rowsel, colsel, rowcolumntext) = True Then
                    If rowcolumntext = "O" Or rowcolumntext = "" Then
                        i = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                        If i > 0 Then
                            If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), i + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (i + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",", CompareMethod.Binary) > 0 Then
                                assigndefualtvalue_sub = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If assigndefualtvalue_sub = False Then
                            If isiocolornrcell(msfg1, rowsel, colsel) = True Then
                                assigndefualtvalue_sub = True
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If assigndefualtvalue_sub = False Then
                            If MsgWelrezo("704") = vbNo Then
                                placetxtflag = True
                                txtinput.Text = ""
                                placetxtflag = False
                                txtinput.Visible = False
                                lstsalaryitems.Visible = False
                                ' Unlike the key path, IORetainOutput is set before leaving.
                                IORetainOutput = 1
                                Exit Sub
                            Else
                                mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                    End If
                End If
            End If


            Dim lblcaption_display As Label = formname_display.lblCaption
            If Not (Trim(selected_subform) = "") And (msfg1.CellPicture = "" And Not (UCase(Mid(Trim(lblcaption_display.Text), 1, 4)) = "TDS:")) Then
                Formulaflag = 1
            End If
            Dim isinputwindow_open As Boolean = False
            isinputwindow_open = txtinput.Visible
            subformname(msfg1, rssalaryitems(7), selected_subform, txtinput, lstsalaryitems, False, Formulaflag, rssublist, False, Nothing, False, -1, cell_is_iocell)
            Inpvaldn_basedonFormula(msfg1, rowselection)
            dataentered = True
            cmdsave.Enabled = True
            msfg1.Row = rowselection
            msfg1.Col = colselection
            msfg1.Row = rowsel
            msfg1.Col = colsel
            ' The flag is True when rowsel or colsel differ from the cell saved before subformname
            ' ran.
            If rowsel <> rowselection OrElse colsel <> colselection Then
                pointer_at_few_chars = True
            End If
            If isinputwindow_open = True Then
                txtinput_leaveEvents(UCase(Me.Name), txtinput, False, pointer_at_few_chars)
            End If
        End If
        Exit Sub

ErrHandler:
        Call msglog(Err.Description & Space(10) & "lstsalaryitems_MouseUp", False, True)
    End Sub

    Public Sub mnuPasteExcel2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPasteExcel2.Click
        On Error GoTo ErrHandler
        ' Passes mnuPasteExcel as the sender, so the paste handler runs exactly as it does from
        ' that menu.
        Call mnuPasteExcel_Click(mnuPasteExcel, New System.EventArgs())
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuPasteExcel2_click", False, True)
    End Sub

    Private Sub msfg1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.DblClick
        On Error GoTo ErrHandler
        ' Nothing happens unless UnlockWithMsg(Me, 1) returns True.
        If UnlockWithMsg(Me, 1) = False Then
            Exit Sub
        End If
        ' Only rows whose column 10 contains "C", in any case, allow renaming the field. The row's
        ' formula is then recomputed.
        If InStr(1, UCase(msfg1.TextMatrix(msfg1.Row, 10)), "C") > 0 Then
            Call changefieldname(msfg1, msfg1.Row, msfg1.Col)
            Dim ans1, ans2, ans3, ans4, ans5, ans6 As Boolean
            Dim step_cnt As Integer = 0
            Call processformula(msfg1, msfg1.Row, False, False, ans1, ans2, ans3, ans4, "", step_cnt)
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MSFG1_DblClick_EH", False, True)
    End Sub

    Private Sub msfg1_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.EnterCell

        Dim orig_gridfocus As Boolean
        Dim errcell_colorset As Boolean
        On Error GoTo ErrHandler
        ' While no_rwcl_chg is 1, cell changes do nothing here.
        If no_rwcl_chg = 1 Then Exit Sub
        ' Gridfocus is saved so the error path can restore it, because it is set True only around
        ' the selection change below.
        orig_gridfocus = Gridfocus
        Call FlexRowCurCellComboPicSet(msfg1)
        ' xml_err_view is used modulo 15. A remainder of 2 applies the error-cell selection colour
        ' once and steps down to 1, keeping the multiple of 15; for example, 32 becomes 15*2+1 =
        ' 31. A remainder of 1 restores the normal selection colour.
        If (xml_err_view Mod 15) = 2 Then 'set the background color to xml error cell
            ' Each colour is compared before it is assigned, so an unchanged colour is never set
            ' again.
            If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 14675967 Then
                msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(14675967)
            End If
            xml_err_view = CByte(15 * ((xml_err_view \ 15)) + 1)
            errcell_colorset = True
        ElseIf (xml_err_view Mod 15) = 1 Then
            If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then
                msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
            End If
        End If
        ' Entering column 0 of a row whose column 9 is "0" extends the selection to the last
        ' column with fixed selection colours, and Gridfocus is True for those steps.
        If msfg1.Col = 0 Then
            If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                Gridfocus = True
                msfg1.ColSel = msfg1.Cols - 1
                If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then
                    msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
                End If
                If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then
                    msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
                End If
                Gridfocus = False
            End If
        End If
        Exit Sub
ErrHandler:
        Gridfocus = orig_gridfocus
        Call msglog(Err.Description & Space(10) & "MSFG1_EnterCell", False, True)
    End Sub
End Class
