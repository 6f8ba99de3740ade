' Handles the salary-item pick list (lstsalaryitems) and key presses on the main grid msfg1, in
' two modes chosen by fullmode. In full mode a list pick goes through the same steps for Return
' and for a left click. First a validity check on the row's columns 11 and 15, where a result
' starting with "W" abandons the edit. Then an input/output check that may convert the cell to
' input or ask the user. Then subformname applies the chosen text, and formula validation reruns
' for the row. Otherwise the pick is copied into one of the txtname boxes selected by curtxt; the
' grid key handler opens txtinput over input cells and forwards the typed key into it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' KeyAscii is ByRef, and setting it to 0 stops the key from being processed further.
    ''' FrmUserAction is passed on to subformname. When fromtxtinput_leave is true, the final
    ''' txtinput_leaveEvents call is skipped even if txtinput was visible.
    ''' </summary>
    Private Sub lstsalaryitems_KeyPress_event(ByRef KeyAscii As Integer, Optional ByVal FrmUserAction As Boolean = False, Optional ByVal fromtxtinput_leave As Boolean = False)
        ' Any runtime error jumps to checkboxselect, which logs the description with this method's
        ' name; the rest of the handling is skipped.
        On Error GoTo checkboxselect
        Dim fromtool As Boolean
        Dim complivel As String
        Dim outcolinx As Boolean
        Dim chk As Integer
        Dim ans As String = ""
        Dim presentrow As Integer
        Dim str1 As String
        Dim s_flag As Boolean

        Dim idx As Integer
        ' A hidden list takes no keys, so the key is swallowed here.
        If lstsalaryitems.Visible = False Then
            KeyAscii = 0
            Exit Sub
        End If
        'determine whether it is telvanix mode or fullMODE

        presentrow = rowsel
        ' presentrow holds rowsel as it was on entry and is the row later handed to
        ' Inpvaldn_basedonFormula. Full mode edits grid cells through txtinput; the other mode
        ' fills the txtname boxes.
        If fullmode Then 'fullmode=true case

            'if code is escape
            If KeyAscii = System.Windows.Forms.Keys.Escape Then
                ' Escape only closes the list and returns to txtinput with nothing selected, so
                ' the next keystroke does not replace its text.
                lstsalaryitems.Visible = False
                If txtinput.Visible = True Then
                    txtinput.Focus()
                    txtinput.SelectionLength = 0
                End If

            ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
                ' s_flag is passed to subformname as true on this path.
                s_flag = True
                str1 = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                If Mid(Trim(str1), 1, 1) = "W" Then
                    ' placetxtflag is true only while txtinput is cleared, then the editor and
                    ' list are hidden without applying the pick.
                    placetxtflag = True
                    txtinput.Text = ""
                    placetxtflag = False
                    txtinput.Visible = False
                    lstsalaryitems.Visible = False
                    Exit Sub
                End If
                ' IsIOCell returns its kind through ans, and for "O" or an empty answer three
                ' checks decide whether the cell is first converted with mnu_convert_input_Click.
                If IsIOCell(msfg1, rowsel, colsel, ans, "", "", "", "", "") = True Then
                    If ans = "O" Or ans = "" Then
                        ' Column 27 may hold column numbers between two "$%IO_SKIP$%" markers (11
                        ' characters each). For "$%IO_SKIP$%3,5$%IO_SKIP$%", chk is 1 and the list
                        ' starts at 12. InStrRev finds the second marker at 15, so Mid takes 3
                        ' characters, "3,5".
                        chk = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)

                        If chk > 0 Then

                            ' Wrapping both the list and colsel in commas makes ",3,5," match
                            ' ",5," but keeps column 15 from matching column 5.
                            If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), chk + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", , CompareMethod.Text) - (chk + Len("$%IO_SKIP$%"))) & ",", "," & (colsel) & ",") > 0 Then
                                outcolinx = True
                                Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If Not outcolinx Then
                            ' A column not in the skip list can still qualify for conversion
                            ' through isiocolornrcell.
                            If isiocolornrcell(msfg1, rowsel, colsel, "", "") = True Then
                                outcolinx = True
                                Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                            End If
                        End If
                        If Not outcolinx Then
                            ' When neither check applies, the user is asked with message "704". No
                            ' abandons the edit like the "W" case, and any other answer converts
                            ' the cell.
                            If MsgWelrezo("704", "", "", "") = MsgBoxResult.No Then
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

                setflags_forfile_edit(False)
                ' The selected list text is read before the list is hidden.
                complivel = listselect(lstsalaryitems)
                lstsalaryitems.Visible = False
                idx = -1
                fromtool = False
                ' Recorded before subformname runs; it decides whether txtinput_leaveEvents is
                ' called at the end.
                fromtool = txtinput.Visible 'this updates fromtool


                ' The recordset is indexed by the first character of column 8 through Val, so
                ' "3..." selects index 3 and a non-digit first character gives 0. idx is ByRef and
                ' stays -1 unless subformname picks a row to move to.
                subformname(msfg1, rssalaryitems(Val(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1))), complivel, txtinput, lstsalaryitems, False, 0, Nothing, False, Nothing, FrmUserAction, idx, s_flag)

                Inpvaldn_basedonFormula(msfg1, presentrow, False, False, False, -1, "")
                ' When a target row comes back, pending messages are processed, the grid moves to
                ' column 1 of that row, and a synthetic KeyDown with code 122 is run through the
                ' grid's own handler.
                If idx <> -1 Then
                    System.Windows.Forms.Application.DoEvents()

                    msfg1.Row = idx
                    msfg1.Col = 1
                    lstsalaryitems.Visible = False
                    ' Tags the call path in proc_stack before the nested grid handler runs.
                    proc_stack &= ">l"
                    MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
                End If
                If fromtool AndAlso Not fromtxtinput_leave Then
                    txtinput_leaveEvents(UCase(Me.Name), txtinput, False, False)
                End If
            Else
                ' Any other key also runs the "W" validity check, then moves to txtinput and
                ' retypes the key there, so typing continues in the editor instead of the list.
                str1 = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)

                If Mid(Trim(str1), 1, 1) = "W" Then
                    placetxtflag = True
                    txtinput.Text = ""
                    placetxtflag = False
                    txtinput.Visible = False
                    lstsalaryitems.Visible = False
                    Exit Sub
                End If
                txtinput.Focus()
                txtinput.SelectionLength = 0
                If KeyAscii <> System.Windows.Forms.Keys.Back Then
                    ' Codes 40 and 41, the parenthesis characters, are not forwarded.
                    If KeyAscii <> 40 And KeyAscii <> 41 Then
                        SendKeysNew(Chr(KeyAscii), False)
                    End If
                Else
                    SendKeysNew("{BS}", False)
                End If
                ' The key is consumed here, so the list never handles it itself.
                KeyAscii = 0
            End If


        Else
            ' In this mode curtxt chooses which txtname box (5, 7, 8 or 19) receives the list
            ' text. For any other curtxt value, Return only hides the list.
            Select Case KeyAscii
                'when key is escape
                Case System.Windows.Forms.Keys.Escape
                    ' Escape goes back to txtname(curlst), not curtxt, with the caret placed at
                    ' the end of its text.
                    lstsalaryitems.Visible = False
                    txtname(curlst).Focus()
                    txtname(curlst).SelectionStart = Len(txtname(curlst).Text)
                    'when key is entry
                Case System.Windows.Forms.Keys.Return
                    setflags_forfile_edit(False)
                    Select Case curtxt
                        Case 5
                            txtname(CShort(curtxt)).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                            txtname(CShort(curtxt)).Focus()
                            txtname(CShort(curtxt)).SelectionStart = Len(txtname(CShort(curtxt)).Text)
                        Case 8
                            txtname(CShort(curtxt)).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                            txtname(CShort(curtxt)).Focus()
                            txtname(CShort(curtxt)).SelectionStart = Len(txtname(CShort(curtxt)).Text)
                        Case 7
                            txtname(7).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                            txtname(7).Focus()
                            txtname(7).SelectionStart = Len(txtname(7).Text)
                        Case 19
                            ' For box 19, ChkandCallProcessIndexes("STATE", ...) runs first, and
                            ' only when ay_First_part is 2020 or more.
                            If ay_First_part >= 2020 Then
                                ChkandCallProcessIndexes("STATE", True, "", False)
                            End If
                            txtname(19).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                            txtname(19).Focus()
                            txtname(19).SelectionStart = Len(txtname(19).Text)
                    End Select
                    lstsalaryitems.Visible = False
                ' Other keys are retyped into the current box with nothing selected. The list
                ' stays visible and in front while typing continues.
                Case Else
                    Select Case curtxt
                        Case 5
                            txtname(CShort(curtxt)).Focus()
                            txtname(CShort(curtxt)).SelectionLength = 0
                        Case 8
                            txtname(CShort(curtxt)).Focus()
                            txtname(CShort(curtxt)).SelectionLength = 0
                        Case 7
                            txtname(7).Focus()
                            txtname(7).SelectionLength = 0
                        Case 19
                            txtname(19).Focus()
                            txtname(19).SelectionLength = 0
                    End Select
                    If KeyAscii <> System.Windows.Forms.Keys.Back Then
                        SendKeysNew(Chr(KeyAscii), False)
                    Else
                        SendKeysNew("{BS}", False)
                    End If
                    KeyAscii = 0
                    lstsalaryitems.Visible = True
                    lstsalaryitems.BringToFront()
            End Select
        End If
        Exit Sub
checkboxselect:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress_event", False, True)
    End Sub

    ''' <summary>
    ''' Left-click counterpart of the Return path in lstsalaryitems_KeyPress_event. Unlike that
    ''' path, it skips setflags_forfile_edit, always passes true as FrmUserAction, and calls
    ''' txtinput_leaveEvents whenever txtinput was visible.
    ''' </summary>
    Private Sub lstsalaryitems_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstsalaryitems.MouseUp
        ' MouseButtons.Left is &H100000, so integer division gives 1, matching vbLeftButton; Right
        ' (&H200000) gives 2.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' Shift uses the same scaling: Keys.Shift (&H10000) divides to 1.
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo checkboxselect
        Dim chk As Integer
        Dim str1 As String
        Dim ans As String = ""
        Dim outcolinx As Boolean
        Dim s_flag As Boolean
        s_flag = True
        Dim fromtool As Boolean
        Dim complivel As String
        Dim presentrow As Integer
        Dim idx As Integer
        'determine whether it is telvanix mode or fullMODE

        presentrow = rowsel
        If fullmode Then 'fullmode=true case
            If Button = VBRUN.MouseButtonConstants.vbLeftButton Then
                str1 = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                If Mid(Trim(str1), 1, 1) = "W" Then
                    placetxtflag = True
                    txtinput.Text = ""
                    placetxtflag = False
                    txtinput.Visible = False
                    lstsalaryitems.Visible = False
                    Exit Sub
                End If
                ' The input/output conversion check runs only when ay_First_part is 2019 or more;
                ' otherwise the pick is applied directly.
                If ay_First_part >= 2019 Then
                    outcolinx = False
                    If IsIOCell(msfg1, rowsel, colsel, ans, "", "", "", "", "") = True Then
                        If ans = "O" Or ans = "" Then
                            chk = InStr(1, msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", CompareMethod.Text)

                            If chk > 0 Then

                                If InStr(1, "," & Mid(msfg1.TextMatrix(rowsel, 27), chk + Len("$%IO_SKIP$%"), InStrRev(msfg1.TextMatrix(rowsel, 27), "$%IO_SKIP$%", , CompareMethod.Text) - (chk + Len("$%IO_SKIP$%"))) & ",", "," & (colsel) & ",") > 0 Then
                                    outcolinx = True
                                    Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                                End If
                            End If
                            If Not outcolinx Then
                                If isiocolornrcell(msfg1, rowsel, colsel, "", "") = True Then
                                    outcolinx = True
                                    Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                                End If
                            End If
                            If Not outcolinx Then
                                If MsgWelrezo("704", "", "", "") = MsgBoxResult.No Then
                                    placetxtflag = True
                                    txtinput.Text = ""
                                    placetxtflag = False
                                    txtinput.Visible = False
                                    lstsalaryitems.Visible = False
                                    ' Here the refusal is also recorded in IORetainOutput = 1;
                                    ' msfg1_KeyPressEvent resets and checks this flag.
                                    IORetainOutput = 1
                                    Exit Sub
                                Else
                                    Call mnu_convert_input_Click(mnu_convert_input, New System.EventArgs())
                                End If
                            End If
                        End If
                    End If
                End If

                complivel = listselect(lstsalaryitems)
                lstsalaryitems.Visible = False
                idx = -1
                fromtool = False
                fromtool = txtinput.Visible 'this updates fromtool

                subformname(msfg1, rssalaryitems(Val(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1))), complivel, txtinput, lstsalaryitems, False, 0, Nothing, False, Nothing, True, idx, s_flag)

                Inpvaldn_basedonFormula(msfg1, presentrow, False, False, False, -1, "")
                If idx <> -1 Then
                    System.Windows.Forms.Application.DoEvents()

                    msfg1.Row = idx
                    msfg1.Col = 1
                    lstsalaryitems.Visible = False
                    ' A different proc_stack tag distinguishes this mouse path from the keyboard
                    ' one.
                    proc_stack &= ">gj"
                    MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
                End If
                If fromtool Then
                    txtinput_leaveEvents(UCase(Me.Name), txtinput, False, False)
                End If
            End If
        Else
            ' Without full mode a click only copies the list text into the chosen box and hides
            ' the list; focus is left unchanged.
            If Button = VBRUN.MouseButtonConstants.vbLeftButton Then
                Select Case curtxt
                    Case 5
                        txtname(CShort(curtxt)).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                    Case 8
                        txtname(CShort(curtxt)).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                    Case 7
                        txtname(7).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                    Case 19
                        If ay_First_part >= 2020 Then
                            ChkandCallProcessIndexes("STATE", True, "", False)
                        End If
                        txtname(19).Text = Trim(CType(lstsalaryitems, System.Windows.Forms.ListBox).Text)
                End Select
                lstsalaryitems.Visible = False
            End If
        End If
        Exit Sub
checkboxselect:
        msglog(Err.Description & Space(10) & "lstsalaryitems_MouseUp", False, True)
    End Sub

    ''' <summary>
    ''' Grid key handler: form-wide key handling runs first, and a copy/paste key consumed by
    ''' KeyPress_Copypaste ends processing.
    ''' </summary>
    Private Sub msfg1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg1.KeyPressEvent
        On Error GoTo ErrHandler
        proc_stack &= ">bq"
        FormKeyPressEvent(eventArgs.keyAscii)
        If KeyPress_Copypaste(eventArgs.keyAscii, Me, msfg1, txtinput, False, (msfg1.Row), (msfg1.Col)) = True Then Exit Sub
        'this check is used to disable the MINUS COMMAND in the excel like grid.
        If eventArgs.keyAscii < Asc("0") Then
            'This condition is applied to allow the space value for Group Header Labelers.
            'Earlier it if allows only + - Characters.
            If eventArgs.keyAscii <> Asc("-") And eventArgs.keyAscii <> Asc("+") And eventArgs.keyAscii <> Asc(" ") Then Exit Sub
        End If

        ' Row and column are captured once, and the later calls work on these values.
        Dim presentrow As Integer = msfg1.Row
        Dim presentcol As Integer = msfg1.Col
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Escape Then 'Escape pressed
            lstsalaryitems.Visible = False
            txtinput.Visible = False
            If lbltooltip.Visible Then
                pictooltip.Visible = False
                lbltooltip.Visible = False
            End If
            If lblgtooltip.Visible Then lblgtooltip.Visible = False
        End If
        ' Space never types into a cell. When the form is unlocked and column 10 of the row
        ' declares a "C" control for this column, SwtchChkBox toggles it.
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Space Then
            If Not islocked Then
                If Not ThisColHasControl(msfg1.TextMatrix(presentrow, 10), "C", presentcol, "", False) Then
                    Exit Sub
                Else
                    SwtchChkBox(msfg1, presentrow, presentcol, -1, True)
                End If
            End If
            Exit Sub
        End If

        Dim chk As Integer
        If eventArgs.keyAscii <> System.Windows.Forms.Keys.Return And eventArgs.keyAscii <> System.Windows.Forms.Keys.Escape Then
            ' Column 11 is matched by substring, so text "12" passes for column 1 too.
            ' checkwhetherinputposition then has to return this exact column before editing
            ' starts.
            If InStr(1, Trim(msfg1.TextMatrix(presentrow, 11)), CStr(presentcol)) > 0 Then
                chk = checkwhetherinputposition(msfg1, presentrow, presentcol)
                If chk = presentcol Then
                    ' If the form cannot be unlocked, the key is swallowed.
                    If Not UnlockWithMsg(Me, 1, False, False) Then eventArgs.keyAscii = 0 : Exit Sub
                    placetxtinput(msfg1, txtinput, presentrow, presentcol)
                    Dim str1 As String = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)

                    ' Cells whose validity code starts with N, M, D, K or B have txtinput cleared
                    ' before the key is replayed. IORetainOutput is reset to 0 first, and if it is
                    ' 1 after the clear, it is reset and the key dropped.
                    If Mid(Trim(str1), 1, 1) = "N" OrElse Mid(Trim(str1), 1, 1) = "M" OrElse Mid(Trim(str1), 1, 1) = "D" OrElse Mid(Trim(str1), 1, 1) = "K" OrElse Mid(Trim(str1), 1, 1) = "B" Then
                        'currently validation removed for the input NRs like rent,D80CCD etc..
                        IORetainOutput = 0
                        txtinput.Text = ""
                        If IORetainOutput = 1 Then
                            IORetainOutput = 0
                            Exit Sub
                        End If
                    End If
                    ' The key is replayed through txtinput's own handler, and the shared
                    ' txtContent then replaces the box text.
                    txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(eventArgs.keyAscii)))
                    txtinput.SelectionStart = Len(txtinput.Text)
                    'newly added 4 Characters can also be filled in input(M,N,K,B)
                    If InStr(1, txtContent, ":") > 0 Then
                        ' The +2 skips the colon and the character after it: "Rent: 500" has ":"
                        ' at 5, so the text becomes "500".
                        txtinput.Text = Mid(txtContent, InStr(1, txtContent, ":") + 2)
                    Else
                        txtinput.Text = txtContent
                    End If
                    txtinput.SelectionStart = Len(txtinput.Text)
                    If 1 <> msfg1.Col Then
                        traverseflag = False 'when m col is last else condition when updated(True) causes problem in Qn 3 row 2 . So keeping traverseflag = False
                        changeflag = True
                    End If
                End If
            End If
            ' In column 0 a "-" or "+" marker reacts to the same key with a simulated left
            ' mouse-down 10 units inside the cell, reusing the grid's mouse-down handling.
            If presentcol = 0 Then
                If Trim(msfg1.TextMatrix(presentrow, presentcol)) = "-" And eventArgs.keyAscii = Asc("-") Then
                    proc_stack &= ">br"
                    MSFg1_MouseDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_MouseDownEvent(1S, 0S, msfg1.CellLeft + 10, msfg1.CellTop + 10))
                ElseIf Trim(msfg1.TextMatrix(presentrow, presentcol)) = "+" And eventArgs.keyAscii = Asc("+") Then
                    proc_stack &= ">bs"
                    MSFg1_MouseDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_MouseDownEvent(1S, 0S, msfg1.CellLeft + 10, msfg1.CellTop + 10))
                End If
            End If
        End If
        Exit Sub

' Errors are logged under the name "msfg1_KeyPress" and the key is otherwise ignored.
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg1_KeyPress", False, True)
    End Sub
End Class
