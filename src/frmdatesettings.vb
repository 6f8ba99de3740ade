Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmdatesettings
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Row and column of the cell that the last opened overlay edits; the Leave handlers and
	''' lost_focus_validation write back to this cell, not to the grid's current cell, which may
	''' have moved by then.
	''' </summary>
	Dim crow As Integer
	Dim ccol As Integer
	''' <summary>
	''' Table the rows are read from in db_to_grid, upd_set or 234_upd_set depending on the mode;
	''' set in grid_setting.
	''' </summary>
	Dim strtable_nam As String
	''' <summary>
	''' Table holding the saved per-year values (date_setting or 234setting), read on load and
	''' written by update_userlist_setting and cmddefault_Click.
	''' </summary>
	Dim store_table_name As String
	''' <summary>
	''' Set when the user types or picks a different choice; cmdCancel_Click asks for confirmation
	''' only while it is True, and both update buttons reset it.
	''' </summary>
	Dim chkenterd As Boolean
    ''' <summary>
    ''' Set to 1 once form_load_manual returns; the Activated handler runs its first-show logic only
    ''' when it sees 1 and clears it, so activations during loading and later ones do nothing.
    ''' </summary>
    Private frmdatesettings_loadcompleted As Byte = 0
	''' <summary>
	''' Number of spaces placed between the error text and the routine name in every msglog call of
	''' this form.
	''' </summary>
	Const msgid_col As Integer = 10
	Public Sub frmdatesettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo LABEL
        ' form_load_manual traps its own errors, so the completion flag below is set even when
        ' setup stopped partway.
        form_load_manual()
        frmdatesettings_loadcompleted = 1
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "frmdatesettings_Load", False, True)
	End Sub
	
	''' <summary>
	''' Sizes the form and grid in twips, picks the mode-dependent title and table names, then loads
	''' the rows. db_to_grid must follow the table-name choice, and get_default_values_from_table
	''' must follow db_to_grid because it reads columns 3 and 6 to 8 of the filled rows.
	''' </summary>
	Private Sub grid_setting()
		On Error GoTo LABEL
		
		
		Me.Width = VB6.TwipsToPixelsX(10000)
		Me.Height = VB6.TwipsToPixelsY(6850)
		
		msfg1.Left = VB6.TwipsToPixelsX(50)
		
		' The grid takes the form width less 200 twips and the height less 1290 twips, which
		' leaves room for the button row placed 100 twips below the grid.
		msfg1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 200)
		msfg1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 1290)
		msfg1.Top = VB6.TwipsToPixelsY(50)
		
		Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		
        ' The selection colours are reassigned only when they differ from the fixed OLE values.
        If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then
            msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
        End If

        If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then
            msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
        End If
		
		' chngdate_234IO_flag = 1 selects the Input/Output mode; across the form it changes the
		' title, the column 2 header, the tables used and whether column 2 is edited through
		' lstoption or txtinput.
		If chngdate_234IO_flag = 1 Then
			Me.Text = "Input/Output conversion - " & frmmain.txtname(2).Text
			strtable_nam = "234_upd_set"
			store_table_name = "234setting"
		Else
			Me.Text = "Settings - " & frmmain.txtname(2).Text
			strtable_nam = "upd_set"
			store_table_name = "date_setting"
		End If
		
		msfg1.BackColorFixed = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmddefault.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdupdate.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdcancel.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdcurupdate.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdcurupdate.Visible = True
		
		cmdupdate.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + VB6.PixelsToTwipsY(msfg1.Height) + 100)
		' Buttons are centred at a quarter, a half and three quarters of the form width; with the
		' form at 10000 twips and a button 1200 twips wide, cmdupdate's left edge is 2500 - 600 =
		' 1900 twips.
		cmdupdate.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) / 4) - (VB6.PixelsToTwipsX(cmdupdate.Width) / 2))
		cmdcurupdate.Top = cmdupdate.Top
		cmdcurupdate.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) / 2) - (VB6.PixelsToTwipsX(cmdcurupdate.Width) / 2))
		cmdcancel.Top = cmdupdate.Top
		cmdcancel.Left = VB6.TwipsToPixelsX((3 * VB6.PixelsToTwipsX(Me.Width) / 4) - (VB6.PixelsToTwipsX(cmdcancel.Width) / 2))
		
		db_to_grid()
		get_default_values_from_table()
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "grid_setting", False, True)
	End Sub
	
	''' <summary>
	''' Fills the grid from strtable_nam with one row per setting plus hidden columns that later
	''' code reads by position: 3 the excluded statuses, 4 the asstyear list, 5 the input rule code,
	''' 6 to 8 the window name, index and column number that locate the setting, 9 the loaded
	''' default, and 10 upward the fields from index 9 on.
	''' </summary>
	Private Sub db_to_grid()
		On Error GoTo LABEL
		Dim rs As New ADODB.Recordset
		
		Dim intrn As Integer
		Dim ayr As String
		
		' The year is the text of frmmain.txtname(2) before its first hyphen, so for "AAAA-BBBB"
		' it is "AAAA"; the text must contain a hyphen here and everywhere else this expression
		' appears.
		ayr = Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)
		
		' A row is kept when asstyear is null or does not contain the current year, so asstyear
		' lists the years for which a setting is hidden; Ordercol fixes the display order.
		rs.Open("select * from " & strtable_nam & " where isnull(asstyear)=true or instr(1,asstyear,'" & SqlText(ayr) & "')=0 order by Ordercol", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
		
		msfg1.FixedCols = 0
		msfg1.FixedRows = 0
		' One column more than there are fields, because field index 9 and beyond land one column
		' to the right to leave column 9 for the copy of the default.
		msfg1.Cols = rs.Fields.Count + 1
		msfg1.Rows = 1
		
		msfg1.set_TextMatrix(0, 0, "Description")
		msfg1.set_ColWidth(0, 5000)
		
		msfg1.set_TextMatrix(0, 1, "Status")
		msfg1.set_ColWidth(1, 3000)
		If chngdate_234IO_flag = 1 Then
			msfg1.set_TextMatrix(0, 2, "Option")
		Else
			msfg1.set_TextMatrix(0, 2, "Date")
		End If
		msfg1.set_ColWidth(2, 1500)
		' Columns 3 onward get zero width, so they carry data without being shown.
		For intrn = 3 To msfg1.Cols - 1
			msfg1.set_ColWidth(intrn, 0)
		Next 
		If Not rs.EOF And Not rs.BOF Then
			rs.MoveFirst()
			Do While Not rs.EOF
				' Rows missing a description or any of the three locating fields are skipped, so
				' every data row in the grid has these filled.
				If Not IsDbNull(rs.Fields("Description").Value) AndAlso Not IsDbNull(rs.Fields("windowname").Value) AndAlso Not IsDbNull(rs.Fields("in_dex").Value) AndAlso Not IsDbNull(rs.Fields("colnum").Value) Then
					msfg1.AddItem("")
					msfg1.set_TextMatrix(msfg1.Rows - 1, 0, rs.Fields("Description").Value)
					msfg1.set_TextMatrix(msfg1.Rows - 1, 1, "")
					If Not IsDbNull(rs.Fields("default_values").Value) Then
						msfg1.set_TextMatrix(msfg1.Rows - 1, 2, rs.Fields("default_values").Value)
					Else
						msfg1.set_TextMatrix(msfg1.Rows - 1, 2, "")
					End If
					If Not IsDbNull(rs.Fields("Status").Value) Then
						msfg1.set_TextMatrix(msfg1.Rows - 1, 3, rs.Fields("Status").Value)
					Else
						msfg1.set_TextMatrix(msfg1.Rows - 1, 3, "")
					End If
					If Not IsDbNull(rs.Fields("Asstyear").Value) Then
						msfg1.set_TextMatrix(msfg1.Rows - 1, 4, rs.Fields("Asstyear").Value)
					Else
						msfg1.set_TextMatrix(msfg1.Rows - 1, 4, "")
					End If
					
					If Not IsDbNull(rs.Fields("inputvalidation").Value) Then
						msfg1.set_TextMatrix(msfg1.Rows - 1, 5, rs.Fields("inputvalidation").Value)
					Else
						msfg1.set_TextMatrix(msfg1.Rows - 1, 5, "")
					End If
					msfg1.set_TextMatrix(msfg1.Rows - 1, 6, rs.Fields("windowname").Value)
					msfg1.set_TextMatrix(msfg1.Rows - 1, 7, rs.Fields("in_dex").Value)
					msfg1.set_TextMatrix(msfg1.Rows - 1, 8, rs.Fields("colnum").Value)
					' Column 9 keeps the loaded default even after get_default_values_from_table
					' overwrites column 2 with the stored value; cmddefault_Click compares against
					' it and restores from it.
					msfg1.set_TextMatrix(msfg1.Rows - 1, 9, msfg1.get_TextMatrix(msfg1.Rows - 1, 2))
					'Next column is id and we already assigned so start from id+1 i.e. 10
					For intrn = 9 To rs.Fields.Count - 1
						If Not IsDbNull(rs.Fields(intrn).Value) Then
							msfg1.set_TextMatrix(msfg1.Rows - 1, intrn + 1, rs.Fields(intrn).Value)
						End If
					Next 
				End If
				rs.MoveNext()
			Loop 
		End If
		
		msfg1.Row = 0
		msfg1.set_RowHeight(0, rowheight)
		For intrn = 0 To msfg1.Cols - 1
			msfg1.Col = intrn
			msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
			msfg1.set_ColAlignment(intrn, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
		Next 
		' Every data row shows a drop-down icon in column 1; column 2 gets one only in the
		' Input/Output mode, where it opens lstoption instead of the text box.
		For intrn = 1 To msfg1.Rows - 1
			msfg1.set_RowHeight(intrn, rowheight)
			msfg1.Row = intrn
			msfg1.Col = 0
			msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
			msfg1.Col = 1
			msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignRightCenter
            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\cmb1.ico", 0, 0, 0, 0)
			If chngdate_234IO_flag = 1 Then
                msfg1.Col = 2
                msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignRightCenter
                msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\cmb1.ico", 0, 0, 0, 0)
            End If
		Next 
		If rs.State = 1 Then
			rs.Close()
		End If
		rs = Nothing
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "db_to_grid", False, True)
		' On error the recordset is closed through close_recordsetcommon, and the grid keeps
		' whatever rows were added before the failure.
		close_recordsetcommon(rs, 0, 0, True)
	End Sub
	''' <summary>
	''' For each grid row, picks one status code the row does not exclude and reads the value stored
	''' under it, replacing the default in column 2. lststatus is filled here only to list the
	''' status names and is emptied again at the end.
	''' </summary>
	Private Sub get_default_values_from_table()
		On Error GoTo LABEL
		Dim rs As New ADODB.Recordset
		Dim rowcount As Integer
		Dim strtcount As Integer
        Dim temp_str_status As String
		Dim temp_db_status As String
		Dim temp_gridstatus, temp_gridcolnam_str, temp_gridindx_str As String
        Dim str_ As String

        temp_str_status = ""
        lststatus.Items.Clear()
        lststatus.ResetText()
        load_status_combo(lststatus, False)
        For rowcount = 1 To msfg1.Rows - 1
            If InStr(1, UCase(msfg1.get_TextMatrix(rowcount, 3)), "I") > 0 Then
                If InStr(1, UCase(msfg1.get_TextMatrix(rowcount, 3)), "C") > 0 Then
                    For strtcount = 2 To lststatus.Items.Count - 1
                        temp_gridstatus = lststatus.Items.Item(strtcount)
                        str_ = ""
                        temp_db_status = Get_status_chr(temp_gridstatus, str_)
                        If InStr(1, UCase(msfg1.get_TextMatrix(rowcount, 3)), temp_db_status, CompareMethod.Text) = 0 Then
                            temp_str_status = temp_db_status
                            Exit For
                        End If
                    Next strtcount
                Else
                    temp_str_status = "C"
                End If
            Else
                temp_str_status = "I"
            End If

            ' In the Input/Output mode the value comes straight from store_table_name on condue,
            ' matched on year, window, index, column number and status; a null value leaves the
            ' default in place.
            If chngdate_234IO_flag = 1 Then
                rs.Open("select * from " & store_table_name & " where asstyear='" & SqlText(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) & "' and ucase(trim(windowname))='" & SqlText(UCase(Trim(msfg1.get_TextMatrix(rowcount, 6)))) & "' and trim(in_dex)='" & SqlText(Trim(msfg1.get_TextMatrix(rowcount, 7))) & "' and trim(colnum)='" & SqlText(Trim(msfg1.get_TextMatrix(rowcount, 8))) & "' and ucase(status)='" & SqlText(temp_str_status) & "'", condue, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Not rs.EOF And Not rs.BOF Then
                    If Not IsDbNull(rs.Fields("values").Value) Then
                        msfg1.set_TextMatrix(rowcount, 2, rs.Fields("values").Value)
                    End If
                End If
                rs.Close()
            Else
                ' In the settings mode the value is read from the data tables on con: index and
                ' column text are cut at their first comma, so "5,7" uses "5", and both must be
                ' non-empty for a lookup to happen.
                temp_gridindx_str = Trim(msfg1.get_TextMatrix(rowcount, 7))
                temp_gridcolnam_str = Trim(msfg1.get_TextMatrix(rowcount, 8))
                If InStr(1, temp_gridindx_str, ",") > 0 Then
                    temp_gridindx_str = Trim(Mid(temp_gridindx_str, 1, InStr(1, temp_gridindx_str, ",") - 1))
                End If
                If InStr(1, temp_gridcolnam_str, ",") > 0 Then
                    temp_gridcolnam_str = Trim(Mid(temp_gridcolnam_str, 1, InStr(1, temp_gridcolnam_str, ",") - 1))
                End If
                If temp_gridcolnam_str <> "" And temp_gridindx_str <> "" Then
                    ' MAIN rows are looked up in mainwindow by index, others in subwindow where
                    ' fieldname equals the window name. Keys and status pass through Encrypt with
                    ' flag 0, the value read passes through Encrypt with flag 1, and the field
                    ' read is the one named by column 8's first part.
                    If UCase(msfg1.get_TextMatrix(rowcount, 6)) = "MAIN" Then
                        rs.Open("select * from mainwindow where index='" & SqlText(Encrypt(temp_gridindx_str, 0)) & "' and instr(1,status,'" & SqlText(Encrypt(temp_str_status, 0)) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    Else
                        rs.Open("select * from subwindow where trim(fieldname)='" & SqlText(Trim(msfg1.get_TextMatrix(rowcount, 6))) & "' and index='" & SqlText(Encrypt(temp_gridindx_str, 0)) & "' and instr(1,status,'" & SqlText(Encrypt(temp_str_status, 0)) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    End If
                    If Not rs.EOF And Not rs.BOF Then
                        msfg1.set_TextMatrix(rowcount, 2, Encrypt(rs.Fields(temp_gridcolnam_str).Value, 1))
                    End If
                    rs.Close()
                End If
            End If
        Next rowcount
        lststatus.Items.Clear()
        lststatus.ResetText()
		If rs.State = 1 Then
			rs.Close()
		End If
		rs = Nothing
		Exit Sub
LABEL: 
        msglog(Err.Description & Space(msgid_col) & "get_default_values_from_table", False, True)
        close_recordsetcommon(rs, 0, 0, True)
	End Sub
	
	
	''' <summary>
	''' Runs the first-show checks once per load: AvoidfrmActivated suppresses it around the Select
	''' calls in the button handlers, the load flag is consumed, and the Tag marks the form as
	''' already shown.
	''' </summary>
	Private Sub frmdatesettings_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error GoTo LABEL
		
		If AvoidfrmActivated = 1 Then
			Exit Sub
		End If
        If frmdatesettings_loadcompleted = 0 Then
            Exit Sub
        End If
        frmdatesettings_loadcompleted = 0
		If Me.Tag = "ACTIVATED" Then
			Exit Sub
		End If
		Me.Tag = "ACTIVATED"
		
		' With no data rows the form shows message 132 with the year text and closes itself
		' instead of opening for editing.
		If msfg1.Rows > 1 Then
			msfg1.Row = 1
		Else
            MsgWelrezo(132, "AY", frmmain.txtname(2).Text, "")
			If Me.IsHandleCreated = False Then
                Me.Select()
            End If
			Me.Close()
			Exit Sub
		End If

        If msfg1.Cols > 1 Then
            msfg1.Col = 1
        End If
		
		msfg1.Focus()
		
        ' When UnlockWithMsg returns False the form is passed to lockform with islocked;
        ' place_inputbox and load_listbox check UnlockWithMsg again before opening an overlay.
        If UnlockWithMsg(Me, 0, True, False) = False Then
            lockform(Me, islocked)
        End If
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "frmdatesettings_Activate", False, True)
	End Sub
	
	''' <summary>
	''' Restores each setting to its loaded default: walks every row stored for this year in
	''' store_table_name, matches it to a grid row by window, index and column number, reverts it
	''' through the same routines cmdupdate_Click uses, and deletes the stored row once the revert
	''' succeeds.
	''' </summary>
	Private Sub cmddefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddefault.Click
		On Error GoTo LABEL
		
		Dim rs As New ADODB.Recordset
		Dim yes As Boolean
		Dim yessettoinput As Boolean
		Dim OldDateFlagNotYesNo As Boolean
		Dim temp_db_status As String
		Dim rowcount As Integer
		chkenterd = False
		
		rs.Open("select * from " & store_table_name & " where asstyear='" & SqlText(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) & "'", condue, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
		If Not rs.EOF And Not rs.BOF Then
			rs.MoveFirst()
			Do While Not rs.EOF
				
				yes = False
				' Only stored rows for which are_empty returns False over windowname, in_dex,
				' colnum and status are matched against the grid.
				If are_empty(rs, "\windowname\in_dex\colnum\status\", 1, 0, False) = False Then
					For rowcount = 0 To msfg1.Rows - 1
						If IsDbNull(rs.Fields("windowname").Value) = False AndAlso IsDbNull(rs.Fields("in_dex").Value) = False AndAlso IsDbNull(rs.Fields("colnum").Value) = False Then
							If UCase(Trim(msfg1.get_TextMatrix(rowcount, 6))) = UCase(Trim(rs.Fields("windowname").Value)) And Trim(msfg1.get_TextMatrix(rowcount, 7)) = Trim(rs.Fields("in_dex").Value) And UCase(Trim(msfg1.get_TextMatrix(rowcount, 8))) = UCase(Trim(rs.Fields("colnum").Value)) Then
								temp_db_status = UCase(Trim(rs.Fields("Status").Value))
								' A stored row is reverted only when its status is not among the
								' grid row's excluded statuses in column 3 and its value differs
								' from the default in column 9; the scan stops at the first
								' matching grid row whose status is permitted.
								If InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowcount, 3))), temp_db_status) = 0 Then
									If IsDbNull(rs.Fields("values").Value) = False Then
										If UCase(Trim(msfg1.get_TextMatrix(rowcount, 9))) <> UCase(Trim(rs.Fields("values").Value)) Then
											' Message 133 is asked once, before the first revert;
											' answering No stops there and leaves rows already
											' reverted and deleted as they are.
											If yessettoinput = False Then
												If MsgWelrezo(133, "", "", "") = MsgBoxResult.No Then
													If rs.State = 1 Then
														rs.Close()
													End If
													rs = Nothing
													Exit Sub
												End If
												yessettoinput = True
											End If
											
											' In the Input/Output mode the default in column 9
											' sets the direction: "INPUT" calls convert_to_input,
											' anything else convert_to_input_set_back.
											If chngdate_234IO_flag = 1 Then
												If UCase(Trim(msfg1.get_TextMatrix(rowcount, 9))) = "INPUT" Then
													If convert_to_input(msfg1.get_TextMatrix(rowcount, 6), Trim(msfg1.get_TextMatrix(rowcount, 7)), Trim(msfg1.get_TextMatrix(rowcount, 8)), temp_db_status, con) = True Then
														yes = True
													End If
												Else
													If convert_to_input_set_back(msfg1.get_TextMatrix(rowcount, 6), Trim(msfg1.get_TextMatrix(rowcount, 7)), Trim(msfg1.get_TextMatrix(rowcount, 8)), temp_db_status, con) = True Then
														yes = True
													End If
												End If
											Else
												If settings_update_to_db(con, msfg1.get_TextMatrix(rowcount, 6), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), temp_db_status, msfg1.get_TextMatrix(rowcount, 9), False) = True Then
													yes = True
												End If
											End If
										End If
									End If
									Exit For
								End If
							End If
						End If
					Next rowcount
				End If
				' The stored override is deleted only when the revert reported success, so a
				' failed revert leaves it in place for the next attempt.
				If yes = True Then
					rs.Delete(ADODB.AffectEnum.adAffectCurrent)
				End If
				rs.MoveNext()
			Loop 
		End If
		If rs.State = 1 Then
			rs.Close()
		End If
		rs = Nothing
		' Due dates are recomputed from frmmain.msfg1 only in the settings mode;
		' check_old_file_date_settings fills OldDateFlagNotYesNo, which duedatestolist then
		' receives.
		If chngdate_234IO_flag <> 1 Then
            check_old_file_date_settings(frmmain.msfg1, False, OldDateFlagNotYesNo)
            duedatestolist(frmmain.msfg1, OldDateFlagNotYesNo, False, False, False, False)
        End If
		MsgWelrezo(134, "", "", "")
		' AvoidfrmActivated is held at 1 around Select so an Activated event raised by it returns
		' at once; Select runs only when the window handle is not yet created. The other closing
		' paths use the same sequence.
		AvoidfrmActivated = 1
		If Me.IsHandleCreated = False Then
            Me.Select()
        End If
		AvoidfrmActivated = 0
		Me.Close()
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "cmddefault_Click", False, True)
		close_recordsetcommon(rs, 0, 0, True)
	End Sub
	'msfg1.TextMatrix(0, 10) is variable to store changes made i.e. if rs.update or rs.addnew or rs.delete
	Private Sub cmdupdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdupdate.Click
		' Applies column 2's value for every status checked in column 1 and records each success
		' in store_table_name, then reloads due dates and closes the form.
		On Error GoTo LABEL
        Dim strwktyp As String
        Dim stloplist As String
        Dim varAyear As String = "2024-2025"
		Dim currentupdate As Boolean
		Dim OldDateFlagNotYesNo As Boolean
		Dim rowcount As Integer
		
        ' CanEditInserverCopy returning False ends the handler before anything is written.
        If CanEditInserverCopy("CHANGE_DATES", False) = False Then Exit Sub
		' A value still open in txtinput is committed and validated first; if validation fails the
		' update does not start.
		If txtinput.Visible = True Then
			If lost_focus_validation() = False Then
				Exit Sub
			End If
		End If
		chkenterd = False
		For rowcount = 0 To msfg1.Rows - 1
			stloplist = msfg1.get_TextMatrix(rowcount, 1)
			If InStr(1, stloplist, "(Selected)") > 0 Then
				
				' Column 1 holds "(Selected)", 50 spaces, then codes each followed by a comma, so
				' the text after the spaces is the code list; for "P,Q," the loop handles P, then
				' Q, and stops when no comma is left.
				stloplist = Mid(stloplist, InStr(1, stloplist, Space(50)) + 50)
				If stloplist <> "" Then
					Do While InStr(1, stloplist, ",") > 0
						strwktyp = UCase(Trim(Mid(stloplist, 1, InStr(1, stloplist, ",") - 1)))
						If strwktyp <> "" Then
							' In the Input/Output mode "INPUT" in column 2 converts the setting
							' with convert_to_input and anything else with
							' convert_to_input_set_back; the value is recorded only after the
							' conversion returns True.
							If chngdate_234IO_flag = 1 Then
								If UCase(Trim(msfg1.get_TextMatrix(rowcount, 2))) = "INPUT" Then
                                    If convert_to_input(Trim(msfg1.get_TextMatrix(rowcount, 6)), Trim(msfg1.get_TextMatrix(rowcount, 7)), Trim(msfg1.get_TextMatrix(rowcount, 8)), strwktyp, con) = True Then
                                        update_userlist_setting(Trim(msfg1.get_TextMatrix(rowcount, 6)), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), strwktyp, Trim(msfg1.get_TextMatrix(rowcount, 2)), False)
                                    End If
                                Else
                                    If convert_to_input_set_back(Trim(msfg1.get_TextMatrix(rowcount, 6)), Trim(msfg1.get_TextMatrix(rowcount, 7)), Trim(msfg1.get_TextMatrix(rowcount, 8)), strwktyp, con) = True Then
                                        update_userlist_setting(Trim(msfg1.get_TextMatrix(rowcount, 6)), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), strwktyp, Trim(msfg1.get_TextMatrix(rowcount, 2)), False)
                                    End If
                                End If
							Else
                                ' In the settings mode settings_update_to_db writes the value on
                                ' con; a success is recorded in store_table_name on condue and,
                                ' when BigFirmLic is not 1, also in UserList.mdb.
                                If settings_update_to_db(con, msfg1.get_TextMatrix(rowcount, 6), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), strwktyp, msfg1.get_TextMatrix(rowcount, 2), False) = True Then
                                    If UCase(Trim(msfg1.get_TextMatrix(rowcount, 6))) = "MAIN" Then
                                        ' currentupdate is set only for a MAIN window whose
                                        ' ay_First_part is at least the first four digits of
                                        ' varAyear minus 2; it later triggers
                                        ' createrecopytxtInUserdata.
                                        If ay_First_part >= Val(Mid(varAyear, 1, 4)) - 2 Then
                                            currentupdate = True
                                        End If
                                    End If
                                    update_userlist_setting(Trim(msfg1.get_TextMatrix(rowcount, 6)), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), strwktyp, Trim(msfg1.get_TextMatrix(rowcount, 2)), False)
                                    If BigFirmLic <> 1 Then
                                        'This portion is for updating user settings to userdefault
                                        update_userlist_setting(Trim(msfg1.get_TextMatrix(rowcount, 6)), msfg1.get_TextMatrix(rowcount, 7), msfg1.get_TextMatrix(rowcount, 8), strwktyp, Trim(msfg1.get_TextMatrix(rowcount, 2)), True)
                                    End If
                                End If
                            End If
						End If
						stloplist = Mid(stloplist, InStr(1, stloplist, ",") + 1)
					Loop 
				End If
			End If
		Next rowcount
		
		If chngdate_234IO_flag <> 1 Then
			
			' Column 28 of frmmain's row 1 holds the marker cmdcurupdate_Click sets; while either
			' current-file marker is present, the reload below is skipped.
			If UCase(Trim(frmmain.msfg1.get_TextMatrix(1, 28))) <> "DUEDATE_CURFILE" And UCase(Trim(frmmain.msfg1.get_TextMatrix(1, 28))) <> "DUEDT_CURFLE_FRML" Then
				'****To reload due dates when user is changes date setting(but not oldarrears date setings)
				'****Becauseold arrears settings doesn't imact on due date
                setflags_forfile_edit(False)
                check_old_file_date_settings(frmmain.msfg1, False, OldDateFlagNotYesNo)
                duedatestolist(frmmain.msfg1, OldDateFlagNotYesNo, False, False, False, False)
                duedate_related_process_fromula(frmmain.msfg1, False)
            End If
		End If
		If currentupdate = True Then
            createrecopytxtInUserdata()
        End If
        MsgWelrezo(135, "", "", "")
		AvoidfrmActivated = 1
		If Me.IsHandleCreated = False Then
            Me.Select()
        End If
		AvoidfrmActivated = 0
		Me.Close()
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "cmdupdate_Click", False, True)
		
	End Sub
	
	''' <summary>
	''' Asks message 136 only while chkenterd shows unsaved edits, and No keeps the form open.
	''' FormKeyDownEvent also calls this for Escape when no overlay is open.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		On Error GoTo LABEL
		
		If chkenterd = True Then
			If MsgWelrezo(136, "", "", "") = MsgBoxResult.No Then
				Exit Sub
			End If
		End If
		AvoidfrmActivated = 1
		If Me.IsHandleCreated = False Then
            Me.Select()
        End If
		AvoidfrmActivated = 0
		Me.Close()
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "cmdcancel_Click", False, True)
		
	End Sub
	
	''' <summary>
	''' KeyData divided by &amp;H10000 turns the modifier bits into the VB6 shift mask: Shift+Enter
	''' is &amp;H1000D, giving 1, with Ctrl adding 2 and Alt 4. FormKeyDownEvent sets KeyCode to 0
	''' when it used the key, which marks the event handled.
	''' </summary>
	Private Sub frmdatesettings_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo LABEL
		FormKeyDownEvent(KeyCode, shift)
		If KeyCode = 0 Then eventArgs.Handled = True
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "frmdatesettings_KeyDown", False, True)
	End Sub
	
	''' <summary>
	''' Picking an option hides lstoption and returns focus to the grid; that focus move raises
	''' lstoption_Leave, which writes the choice into the cell.
	''' </summary>
	Private Sub lstoption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstoption.SelectedIndexChanged
		On Error GoTo LABEL
		
		lstoption.Visible = False
		msfg1.Focus()
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lstoption_Click", False, True)
	End Sub
	
	Private Sub lstoption_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstoption.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo LABEL
		' Enter closes the list the same way as a mouse pick; KeyAscii is not cleared, so the key
		' itself passes on unchanged.
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			lstoption.Visible = False
			msfg1.Focus()
		End If
		GoTo EventExitSub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lstoption_KeyPress", False, True)
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	''' <summary>
	''' Writes lstoption's text back to the remembered cell only in the Input/Output mode and only
	''' for column 2; a different value marks the form as edited.
	''' </summary>
	Private Sub lstoption_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstoption.Leave
		On Error GoTo LABEL
		If chngdate_234IO_flag = 1 And ccol = 2 Then
			If msfg1.get_TextMatrix(crow, ccol) <> lstoption.Text Then
				chkenterd = True
			End If
			msfg1.set_TextMatrix(crow, ccol, lstoption.Text)
		End If
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lstoption_LostFocus", False, True)
	End Sub
	
	''' <summary>
	''' Clicks on the header row are ignored. A pending text edit is validated first and a failure
	''' cancels the click; column 2 opens lstoption in the Input/Output mode and txtinput otherwise,
	''' and column 1 opens the status list.
	''' </summary>
	Private Sub msfg1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.ClickEvent
		On Error GoTo LABEL
		If msfg1.Row > 0 Then
			If txtinput.Visible = True Then
				If lost_focus_validation() = False Then
					Exit Sub
				End If
			End If
			If msfg1.Col = 2 Then
				If chngdate_234IO_flag = 1 Then
					txtinput.Visible = False
					Call load_listbox(msfg1.Row, msfg1.Col)
				Else
					lststatus.Visible = False
					Call place_inputbox()
				End If
			Else
				If msfg1.Col = 1 Then
					txtinput.Visible = False
					Call load_listbox(msfg1.Row, msfg1.Col)
				End If
			End If
		End If
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "MSFG1_Click", False, True)
	End Sub
	
	''' <summary>
	''' Double-click only runs UnlockWithMsg with mode 1; it opens no editor itself.
	''' </summary>
	Private Sub MSFG1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.DblClick
		On Error GoTo LABEL
        If UnlockWithMsg(Me, 1, False, False) = False Then
            Exit Sub
        End If
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "msfg1_DblClick", False, True)
	End Sub
	
	''' <summary>
	''' Enter moves forward through columns 0, 1 and 2, then to column 1 of the next row;
	''' Shift+Enter moves from column 2 to 1 and from column 1 or 0 to column 2 of the previous row,
	''' never above row 1. F2 opens the text box on column 2; F4 opens the list on column 1, or on
	''' column 2 in the Input/Output mode.
	''' </summary>
	Private Sub MSFG1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg1.KeyDownEvent
		On Error GoTo LABEL
        Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
		' A keyCode of 0 means FormKeyDownEvent has used the key (Escape), so no navigation
		' follows.
		If eventArgs.keyCode = 0 Then
			Exit Sub
		ElseIf eventArgs.shift = 1 Then
			If eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
				If msfg1.Col > 2 Then
					msfg1.Col = 2
					msfg1.Focus()
				ElseIf msfg1.Col = 2 Then 
					msfg1.Col = 1
					msfg1.Focus()
				Else
					If msfg1.Row > 1 Then
						msfg1.Row = msfg1.Row - 1
						msfg1.Col = 2
						msfg1.Focus()
					End If
				End If
			End If
		ElseIf eventArgs.shift = 0 Then 
			If eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
				If msfg1.Col = 0 Then
					msfg1.Col = 1
					msfg1.Focus()
				ElseIf msfg1.Col = 1 Then 
					msfg1.Col = 2
					msfg1.Focus()
				Else
					If msfg1.Row < msfg1.Rows - 1 Then
						msfg1.Row = msfg1.Row + 1
						msfg1.Col = 1
						msfg1.Focus()
					End If
				End If
			ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F2 Then 
				If msfg1.Row > 0 And msfg1.Col = 2 Then
					Call place_inputbox()
				End If
			ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.F4 Then 
				If msfg1.Row > 0 Then
					If msfg1.Col = 1 Then
						Call load_listbox(msfg1.Row, msfg1.Col)
					ElseIf msfg1.Col = 2 And chngdate_234IO_flag = 1 Then 
						Call load_listbox(msfg1.Row, msfg1.Col)
					End If
				End If
			End If
		End If
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "MSFG1_KeyDown", False, True)
	End Sub
	
	''' <summary>
	''' Typing a character in column 2 starts an edit: the character replaces the cell text and
	''' place_inputbox copies the cell into txtinput with the caret at the end, so the first
	''' keystroke is kept. Column 1 must already hold a status, otherwise message 137 is shown and
	''' nothing changes.
	''' </summary>
	Private Sub msfg1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg1.KeyPressEvent
		On Error GoTo LABEL
		If msfg1.Col = 2 And msfg1.Row > 0 Then
			If eventArgs.keyAscii <> System.Windows.Forms.Keys.Return And eventArgs.keyAscii <> System.Windows.Forms.Keys.Escape Then
				If Trim(msfg1.get_TextMatrix(msfg1.Row, 1)) = "" Then
					MsgWelrezo(137, "", "", "")
					Exit Sub
				End If
				msfg1.set_TextMatrix(msfg1.Row, msfg1.Col, ChrW(eventArgs.keyAscii))
				Call place_inputbox()
			End If
		End If
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "MSFG1_KeyPress", False, True)
	End Sub
	
	''' <summary>
	''' Any move of the current cell hides all three overlays so none stays over a different cell.
	''' </summary>
	Private Sub MSFG1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.RowColChange
		On Error GoTo LABEL
		txtinput.Visible = False
		lststatus.Visible = False
		lstoption.Visible = False
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "MSFG1_RowColChange", False, True)
	End Sub
	
	''' <summary>
	''' Enter closes the box and returns to the grid, with Shift+Enter also stepping to column 2 of
	''' the previous row; Up and Down move one row and go to column 1; Escape only closes. Returning
	''' focus to the grid raises txtinput_Leave, which runs the validation.
	''' </summary>
	Private Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo LABEL
		If shift = 1 Then
			If KeyCode = System.Windows.Forms.Keys.Enter Then
				If msfg1.Row > 1 Then
					msfg1.Row = msfg1.Row - 1
					msfg1.Col = 2
				End If
				txtinput.Visible = False
				msfg1.Focus()
			End If
		ElseIf shift = 0 Then 
			If KeyCode = System.Windows.Forms.Keys.Enter Then
				If msfg1.Col = 1 Then
					msfg1.Col = 2
				End If
				txtinput.Visible = False
				msfg1.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Down Then 
				If msfg1.Row < msfg1.Rows - 1 Then
					msfg1.Row = msfg1.Row + 1
					msfg1.Col = 1
				End If
				txtinput.Visible = False
				msfg1.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
				If msfg1.Row > 1 Then
					msfg1.Row = msfg1.Row - 1
					msfg1.Col = 1
				End If
				txtinput.Visible = False
				msfg1.Focus()
			ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then 
				txtinput.Visible = False
				msfg1.Focus()
			End If
		End If
		If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "txtinput_KeyDown", False, True)
	End Sub
	
	''' <summary>
	''' Keys are blocked while column 1 of the edited row is empty: KeyAscii 0 marks the event
	''' handled, and message 137 is shown for keys other than Enter and Escape. Any accepted key
	''' marks the form as edited.
	''' </summary>
	Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo LABEL
		If Trim(msfg1.get_TextMatrix(crow, 1)) = "" Then
			If KeyAscii <> System.Windows.Forms.Keys.Return And KeyAscii <> System.Windows.Forms.Keys.Escape Then
				MsgWelrezo(137, "", "", "")
			End If
			KeyAscii = 0
		Else
			chkenterd = True
		End If
		GoTo EventExitSub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "txtinput_KeyPress", False, True)
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	''' <summary>
	''' The result is not used here; on failure lost_focus_validation has already reopened the box
	''' with its text selected.
	''' </summary>
	Private Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
		On Error GoTo LABEL
		Call lost_focus_validation()
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "txtinput_LostFocus", False, True)
	End Sub
	
	''' <summary>
	''' Lays txtinput over the current column 2 cell, 35 twips in from its left and top and 45 and
	''' 50 twips narrower and shorter, using the cell's font, then records the cell in crow and
	''' ccol. It shows nothing when the form stays locked, for other columns, or in the Input/Output
	''' mode.
	''' </summary>
	Private Sub place_inputbox()
		On Error GoTo LABEL
		
		If UnlockWithMsg(Me, 0, True, False) = False Then
			Exit Sub
		End If
		If msfg1.Col <> 2 Then
			txtinput.Visible = False
			Exit Sub
		End If
		If chngdate_234IO_flag = 1 Then
			Exit Sub
		End If
		
		txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + 35)
		txtinput.Width = VB6.TwipsToPixelsX(msfg1.CellWidth - 45)
		msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
		txtinput.TextAlign = 0
		txtinput.Font = VB6.FontChangeSize(txtinput.Font, msfg1.CellFontSize)
		txtinput.Font = VB6.FontChangeName(txtinput.Font, msfg1.CellFontName)
		txtinput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop + 35)
		txtinput.Height = VB6.TwipsToPixelsY(msfg1.CellHeight - 50)
		
		lststatus.Visible = False
		
		txtinput.Visible = True
		txtinput.BringToFront()
		' The box starts from msfg1.Text, the current cell, which msfg1_KeyPressEvent may have
		' just set to the typed character.
		txtinput.Text = msfg1.Text
		txtinput.SelectionStart = Len(txtinput.Text)
        txtinput.Focus()
		crow = msfg1.Row
		ccol = msfg1.Col
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "place_inputbox", False, True)
	End Sub
	
	''' <summary>
	''' Turns the checked items into column 1's text: "(Selected)", 50 spaces, then each code
	''' followed by a comma. Item text is cut at its first comma before Get_status_chr maps it to a
	''' code. With "All" checked every real item is included regardless of its own check; with
	''' nothing checked the cell is cleared.
	''' </summary>
	Private Sub lststatus_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lststatus.Leave
		On Error GoTo LABEL
		
        Dim intrn As Integer
        Dim temp_str As String
        Dim Action_text As String
        If ccol <> 1 Then
            Exit Sub
        End If
		If lststatus.CheckedIndices.Count > 0 Then
            Action_text = "(Selected)" & Space(50)
            If lststatus.Items.Item(0) = "All" Then
                If lststatus.GetItemChecked(0) = True Then
                    For intrn = 1 To lststatus.Items.Count - 1
                        temp_str = lststatus.Items.Item(intrn)
                        If InStr(1, temp_str, ",") > 0 Then
                            temp_str = Mid(temp_str, 1, InStr(1, temp_str, ",") - 1)
                        End If
                        Action_text = Action_text & Get_status_chr(temp_str, "") & ","
                    Next intrn
                    msfg1.set_TextMatrix(crow, ccol, Action_text)
                    chkenterd = True
                    Exit Sub
                End If
            End If
			For intrn = 0 To lststatus.Items.Count - 1
				If lststatus.GetItemChecked(intrn) = True Then
					temp_str = lststatus.Items.Item(intrn)
					If InStr(1, temp_str, ",") > 0 Then
						temp_str = Mid(temp_str, 1, InStr(1, temp_str, ",") - 1)
					End If
					Action_text = Action_text & Get_status_chr(temp_str, "") & ","
				End If
			Next intrn
			msfg1.set_TextMatrix(crow, ccol, Action_text)
			chkenterd = True
		Else
			msfg1.set_TextMatrix(crow, ccol, "")
		End If
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lststatus_LostFocus", False, True)
	End Sub
	
	''' <summary>
	''' Enter hides the status list and returns focus to the grid, which raises lststatus_Leave to
	''' write the selection back.
	''' </summary>
	Private Sub lststatus_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lststatus.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo LABEL
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			lststatus.Visible = False
			msfg1.Focus()
		End If
		GoTo EventExitSub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lststatus_KeyPress", False, True)
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
    ''' <summary>
    ''' Opens the chooser for cell rw, cl: a two-item Output/Input list for column 2 in the
    ''' Input/Output mode, otherwise the status checklist for column 1. It returns early when the
    ''' form stays locked and for any other column, and records the cell in crow and ccol.
    ''' </summary>
    Private Sub load_listbox(ByRef rw As Integer, ByRef cl As Integer)
        On Error GoTo LABEL

        Dim indx As Integer
        Dim rowcount As Integer
        Dim temp_db_asstyr As String
        Dim tempstr As String
        Dim temp_gridstatus As String

        If UnlockWithMsg(Me, 1, False, False) = False Then
            Exit Sub
        End If
        If cl <> 1 Then
            If cl <> 2 Then
                Exit Sub
            Else
                If chngdate_234IO_flag <> 1 Then
                    Exit Sub
                End If
            End If
        End If
        ' Column 2 choices need a status in column 1 first; message 139 is shown otherwise.
        If chngdate_234IO_flag = 1 And cl = 2 Then
            If Trim(msfg1.get_TextMatrix(rw, 1)) = "" Then
                MsgWelrezo(139, "", "", "")
                Exit Sub
            End If
            lstoption.Items.Clear()
            lstoption.ResetText()
            lstoption.Items.Add("Output")
            lstoption.Items.Add("Input")
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
            lstoption.Font = VB6.FontChangeName(lstoption.Font, "arial")
            lstoption.Font = VB6.FontChangeSize(lstoption.Font, 9)
            ' List height is 255 twips per item plus 60, so the two items give 570 twips; the list
            ' opens just below the cell.
            lstoption.Height = lstoption.Items.Count * VB6.TwipsToPixelsY(255) + VB6.TwipsToPixelsY(60)
            lstoption.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)
            lstoption.Width = VB6.TwipsToPixelsX(msfg1.CellWidth)
            lstoption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop + msfg1.CellHeight)
            lstoption.Text = msfg1.get_TextMatrix(rw, cl)
            lstoption.Visible = True
            lstoption.Focus()
            crow = msfg1.Row
            ccol = msfg1.Col
            Exit Sub
        End If
        ' The status list is rebuilt on every open: items stat_as_yr_block blocks for the year are
        ' removed, then items whose code appears in column 3, the statuses this setting excludes.
        ' The index advances only when nothing was removed, because RemoveAt shifts later items
        ' down.
        load_status_combo(lststatus, True)
        tempstr = Trim(frmmain.txtname(2).Text)
        indx = 0
        Do While Not indx > lststatus.Items.Count - 1
            If stat_as_yr_block(lststatus.Items.Item(indx), tempstr, True) = True Then
                lststatus.Items.RemoveAt(indx)
            Else
                indx = indx + 1
            End If
        Loop
        tempstr = msfg1.get_TextMatrix(rw, 3)
        If tempstr <> "" Then
            indx = 0
            Do While Not indx > lststatus.Items.Count - 1
                temp_gridstatus = lststatus.Items.Item(indx)
                If InStr(1, temp_gridstatus, ",") > 0 Then
                    temp_gridstatus = Mid(temp_gridstatus, 1, InStr(1, temp_gridstatus, ",") - 1)
                End If
                temp_db_asstyr = Get_status_chr(temp_gridstatus, "")
                If InStr(1, tempstr, temp_db_asstyr) > 0 Then
                    lststatus.Items.RemoveAt(indx)
                Else
                    indx = indx + 1
                End If
            Loop
        End If
        ' Every item is unchecked, then those whose code is in the cell's current selection are
        ' checked again.
        For rowcount = 0 To lststatus.Items.Count - 1
            lststatus.SetItemChecked(rowcount, False)
        Next rowcount
        msfg1.Col = cl
        msfg1.Row = rw
        tempstr = msfg1.get_TextMatrix(rw, cl)
        If InStr(1, tempstr, "(Selected)") > 0 Then
            tempstr = Mid(tempstr, InStr(1, tempstr, Space(50)) + 50)
            If tempstr <> "" Then
                For indx = 0 To lststatus.Items.Count - 1
                    temp_gridstatus = lststatus.Items.Item(indx)
                    If InStr(1, temp_gridstatus, ",") > 0 Then
                        temp_gridstatus = Mid(temp_gridstatus, 1, InStr(1, temp_gridstatus, ",") - 1)
                    End If
                    temp_db_asstyr = Get_status_chr(temp_gridstatus, "")
                    If InStr(1, tempstr, temp_db_asstyr) > 0 Then
                        lststatus.SetItemChecked(indx, True)
                    End If
                Next indx
            End If
        End If
        ' "All" is added only when more than one status is left; if every real item is checked,
        ' only "All" stays checked. CheckedIndices counts only real items here because "All" is
        ' inserted unchecked.
        If lststatus.Items.Count > 0 Then
            If lststatus.Items.Count > 1 Then
                lststatus.Items.Insert(0, "All")
                If lststatus.CheckedIndices.Count = lststatus.Items.Count - 1 Then
                    lststatus.SetItemChecked(0, True)
                    For indx = 1 To lststatus.Items.Count - 1
                        lststatus.SetItemChecked(indx, False)
                    Next indx
                End If
            End If
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
            lststatus.Font = VB6.FontChangeName(lststatus.Font, "arial")
            lststatus.Font = VB6.FontChangeSize(lststatus.Font, 9)
            lststatus.Height = lststatus.Items.Count * VB6.TwipsToPixelsY(255) + VB6.TwipsToPixelsY(60)
            lststatus.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft)
            lststatus.Width = VB6.TwipsToPixelsX(msfg1.CellWidth)
            lststatus.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop + msfg1.CellHeight)
            ' If the list would run past the grid's bottom it moves above the cell with a 25-twip
            ' gap. If that passes the grid's top, it goes to whichever side of the cell has more
            ' room and its height shrinks to fit that side.
            If VB6.PixelsToTwipsY(lststatus.Top) + VB6.PixelsToTwipsY(lststatus.Height) > VB6.PixelsToTwipsY(msfg1.Top) + VB6.PixelsToTwipsY(msfg1.Height) Then
                lststatus.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop - VB6.PixelsToTwipsY(lststatus.Height) - 25)
                If VB6.PixelsToTwipsY(lststatus.Top) < VB6.PixelsToTwipsY(msfg1.Top) Then
                    If VB6.PixelsToTwipsY(msfg1.Height) - ((VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop) + msfg1.CellHeight) > VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop Then
                        lststatus.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Height) - ((VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop) + msfg1.CellHeight))
                        lststatus.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop + msfg1.CellHeight)
                    Else
                        lststatus.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop)
                        lststatus.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellTop - VB6.PixelsToTwipsY(lststatus.Height))
                    End If
                End If
            End If
            lststatus.Visible = True
            lststatus.Focus()
        End If
        crow = msfg1.Row
        ccol = msfg1.Col
        Exit Sub
LABEL:
        msglog(Err.Description & Space(msgid_col) & "load_listbox", False, True)
        Exit Sub
    End Sub
	
	
	''' <summary>
	''' Checks and normalises the text box value for the cell using the rule code in column 5. An
	''' empty rule accepts anything; codes starting "M", "N" or "B" reformat the text through
	''' ModFilter.currformat while the box is visible; codes starting "D" need a date that
	''' datevalidity normalises and is_date_fromDLL accepts, and the accepted date is written into
	''' the cell. Assigning Nothing to the Boolean result returns False.
	''' </summary>
	Private Function userinput_validations(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef cl As Integer) As Boolean
		On Error GoTo LABEL
		Dim UserInput As String
		Dim strdate1 As String
		Dim yr As String
		UserInput = Trim(msfg1.get_TextMatrix(rw, 5))
		If UserInput = "" Then
			userinput_validations = True
			Exit Function
		End If
		If Mid(Trim(UserInput), 1, 1) = "D" Then
			If Trim(txtinput.Text) = "" Then
				MsgWelrezo(140, "", "", "")
                userinput_validations = Nothing
                Exit Function
			Else
				
                ' An invalid date shows message 998 and returns False, since the result is still
                ' unset at that point.
                strdate1 = datevalidity(Trim(txtinput.Text), 0, 0)
                If CommonObj.is_date_fromDLL(strdate1) = False Then
                    MsgWelrezo(998, "", "", "")
                    Exit Function
                End If
				If strdate1 <> "" Then
					' yr is the year text before the hyphen; calling it Y below, "DC" accepts 1
					' Apr Y-1 to 31 Mar Y and "DZ" accepts 1 Apr Y-1 to 31 Mar Y+1.
					yr = Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)
					
					' DS accepts any date from 1 Apr Y; DU from 1 Apr Y-1 to 2 Apr Y; DV from 1
					' Apr Y-1 to 30 Apr Y; DX from 1 Apr Y to 31 May Y; DY from 1 Jun Y. The
					' message for a rejected date appears only when GetMsg_SpacesCol returns an
					' empty string.
					If Mid(Trim(UserInput), 1, 2) = "DS" Then
						If CDate(strdate1) < DateSerial(yr, 4, 1) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(142, "year1", yr, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DU"  Then
						If CDate(strdate1) < DateSerial(yr-1, 4, 1) Or CDate(strdate1) > DateSerial(yr, 4, 2) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(143, "y-1|y", yr-1 & "|" & yr, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DV"  Then
						If CDate(strdate1) < DateSerial(yr - 1, 4, 1) Or CDate(strdate1) > DateSerial(yr, 4, 30) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(144, "", "", "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DX"  Then
						If CDate(strdate1) < DateSerial(yr, 4, 1) Or CDate(strdate1) > DateSerial(yr, 5, 31) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(145, "y", yr, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DY"  Then
						If CDate(strdate1) < DateSerial(yr, 6, 1) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(146, "year1", yr, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
						
						' A DY date is stored in dd-mm-yy form; the other codes store
						' datevalidity's text as it came back.
						strdate1 = VB6.Format(strdate1, "dd-mm-yy")
					ElseIf Mid(Trim(UserInput), 1, 2) = "DC"  Then
						If CDate(strdate1) < DateSerial(yr - 1, 4, 1) Or CDate(strdate1) > DateSerial(yr, 3, 31) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(143, "y-1 | y", yr-1 & "|" & yr, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DQ" Then 
						' DQ and DB only require a year above 1900 or 1000 respectively and leave
						' the upper bound to CheckDateWithinMaxlimit.
						If Not Year(CDate(strdate1)) > 1900 Then
                            MsgWelrezo(148, "", "", "")
                            userinput_validations = Nothing
                            Exit Function
						End If
						If CheckDateWithinMaxlimit(msfg1, UserInput, strdate1, "", False) = False Then
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DB" Then 
						If Not Year(CDate(strdate1)) > 1000 Then
                            MsgWelrezo(1088, "", "", "")
                            userinput_validations = Nothing
                            Exit Function
						End If
						If CheckDateWithinMaxlimit(msfg1, UserInput, strdate1, "", False) = False Then
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DZ"  Then 
						If CDate(strdate1) < DateSerial(yr - 1, 4, 1) Or CDate(strdate1) > DateSerial(yr + 1, 3, 31) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(149, "y-1 | y+1", yr-1 & "|" & yr+1, "")
							End If
							userinput_validations = Nothing
							Exit Function
						End If
					ElseIf Mid(Trim(UserInput), 1, 2) = "DW" Or Mid(Trim(UserInput), 1, 2) = "DE" Then 
						' DW and DE set yr to one less than the year, so they accept dates from 1
						' Apr Y-1.
						yr = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
						If CDate(strdate1) < CDate("1-Apr-" & yr) Then
							If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
								MsgWelrezo(1509, "year1", yr, "")
							End If
                            userinput_validations = Nothing
                            Exit Function
						End If
					End If
					msfg1.set_TextMatrix(rw, cl, strdate1)
                End If
			End If
		ElseIf Mid(Trim(UserInput), 1, 1) = "M" Or Mid(Trim(UserInput), 1, 1) = "N" Or Mid(Trim(UserInput), 1, 1) = "B" Then 
			If Not txtinput.Visible = False Then
				msfg1.set_TextMatrix(rw, cl, ModFilter.currformat(txtinput.Text, True, UserInput, False, False))
			End If
		End If
		userinput_validations = True
		Exit Function
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "userinput_validations", False, True)
		
	End Function
	
	
	''' <summary>
	''' Inserts or updates one stored value keyed by year, window, index, column number and status
	''' in store_table_name. With Updt_DPUserList it opens its own connection to UserList.mdb under
	''' data_folder_path and closes it at the end; otherwise it uses the shared condue and leaves it
	''' open. Saving to date_setting also sets DUEDATECHANGED to YES in the MDIItax server settings
	''' grid.
	''' </summary>
	Private Function update_userlist_setting(ByRef wind_name As String, ByRef indx As String, ByRef colnam As String, ByRef str_status As String, ByRef strvalue As String, Optional ByRef Updt_DPUserList As Boolean = False) As Boolean
		On Error GoTo LABEL
		Dim rs As New ADODB.Recordset
		Dim cntn As ADODB.Connection
        Dim user_list_file As String
        Dim Updatedb As Boolean
        If Updt_DPUserList = True Then
			cntn = New ADODB.Connection
            user_list_file = data_folder_path & "\Otherdata\" & "UserList.mdb"
            Updatedb = True
            ' If the UserList.mdb connection cannot be opened, nothing is written.
            If OpenDBConnection_Common(cntn, user_list_file, False, False, -1, Updatedb, 0, False, False, "update_userlist_setting") = False Then
                Exit Function
            End If
        Else
            cntn = condue
        End If
        rs.Open("select * from " & store_table_name & " where trim(asstyear)='" & SqlText(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) & "' and ucase(trim(windowname))='" & SqlText(UCase(Trim(wind_name))) & "' and trim(in_dex)='" & SqlText(Trim(indx)) & "' and ucase(trim(colnum))='" & SqlText(UCase(Trim(colnam))) & "' and ucase(trim(status))='" & SqlText(UCase(Trim(str_status))) & "'", cntn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

		' An existing row only has its value replaced; a new row takes the year, the trimmed keys
		' and the upper-cased status.
		If Not rs.EOF And Not rs.BOF Then
			rs.Fields("values").Value = Trim(strvalue)
			rs.Update()
		Else
			rs.AddNew()
			rs.Fields("Asstyear").Value = Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)
			rs.Fields("windowname").Value = Trim(wind_name)
			rs.Fields("in_dex").Value = Trim(indx)
			rs.Fields("colnum").Value = Trim(colnam)
			rs.Fields("values").Value = Trim(strvalue)
			rs.Fields("Status").Value = UCase(str_status)
			rs.Update()
		End If
		
		If store_table_name = "date_setting" Then
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DUEDATECHANGED", "YES", "", Nothing, False, False, False)
        End If
		rs.Close()
        If Updt_DPUserList = True Then
			cntn.Close()
			cntn = Nothing
		End If
		rs = Nothing
		Exit Function
LABEL: 
        msglog(Err.Description & Space(msgid_col) & "update_userlist_setting", False, True)
		If Updt_DPUserList = True Then
            close_adodbconnection_common(cntn, True)
        End If
        close_recordsetcommon(rs, 0, 0, True)
	End Function
	
	''' <summary>
	''' Commits the text box to the remembered cell and validates it. It returns False only when
	''' validation fails, after reopening the box with all its text selected; rows outside 1 to
	''' Rows-1, columns other than 2 and rows with no status in column 1 return True with nothing
	''' written.
	''' </summary>
	Private Function lost_focus_validation() As Boolean
		On Error GoTo LABEL
		Dim ischanged As Boolean
		
		lost_focus_validation = True
		If crow > 0 And crow <= msfg1.Rows - 1 Then
			If ccol = 2 Then
				txtinput.Visible = False
				If Trim(msfg1.get_TextMatrix(crow, 1)) <> "" Then
					If msfg1.get_TextMatrix(crow, ccol) <> txtinput.Text Then
						ischanged = True
					End If
					
					' The raw text goes into the cell first; a successful validation may then
					' replace it with the normalised date or number.
					msfg1.set_TextMatrix(crow, ccol, txtinput.Text)
					If userinput_validations(msfg1, crow, ccol) = True Then
						' Column 10 of the row holds a message number, shown when a changed value
						' is accepted.
						If ischanged = True AndAlso msfg1.get_TextMatrix(crow, 10) <> "" Then
							MsgWelrezo(msfg1.get_TextMatrix(crow, 10), "", "", "")
						End If
						Exit Function
					End If
					
					txtinput.Visible = True
					txtinput.BringToFront()
					txtinput.Focus()
					txtinput.SelectionStart = 0
					txtinput.SelectionLength = Len(txtinput.Text)
					lost_focus_validation = False
					Exit Function
				End If
			End If
		End If
		Exit Function
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "lost_focus_validation", False, True)
	End Function
	
	''' <summary>
	''' Clearing IsfrmdatesettingsLoad lets the next open of the form run form_load_manual's setup
	''' again.
	''' </summary>
	Private Sub frmdatesettings_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		On Error GoTo LABEL
		
		IsfrmdatesettingsLoad = 0
		Unset_loadedformslist(Me.Name)
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "frmdatesettings_Unload", False, True)
	End Sub
	
	''' <summary>
	''' Applies column 2 to the open file only, for rows whose selected statuses include that file's
	''' status, taken from column 20 of frmmain's header row or from column 14 when column 20 is
	''' empty. The button stays disabled while this runs and is enabled again when nothing matched
	''' or on error.
	''' </summary>
	Private Sub cmdcurupdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcurupdate.Click
		On Error GoTo LABEL
		Dim ComboStatAbbrv As String
		Dim rowcount As Integer
		Dim temp_gridindx_str, temp_gridcolnam_str, strtemp_status As String
		Dim stloplist As String
		Dim WindName As String
		Dim Updatecurrfile As Boolean
		
		If txtinput.Visible = True Then
			If lost_focus_validation() = False Then
				Exit Sub
			End If
		End If
		cmdcurupdate.Enabled = False
		If Trim(frmmain.msfg1.get_TextMatrix(0, 20)) <> "" Then
			ComboStatAbbrv = Get_status_chr(Trim(frmmain.msfg1.get_TextMatrix(0, 20)), "")
		Else
			ComboStatAbbrv = Get_status_chr(Trim(frmmain.msfg1.get_TextMatrix(0, 14)), "")
		End If
		' Wrapping the code in commas and prefixing the list with one makes the match whole-code:
		' list "P,Q," becomes ",P,Q,", which contains ",Q," but never matches a code inside a
		' longer one.
		ComboStatAbbrv = "," & ComboStatAbbrv & ","
		
		For rowcount = 0 To msfg1.Rows - 1
			stloplist = msfg1.get_TextMatrix(rowcount, 1)
			If InStr(1, stloplist, "(Selected)") > 0 Then
				stloplist = Mid(stloplist, InStr(1, stloplist, Space(50)) + 50)
				If stloplist <> "" Then
					If InStr(1, "," & stloplist, ComboStatAbbrv, CompareMethod.Text) > 0 Then
						temp_gridindx_str = msfg1.get_TextMatrix(rowcount, 7)
						' Rows with an empty index are skipped.
						If temp_gridindx_str <> "" Then
							WindName = Trim(msfg1.get_TextMatrix(rowcount, 6))
							temp_gridcolnam_str = msfg1.get_TextMatrix(rowcount, 8)
							strtemp_status = Trim(msfg1.get_TextMatrix(rowcount, 2))
                            Updatecurrfile = True
                            UpdateDateSetingsToGrid(frmmain.msfg1, temp_gridindx_str, temp_gridcolnam_str, WindName, strtemp_status, 1)
                        End If
                    End If
                End If
            End If
        Next rowcount

        If Updatecurrfile = True Then
            setflags_forfile_edit(False)
            ' This marker makes a later cmdupdate_Click in the settings mode skip its due-date
            ' reload.
            frmmain.msfg1.set_TextMatrix(1, 28, "DueDate_CurFile")
            duedatestolist(frmmain.msfg1, True, False, False, False, False)
            duedate_related_process_fromula(frmmain.msfg1, False)
            MsgWelrezo(43, "", "", "")
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        Else
            MsgWelrezo(44, "", "", "")
            cmdcurupdate.Enabled = True
        End If
        Exit Sub
LABEL:
        cmdcurupdate.Enabled = True
        msglog(Err.Description & Space(msgid_col) & "cmdcurupdate_Click", False, True)
    End Sub
	''' <summary>
	''' Exposes the designer's component collection to code outside the form.
	''' </summary>
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function
	
	''' <summary>
	''' Runs the setup once per open: IsfrmdatesettingsLoad blocks a second run until FormClosed
	''' clears it. Fields are reset before grid_setting, which sets the table names the loaders
	''' need.
	''' </summary>
	Public Sub form_load_manual()
		On Error GoTo LABEL
		' set_loadedformslist is called before the guard, so it runs on every call.
		set_loadedformslist(Me.Name)
		
		If IsfrmdatesettingsLoad = 1 Then
			Exit Sub
		End If
		IsfrmdatesettingsLoad = 1
		
		txtinput.AutoSize = False
		txtinput.Height = VB6.TwipsToPixelsY(495)
		crow = 0
		ccol = 0
		strtable_nam = ""
		store_table_name = ""
		chkenterd = False
		
		Call grid_setting()
		
		Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
		
		Exit Sub
LABEL: 
		msglog(Err.Description & Space(msgid_col) & "frmdatesettings_form_load_manual", False, True)
	End Sub
	
	''' <summary>
	''' Escape closes the frontmost overlay, checking the text box, then the status list, then
	''' lstoption; with none open it clears KeyCode and runs the Cancel handler. KeyCode is ByRef,
	''' and 0 tells both KeyDown handlers the key was used, also when the close has disposed the
	''' form.
	''' </summary>
	Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo LABEL

        If KeyCode = System.Windows.Forms.Keys.Escape Then
            If txtinput.Visible = True Then
                txtinput.Visible = False
            Else
                If lststatus.Visible = True Then
                    lststatus.Visible = False
                Else
                    If lstoption.Visible = True Then
                        lstoption.Visible = False
                    Else
                        KeyCode = 0
                        cmdCancel_Click(cmdcancel, New System.EventArgs)
                    End If
                End If
            End If
        End If
        If Me.IsDisposed() Then
            KeyCode = 0
        End If

        Exit Sub
LABEL:
        msglog(Err.Description & Space(msgid_col) & "FormKeyDownEvent", False, True)
    End Sub

	''' <summary>
	''' Doubles each apostrophe so a value stays inside its quoted SQL literal: a'b becomes a''b.
	''' The queries in this form pass spliced values through it, while table names are inserted
	''' directly.
	''' </summary>
	Private Function SqlText(ByVal value As String) As String
		Return Replace(value, "'", "''")
	End Function
End Class
