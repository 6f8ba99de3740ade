' Event handlers for the grid form msfg1 cover the exit and conversion commands, the Lstfbt
' check-list popup, and the New and Save buttons. The popup writes a flag into column 7 of grid
' rows and finds each row through the CHKListbox map from list index to grid row. Clearing rows
' can also wipe the data entered in them, after the user confirms. cmdNew rebuilds the grid from
' the subwindow table, and cmdsave either exports or saves to the database and then builds
' BillPKStr. Each handler logs errors through msglog with its own name appended.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Collections.Generic
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Passes 1 to backtomainwindow; any error is only logged.
	''' </summary>
	Public Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
		On Error GoTo ErrHandler
		backtomainwindow(1)
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmdExit_Click", False, True)
	End Sub
	
	''' <summary>
	''' Converts the selected cell using "I", the input mode; the output menu below passes "O"
	''' instead.
	''' </summary>
	Public Sub mnu_convert_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_input.Click
		On Error GoTo ErrHandler
		convert_IO_Click_event(msfg1, rowsel, colsel, "I", False, "")
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnu_convert_input_Click", False, True)
	End Sub
	
	Public Sub mnu_convert_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_output.Click
		On Error GoTo ErrHandler
		convert_IO_Click_event(msfg1, rowsel, colsel, "O", False, "")
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnu_convert_output_Click", False, True)
	End Sub
	
	
	''' <summary>
	''' ItemCheck fires before the item's state changes, so NewValue is the pending state and
	''' CheckedIndices does not reflect it yet.
	''' </summary>
	Private Sub Lstfbt_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lstfbt.ItemCheck
        Dim j, temp, li, curindex_i, a As Integer
		Dim hide_clrl As Boolean
		Dim clrl As Boolean
		Dim insmsg As String
		On Error GoTo ErrHandler
		insmsg = ""
		dataentered = True
		temp = msfg1.Row
		setflags_forfile_edit(False)
		clrl = False
		' Items 0 and 1 act on the whole range from index 2 to the last item. Checking 0 sets
		' every row, checking 1 clears every row, and unchecking either does nothing. Any other
		' item acts only on itself, and unchecking it clears its row.
		If eventArgs.index = 0 Then 
			If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then 
				li = 2
				j = Lstfbt.Items.Count - 1
			Else
				Exit Sub
			End If
		Else
			If eventArgs.index = 1 Then 
				If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then 
					li = 2
					j = Lstfbt.Items.Count - 1
					clrl = True
				Else
					Exit Sub
				End If
			Else
				li = eventArgs.index
				j = eventArgs.index
				If eventArgs.NewValue = System.Windows.Forms.CheckState.Unchecked Then clrl = True
			End If
		End If
        Dim temp_index As Integer
        temp_index = -1
		
		' Setting only writes the flag, so there is no prompt and nothing is erased.
		If Not(clrl) Then 
			For curindex_i = li To j
                temp_index = -1
                ' When the index has no entry in CHKListbox, temp_index stays at -1.
                If CHKListbox.ContainsKey(curindex_i) Then
                    temp_index = CHKListbox(curindex_i)
                End If

                ' Set rows get "1" padded with five leading spaces, while cleared rows get a plain
                ' "0".
                msfg1.set_TextMatrix(temp_index, 7, Space(5) & CStr(1))
			Next curindex_i
			ClearUndoGrid(Me, False, Nothing)
			txtinput.Visible = False
		Else
			insmsg = ""
			For curindex_i = li To j
                temp_index = -1
                If CHKListbox.ContainsKey(curindex_i) Then
                    temp_index = CHKListbox(curindex_i)
                End If

                ' The first pass only looks for data to lose. It stops at the first row that has
                ' "+" in column 17, or has a non-blank, non-"-" column 11 and isRowhasinput
                ' returns true.
                If InStr(1, msfg1.get_TextMatrix(temp_index, 17), "+") > 0 Then 
					insmsg = "Data entered in the head will be lost! Do you want to continue?"
					Exit For
				Else
                    If Trim(msfg1.get_TextMatrix(temp_index, 11)) <> "" And Trim(msfg1.get_TextMatrix(temp_index, 11)) <> "-" Then
                        If (isRowhasinput(msfg1, temp_index)) Then
                            insmsg = "Data entered in the head will be lost! Do you want to continue?"
                            Exit For
                        End If
                    End If
                End If
			Next curindex_i
			If insmsg <> "" Then 
				' The default button is No. Answering No closes the popup and puts the cursor back
				' on the original row without changing any cell.
				If MsgBoxvb6(insmsg, MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Erase Data") = MsgBoxResult.No Then 
					Lstfbt.Visible = False
					Fralstfbt.Visible = False
					msfg1.Row = temp
					msfg1.Col = 1
					msfg1.Focus()
					Exit Sub
				End If
			End If
			ClearUndoGrid(Me, False, Nothing)
			' Redraw is saved and switched off while the rows change, then restored. It is set
			' False again after deletechildsubwindow, which runs between the saved value and the
			' restore.
			hide_clrl = msfg1.Redraw
			msfg1.Redraw = False
			For curindex_i = li To j
                temp_index = -1
                If CHKListbox.ContainsKey(curindex_i) Then
                    temp_index = CHKListbox(curindex_i)
                End If

                msfg1.set_TextMatrix(temp_index, 7, CStr(0))
				' no_rwcl_chg is raised to 1 around each row's changes and lowered to 0
				' afterwards.
				no_rwcl_chg = 1
				' Data is removed only when the prompt was shown and answered Yes. In that case
				' every row in the range is checked, not just the row that triggered the prompt.
				If insmsg <> "" Then 
                    If InStr(1, msfg1.get_TextMatrix(temp_index, 17), "+") > 0 Then
                        Call deletechildsubwindow(temp_index, msfg1)
                        msfg1.Redraw = False
                    Else
                        If Trim(msfg1.get_TextMatrix(temp_index, 11)) <> "" And Trim(msfg1.get_TextMatrix(temp_index, 11)) <> "-" Then
                            Call inputcells_color_set_or_remove(msfg1, temp_index, "REMOVE", True, False)
                        End If
                    End If
				End If
				no_rwcl_chg = 0
			Next curindex_i
			msfg1.Redraw = hide_clrl
			' The count is adjusted by the pending change. For example, if the item being
			' unchecked is the only checked one, a = 1 - 1 = 0, so the input box is hidden.
			a = Lstfbt.CheckedIndices.Count
            If eventArgs.NewValue = CheckState.Checked Then
                a = a + 1
            Else
                a = a - 1
            End If
            If (eventArgs.index = 1 Or a = 0) Then
				txtinput.Visible = False
			End If
		End If
		' The popup closes after items 0 or 1, or after a confirmed wipe. A single-item pick
		' leaves it open for more picks.
		If eventArgs.index < 2 Or insmsg <> "" Then 
			Lstfbt.Visible = False
			Fralstfbt.Visible = False
			msfg1.Row = temp
			msfg1.Col = 1
			msfg1.Focus()
		End If
		Exit Sub
ErrHandler: 
		' Makes the grid visible again in case the error happened while it was hidden.
		msfg1.Visible = True
		msglog(Err.Description & Space(10) & "Lstfbt_ItemCheck", False, True)
	End Sub
    Private Sub Lstfbt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Lstfbt.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler

        ' Escape or Enter closes the list, its frame and the input box, then returns focus to the
        ' grid.
        If KeyAscii = System.Windows.Forms.Keys.Escape Or KeyAscii = System.Windows.Forms.Keys.Return Then
            Lstfbt.Visible = False
            Fralstfbt.Visible = False
            txtinput.Visible = False
            msfg1.Focus()
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "Lstfbt_KeyPress", False, True)
EventExitSub:
        ' Writes the key back to the event; a code of 0 marks the event as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lstfbt.Tag holds the grid row the popup was opened for. Formulas are rerun for that row with
    ''' redraw off, and the cursor returns to column 1 of that row.
    ''' </summary>
    Private Sub Lstfbt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lstfbt.Leave
        Dim hide_clrl As Boolean
        On Error GoTo ErrHandler
        makeinvisible()
        hide_clrl = msfg1.Redraw
        msfg1.Redraw = False
        processformula(msfg1, CShort(Lstfbt.Tag), False, False, False, False, False, False, "", 0)
        msfg1.Redraw = hide_clrl

        msfg1.Row = Lstfbt.Tag
        msfg1.Col = 1
        ' Focus is set only while the form is shown, because Leave can also fire while the form is
        ' closing.
        If Me.Visible Then msfg1.Focus()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Lstfbt_LostFocus", False, True)
    End Sub
    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim RetryCount, do_rs_open As Byte
        Dim insmsg As String
        Dim rsh As Recordset
        Dim res, li As Integer
        On Error GoTo ErrHandler
        ' Stops if subtomainisok fails; otherwise any pending input is hidden, blank rows are
        ' removed and formulas are recalculated before the save prompt.
        If subtomainisok(msfg1, txtinput, Me, True) = False Then Exit Sub
        makeinvisible()
        removeblankrow(msfg1, False, False, 0, False)
        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
        If dataentered = True Then
            res = MsgBoxvb6("Do you want to save the changes?", MsgBoxStyle.Information + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, "Saving the changes")
            ' Yes saves, Cancel aborts the New command, and any other answer discards the changes.
            If res = MsgBoxResult.Yes Then
                SaveBillDetailsToDB()
            Else
                If res = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
            dataentered = False
            cmdsave.Enabled = False
        End If
        BillFlag = 0
        no_rwcl_chg = 1

        rsh = New Recordset
        rsh.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        msfg1.Visible = False
        ' Setting Rows to 0 and then 1 empties the grid before it is rebuilt from the subwindow
        ' rows.
        msfg1.Rows = 0
        msfg1.Rows = 1
        rowsel = 0
        colsel = 0
        ' set_var_forcon_reopen brackets the Open, so the error handler can tell whether the
        ' failure happened during the open. Quotes in the tag and in the encrypted status are
        ' doubled before they go into the SQL.
        set_var_forcon_reopen(True, do_rs_open, RetryCount, 0, 0)
        rsh.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(CStr(cmdNew.Tag), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(filemodule.CurStatus_Char, 0), "'", "''") & "')>0", con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, 1)
        set_var_forcon_reopen(False, do_rs_open, RetryCount, 0, 0)
        subformdetails(msfg1, rsh, 0, False, False, False, False)
        If rsh.State = 1 Then rsh.Close()
        ' Writes "NEWBILL" into column 2 of the row with index "1.05.00.00.00.00".
        li = searchforindex(msfg1, "1.05.00.00.00.00", 0, 0, False, 0, "")
        msfg1.set_TextMatrix(li, 2, "NEWBILL")
        processformulasub(msfg1, 0, False)
        msfg1.Visible = True
        nextinputbox(msfg1, txtinput, rowsel, colsel, False, False, False)
        ' nextinputbox may move the selection, so rowsel and colsel are reset to 0 and the grid
        ' scrolls back to the top.
        rowsel = 0
        colsel = 0
        msfg1.TopRow = 0
        no_rwcl_chg = 0
        rsh = Nothing
        Exit Sub
ErrHandler:
        insmsg = Err.Description
        ' If the failure was in the recordset open and fewer than three retries have been made,
        ' the connection is reopened and Resume reruns the failed statement.
        If do_rs_open = 1 And RetryCount < 3 Then
            SpecialErrorMsgLog(insmsg, "frmsal1_cmdNew_Click", "RSopen=" & CStr(do_rs_open) & ",RetryCount=" & CStr(RetryCount), msfg1, True, False, False, False, -1)
            If close_and_open_con_again("frmsal1_cmdNew_Click", insmsg, do_rs_open, RetryCount, Nothing, False, False, True, "") = True Then
                Resume
            End If
        End If
        no_rwcl_chg = 0
        msfg1.Visible = True
        msglog(insmsg & Space(10) & "cmdNew_Click", False, True)
        close_recordsetcommon(rsh, 0, 0, True)
    End Sub
    Public Sub cmdsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdsave.Click
        Dim rhtemp As Recordset
        Dim temp, anslnm, ansrow As Integer
        Dim colMatched As Integer
        On Error GoTo ErrHandler
        rhtemp = New Recordset
        ' Save stays enabled only in the IsTallyImport modes 1 to 3.
        If IsTallyImport <> 1 And IsTallyImport <> 2 And IsTallyImport <> 3 Then
            cmdSave.Enabled = False
        End If
        If txtinput.Visible Then
            ' Commits any value still in the input box before saving.
            txtinput_Leave(txtinput, New System.EventArgs(), False, False)
        End If
        makeinvisible()
        If dataentered = True Then
            If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then

                ' totalsubwindowcolumns is saved and restored around the export on both outcomes.
                ' A failed export returns with dataentered still True.
                temp = totalsubwindowcolumns
                If export_tally_inwmformat(msfg1, False, pbtally) = False Then
                    totalsubwindowcolumns = temp
                    Exit Sub
                End If
                totalsubwindowcolumns = temp
                If Not backtomainwindow(0) Then Exit Sub
            Else
                SaveBillDetailsToDB()
                ' BillFlag is set to 3 just before the test, so the block that follows always runs
                ' on this path.
                BillFlag = 3
                If BillFlag = 3 Then

                    ' Scans Bill_formula for the BILLNO and BILLDATE rows, ignoring case,
                    ' surrounding spaces and nulls. Each match maps its Index value to a grid row,
                    ' and temp counts the matches; it starts at 0 on this path, so the scan stops
                    ' after two.
                    rhtemp.Open("select * from Bill_formula", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    If rhtemp.EOF = False Or rhtemp.BOF = False Then
                        rhtemp.MoveFirst()
                        Do While (rhtemp.EOF = False)
                            If (IsDBNull(rhtemp.Fields("colName").Value) OrElse UCase(Trim(rhtemp.Fields("colName").Value)) <> "BILLNO") Then
                                colMatched = 0
                            Else
                                colMatched = 1
                            End If
                            If colMatched Then
                                ansrow = searchforindex(msfg1, Trim(rhtemp.Fields("Index").Value), 0, 0, False, 0, "")
                                temp = temp + 1
                            Else
                                If (IsDBNull(rhtemp.Fields("colName").Value) OrElse UCase(Trim(rhtemp.Fields("colName").Value)) <> "BILLDATE") Then
                                    colMatched = 0
                                Else
                                    colMatched = 1
                                End If
                                If colMatched Then
                                    anslnm = searchforindex(msfg1, Trim(rhtemp.Fields("Index").Value), 0, 0, False, 0, "")
                                    temp = temp + 1
                                End If
                            End If

                            If temp = 2 Then Exit Do
                            rhtemp.MoveNext()
                        Loop
                    End If
                    rhtemp.Close()
                    rhtemp = Nothing
                    ' Uses column 3 of the bill-number row and column 4 of the bill-date row. For
                    ' example, bill number 12 and date text D give "#BillNo$12|#BillDate$D|".
                    BillPKStr = "#BillNo$" & msfg1.get_TextMatrix(ansrow, 3) & "|" & "#BillDate$" & msfg1.get_TextMatrix(anslnm, 4) & "|"
                End If
                dataentered = False
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdSave_Click", False, True)
        ' Closes the Bill_formula recordset if an error left it open.
        close_recordsetcommon(rhtemp, 0, 0, True)
    End Sub
End Class
