' Validates and formats the cell edited through the txtinput box on grid msfg1 when the box loses
' focus, and handles mouse presses on that box. The row's columns 11 and 15 yield a type code from
' checkfordatavalidity, and that code picks the check. The leave handler runs in a fixed order:
' guards, numeric checks and reformatting with formula recalculation, date windows built from
' header cell (0,3), locked-list handling, special checks, undo recording, row upkeep, then hiding
' the editor. Both handlers share form state such as rowsel, colsel, changeflag and
' dontgolostfocus, and log runtime errors with the handler's name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports AxwingridCAERPV1
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every early Exit Sub skips the undo entry, the column 1 row upkeep and makeinvisible; only
    ''' the full path reaches them.
    ''' </summary>
    Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
        Dim temp As String
        Dim chkcell As String
        Dim chkresult As String
        Dim convdate As String
        Dim temppos As String
        Dim chkproc As Boolean
        Dim tempyear As String
        On Error GoTo Err_Handler

        ' With GetTabState False, a visible salary-item list or a set dontgolostfocus flag ends
        ' the leave without validation, and the flag is consumed; with True the flag is only
        ' cleared.
        If GetTabState() = False Then
            If lstsalaryitems.Visible = True Or dontgolostfocus = True Then
                dontgolostfocus = False
                Exit Sub
            End If
        Else
            dontgolostfocus = False
        End If

        ' Rows 0 to 19 are never validated here.
        If rowsel < 20 Then Exit Sub

        Call checkforValidation()
        ' The first letter of the code picks the branch below (M, N, K or B, D, L) and the second
        ' letter narrows it, as with KS or DS.
        chkcell = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)

        If colsel <> 1 Then
            If Mid(Trim(chkcell), 1, 1) = "M" OrElse Mid(Trim(chkcell), 1, 1) = "N" OrElse Mid(Trim(chkcell), 1, 1) = "K" OrElse Mid(Trim(chkcell), 1, 1) = "B" Then
                If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                    ' A non-empty result is the error text to show.
                    chkresult = common_MNJK_validation(msfg1, chkcell, msfg1.get_TextMatrix(rowsel, colsel), txtinput)
                    ' On rejection the cell and editor are emptied and, if the row had changed,
                    ' its formulas are recomputed so dependent cells drop values built on the
                    ' rejected entry.
                    If chkresult <> "" Then
                        Call MsgBoxvb6(chkresult, MsgBoxStyle.Information, ProductTitle)
                        txtinput.Text = ""
                        msfg1.set_TextMatrix(rowsel, colsel, "")
                        Call ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)
                        If changeflag = True Then
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
                            ' The tag names the caller only while processformula runs and is
                            ' cleared straight after.
                            Processformula_calledproc = "frmmaintxtinput_LostFocus1"
                            Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                            Processformula_calledproc = ""
                        End If
                        Exit Sub
                    End If
                End If
                ' A plain K code keeps the text as typed; other codes here, including KS and KA,
                ' are evaluated and formatted in the txtdummy box and written back.
                If Mid(Trim(chkcell), 1, 1) <> "K" Or Mid(Trim(chkcell), 1, 2) = "KS" Or Mid(Trim(chkcell), 1, 2) = "KA" Then

                    txtdummy.Text = msfg1.get_TextMatrix(rowsel, colsel)
                    Call evalrs(txtdummy)
                    txtdummy.Text = currformat((txtdummy.Text), True, chkcell, False, False)

                    msfg1.set_TextMatrix(rowsel, colsel, txtdummy.Text)


                    txtinput.Visible = False
                End If
            End If
            ' Runs for any column but 1 once the row has changed, whatever the cell's code.
            If changeflag = True Then
                Call Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
                Processformula_calledproc = "frmmaintxtinput_LostFocus2"
                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
            End If
        End If
        temp = ""

        If Mid(Trim(chkcell), 1, 1) = "D" Then 'date type cell
            ' convdate is the normalised form of the cell text; an empty cell skips all date
            ' checks.
            convdate = datevalidity(msfg1.get_TextMatrix(rowsel, colsel), 0, 0)
            If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                If CommonObj.is_date_fromDLL(convdate) = False Then
                    ' An unparsable date only clears the editor text; the cell keeps its contents.
                    txtinput.Text = ""
                Else
                    ' temppos is the text before the first dash of header cell (0,3); for a header
                    ' of 2023-24 it is 2023, and each window below is built from it.
                    temppos = Mid(msfg1.get_TextMatrix(0, 3), 1, InStr(1, msfg1.get_TextMatrix(0, 3), "-") - 1)
                    ' A date outside its window clears the cell, reruns the input checks for the
                    ' row and leaves. With temppos 2023: DS needs 1-Apr-2023 or later, DU
                    ' 1-Apr-2022 to 2-Apr-2023, DV 1-Apr-2022 to 30-Apr-2023, DX 1-Apr-2023 to
                    ' 31-May-2023.
                    If Mid(Trim(chkcell), 1, 2) = "DS" Then
                        If CDate(convdate) < DateSerial(temppos, 4, 1) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DU" Then
                        If CDate(convdate) < DateSerial(temppos - 1, 4, 1) Or CDate(convdate) > DateSerial(temppos, 4, 2) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DV" Then
                        If CDate(convdate) < DateSerial(temppos - 1, 4, 1) Or CDate(convdate) > DateSerial(temppos, 4, 30) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DX" Then 'for trantion date in info proj only
                        If CDate(convdate) < DateSerial(temppos, 4, 1) Or CDate(convdate) > DateSerial(temppos, 5, 31) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DY" Then    'for incr date in info proj only
                        ' DY needs 1-Jun of temppos or later; an accepted date is reformatted as
                        ' dd-mm-yy before it is written back.
                        If CDate(convdate) < DateSerial(temppos, 6, 1) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        Else
                            convdate = VB6.Format(convdate, "dd-mm-yy")
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DC" Then  'for createfy date in WAMTV validate in TDS validation
                        ' DC spans one year, 1-Apr-2022 to 31-Mar-2023 for temppos 2023.
                        If CDate(convdate) < DateSerial(temppos - 1, 4, 1) Or CDate(convdate) > DateSerial(temppos, 3, 31) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DQ" Then
                        ' DQ and DB set only a lower year bound here, after 1900 and after 1000;
                        ' the upper bound is left to CheckDateWithinMaxlimit.
                        If Year(CDate(convdate)) <= 1900 Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        Else
                            If Not CheckDateWithinMaxlimit(msfg1, chkcell, convdate, "", True) Then
                                msfg1.set_TextMatrix(rowsel, colsel, "")
                                Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                                Exit Sub
                            End If
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DB" Then
                        If Year(CDate(convdate)) <= 1000 Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        Else
                            If Not CheckDateWithinMaxlimit(msfg1, chkcell, convdate, "", True) Then
                                msfg1.set_TextMatrix(rowsel, colsel, "")
                                Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                                Exit Sub
                            End If
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DZ" Then
                        ' DZ spans two years, 1-Apr-2022 to 31-Mar-2024 for temppos 2023.
                        If CDate(convdate) < DateSerial(temppos - 1, 4, 1) Or CDate(convdate) > DateSerial(temppos + 1, 3, 31) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(chkcell), 1, 2) = "DW" Or Mid(Trim(chkcell), 1, 2) = "DE" Then
                        ' DW and DE read the year from txtname(2) instead of the header; for
                        ' 2023-24 the earliest accepted date is 1-Apr-2022.
                        tempyear = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-") - 1)) - 1
                        If CDate(convdate) < CDate("1-Apr-" & tempyear) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            Call Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    End If
                    chkproc = True

                    ' The normalised date is written only to an editable cell: IsIOCell fills
                    ' temp, and an O or empty mark blocks it; otherwise a match in the column list
                    ' in column 12 blocks it, as list 3,5 with colsel 5 matches on ,5,.
                    If IsIOCell(msfg1, rowsel, colsel, temp, "", "", "", "", "") = True Then
                        If temp = "O" Or temp = "" Then
                            chkproc = False
                        End If
                    Else
                        If InStr(1, "," & Trim(msfg1.get_TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then
                            'if this calculated row have locking on proj then check for config of column
                            chkproc = False
                        End If
                    End If

                    If chkproc Then
                        txtinput.Text = convdate
                        ' Marks the row changed so formula steps recompute it.
                        changeflag = True
                    End If
                End If
            End If
        ElseIf Mid(Trim(chkcell), 1, 1) = "L" And ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) Then
            If lstsalaryitems.Visible = True Then
                If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                    ' The record set is chosen by the first character of column 8.
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), txtinput, lstsalaryitems) = True Then
                        lstsalaryitems.Visible = True
                        lstsalaryitems.BringToFront()
                        ' Records the path in proc_stack, then simulates Enter on the list to
                        ' accept the matched item.
                        proc_stack = proc_stack & ">" & "by"
                        Call lstsalaryitems_KeyPress_event(13, False, True)
                    Else
                        ' A True result ends the leave with the list still in use.
                        If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False, "", False) Then Exit Sub
                    End If
                Else
                    If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssalaryitems(Mid(msfg1.get_TextMatrix(rowsel, 8), 1, 1)), False, "", False) Then Exit Sub
                End If
            End If
        End If
        ' Runs for every cell type; a non-empty result is a message, and the cell is cleared.
        chkresult = special_lostfocus_validations(msfg1, msfg1.get_TextMatrix(rowsel, colsel), chkcell, False, True, "", 0, False)
        If chkresult <> "" Then
            Call MsgBoxvb6(chkresult, MsgBoxStyle.Information, "Welrezo")
            msfg1.set_TextMatrix(rowsel, colsel, "")
            Exit Sub
        End If

        ' No undo entry is made while an undo is being replayed, so replaying does not record
        ' itself again.
        If UndoEventInProgress = False Then
            Call AddToUndoGrid(msfg1.FindForm, msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
        End If

        ' Editing column 1 of a row whose column 11 is not 1 can add a row and remove blank ones.
        If colsel = 1 And Trim(msfg1.get_TextMatrix(rowsel, 11)) <> "1" Then
            Call checkforaddrow(msfg1, 0)
            Call removeblankrow(msfg1, False, False, 0, False)
        End If
        Call makeinvisible()
        Exit Sub
Err_Handler:
        ' The error is logged, not raised, so the focus change goes on.
        Call msglog(Err.Description & Space(10) & "txtinput_LostFocus", False, True)
    End Sub
	Private Sub txtinput_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtinput.MouseDown
		' MouseButtons values divide down to VB6 codes: Left gives 1, Right gives 2.
		Dim Button As Integer = eventArgs.Button \ &H100000
		' Modifier keys divide down the same way: Shift 1, Control 2, Alt 4.
		Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim xTwips As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim yTwips As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo Err_Handler
		
		' The tooltip picture and label are hidden on any press before the menu check.
		pictooltip.Visible = False
		lbltooltip.Visible = False
		Call lstsalaryitems_position(0, lbltooltip)
		' Only the right button opens the text box context menu for the current cell.
		If Button = 2 Then
			Call ShowPopUpMnu_TxtBoxRytClk(Me, msfg1, txtinput, rowsel, colsel, False, False, False)
		End If
		Exit Sub
Err_Handler: 
		Call msglog(Err.Description & Space(10) & "txtinput_MouseDown", False, True)
	End Sub
End Class
