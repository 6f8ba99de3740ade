' Handles the list controls and the File menu of frmfbt. Each list handler picks a grid, either
' the child grid msfg_fbt or the main grid msfg1, and passes it to a shared routine that does the
' work. Choosing a salary item, by Return or by a left click, runs the same sequence. It validates
' the cell and checks input/output cells and the GST flex columns. It may convert the cell to
' input, writes the item through subformname, and revalidates the row. Finally it sets the dirty
' flag and moves the grid back to the cell. The handlers share form state such as rowsel, colsel,
' placetxtflag, inchildwindow and txtinput, and every failure is logged through msglog with the
' handler's name.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The grid is chosen by inchildwindow. On failure msfg1 is made visible again before the error
    ''' is logged.
    ''' </summary>
    Private Sub Lstfbt_ItemCheck(eventSender As Object, eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lstfbt.ItemCheck
        Dim Index As Integer = eventArgs.Index
        On Error GoTo LocalErr
        If inchildwindow Then
            Lstfbt_ItemCheck_event(Index, Lstfbt, msfg_fbt, txtinput, Fralstfbt, eventArgs, Me)
        Else
            Lstfbt_ItemCheck_event(Index, Lstfbt, msfg1, txtinput, Fralstfbt, eventArgs, Me)
        End If
        Exit Sub
LocalErr:
        msfg1.Visible = True
        msglog(Err.Description & Space(10) & "Lstfbt_ItemCheck", False, True)
    End Sub
    ''' <summary>
    ''' The key code is written back to the event after the shared routine runs. A code of 0 marks
    ''' the key as handled, so the list does not process it.
    ''' </summary>
    Private Sub Lstfbt_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Lstfbt.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo LocalErr
        If inchildwindow Then
            Lstfbt_KeyPress_event(KeyAscii, Lstfbt, txtinput, msfg_fbt, Fralstfbt)
        Else
            Lstfbt_KeyPress_event(KeyAscii, Lstfbt, txtinput, msfg1, Fralstfbt)
        End If
        ' GoTo EventExitSub means the normal path and the error path both end by writing KeyAscii
        ' back into the event.
        GoTo EventExitSub
LocalErr:
        msglog(Err.Description & Space(10) & "Lstfbt_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' lstfbtleavestart works as a re-entry guard. While it is 1, any further Leave event returns
    ''' at once. The flag is reset to 0 only after the lost-focus routine returns normally.
    ''' </summary>
    Private Sub Lstfbt_Leave(eventSender As Object, eventArgs As System.EventArgs) Handles Lstfbt.Leave
        On Error GoTo LocalErr
        If lstfbtleavestart = 1 Then Exit Sub
        lstfbtleavestart = 1
        If inchildwindow Then
            Lstfbt_LostFocus_event(Lstfbt, msfg_fbt, txtinput, Fralstfbt, -1, False)
        Else
            Lstfbt_LostFocus_event(Lstfbt, msfg1, txtinput, Fralstfbt, -1, False)
        End If
        lstfbtleavestart = 0
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "Lstfbt_LostFocus", False, True)
    End Sub
    Private Sub lstsalaryitems_KeyDown(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstsalaryitems.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' KeyData divided by &H10000 leaves the modifier bits. Shift alone (Keys.Shift = &H10000)
        ' gives 1, while Ctrl or Alt give higher values, so the branch below runs only with Shift
        ' held by itself.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo LocalErr
        If Shift = 1 Then
            Select Case KeyCode
                ' For key code 40 or 41, focus moves to txtinput and Chr(KeyCode) is sent there.
                ' Chr(40) is "(" and Chr(41) is ")", so these keys type brackets into the editor
                ' instead of moving in the list.
                Case 40, 41
                    txtinput.Focus()
                    txtinput.SelectionLength = 0
                    SendKeysNew(VB.Chr(KeyCode), False)
            End Select
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyDown", False, True)
    End Sub
    ''' <summary>
    ''' Not wired by Handles, so it runs only when called directly. The grid is chosen by whether
    ''' msfg_fbt is visible, not by inchildwindow. fromtxtinputleave_event is passed through so the
    ''' shared routine can skip txtinput's leave processing.
    ''' </summary>
    Public Sub lstsalaryitems_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs, Optional fromtxtinputleave_event As Boolean = False)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo LocalErr
        If msfg_fbt.Visible = False Then
            lstsalaryitems_KeyPress_event(KeyAscii, msfg1, fromtxtinputleave_event)
        Else
            lstsalaryitems_KeyPress_event(KeyAscii, msfg_fbt, fromtxtinputleave_event)
        End If
        GoTo EventExitSub
LocalErr:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Return commits the highlighted list item into the grid cell at rowsel/colsel. Any other key
    ''' is forwarded to txtinput. Escape hides the list, and since it is not Return it also reaches
    ''' the forwarding branch below.
    ''' </summary>
    Private Sub lstsalaryitems_KeyPress_event(ByRef KeyAscii As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional fromtxtinputleave_event As Boolean = False)
        Dim skipsub As Boolean, iocnv As Byte
        On Error GoTo LocalErr
        Dim formula_split As String(), tlen As Integer, formulat As String
        Dim iotype As String = "", k As Integer, validatecell As String, temp As Boolean, intxtxtinput_visible As Boolean, temparr As String(), tlen1 As Integer
        Dim ledgercodeoriginalrow As Integer, ledgercodeoriginalcol As Integer
        Dim currentgroup As String, currentdescription As String, iopos As Integer, checkformulastart As Boolean
        Dim ms As String
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            lstsalaryitems.Visible = False
            txtinput.Focus()
            txtinput.SelectionLength = 0
        End If
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            checkformulastart = True
            setflags_forfile_edit(False)
            ms = listselect(lstsalaryitems)
            ' The cell position is saved before subformname and the conversion calls run. The grid
            ' is moved back to it at the end.
            ledgercodeoriginalrow = rowsel
            ledgercodeoriginalcol = colsel
            ' Checks data validity from columns 11 and 15 of the selected row. A result starting
            ' with "W" discards the entry: txtinput is cleared with placetxtflag set around the
            ' change, and the editor and list are hidden.
            validatecell = checkfordatavalidity(Trim(msfg.get_TextMatrix(rowsel, 11)), Trim(msfg.get_TextMatrix(rowsel, 15)), -1)
            If VB.Left(Trim(validatecell), 1) = "W" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
                txtinput.Visible = False
                lstsalaryitems.Visible = False
                Exit Sub
            End If

            '-----------------------------------------IO CELL CHECK BEFORE LIST CLICK----------------------------------------------------------------------------------------

            If IsIOCell(msfg, rowsel, colsel, iotype, "", "", "", "", "") = True Then
                If iotype = "O" Or iotype = "" Then
                    If GST_Software = 1 Then
                        If msfg.Cols > 35 Then
                            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg.get_TextMatrix(rowsel, 35)), "FR", 0))) <> "|1STRW|" Then
                                formulat = get_formula(msfg, rowsel, 0)
                                If VB.InStr(1, formulat, "GSTFLEX", CompareMethod.Text) > 0 Then
                                    ' Skips "GSTFLEX" and the two characters after it, then cuts
                                    ' at the first ")". For a formula such as
                                    ' X=GSTFLEX("p|q|3`4|r|s|7) this leaves p|q|3`4|r|s|7. Split
                                    ' on "|", field 2 is "3`4" and field 5 is "7".
                                    formulat = VB.Mid(formulat, VB.InStr(1, formulat, "GSTFLEX", CompareMethod.Text) + Len("GSTFLEX") + 2)
                                    formulat = VB.Mid(formulat, 1, VB.InStr(1, formulat, ")") - 1)
                                    formula_split = Split(formulat, "|")
                                    If formulat = "" Then
                                        tlen = -1
                                    Else
                                        tlen = UBound(formula_split)
                                    End If
                                    ' Field 2 is a backtick-separated list of column numbers. A
                                    ' formula with fewer than three fields raises an index error
                                    ' here, which goes to LocalErr.
                                    currentgroup = formula_split(2)
                                    temparr = Split(currentgroup, "`")
                                    If currentgroup = "" Then
                                        tlen1 = -1
                                    Else
                                        tlen1 = UBound(temparr)
                                    End If

                                    frow = 0
                                    For k = LBound(temparr) To tlen1
                                        ' Each entry is converted with CInt, so a non-numeric
                                        ' entry raises an error that is logged. temp becomes True
                                        ' as soon as any listed cell in the row is blank.
                                        If Trim(msfg.get_TextMatrix(rowsel, CInt(temparr(k)))) = "" Then
                                            temp = True
                                            Exit For
                                        End If
                                    Next
                                    ' Backticks wrap both sides so only whole column numbers
                                    ' match; colsel 1 does not match "11". If colsel is in field 5
                                    ' and every group cell is filled, the entry is refused with
                                    ' message 1719.
                                    If InStr(1, "`" & formula_split(5) & "`", "`" & colsel & "`") > 0 And temp = False Then
                                        placetxtflag = True
                                        txtinput.Text = ""
                                        placetxtflag = False
                                        txtinput.Visible = False
                                        lstsalaryitems.Visible = False
                                        currentdescription = "1719"
                                        MsgWelrezo(currentdescription, "", "", "")
                                        Erase formula_split
                                        Exit Sub
                                    End If
                                    Erase formula_split
                                End If
                            End If
                        End If
                    End If
                    ' Column 27 may hold a comma list of columns between the first and last
                    ' "$%IO_SKIP$%" markers. For "$%IO_SKIP$%3,12$%IO_SKIP$%" and colsel 12,
                    ' ",3,12," contains ",12,", so the cell is converted to input without asking.
                    iopos = InStr(1, msfg.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                    If iopos > 0 Then
                        If InStr(1, "," & Mid(msfg.get_TextMatrix(rowsel, 27), iopos + Len("$%IO_SKIP$%"), InStrRev(msfg.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (iopos + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",") > 0 Then
                            skipsub = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                    If skipsub = False Then
                        ' Cells reported by isiocolornrcell are also converted without a prompt.
                        If isiocolornrcell(msfg, rowsel, colsel, "", "") = True Then
                            skipsub = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                    ' Otherwise the user is asked through message 704. No discards the entry and
                    ' hides the editor and list. Yes converts the cell to input and continues.
                    If skipsub = False Then
                        currentdescription = "704"
                        If MsgWelrezo(currentdescription, "", "", "") = MsgBoxResult.No Then
                            placetxtflag = True
                            txtinput.Text = ""
                            placetxtflag = False
                            txtinput.Visible = False
                            lstsalaryitems.Visible = False
                            Exit Sub
                        Else
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                End If
            End If

            ' iocnv is set to 1 only when a non-blank item was chosen and the cell has no picture.
            ' The And here evaluates both sides.
            If Not (VB.Trim(ms) = "") And msfg.CellPicture = "" Then iocnv = 1
            intxtxtinput_visible = False
            ' The visibility of txtinput is read before subformname runs. This value, not the
            ' state afterward, decides whether txtinput's leave processing runs at the end.
            intxtxtinput_visible = txtinput.Visible
            ' Writes the chosen item into the grid using field 7 of rssalaryitems and the sublist
            ' recordset. checkformulastart is True on this path.
            subformname(msfg, rssalaryitems(7), ms, txtinput, lstsalaryitems, False, iocnv, rssublist, False, Nothing, False, -1, checkformulastart)
            ' Revalidates the row the selection was made on, using the saved row rather than the
            ' current rowsel.
            Inpvaldn_basedonFormula(msfg, ledgercodeoriginalrow, False, False, False, -1, "")
            ' Marks either the main grid or the child grid as changed, depending on inchildwindow.
            If inchildwindow = False Then dataentered = True Else dataenteredinchildgrid = True
            ' The grid is moved to the saved cell first and then to rowsel/colsel. When those
            ' values changed during the calls above, the grid ends on the new cell.
            msfg.Row = ledgercodeoriginalrow
            msfg.Col = ledgercodeoriginalcol
            msfg.Row = rowsel
            msfg.Col = colsel

            ' Skipped when fromtxtinputleave_event is True. Otherwise it runs only if the editor
            ' was visible before the write.
            If intxtxtinput_visible AndAlso fromtxtinputleave_event = False Then txtinput_leaveEvents(UCase(Me.Name), txtinput, False, False)
        Else
            ' Other keys go to txtinput only while it is visible. Backspace is sent as "{BS}",
            ' codes 40 and 41 are dropped, and everything else is sent as its character. KeyAscii
            ' is then set to 0 so the list ignores the key.
            If txtinput.Visible = True Then
                txtinput.Focus()
                txtinput.SelectionLength = 0
                If Not KeyAscii = System.Windows.Forms.Keys.Back Then
                    If Not (KeyAscii = 40 Or KeyAscii = 41) Then
                        SendKeysNew(VB.Chr(KeyAscii), False)
                    End If
                Else
                    SendKeysNew("{BS}", False)
                End If
                KeyAscii = 0
            End If
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress_event", False, True)
    End Sub
    Private Sub lstsalaryitems_MouseUp(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstsalaryitems.MouseUp
        ' MouseButtons.Left is &H100000, so dividing gives 1 for the left button and 2 for the
        ' right. Only 1 triggers a selection below.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        ' Pixel coordinates are converted to twips before being passed on.
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo LocalErr
        If msfg_fbt.Visible = False Then
            lstsalaryitems_MouseUp_event(Button, Shift, X, Y, msfg1)
        Else
            lstsalaryitems_MouseUp_event(Button, Shift, X, Y, msfg_fbt)
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "lstsalaryitems_MouseUp", False, True)

    End Sub
    ''' <summary>
    ''' Runs the same selection sequence as the Return key path, with three differences. It has an
    ''' extra GST check on field 8. It restores the saved cell only when GST_Software is not 1. It
    ''' runs txtinput's leave processing whenever the editor was visible.
    ''' </summary>
    Public Sub lstsalaryitems_MouseUp_event(ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Dim skipsub As Boolean, iocnv As Byte
        On Error GoTo LocalErr
        Dim formula_splitd As String(), tlen As Integer, formulat As String
        Dim iotype As String = "", ms As String, k As Integer, validatecell As String, temp As Boolean, temparr As String(), tlen1 As Integer
        Dim ledgercodeoriginalrow As Integer, ledgercodeoriginalcol As Integer
        Dim currentgroup As String, currentdescription As String, iopos As Integer, checkformulastart As Boolean
        checkformulastart = True
        If Button = 1 Then
            ms = listselect(lstsalaryitems)
            ledgercodeoriginalrow = rowsel
            ledgercodeoriginalcol = colsel
            validatecell = checkfordatavalidity(Trim(msfg.get_TextMatrix(rowsel, 11)), Trim(msfg.get_TextMatrix(rowsel, 15)), -1)
            If VB.Left(Trim(validatecell), 1) = "W" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
                txtinput.Visible = False
                lstsalaryitems.Visible = False
                Exit Sub
            End If
            If IsIOCell(msfg, rowsel, colsel, iotype, "", "", "", "", "") = True Then
                If iotype = "O" Or iotype = "" Then
                    If GST_Software = 1 Then
                        If msfg.Cols > 35 Then
                            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg.get_TextMatrix(rowsel, 35)), "FR", 0))) <> "|1STRW|" Then
                                formulat = get_formula(msfg, rowsel, 0)
                                If VB.InStr(1, formulat, "GSTFLEX", CompareMethod.Text) > 0 Then
                                    formulat = VB.Mid(formulat, VB.InStr(1, formulat, "GSTFLEX", CompareMethod.Text) + Len("GSTFLEX") + 2)
                                    formulat = VB.Mid(formulat, 1, VB.InStr(1, formulat, ")") - 1)
                                    formula_splitd = Split(formulat, "|")
                                    If formulat = "" Then
                                        tlen = -1
                                    Else
                                        tlen = UBound(formula_splitd)
                                    End If
                                    currentgroup = formula_splitd(2)
                                    temparr = Split(currentgroup, "`")
                                    If currentgroup = "" Then
                                        tlen1 = -1
                                    Else
                                        tlen1 = UBound(temparr)
                                    End If

                                    frow = 0
                                    For k = LBound(temparr) To tlen1
                                        If Trim(msfg.get_TextMatrix(rowsel, CInt(temparr(k)))) = "" Then
                                            temp = True
                                            Exit For
                                        End If
                                    Next
                                    If InStr(1, "`" & formula_splitd(5) & "`", "`" & colsel & "`") > 0 And temp = False Then
                                        placetxtflag = True
                                        txtinput.Text = ""
                                        placetxtflag = False
                                        txtinput.Visible = False
                                        lstsalaryitems.Visible = False
                                        currentdescription = "1719"
                                        MsgWelrezo(currentdescription, "", "", "")
                                        Erase formula_splitd
                                        Exit Sub
                                    End If
                                    ' tlen >= 8 means field 8 exists. When it does, a filled group
                                    ' also blocks columns listed there with message 1719.
                                    If tlen >= 8 And temp = False Then
                                        If InStr(1, "`" & formula_splitd(8) & "`", "`" & colsel & "`") > 0 Then
                                            placetxtflag = True
                                            txtinput.Text = ""
                                            placetxtflag = False
                                            txtinput.Visible = False
                                            lstsalaryitems.Visible = False
                                            currentdescription = "1719"
                                            MsgWelrezo(currentdescription, "", "", "")
                                            Erase formula_splitd
                                            Exit Sub
                                        End If
                                    End If
                                    Erase formula_splitd
                                End If
                            End If
                        End If
                    End If
                    iopos = InStr(1, msfg.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)
                    If iopos > 0 Then
                        If InStr(1, "," & Mid(msfg.get_TextMatrix(rowsel, 27), iopos + Len("$%IO_SKIP$%"), InStrRev(msfg.get_TextMatrix(rowsel, 27), "$%IO_SKIP$%", -1, CompareMethod.Text) - (iopos + Len("$%IO_SKIP$%"))) & ",", "," & colsel & ",") > 0 Then
                            skipsub = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                    If skipsub = False Then
                        If isiocolornrcell(msfg, rowsel, colsel, "", "") = True Then
                            skipsub = True
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                    If skipsub = False Then
                        currentdescription = "704"
                        If MsgWelrezo(currentdescription, "", "", "") = MsgBoxResult.No Then
                            placetxtflag = True
                            txtinput.Text = ""
                            placetxtflag = False
                            txtinput.Visible = False
                            lstsalaryitems.Visible = False
                            Exit Sub
                        Else
                            Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                        End If
                    End If
                End If
            End If
            If Not (VB.Trim(ms) = "") And msfg.CellPicture = "" Then iocnv = 1
            Dim intxtxtinput_visible As Boolean
            intxtxtinput_visible = False
            intxtxtinput_visible = txtinput.Visible
            subformname(msfg, rssalaryitems(7), ms, txtinput, lstsalaryitems, False, iocnv, rssublist, False, Nothing, False, -1, checkformulastart)
            Inpvaldn_basedonFormula(msfg, ledgercodeoriginalrow, False, False, False, -1, "")
            If inchildwindow = False Then dataentered = True Else dataenteredinchildgrid = True
            ' With GST_Software = 1 the grid is not moved to the saved cell first; it goes
            ' straight to rowsel/colsel.
            If Not (GST_Software = 1) Then
                msfg.Row = ledgercodeoriginalrow
                msfg.Col = ledgercodeoriginalcol
            End If
            msfg.Row = rowsel
            msfg.Col = colsel
            ' Unlike the key path, there is no flag here to suppress txtinput's leave processing.
            If intxtxtinput_visible Then txtinput_leaveEvents(UCase(Me.Name), txtinput, False, False)
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "lstsalaryitems_MouseUp_event", False, True)

    End Sub
    Public Sub mnuexit_Click(eventSender As Object, eventArgs As System.EventArgs) Handles mnuexit.Click
        On Error GoTo LocalErr
        ' Exiting from the menu reuses the exit picture's click handler.
        Picexit_Click(Picexit, New System.EventArgs())
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "mnuexit_Click", False, True)

    End Sub
    Public Sub mnuexportexcel_Click(eventSender As Object, eventArgs As System.EventArgs) Handles mnuexportexcel.Click
        On Error GoTo LocalErr
        Dim returnstat As Boolean
        ' The export is abandoned if sinputvalidations on msfg1 fails. The export always uses
        ' msfg1, even when the child grid is showing.
        returnstat = sinputvalidations(msfg1)
        If returnstat = False Then Exit Sub
        ' Non-GST setups export through the common print routine in "EXCEL" mode. GST setups use
        ' ExportToExcelWithData.
        If GST_Software <> 1 Then
            Call common_print_click(msfg1, "EXCEL")
        Else
            ExportToExcelWithData(msfg1, False, "", "", "")
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "mnuexportexcel_Click", False, True)

    End Sub
    Public Sub mnuprint_Click(eventSender As Object, eventArgs As System.EventArgs) Handles mnuprint.Click
        On Error GoTo LocalErr
        ' Printing from the menu reuses the print picture's click routine.
        picprint_Click()
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "mnuprint_Click", False, True)

    End Sub
End Class
