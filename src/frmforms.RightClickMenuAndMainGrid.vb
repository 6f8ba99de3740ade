' Handles the right-click row menu and the keyboard and mouse events of an indexed array of grids
' (MSFGform1) and one child-window grid (msfg_fbt). Every handler traps its own errors and logs
' them through msglog with its name, so no error reaches the caller. Menu actions pick the target
' from inchildwindow, either the array grid at the shared gridid or msfg_fbt, and pass "SUB" to
' shared row helpers. Key events go first to the form-level key handlers, which may zero the key
' to consume it. A key down on a grid other than gridid first runs set_initial_values_in_grid,
' which makes that grid current and reloads rssublist before the grid-level handler runs.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    Public Sub mnuOpenpath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenpath.Click
        On Error GoTo err_handler
        ' This item only records its own name in mnuOther.Tag; whatever later reads that tag
        ' decides what happens.
        mnuOther.Tag = mnuOpenpath.Name
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnuOpenpath", False, True)
    End Sub
    Public Sub mnurccopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccopy.Click
        On Error GoTo err_handler
        ' The array grid is addressed through the shared gridid, so a copy acts on whichever grid
        ' set_initial_values_in_grid last made current.
        If Not inchildwindow Then
            rightclick_copy_row(MSFGform1(gridid), "SUB", 0, False)
        Else
            rightclick_copy_row(msfg_fbt, "SUB", 0, False)
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnurccopy_Click", False, True)
    End Sub
    Public Sub mnurccut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccut.Click
        On Error GoTo err_handler
        If Not inchildwindow Then
            rightclick_cut_row(MSFGform1(gridid), "SUB")
        Else
            rightclick_cut_row(msfg_fbt, "SUB")
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnurccut_Click", False, True)
    End Sub
    Public Sub mnurcdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcdelete.Click
        On Error GoTo err_handler
        If Not inchildwindow Then
            rightclick_delete_row(MSFGform1(gridid), "SUB")
        Else
            rightclick_delete_row(msfg_fbt, "SUB")
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnurcdelete_Click", False, True)
    End Sub
    Public Sub mnurcinsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcinsert.Click
        On Error GoTo err_handler
        If Not inchildwindow Then
            rightclick_insert_row(MSFGform1(gridid), "SUB", 0, 0, False, False)
        Else
            rightclick_insert_row(msfg_fbt, "SUB", 0, 0, False, False)
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnurcinsert_Click", False, True)
    End Sub
    Public Sub mnurcpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcpaste.Click
        On Error GoTo err_handler
        If Not inchildwindow Then
            rightclick_paste_row(MSFGform1(gridid), "SUB", 0, False)
        Else
            rightclick_paste_row(msfg_fbt, "SUB", 0, False)
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "mnurcpaste_Click", False, True)
    End Sub

	''' <summary>
	''' Sums the heights of every grid in the array after converting them from pixels to twips, then
	''' divides by the height of three rows. For example, two 300-pixel grids at 15 twips per pixel
	''' give 9000, and with rowheight 300 the result is 9000 / 900 = 10. If the conversion to
	''' Integer fails, the error is logged and the function returns 0.
	''' </summary>
	Function scroll_max_val() As Integer
		Dim assn_cnt As Integer
        Dim k As Integer
        On Error GoTo err_handler
        For k = 0 To Me.MSFGform1.Count() - 1
            assn_cnt = assn_cnt + VB6.PixelsToTwipsY(Me.MSFGform1.Item(k).Height)
        Next k
        scroll_max_val = CInt(assn_cnt / (rowheight * 3))
        Exit Function
err_handler:
        msglog(Err.Description & Space(10) & "scroll_max_val", False, True)
	End Function
    Private Sub msfg_fbt_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.DblClick
        On Error GoTo err_handler
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "msfg_fbt_DblClick", False, True)
    End Sub
    Private Sub msfg_fbt_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfg_fbt.KeyUpEvent
        On Error GoTo err_handler
        ' Key up is passed only to the form-level handler, and the grid gets no key-up handling of
        ' its own.
        FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "msfg_fbt_KeyUp", False, True)
    End Sub
    Private Sub MSFGform1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.DblClick
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        ' A double click only runs the form's unlock check, and the method ends whatever that
        ' check returns.
        If UnlockWithMsg(Me, 1, False, False) = False Then
            Exit Sub
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_DblClick", False, True)
    End Sub
    Private Sub MSFGform1_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.EnterCell
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        ' Cell entry is ignored while load_val is 0 or no_rwcl_chg is 1.
        If load_val = 0 Or no_rwcl_chg = 1 Then
            Exit Sub
        End If
        ' Row 0 and the last row never reach the cell logic. MouseDown keeps the same rule.
        If MSFGform1(Index).Row = 0 Or MSFGform1(Index).Row = MSFGform1(Index).Rows - 1 Then
            Exit Sub
        End If
        grid_entercell_event(MSFGform1(Index))
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_EnterCell", False, True)
    End Sub
    ''' <summary>
    ''' Makes the grid at Index current. It resets the shared selection and paste state, reopens
    ''' rssublist with the list items whose main field name matches cell (1,16), reads the
    ''' sub-window column count from cell (1,31) and clears the undo grid. rec_flag is 1 only while
    ''' the recordset is being closed or opened, which lets the error handler tell those failures
    ''' apart.
    ''' </summary>
    Sub set_initial_values_in_grid(ByRef Index As Integer)
        Dim grdcolvalue As String
        Dim rec_flag As String
        Dim Table_Name As String
        On Error GoTo err_handler
        gridid = Index
        rowsel = 1
        colsel = 0
        pastecheck = ""
        pastestr = ""
        Dim union_retry_done As Boolean
        grdcolvalue = Trim(MSFGform1.Item(Index).TextMatrix(1, 16))
        ' Doubling single quotes keeps the cell text a valid literal inside the concatenated SQL.
        grdcolvalue = Replace(grdcolvalue, "'", "''")
        rec_flag = CStr(1)
        If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()
        rec_flag = CStr(0)
        ' rec_flag is 0 during the table lookup, so a disk error there is only logged and does not
        ' close the application file.
        Table_Name = frmforms_table_get("LIST", False)
        rec_flag = CStr(1)
        ' With ref_table_name set, the first half of the query also requires the form name from
        ' its fifth character onward to appear comma-delimited in forms. For example, "frm_Sales"
        ' gives "Sales", which is matched as ",Sales," in forms.
        If ref_table_name = "" Then
            If CurStatus_List_Char <> "" Then
                ' The UNION ALL adds rows from listitemsfrm in UserList.mdb. A row qualifies when
                ' its status holds a current status character or is "-", and its year range covers
                ' ay_First_part, with a 0, empty or null bound treated as open. Both halves select
                ' *, so the two tables must have equal column counts.
                rssublist.Open("select * from " & Table_Name & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' UNION ALL " & "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].listitemsfrm" & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))", _
                ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                ' Without a list status character, only CurStatus_Char is matched in status.
                rssublist.Open("select * from " & Table_Name & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' UNION ALL " & "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].listitemsfrm" & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))", _
                ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        Else
            If CurStatus_List_Char <> "" Then
                rssublist.Open("select * from " & Table_Name & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and instr(1,forms,'," & Mid(frmforms_form_name, 5) & ",')>0 UNION ALL " & "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].listitemsfrm" & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))", _
                ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                rssublist.Open("select * from " & Table_Name & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and instr(1,forms,'," & Mid(frmforms_form_name, 5) & ",')>0 UNION ALL " & "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].listitemsfrm" & " where ucase(trim(mainfieldname))='" & UCase(grdcolvalue) & "' and (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))", _
                ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        End If
        rec_flag = CStr(0)
        ' The count is the number before the first backslash, so "12\x" gives 12. A blank or "-"
        ' cell leaves totalsubwindowcolumns unchanged. Text with no backslash makes Mid get a
        ' length of -1, which raises an error that is logged.
        If Trim(MSFGform1.Item(Index).TextMatrix(1, 31)) <> "" And Trim(MSFGform1.Item(Index).TextMatrix(1, 31)) <> "-" Then
            totalsubwindowcolumns = Val(Trim(Mid(Trim(MSFGform1.Item(Index).TextMatrix(1, 31)), 1, InStr(1, Trim(MSFGform1.Item(Index).TextMatrix(1, 31)), "\") - 1)))
        End If
        ClearUndoGrid(Me, False, Nothing)
        Exit Sub
err_handler:
        ' A disk or network error while the recordset was being opened is logged, and then
        ' CloseTelvanix is called with curfile wrapped in double quotes.
        If (CDbl(rec_flag) = 1 And InStr(1, Err.Description, "Disk or network error", CompareMethod.Text) > 0) Then
            msglog(Err.Description & Space(10) & "set_initial_values_in_grid", False, True)
            Dim noerrhandling As Boolean = True
            Dim message_str As String
            message_str = """" & curfile & """"
            CloseTelvanix(noerrhandling, message_str, True)
        ElseIf (Not union_retry_done) And InStr(1, Err.Description, "The number of columns in the two selected tables or queries of a union query do not match", CompareMethod.Text) > 0 Then
            union_retry_done = True
            msglog(Err.Description & Space(10) & "set_initial_values_in_grid", False, True)
            Call frmmain.one_time_process(0, 3, "", "")
            Resume
        Else
            msglog(Err.Description & Space(10) & "set_initial_values_in_grid", False, True)
        End If
        Exit Sub
    End Sub
    Public Sub MSFGform1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFGform1.KeyDownEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        ' Any visible grid tooltip is hidden as soon as a key is pressed.
        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        ' A zero key code means the form-level handler consumed the key, so the grid never sees
        ' it.
        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        ' Switching grids reloads the shared state before the key is handled, so the grid handler
        ' works against the right list.
        If gridid <> Index Then
            set_initial_values_in_grid(Index)
        End If
        proc_stack = proc_stack & ">" & "cx"
        grid_keydown_event(eventArgs.keyCode, eventArgs.shift, Me, MSFGform1.Item(Index), Me.txtinput)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_KeyDown", False, True)
    End Sub
    Private Sub MSFGform1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFGform1.KeyPressEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        FormKeyPressEvent(eventArgs.keyAscii)
        ' A zero keyAscii means the form handler consumed the character.
        If eventArgs.keyAscii = 0 Then
            Exit Sub
        End If
        grid_keypress_event(MSFGform1.Item(Index), eventArgs.keyAscii, Me, Me.txtinput)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_KeyPress", False, True)
    End Sub
    Private Sub MSFGform1_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MSFGform1.KeyUpEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)

        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_KeyUp", False, True)
    End Sub
    Private Sub MSFGform1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MSFGform1.MouseDownEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        If MSFGform1(Index).Row = 0 Or MSFGform1(Index).Row = MSFGform1(Index).Rows - 1 Then
            Exit Sub
        End If
        grid_mousedown_event(eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, Me, MSFGform1.Item(Index), Me.txtinput)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_MouseDown", False, True)
    End Sub

    Private Sub MSFGform1_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MSFGform1.MouseMoveEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        ' The position comes from the sender's MousePosition, which is in screen coordinates,
        ' rather than from the event's x and y. It is late-bound through Object because Option
        ' Strict is Off.
        grid_mousemove_event(Me, MSFGform1.Item(Index), Me.lblgtooltip, eventArgs.button, eventArgs.shift, Val(eventSender.MousePosition.X), Val(eventSender.MousePosition.y), False, False, True)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_MouseMove", False, True)
    End Sub

    Private Sub MSFGform1_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles MSFGform1.MouseUpEvent
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        grid_mouseup_event(MSFGform1.Item(Index), eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, 3)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_mouseup", False, True)
    End Sub
    Sub MSFGform1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.RowColChange
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo err_handler
        ' All row and column change logic lives in MSFGform1_RowColChange_new. This only resolves
        ' the array index.
        MSFGform1_RowColChange_new(Index)
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "MSFGform1_RowColChange", False, True)
    End Sub
    ''' <summary>
    ''' Finds the column of msfgnext that lies under the horizontal midpoint of msfgcur's current
    ''' column, with widths summed from each grid's LeftCol. For example, current widths 1000, 1500,
    ''' 800 with Col 2 give 2500 + 400 = 2900. Next widths of 1200 each give running totals of 1200,
    ''' 2400 and 3600, so the first total at or above 2900 returns column 2. If LeftCol is past the
    ''' last column, no loop runs and the result is 0.
    ''' </summary>
    Private Function get_next_focus_col(ByRef msfgcur As AxwingridCAERPV1.Axwingrid, ByRef msfgnext As AxwingridCAERPV1.Axwingrid) As Integer
        On Error GoTo err_handler
        Dim startpts As Integer
        Dim endpts As Integer
        Dim tmppts As Integer
        Dim k As Integer
        Dim flgcheck As Integer
        startpts = msfgcur.LeftCol
        For k = startpts To msfgcur.Col - 1
            endpts = endpts + msfgcur.ColWidth(k)
        Next k
        ' Adding half the current column's width aims at the middle of the cell rather than its
        ' left edge.
        endpts = endpts + (Val(msfgcur.ColWidth(msfgcur.Col) / 2))
        For k = msfgnext.LeftCol To msfgnext.Cols - 1
            tmppts = tmppts + msfgnext.ColWidth(k)
            If tmppts >= endpts Then
                get_next_focus_col = k
                Exit Function
            End If
            ' If no column reaches the midpoint, the search walks back from the last column to the
            ' first one with a nonzero width. If every column from LeftCol on is hidden, the loop
            ' finishes and the result is LeftCol - 1.
            If k = msfgnext.Cols - 1 Then
                For flgcheck = k To msfgnext.LeftCol Step -1
                    If msfgnext.ColWidth(flgcheck) > 0 Then
                        Exit For
                    End If
                Next
                get_next_focus_col = flgcheck
                Exit Function
            End If
        Next k
        Exit Function
err_handler:
        msglog(Err.Description & Space(10) & "get_next_focus_col", False, True)
    End Function
End Class
