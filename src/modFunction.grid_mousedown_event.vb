' Handles a grid mouse-down in two phases: it validates and commits the cell edit tracked by the
' shared rowsel and colsel, then acts on the cell that was current when the click arrived. During
' validation the ByRef msfg1 may be swapped to the grid named by the shared gridid, and it is
' swapped back before the click is handled. The edit is checked by the code built from columns 11
' and 15 of its row, recorded for undo and, when changeflag is set, run through the row's
' formulas. The click may then open a list, switch a check box, follow an icon, show the popup
' menu or place the input text box.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction

    ''' <summary>
    ''' Every parameter is ByRef, so the caller sees the twips-converted Y, any Shift reset from -1
    ''' to 0, and msfg1 while it is swapped. frm is late-bound: its members (pictooltip, Lstfbt,
    ''' lstsalaryitems, txtdummy, makeinvisible) are resolved only at run time, and a missing one
    ''' raises an error into L5.
    ''' </summary>
    Public Sub grid_mousedown_event(ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, ByRef frm As Object,
    ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
        ' Any runtime error in the routine leaves through L5 and is not rethrown. This includes a
        ' failed CDate or numeric conversion below.
        On Error GoTo L5
        Dim val1 As String
        Dim c As String
        Dim controlname3 As String, flag1check As Boolean
        Dim controlname4 As String
        Dim check1, rowcol1 As Boolean
        Dim trow As Integer
        Dim incell As Boolean
        Dim controlname As String = ""
        Dim listcol As String
        Dim listselected As Boolean
        Dim gobackrow As Integer
        Dim gobackcol As Integer
        Dim tmp2 As Boolean
        Dim datevalue As String
        Dim firsteventgstr9c As Integer
        Dim firsteventi As Integer
        Dim t As Integer
        Dim rptcol1 As Integer
        Dim temp1p As Byte
        Dim SwitchToClmCell As Boolean
        Dim spc_msg As String
        Dim buttoncheck, structform_flag3 As Boolean
        Dim oldGridToggle As AxwingridCAERPV1.Axwingrid
        Dim oldgridselected As Byte
        Dim samevaluecheck As Boolean
        ' Gridfocus is captured so the handler at L5 can restore it if an error occurs while it is
        ' temporarily True further down.
        Dim GridFocusMode As Boolean = Gridfocus '18-Jan-2017 
        AddToLast100EventsGrid("GMD")
        Dim int1, temp_i As Integer
        ' The grid's cell geometry (CellLeft, CellTop, CellWidth, CellHeight) is compared in
        ' twips, so both coordinates are converted. X itself stays in pixels, and that raw X is
        ' what clickOnImage receives later.
        Dim tmp_MouseX As Integer = VB6.PixelsToTwipsX(X)
        ' Y is overwritten in place rather than copied, so the caller also receives the twips
        ' value.
        Y = VB6.PixelsToTwipsY(Y)
        ' For a right click, the cell the popup menu should act on and the top row are remembered
        ' now, before validation can move the current cell. A Shift of -1 keeps the current cell;
        ' any other Shift uses the cell under the pointer.
        If Button = 2 Then
            trow = msfg1.TopRow
            If Shift = -1 Then
                gobackrow = msfg1.Row
                gobackcol = msfg1.Col
            Else
                gobackrow = msfg1.MouseRow
                gobackcol = msfg1.MouseCol
            End If
        End If
        ' In GST mode a left click moves the current row to the row under the pointer at once, so
        ' the cell saved just below is already on the clicked row.
        If GST_Software = 1 Then
            If Button = 1 Then
                If msfg1.MouseRow <> msfg1.Row Then
                    msfg1.Row = msfg1.MouseRow
                End If
            End If
        End If
        frm.pictooltip.Visible = False
        frm.lbltooltip.visible = False
        lstsalaryitems_position(0, frm.lbltooltip)
        ' The current cell at entry is saved here. After validation it is reinstated through int1
        ' and temp_i, and all click handling below works on that saved cell.
        firsteventi = msfg1.Col
        firsteventgstr9c = msfg1.Row
        oldGridToggle = Nothing
        ' Outside FRMFBT and child windows, a click on a grid other than the one recorded in
        ' gridid points msfg1 at frmforms.MSFGform1(gridid), so the pending edit is validated on
        ' that grid. oldgridselected = 2 marks that msfg1 must later be restored from
        ' oldGridToggle.
        If (UCase(msfg1.FindForm.Name) <> "FRMFBT") And inchildwindow = False Then
            If gridid <> GetGridIndex(msfg1, "", "") Then
                oldGridToggle = msfg1
                msfg1 = frmforms.MSFGform1(gridid)
                oldgridselected = 2
            End If
        End If

        ' Validation is skipped when rowsel lies beyond the last row (Rows - 1) or unlockwithmsg
        ' returns False. The grid swap is undone first. Then a left click, or any click with an
        ' out-of-range rowsel, ends here; only a right click on a valid row goes on. For example,
        ' Rows = 10 and rowsel = 10 ends the routine for any button.
        If ((rowsel > msfg1.Rows - 1) Or (unlockwithmsg(msfg1.FindForm, 0, True, False) = False)) Then
            If UCase(msfg1.FindForm.Name) <> "FRMFBT" And inchildwindow = False Then
                If oldgridselected = 2 Then
                    ' An open Lstfbt gets its lost-focus handling while msfg1 still refers to the
                    ' swapped-in grid. Only after that is the clicked grid restored.
                    If frm.Lstfbt.Visible = True Then
                        Lstfbt_LostFocus_event(frm.Lstfbt, msfg1, txtinput, frm.Fralstfbt, -1, False)
                    End If
                    msfg1 = oldGridToggle
                    Call frmforms.set_initial_values_in_grid(GetGridIndex(msfg1, "", ""))
                Else
                    ' Without a swap, set_initial_values_in_grid is still called with this grid's
                    ' index whenever gridid does not match it.
                    If gridid <> GetGridIndex(msfg1, "", "") Then
                        Call frmforms.set_initial_values_in_grid(GetGridIndex(msfg1, "", ""))
                    End If
                End If
            End If
            If rowsel > msfg1.Rows - 1 Or Button <> 2 Then Exit Sub
        End If
        ' val1 is the code checkfordatavalidity derives from columns 11 and 15 of the edited row.
        ' Its leading letter or two select the checks below.
        val1 = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
        Call CheckAndChangeLockedCellToEdit(msfg1, val1, rowsel, colsel)
        ' Codes starting with M, N, J, K or B get numeric handling. A non-blank entry is checked
        ' by common_MNJK_validation. A non-empty result is shown as a message, the cursor returns
        ' to rowsel/colsel with the whole text selected, and the click is abandoned.
        If Mid(Trim(val1), 1, 1) = "M" OrElse Mid(Trim(val1), 1, 1) = "N" OrElse _
           Mid(Trim(val1), 1, 1) = "J" OrElse Mid(Trim(val1), 1, 1) = "K" OrElse _
           Mid(Trim(val1), 1, 1) = "B" Then
            If (Trim(txtinput.Text) <> "") Then
                c = common_MNJK_validation(msfg1, val1, txtinput.Text, txtinput)
                If c <> "" Then
                    dontgolostfocus = True
                    MsgBoxvb6(c, MsgBoxStyle.Information, ProductTitle)
                    msfg1.Row = rowsel
                    msfg1.Col = colsel
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                    txtinput.Focus()
                    Exit Sub
                End If
            End If
            ' Not binds looser than =, so this reads "first letter is not K, or the code starts
            ' KS, KC or KA". Other K codes, such as KX, leave the cell text untouched. Everything
            ' else has its cell value evaluated by frmmain.evalrs through txtdummy and rewritten
            ' with currformat before it goes back into the cell.
            If Not Mid(Trim(val1), 1, 1) = "K" Or Mid(Trim(val1), 1, 2) = "KS" Or Mid(Trim(val1), 1, 2) = "KC" Or Mid(Trim(val1), 1, 2) = "KA" Then
                frm.txtdummy.Text = msfg1.get_TextMatrix(rowsel, colsel)
                Call frmmain.evalrs(frm.txtdummy)
                frm.txtdummy.Text = currformat(frm.txtdummy.Text, True, val1, False, False)
                msfg1.set_TextMatrix(rowsel, colsel, frm.txtdummy.Text)
            End If
        End If
        ' For codes starting with D, datevalidity normalises the cell text. A non-blank cell that
        ' is still not a date shows message 680, returns the cursor to the text box and abandons
        ' the click. A blank cell skips every date check, including the write-back below.
        If Mid(Trim(val1), 1, 1) = "D" Then
            datevalue = datevalidity(Trim(msfg1.get_TextMatrix(rowsel, colsel)), 0, 0)
            If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                If modFunction3.CommonObj.is_date_fromDLL(datevalue) = False Then
                    dontgolostfocus = True
                    If GST_Software = 1 Then
                        msfg1.Row = rowsel
                        msfg1.Col = colsel
                    End If
                    Call MsgWelrezo("680", "", "", "")
                    If txtinput.Visible Then
                        txtinput.Focus()
                    End If
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                    Exit Sub
                End If
                ' The year y for the range checks is the text before the first "-" in header cell
                ' (0,3) of frmmain.msfg1; a header of "2020-21" gives "2020". Under Option Strict
                ' Off that string takes part in arithmetic such as spc_msg - 1 through implicit
                ' conversion.
                spc_msg = VB.Left(frmmain.msfg1.get_TextMatrix(0, 3), InStr(1, frmmain.msfg1.get_TextMatrix(0, 3), "-") - 1)
                ' DS only rejects dates before 1 April of y. It returns to the text box without a
                ' message and without setting dontgolostfocus.
                If Mid(Trim(val1), 1, 2) = "DS" Then
                    If CDate(datevalue) < DateSerial(CInt(spc_msg), 4, 1) Then
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DU" Then
                    If CDate(datevalue) < DateSerial(spc_msg - 1, 4, 1) Or CDate(datevalue) > DateSerial(spc_msg, 3, 31) Then
                        If CDate(datevalue) < DateSerial(spc_msg - 1, 4, 1) Or CDate(datevalue) > DateSerial(spc_msg, 4, 2) Then
                            dontgolostfocus = True
                            If GST_Software = 1 Then
                                msfg1.Row = rowsel
                                msfg1.Col = colsel
                            End If
                            ' The range messages appear only when GetMsg_SpacesCol returns an
                            ' empty string. Either way the cursor is put back and the click
                            ' abandoned.
                            If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                                Call MsgWelrezo("684", "y - 1 | y", spc_msg - 1 & "|" & spc_msg, "")
                            End If
                            If txtinput.Visible Then
                                txtinput.Focus()
                            End If
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Sub
                        ElseIf changeflag = True Then
                            If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                                Call MsgWelrezo("507", "y-1 | y", spc_msg - 1 & "|" & spc_msg, "")
                            End If
                        End If
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DV" Then
                    If CDate(datevalue) < DateSerial(spc_msg - 1, 4, 1) Or CDate(datevalue) > DateSerial(spc_msg, 4, 30) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("686", "", "", "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DX" Then
                    If CDate(datevalue) < DateSerial((spc_msg), 4, 1) Or CDate(datevalue) > DateSerial((spc_msg), 5, 31) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("145", "y", spc_msg, "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DY" Then
                    If CDate(datevalue) < DateSerial(spc_msg, 6, 1) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("146", "year1", spc_msg, "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    Else
                        datevalue = VB6.Format(datevalue, "dd-mm-yy")
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DC" Then
                    If CDate(datevalue) < DateSerial(spc_msg - 1, 4, 1) Or CDate(datevalue) > DateSerial(spc_msg, 3, 31) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("684", "y - 1 | y", spc_msg - 1 & "|" & spc_msg, "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DQ" Then
                    If Year(CDate(datevalue)) <= 1900 Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        Call MsgWelrezo("148", "", "", "")
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    Else
                        If CheckDateWithinMaxlimit(msfg1, val1, datevalue, "", False) = False Then
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Sub
                        End If
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DB" Then
                    If Year(CDate(datevalue)) <= 1000 Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        Call MsgWelrezo("1088", "", "", "")
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    Else
                        If CheckDateWithinMaxlimit(msfg1, val1, datevalue, "", False) = False Then
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Sub
                        End If
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DZ" Then
                    If CDate(datevalue) < DateSerial(spc_msg - 1, 4, 1) Or CDate(datevalue) > DateSerial(spc_msg + 1, 3, 31) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("691", "y - 1 | y + 1", spc_msg - 1 & "|" & spc_msg + 1, "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DA" Then
                    If Year(CDate(datevalue)) <= 1900 Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        Call MsgWelrezo("148", "", "", "")
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    Else
                        If DA_validtaion(msfg1, datevalue) <> "" Then
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Sub
                        End If
                    End If
                ElseIf Mid(Trim(val1), 1, 2) = "DW" Or Mid(Trim(val1), 1, 2) = "DE" Then
                    spc_msg = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
                    If CDate(datevalue) < CDate("1-Apr-" & spc_msg) Then
                        dontgolostfocus = True
                        If GST_Software = 1 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                        End If
                        If (GetMsg_SpacesCol(msfg1, True, "", "") = "") Then
                            Call MsgWelrezo("1509", "year1", spc_msg, "")
                        End If
                        If txtinput.Visible Then
                            txtinput.Focus()
                        End If
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                End If
                ' After the date checks, the normalised date is written into the text box, with
                ' two exceptions. An IO cell whose control name is "O" or blank keeps its text,
                ' and so does a non-IO cell whose colsel appears in the comma list of column 12.
                ' The list is wrapped in commas, so column 3 matches ",3," but not ",13,".
                samevaluecheck = True
                If IsIOCell(msfg1, rowsel, colsel, controlname, "", "", "", "", "") = True Then
                    If controlname = "O" Or controlname = "" Then
                        samevaluecheck = False
                    End If
                Else
                    If InStr(1, "," & Trim(msfg1.get_TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then
                        samevaluecheck = False
                    End If
                End If
                If samevaluecheck = True Then
                    txtinput.Text = datevalue
                End If
            End If
        End If
        ' special_lostfocus_validations runs for every code, including blank and non-date ones. A
        ' message here also abandons the click with the text selected.
        c = special_lostfocus_validations(msfg1, txtinput.Text, val1, False, True, "", 0, False)
        If c <> "" Then
            MsgBoxvb6(c, MsgBoxStyle.Information, "Welrezo")
            If txtinput.Visible Then
                txtinput.Focus()
            End If
            txtinput.SelectionStart = 0
            txtinput.SelectionLength = Len(txtinput.Text)
            Exit Sub
        End If

        ' Subwindow validation runs for every edit that got this far, before the undo entry and
        ' the formula pass.
        Call CheckValidation_Subwindow(msfg1)


        ' The undo entry uses the UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave and
        ' NewValue_forUndoSave values held outside this routine. It is skipped whenever
        ' UndoEventInProgress is non-zero.
        If UndoEventInProgress = 0 Then
            Call AddToUndoGrid(msfg1.FindForm(), msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
        End If
        Call checkforaddrow(msfg1, 0)
        Call removeblankrow(msfg1, False, False, 0, False)
        ' tmp2 keeps changeflag as it was before the formula calls, and the list handling below
        ' tests that copy. rowcol1 records that Inpvaldn_basedonFormula already ran for this edit,
        ' so the drop-down path further down does not run it a second time. Redraw stays off for
        ' the whole formula pass.
        tmp2 = changeflag
        If changeflag = True Then
            Call Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
            msfg1.Redraw = False
            rowcol1 = True
            Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            Call GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
            msfg1.Redraw = True
            If txtinput.Visible = False Then
                SetBackFocus(msfg1)
            End If
        End If

        ' For L codes whose column has a P control, two conditions apply: either lstsalaryitems is
        ' open or ay_First_part is 2016 or later, and the value changed. Then a non-blank cell
        ' accepted by LockedListLostfocus is followed by an Enter key press (Chr(13)) sent to
        ' lstsalaryitems_KeyPress; otherwise a True from LockedListFocusIfEmpty ends the click.
        ' When those conditions fail, only the LockedListFocusIfEmpty path applies.
        If ((frm.lstsalaryitems.visible = True Or ay_First_part >= 2016) And (tmp2 = True)) Then
            If Mid(Trim(val1), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, frm.lstsalaryitems) Then
                        frm.lstsalaryitems_KeyPress(Nothing, (New KeyPressEventArgs(Chr(13))))
                    Else
                        If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                    End If
                Else
                    If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                End If
            End If
        Else
            If Mid(Trim(val1), 1, 1) = "L" Then
                If ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                    If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                End If

            End If
        End If
        ' In GST mode the text box is emptied at this point. placetxtflag is True only while the
        ' text is cleared.
        If GST_Software = 1 Then
            If txtinput.Text <> "" Then
                placetxtflag = True
                txtinput.Text = ""
                placetxtflag = False
            End If
        End If

        ' The grid swap is undone here on the path where validation completed. From here on, msfg1
        ' is again the grid that was clicked.
        If (UCase(msfg1.FindForm.Name) <> "FRMFBT") And inchildwindow = False Then
            If oldgridselected = 2 Then
                If frm.Lstfbt.Visible = True Then
                    Lstfbt_LostFocus_event(frm.Lstfbt, msfg1, txtinput, frm.Fralstfbt, -1, False)
                End If
                msfg1 = oldGridToggle
                Call frmforms.set_initial_values_in_grid(GetGridIndex(msfg1, "", ""))
            Else
                If gridid <> GetGridIndex(msfg1, "", "") Then
                    Call frmforms.set_initial_values_in_grid(GetGridIndex(msfg1, "", ""))
                End If
            End If
        End If

        ' The cell saved at entry becomes current again in every case but one: a right click in a
        ' GST child window that falls inside the existing selection
        ' (CheckMouseWithinSelectedGrid). There the selection is kept, colsel takes its ColSel
        ' end, and check1 passes that fact to the popup menu.
        check1 = False
        int1 = firsteventgstr9c
        temp_i = firsteventi
        If Not (GST_Software = 1 And inchildwindow = True) Then
            msfg1.Row = int1
            msfg1.Col = temp_i
        Else
            If Button <> 2 Then
                msfg1.Row = int1
                msfg1.Col = temp_i
            Else
                If CheckMouseWithinSelectedGrid(msfg1) = False Then
                    msfg1.Row = int1
                    msfg1.Col = temp_i
                Else
                    check1 = True
                    colsel = msfg1.ColSel
                End If
            End If

        End If
        SetBackFocus(msfg1)
        ' lbldummy receives the Boolean as text, "True" or "False". It tells whether the pointer
        ' lies inside the current cell, measured with the grid's Left offset added.
        frmmain.lbldummy.Text = tmp_MouseX > ((VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)) And _
        tmp_MouseX < ((VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft) + msfg1.CellWidth) And _
        Y > msfg1.CellTop And Y < (msfg1.CellTop + msfg1.CellHeight)
        ' incell tells whether a left click landed inside the current cell. In GST mode the cell
        ' bounds are used as they are; otherwise the grid's Left, converted to twips, is added to
        ' CellLeft.
        If Button = 1 Then
            incell = False
            If GST_Software = 1 Then
                If (tmp_MouseX > msfg1.CellLeft And tmp_MouseX < (msfg1.CellLeft + msfg1.CellWidth)) And _
                   (Y > msfg1.CellTop And Y < (msfg1.CellTop + msfg1.CellHeight)) Then
                    incell = True
                End If
            Else
                If (tmp_MouseX > ((VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft))) And _
                   (tmp_MouseX < ((VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft) + msfg1.CellWidth)) And _
                   (Y > msfg1.CellTop And Y < (msfg1.CellTop + msfg1.CellHeight)) Then
                    incell = True
                End If
            End If
            If incell = True Then
                ' In column 1 of a row whose column 17 is neither blank nor "-", a click counts
                ' only when the cell has a picture and the pointer lies right of a threshold. The
                ' threshold is CellLeft + CellWidth minus the picture width in twips, plus
                ' CellPictureWidth × TwipsPerPixelX² / 33.88. With width 16 and 15 twips per
                ' pixel, that is the right edge - 240 + 106.3, roughly the last 134 twips.
                If Trim(msfg1.get_TextMatrix(int1, 17)) <> "" And Trim(msfg1.get_TextMatrix(int1, 17)) <> "-" And msfg1.Col = 1 Then
                    If msfg1.CellPicture <> "" AndAlso _
                        ((msfg1.CellLeft + msfg1.CellWidth) - msfg1.CellPictureWidth * VB6.TwipsPerPixelX()) + _
                       (msfg1.CellPictureWidth * VB6.TwipsPerPixelX() * VB6.TwipsPerPixelX()) / 33.88 < tmp_MouseX Then
                        msfg1.Col = temp_i
                        msfg1.Row = int1
                        rowsel = msfg1.Row
                        colsel = msfg1.Col
                        msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture1, 0, 0, 0, 0)
                    End If
                ElseIf InStr(1, Trim(msfg1.get_TextMatrix(int1, 27)), "$%LW$%", vbTextCompare) > 0 And msfg1.Col = 1 Then
                    If msfg1.CellPicture <> "" AndAlso _
                        ((msfg1.CellLeft + msfg1.CellWidth) - msfg1.CellPictureWidth * VB6.TwipsPerPixelX()) + _
                       (msfg1.CellPictureWidth * VB6.TwipsPerPixelX() * VB6.TwipsPerPixelX()) / 33.88 < tmp_MouseX Then
                        msfg1.Col = temp_i
                        msfg1.Row = int1
                        rowsel = msfg1.Row
                        colsel = msfg1.Col
                        msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\LinkedSw_Click.ico", 0, 0, 0, 0)
                    End If
                Else
                    ' Columns with a P control in column 10 open a list on click. A click while
                    ' lstsalaryitems is open, or while Lstfbt is open on FRMFBT or FRMFORMS, only
                    ' closes that list and ends the routine, so a second click closes what the
                    ' first opened.
                    If InStr(1, UCase(msfg1.get_TextMatrix(int1, 10)), "P") > 0 Then
                        If ThisColHasControl(msfg1.get_TextMatrix(int1, 10), "P", msfg1.Col, "", False) = True Then
                            If frm.lstsalaryitems.visible = True Then
                                frm.lstsalaryitems.visible = False
                                If GST_Software = 1 Then
                                    Call frm.makeinvisible
                                End If
                                Exit Sub
                            ElseIf UCase(msfg1.FindForm.Name) = "FRMFBT" Or UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
                                If frm.Lstfbt.Visible = True Then
                                    frm.Lstfbt.Visible = False
                                    frm.Fralstfbt.Visible = False
                                    If GST_Software = 1 Then
                                        Call frm.makeinvisible
                                    End If
                                    Exit Sub
                                End If
                            End If
                            ' A pending change goes through the formulas before any list opens.
                            ' Inpvaldn_basedonFormula is skipped if the earlier pass already ran
                            ' it (rowcol1).
                            If changeflag = True Then
                                txtinput.Visible = False
                                If rowcol1 = False Then
                                    Call Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
                                End If
                                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                                Call GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
                            End If
                            msfg1.Col = temp_i
                            msfg1.Row = int1
                            rowsel = msfg1.Row
                            colsel = msfg1.Col
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\icons\cmb2.ico", 0, 0, 0, 0)
                            ' When first_inputcol_blank returns True, the click ends with the cell
                            ' selected and the cmb2 icon set, but no list opened.
                            flag1check = first_inputcol_blank(msfg1, rowsel, colsel, frm.pictooltip, frm.lbltooltip, False, "")
                            If flag1check = True Then Exit Sub
                            ' Rows marked "*" in column 9 take the text after the first L of
                            ' column 10. If that text holds ÿ, the part between the first two ÿ
                            ' becomes controlname4 and the part before the first becomes
                            ' controlname3; "abcÿxyzÿ" gives "abc" and "xyz". searchforcategory
                            ' starts from the next row, and its result t goes to select_from_grid.
                            If InStr(1, UCase(msfg1.get_TextMatrix(int1, 10)), "L") > 0 Then
                                If msfg1.get_TextMatrix(int1, 9) = "*" Then
                                    controlname3 = Mid(msfg1.get_TextMatrix(int1, 10), InStr(1, UCase(msfg1.get_TextMatrix(int1, 10)), "L") + 1)
                                    If InStr(1, controlname3, "ÿ") > 0 Then
                                        controlname4 = Mid(controlname3, InStr(1, controlname3, "ÿ") + 1, InStr(InStr(1, controlname3, "ÿ") + 1, controlname3, "ÿ") - InStr(1, controlname3, "ÿ") - 1)
                                        controlname3 = (Mid(controlname3, 1, InStr(1, controlname3, "ÿ") - 1))
                                    Else
                                        controlname4 = ""
                                    End If
                                    t = searchforcategory(msfg1, controlname3, int1 + 1, 0, "")
                                    select_from_grid(msfg1, t, frm.Lstfbt, controlname3, 0, controlname4, frm)
                                    Call displaylistbox_common(msfg1, frm.Lstfbt, txtinput, frm.pictooltip, 1, frm)
                                Else
                                    ' Other rows read column 10 from the first L (case-sensitive
                                    ' here) up to æ and split it at carets (Chr(94)) into listcol,
                                    ' rptcol1 and controlname3; "L3^2^abcæ" gives "3", 2 and
                                    ' "abc". Lstfbt is shown only when listcol equals colsel and
                                    ' select_from_grid returns True.
                                    controlname = Mid(msfg1.get_TextMatrix(rowsel, 10), InStr(1, msfg1.get_TextMatrix(rowsel, 10), "L") + 1)
                                    controlname = Mid(controlname, 1, InStr(1, controlname, "æ") - 1)
                                    listcol = Mid(controlname, 1, (InStr(1, controlname, Chr(94)) - 1))
                                    controlname = Mid(controlname, InStr(1, controlname, Chr(94)) + 1)
                                    rptcol1 = CShort(Mid(controlname, 1, (InStr(1, controlname, Chr(94)) - 1)))
                                    controlname3 = Mid(controlname, InStr(1, controlname, Chr(94)) + 1)
                                    If CDbl(listcol) = colsel Then
                                        Call selectfromlist(msfg1, "", frm.Lstfbt, rssublist, rowsel, colsel, False, False, False, False)
                                        controlname4 = ""
                                        If InStr(1, controlname3, "ÿ") > 0 Then
                                            controlname4 = Mid(controlname3, InStr(1, controlname3, "ÿ") + 1, InStr(InStr(1, controlname3, "ÿ") + 1, controlname3, "ÿ") - InStr(1, controlname3, "ÿ") - 1)
                                            controlname3 = (Mid(controlname3, 1, InStr(1, controlname3, "ÿ") - 1))
                                        End If
                                        listselected = select_from_grid(msfg1, rowsel, frm.Lstfbt, controlname3, rptcol1, controlname4, frm)
                                        If listselected = True Then
                                            Call displaylistbox_common(msfg1, frm.Lstfbt, txtinput, frm.pictooltip, 1, frm)
                                            frm.Lstfbt.bringtofront()
                                        End If
                                    End If
                                End If
                                ' A visible Lstfbt takes focus in place of the text box.
                                If frm.Lstfbt.Visible = True Then
                                    txtinput.Visible = False
                                    frm.Lstfbt.Focus()
                                End If
                            End If
                            ' lstsalaryitems opens only when Lstfbt did not. In GST mode the click
                            ' must also hit the cell's image according to clickOnImage, which gets
                            ' the raw pixel X and 150. The text box is placed first if
                            ' checkwhetherinputposition confirms the column. Otherwise GST mode
                            ' hides the text box when neither list is showing. Every path through
                            ' this branch ends the click.
                            incell = False
                            If GST_Software = 1 Then
                                If clickOnImage(msfg1, X, 150) = True Then
                                    incell = True
                                End If
                            Else
                                incell = True
                            End If
                            If incell = True Then
                                If frm.Lstfbt.Visible = False Then
                                    If checkwhetherinputposition(msfg1, int1, temp_i) = temp_i Then
                                        Call placetxtinput(msfg1, txtinput, int1, temp_i)
                                    End If
                                    Call selectfromlist(msfg1, "", frm.lstsalaryitems, rssublist, int1, temp_i, False, False, False, False)
                                    Call displaylistbox_common(msfg1, frm.lstsalaryitems, txtinput, frm.pictooltip, 1, Nothing)
                                    frm.lstsalaryitems.BringToFront()
                                    If frm.lstsalaryitems.visible = True Then
                                        frm.lstsalaryitems.BringToFront()
                                        frm.lstsalaryitems.Focus()
                                    End If
                                End If
                            Else
                                If GST_Software = 1 Then
                                    If (frm.lstsalaryitems.visible = False And frm.Lstfbt.Visible = False) Then
                                        txtinput.Visible = False
                                    End If
                                End If
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' A C control in column 10 for this column, with a picture, is switched by SwtchChkBox
            ' when its image is clicked, and the click then ends. In GST mode temp1p is read from
            ' column 20 under the key "^col|" ("^4|" for column 4) and passed to
            ' gstr9c_tick_import_msg; otherwise it stays 0.
            If InStr(1, UCase(msfg1.get_TextMatrix(int1, 10)), "C") > 0 Then
                If ThisColHasControl(msfg1.get_TextMatrix(int1, 10), "C", msfg1.Col, "", False) = True Then
                    If msfg1.CellPicture <> "" Then
                        If clickOnImage(msfg1, X, 150) Then
                            If GST_Software = 1 Then
                                temp1p = Val(GetOrSetArgValue(UCase(msfg1.get_TextMatrix(int1, 20)), "^" & msfg1.Col & "|", "^", "±C±", False, ""))
                            End If
                            SwtchChkBox(msfg1, int1, msfg1.Col, -1, True)
                            Call setflags_forfile_edit(False)
                            Call gstr9c_tick_import_msg(msfg1, int1, msfg1.Col, temp1p)
                            Call set_menusfor_quaterlypaymnt(Nothing)
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' The $%TLY$% marker in column 27 turns the column's image into a direct call to the
            ' frmforms toolbar button keyed "TB". ITR_To_TB is set first: 1 when frmmain.msfg1
            ' cell (5,31) is empty, 2 otherwise.
            If InStr(1, UCase(msfg1.get_TextMatrix(int1, 27)), "$%TLY$%") > 0 Then
                If ThisColHasControl(msfg1.get_TextMatrix(int1, 27), "$%TLY$%", msfg1.Col, "", False) = True Then
                    If msfg1.CellPicture <> "" Then
                        If clickOnImage(msfg1, X, 150) Then
                            If frmmain.msfg1.get_TextMatrix(5, 31) = "" Then
                                ITR_To_TB = 1
                            Else
                                ITR_To_TB = 2

                            End If
                            Call frmforms.Toolbar2_ButtonClick(frmforms.Toolbar2.Items(toolbar_index(frmforms.Toolbar2, "TB")), New System.EventArgs)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        ' structform_flag3 records whether either list was still open before makeinvisible ran. It
        ' later stops the simulated key press when the text box is placed.
        If (frm.Lstfbt.Visible = True Or frm.lstsalaryitems.visible = True) Then structform_flag3 = True
        If UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
            frmforms.makeinvisible()
        Else
            Call frm.makeinvisible
        End If
        Call expandshrinkedcolumns(msfg1, int1, temp_i)
        ' A right click shows the popup menu for the cell remembered at entry, with trow as the
        ' top row at entry, and always ends here. Shift -1 is reset to 0, visible to the caller
        ' through ByRef, when buttoncheck comes back True or, in GST mode on frmfbt, while its
        ' search frame shows.
        If Button = 2 Then
            Call ShowPopUpMnu_GridRytClk(frm, msfg1, txtinput, gobackrow, gobackcol, trow, IIf(Shift = -1, True, False), buttoncheck, False, check1)
            If buttoncheck = True Then
                If Shift = -1 Then Shift = 0
            Else
                If GST_Software = 1 Then
                    If frm Is frmfbt Then
                        If frmfbt.FraSearch.Visible Then
                            If Shift = -1 Then Shift = 0
                        End If
                    End If
                End If
            End If
            Exit Sub
        ElseIf Button = 1 Then
            ' A left click in column 0 of a row whose column 0 is blank and whose column 9 is "0"
            ' selects that row from column 0 through column 5. Gridfocus is True only while the
            ' selection is set.
            If msfg1.Col = 0 Then
                If Trim(msfg1.get_TextMatrix(msfg1.Row, msfg1.Col)) = "" And msfg1.get_TextMatrix(msfg1.Row, 9) = "0" Then
                    Gridfocus = True
                    msfg1.ColSel = 5
                    msfg1.RowSel = msfg1.Row
                    Gridfocus = False
                End If
            End If
        End If
        ' For left clicks on other columns, column 11 of the row is searched below for the clicked
        ' column number. When it is "-" or blank, the popup menu opens if
        ' IsRightclickmenuApplicable allows; otherwise the click ends. In GST mode with
        ' special_sw_name "GSTCOMPOSITION", any other column 11 also shows the menu when
        ' applicable; if not, it goes on to text box placement.
        If Button = 1 And temp_i <> 0 Then
            SwitchToClmCell = False
            If GST_Software = 1 Then
                If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                    If Trim(msfg1.get_TextMatrix(int1, 11)) <> "-" And Not (Trim(msfg1.get_TextMatrix(int1, 11)) = "") Then
                        SwitchToClmCell = True
                    End If
                End If
            End If
            If (Trim(msfg1.get_TextMatrix(int1, 11)) = "-" Or Trim(msfg1.get_TextMatrix(int1, 11)) = "" Or SwitchToClmCell = True) Then
                If IsRightclickmenuApplicable(frm, int1) Then
                    Call ShowPopUpMnu_GridRytClk(frm, msfg1, txtinput, int1, temp_i, msfg1.TopRow, IIf(Shift = -1, True, False), buttoncheck, False, check1)
                    If buttoncheck = True Then
                        If Shift = -1 Then Shift = 0
                    End If
                    Exit Sub
                Else
                    If SwitchToClmCell = False Then Exit Sub
                End If
            End If
            ' The column test is a substring search of column 11, so column 1 also matches text
            ' such as "12". When checkwhetherinputposition returns the same column, the text box
            ' is placed over the cell. Outside GST mode, and only if no list was open, key code
            ' 115 (F4) is then sent to textbox_KeyDown_event. Without a match the text box is
            ' hidden.
            If InStr(1, msfg1.get_TextMatrix(int1, 11), CStr(temp_i)) > 0 Then
                t = checkwhetherinputposition(msfg1, int1, temp_i)
                If t = temp_i Then
                    dontgolostfocus = True
                    placetxtinput(msfg1, txtinput, int1, temp_i)
                    If GST_Software <> 1 Then
                        If structform_flag3 = False Then
                            textbox_KeyDown_event(115, 0, frm, msfg1, txtinput)
                        End If
                    End If
                End If
            Else
                txtinput.Visible = False
            End If
        End If
        Exit Sub
' The handler restores Gridfocus to the value saved at entry and passes the error description,
' with the routine name appended, to msglog. The click is then dropped.
L5:
        Gridfocus = GridFocusMode '18-Jan-2017
        Dim email_Errstring As String
        email_Errstring = Err.Description & Space(10) & "grid_mousedown_event"
        Call msglog(email_Errstring, False, True)
    End Sub

End Module
