' Opens the child window for the selected row of a grid while a file is open. It looks up that
' row's definition in the subwindow table and builds a fresh child grid from it. It then fills the
' grid from the year-change inputs and appends its rows as hidden rows at the end of the parent
' grid. Shared state drives it: rowsel and colsel pick the parent cell, con is the connection, and
' inchildwindow is set True during the work and put back to its earlier value on both normal exit
' and error.
Option Explicit On
Imports ADODB
Partial Module ModYrch
	
	Public Sub gotochildwindowwhileopen(ByRef ConnYrCh As ADODB.Connection, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal filename As String, ByVal strsubwindowname As String, ByRef yrcharrindexposition() As Integer, Optional ByRef aychange As Boolean = False, Optional ByRef SpeicalSWIndx As Integer = -1, Optional ByRef orgSubwindName As String = "", Optional ByRef errproc_exit As Boolean = False)
		Dim cntrlcharforopencon As Byte
		Dim cntrlcharforcloseconn As Byte
		On Error GoTo ErrHandler
		Dim k As Integer
		Dim errmsg As String
		Dim temp As String
		Dim rsgsmonth As ADODB.Recordset
		Dim c1 As Label
		Dim wingrid As AxwingridCAERPV1.Axwingrid
		Dim y As Integer
		Dim cols1 As Integer
		Dim rows1 As Integer
		Dim rowch As Integer
		Dim yymmdd As String
		Dim err1, proc_name As String
		Dim fname, varidupdate As String
		Dim parentform As Object = msfg1.FindForm
		wingrid = parentform.msfg_fbt
		AddToLast100EventsGrid("G2CWO")
		Dim windowtw As Boolean
		' Saved so the caller's child-window flag can be restored at the end and in the error
		' handler.
		windowtw = inchildwindow

		rsgsmonth = New ADODB.Recordset
		rsgsmonth.CursorLocation = ADODB.CursorLocationEnum.adUseClient

		' Both temp and varidupdate read the bare key in column 17, before the "+tag" suffix is
		' appended below, so both queries match on the plain key.
		temp = Trim(Mid(Trim(msfg1.get_TextMatrix(rowsel, 17)), 1))

		' rowsel and colsel are copied here and written back after the copy loop, so the caller
		' gets the same selection back.
		rowselsub = rowsel
		colselsub = colsel
		varidupdate = Trim(msfg1.get_TextMatrix(rowsel, 17))

		If rsgsmonth.State = ADODB.ObjectStateEnum.adStateOpen Then rsgsmonth.Close()
		If GST_Software = 1 Then
			' The month filter is added only when column 27 of the main grid's selected row holds
			' one of the two markers. The month is wrapped in commas so that only a whole entry in
			' the Month list matches. Rows whose Month is blank, null or a dash still match.
			If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%" & "GST_MNTH" & "$%", CompareMethod.Text) > 0 Or InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%" & "GST_MNTH_ANNUAL" & "$%", CompareMethod.Text) > 0 Then
				'GST monthly or annual
				yymmdd = GetGSTRmonthFromIndex(frmmain.msfg1.get_TextMatrix(rowselmain, 8), frmmain.msfg1.get_TextMatrix(rowselmain, 27))
				' Each True/False pair around an Open sets the flags that the handler's
				' cntrlcharforcloseconn = 1 check reads, so the handler can reconnect and retry
				' that open.
				set_var_forcon_reopen(True, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
				rsgsmonth.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(varidupdate, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0 and (instr(1, Month,'" & Encrypt("," & yymmdd & ",", 0) & "')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='" & Encrypt("-", 0) & "'" & " )", con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
				set_var_forcon_reopen(False, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
			Else
				set_var_forcon_reopen(True, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
				rsgsmonth.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(varidupdate, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
				set_var_forcon_reopen(False, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
			End If
		Else
			set_var_forcon_reopen(True, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
			rsgsmonth.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(varidupdate, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
			set_var_forcon_reopen(False, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
		End If

		' When no subwindow row matches, the details are logged and shown, and the sub exits
		' before the grid, Tag or inchildwindow are touched.
		If rsgsmonth.EOF And rsgsmonth.BOF Then
			errmsg = "Recordset is empty"
			proc_name = "gotochildwindowwhileopen2"
			fname = "SUB:" & varidupdate & ",filename:" & filename & "," & _
			 "sub window name=" & strsubwindowname & ",Org subwindow name:" & orgSubwindName & _
			 ",AY Change=" & aychange & ",special sub window index=" & SpeicalSWIndx
			SpecialErrorMsgLog(errmsg, proc_name, fname, Nothing, True, True, False, False, -1)
			PYImport_shwmsg()
			rsgsmonth.Close()
			Exit Sub
		End If


		' Setting Rows to 0 and then 1 clears the child grid, leaving one empty row.
		wingrid.Rows = 0
		wingrid.Rows = 1
		inchildwindow = True

		' A special subwindow takes its number from the text after "+", so "ABC+3" gives Tag 3. A
		' name with no "+" gives 0 from InStr, so Val reads the whole name. In the normal case the
		' Tag simply steps up, for example from 2 to 3.
		If SpeicalSWIndx <> -1 Then
			'For special subwindow
			msfg1.Tag = Val(Mid(strsubwindowname, InStr(1, strsubwindowname, "+") + 1))
		Else
			msfg1.Tag = Val(msfg1.Tag) + 1
		End If

		subformdetails(wingrid, rsgsmonth, 0, False, False, False, False)

		subwindow_save_imported_char(wingrid, "Y")
		write_sw_name_in_grid(wingrid, varidupdate)

		' Column 17 becomes key plus "+" plus Tag, for example "SW1+3". That value then becomes
		' wingrid.Tag and column 0 of every hidden row, which ties those rows to this parent cell.
		msfg1.set_TextMatrix(rowsel, 17, msfg1.get_TextMatrix(rowsel, 17) & "+" & msfg1.Tag)


		c1 = parentform.lblchild
		c1.Text = Trim(msfg1.get_TextMatrix(rowsel, 1))

		' The current list query is saved so the special path can reopen it. It is replaced by
		' list items for this key from both databases, kept when the status matches and
		' ay_First_part lies within From_Year to To_Year. A zero, blank or null bound counts as
		' open.
		strOpenSublist = rssublist.Source
		If rssublist.State = 1 Then rssublist.Close()
		If CurStatus_List_Char <> "" Then
			openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & UCase(Replace(temp, "'", "''")) & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & UCase(Replace(temp, "'", "''")) & _
			  "' and (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
		Else
			openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & UCase(Replace(temp, "'", "''")) & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & UCase(Replace(temp, "'", "''")) & _
		"' and (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
		End If

		set_var_forcon_reopen(True, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
		rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
		set_var_forcon_reopen(False, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
		wingrid.Tag = msfg1.get_TextMatrix(rowsel, 17)
		msfg1.Row = rowsel
		msfg1.Col = colsel
		' Colours the parent cell and the main input box to show that a subwindow now exists.
		msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
		frmmain.txtinput.BackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
		' The special path reads from the saved grid at SpeicalSWIndx. When GST_Software is 1 and
		' the year is 2021 or later, it makes a second pass using a different index.
		If SpeicalSWIndx <> -1 Then
			special_sw_getinputsfromfileyrch(ConnYrCh, wingrid, MDIItax.MSFGSWB4YRCH.Item(SpeicalSWIndx), filename, 0, strsubwindowname, False, orgSubwindName)
			If GST_Software = 1 And ay_First_part >= 2021 Then
				special_sw_getinputsfromfileyrch_diff_index(ConnYrCh, wingrid, MDIItax.MSFGSWB4YRCH.Item(SpeicalSWIndx), filename, 0, strsubwindowname, False, orgSubwindName)
			End If
		Else
			getinputsfromfileyrch(ConnYrCh, wingrid, filename, 0, strsubwindowname, yrcharrindexposition, msfg1.get_TextMatrix(rowsel, 17), True)
		End If

		subwindowtomain(msfg1, wingrid, msfg1.Row, colsel, False, 0)
		cols1 = msfg1.Cols
		y = wingrid.Cols
		' Each child row is appended as a zero-height row. Column 0 holds the tag, and columns 1
		' up to the smaller width minus one are copied. For example, with a 30-column parent and a
		' 20-column child, columns 1 to 19 are copied.
		For rowch = 0 To wingrid.Rows - 1
			msfg1.Rows = msfg1.Rows + 1
			rows1 = msfg1.Rows - 1
			If cols1 > 0 Then
				msfg1.set_TextMatrix(rows1, 0, wingrid.Tag)
			End If
			For k = 1 To cols1 - 1
				If k >= y Then Exit For
				msfg1.set_TextMatrix(rows1, k, wingrid.get_TextMatrix(rowch, k))
			Next
			msfg1.set_RowHeight(rows1, 0)
		Next
		rowsel = rowselsub
		colsel = colselsub
		If rsgsmonth.State = 1 Then rsgsmonth.Close()
		If rssublist.State = 1 Then rssublist.Close()


		' Only the special path reopens the saved list query. On the normal path rssublist stays
		' closed and strOpenSublist keeps its value.
		If SpeicalSWIndx <> -1 Then
			'only for SW
			If strOpenSublist <> "" Then
				'reopen the listitemssub
				set_var_forcon_reopen(True, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
				rssublist.Open(strOpenSublist, con, ADODB.CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
				set_var_forcon_reopen(False, cntrlcharforcloseconn, cntrlcharforopencon, 0, 0)
				strOpenSublist = ""
			End If
		End If

		inchildwindow = windowtw
		Exit Sub
' The handler restores inchildwindow first. If the failure happened inside a flagged open and
' reconnecting succeeds, Resume retries the failing statement. Otherwise the message is shown and
' errproc_exit tells the caller to stop. In every case the error is logged and rsgsmonth is
' closed.
ErrHandler:
		inchildwindow = windowtw
		errmsg = Err.Description

		If cntrlcharforcloseconn = 1 Then
			err1 = "gotochildwindowwhileopen"
			If close_and_open_con_again(err1, errmsg, cntrlcharforcloseconn, cntrlcharforopencon, con, False, True, True, "") Then Resume
			PYImport_shwmsg()
			errproc_exit = True
		End If
		msglog(errmsg & " gotochildwindowwhileopen ", False, True)
		close_recordsetcommon(rsgsmonth, 0, 0, True)
	End Sub
	
End Module
