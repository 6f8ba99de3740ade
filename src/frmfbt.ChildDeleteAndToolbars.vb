' Handles leaving a child subwindow of this grid form and runs the form's print, toolbar and menu
' actions. common_del_child hides the child grid msfg_fbt, re-enables the main controls, deletes
' the child rows, sends the child cell back to msfg1 through subwindowtomain and recalculates that
' row. common_print_click and the Toolbar3 handler call backtomainwindow and then
' AfterClosingProcess, which marks the main row and, when FormHide is set, closes the form and
' resets shared globals. Most paths depend on shared state: rowsel/colsel, rowselsub/colselsub,
' inchildwindow, GST_Software and xml_err_view.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
	' Called when a child form is deleted
	' and takes the background colored text into
	' main window.
	
#Region "Windows Form Designer generated code "
#End Region 
	''' <summary>
	''' Main controls are re-enabled before any grid work, so msfg1 can take focus later. When
	''' avoiderrlink is True, the GST jump back to the XML error or warning list is skipped.
	''' </summary>
	Public Sub common_del_child(Optional ByVal avoiderrlink As Boolean = False)
		On Error GoTo L1
		fradummy.Visible = False
		msfg_fbt.Visible = False
		
		setborder4activecell(msfg_fbt, True) ' so that there is no black border left in the cell
		pictooltip.Visible = False
		lbltooltip.Visible = False
		msfg1.Enabled = True
		Toolbar1.Enabled = True
		Toolbar2.Enabled = True
		Toolbar3.Enabled = True
		Toolbar4.Enabled = True
		Picexit.Enabled = True
        Frame1.Enabled = True
        optconsolidated.Enabled = True
        optindustry.Enabled = True

		AddToLast100EventsGrid("CDC")
		
		' The sublist query saved in strOpenSublist is reopened on con. State 1 means the
		' recordset is open, so it is closed first; opening it while open would raise an error and
		' jump to L1, skipping the rest. Clearing the string afterwards means the query runs only
		' once.
		If strOpenSublist <> "" Then
            If rssublist.State = 1 Then
                rssublist.Close()
            End If
            rssublist.Open(strOpenSublist, con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdText)
            strOpenSublist = ""
        End If

        flags_reset(msfg1)
        Dim gridREDRAW As Boolean
        ' The current Redraw value is saved and restored rather than set to True, so a caller that
        ' already had redraw off keeps it off.
        gridREDRAW = msfg1.Redraw()
        msfg1.Redraw = False
        deletechildsubwindow(rowselsub, msfg1)
        msfg1.Redraw = gridREDRAW

        ' The child's anchor cell is emptied before subwindowtomain is called with both grids.
        msfg1.TextMatrix(rowselsub, colselsub) = ""

        subwindowtomain(msfg1, msfg_fbt, rowselsub, colselsub)
		' rowsel and colsel move to the child's anchor cell so that processformula below
		' recalculates that row. inchildwindow becomes False, which common_print_click checks to
		' choose the main-grid report path.
		rowsel = rowselsub
		colsel = colselsub
		msfg1.Row = rowselsub
		msfg1.Col = colselsub
		inchildwindow = False 
		ClearUndoGrid(Me)
		msfg1.Focus()
		makeinvisible()
		' Recalculation errors are ignored, so Redraw is still restored and the GST navigation
		' still runs. The L1 handler is then reinstated.
		On Error Resume Next
		gridREDRAW = msfg1.Redraw()
		msfg1.Redraw = False
		processformula(msfg1, rowsel, False)
		msfg1.Redraw = gridREDRAW
		On Error GoTo L1
        ' In GST mode, xml_err_view 1 returns to msfgxml and 16 returns to msfgWarning. Other
        ' values leave focus here.
        If GST_Software = 1 Then
            If Not avoiderrlink Then
                SetBackFocus(msfg1)
                If xml_err_view = 1 Then
                    cmdBack2XML_subEvent(frmmain.msfgxml)
                Else
                    If xml_err_view = 16 Then
                        cmdBack2XML_subEvent(frmmain.msfgWarning)
                    End If
                End If
            End If
        End If
        Exit Sub

L1:
		msglog(Err.Description & Space(10) & "common_del_child")
	End Sub
	
	Public Sub  makeinvisible()
		On Error GoTo L0
		txtinput.Visible = False
		lstsalaryitems.Visible = False
        Lstfbt.Visible = False
		Fralstfbt.Visible = False
		If FraSearch.Visible = True Then FraSearch.Visible = False
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "makeinvisible")
	End Sub
	''' <summary>
	''' Returns True when txtinput is hidden or check_current_cell_validation returns an empty
	''' string. On a message it reselects the whole text and returns Nothing, which is False for a
	''' Boolean. An error also leaves the default False.
	''' </summary>
	Function sinputvalidations(ByRef msfg As AxwingridCAERPV1.Axwingrid) As Boolean
		On Error GoTo L0
		Dim testing As String
		If txtinput.Visible = True Then
			testing = check_current_cell_validation(msfg, txtinput, "")
			If testing <> "" Then
				 MsgBoxvb6(testing, vbInformation, "Welrezo")
				txtinput.Focus()
				txtinput.SelectionStart = 0
				txtinput.SelectionLength = Len(txtinput.Text)
				sinputvalidations = Nothing
				Exit Function
			End If
		End If
		
		sinputvalidations = True
		Exit Function
		
L0: 
		msglog(Err.Description & Space(10) & "sinputvalidations")
	End Function
	''' <summary>
	''' Validates, recalculates and runs the demo checks, then fills MDIItax.MSFG_report and returns
	''' to the main window. It then either shows frmReport (Excel mode) or generates RTF. Any early
	''' exit leaves the report grids unprinted.
	''' </summary>
	Private Sub common_print_click(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef excel_or_dos As String = "")
		Dim v60, canprint As Boolean
		On Error GoTo L0
		If sinputvalidations(msfg) = False Then Exit Sub
		removeblankrow(msfg)
		Dim gridREDRAW As Boolean
		gridREDRAW = msfg.Redraw()
		msfg.Redraw = False
		processformula(msfg, rowsel, False)
		msfg.Redraw = gridREDRAW
		' Demo checks apply only to unregistered, non-GST use. With a DLL saving limit,
		' demoExtentCheck decides; otherwise a demoremaindate of 15 is bumped to 16 before
		' refreshdemolbl decides.
		If UnRegister = True Then
            If GST_Software <> 1 Then
                If CommonObj.DemoExtentSavingLimit_fromDll > 0 Then
                    If demoExtentCheck("PRINT", False) = False Then
                        Exit Sub
                    End If
                Else
                    If demoremaindate = 15 Then
                        demoremaindate = demoremaindate + 1
                    End If
                    If frmmain.refreshdemolbl(0, "") = False Then
                        Exit Sub
                    End If
                End If
            End If
        End If

		' Both report grids are reset to a single row, with 13 columns on MSFG_report, before they
		' are filled.
		With MDIItax
			.MSFG_report.Clear()
			.Msfg_reportmorcols.Clear()
			.Msfg_reportmorcols.Rows = 1
			.MSFG_report.Rows = 1
			.MSFG_report.Cols = 13
		End With
		sub_excel_print = False
		If inchildwindow = True Then
			subWindowtoReportGrid(msfg, 0, 0, 0, MDIItax.MSFG_report, lblchild.Text, 0, msfg.Rows - 1)
		Else
			printflag = 0
			PrepareReportGrid(msfg, MDIItax.MSFG_report)
			' printflag 2 from PrepareReportGrid aborts with message 1051. The flag is reset to 0
			' on both paths so the next print starts clean.
			If printflag = 2 Then
				MsgWelrezo("1051")
				printflag = 0
				Exit Sub
			End If
			printflag = 0
		End If
		' Header cell (0,27) may carry a suffix after "$%". For "true$%abc", the text before "$%"
		' trims and uppercases to "TRUE", so v60 becomes True.
		If InStr(1, msfg.TextMatrix(0, 27), "$%") > 0 Then
			If UCase(Trim(Mid(msfg.TextMatrix(0, 27), 1, InStr(1, msfg.TextMatrix(0, 27), "$%") - 1))) = "TRUE" Then v60 = True
		Else
			If UCase(Trim(msfg.TextMatrix(0, 27))) = "TRUE" Then v60 = True
		End If
		
		' canprint is read after backtomainwindow(canprint). When it stays False, the form still
		' goes through AfterClosingProcess but nothing is printed.
		backtomainwindow(canprint)
		
		If canprint = False Then
			AfterClosingProcess()
			Exit Sub
		End If
		
		' sub_excel_print and isview are set before the modal frmReport, and sub_excel_print is
		' cleared once it closes. frmReport is disposed if it no longer counts as loaded.
		If v60 = True Or excel_or_dos = "EXCEL" Then
            assessee_info_to_db(frmmain.msfg1, True)
            sub_excel_print = True
            isview = True
            frmReport.ShowDialog()
            If IsFormLoaded("frmReport", "") = False Then Disposeforms(frmReport)
            sub_excel_print = False
        Else
            generate_rtf_computation(MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols, MDIItax.MSFGforms, MDIItax.msfg_format, MDIItax.msfg_kts)
        End If


        AfterClosingProcess()
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "common_print_click")
	End Sub
	''' <summary>
	''' Only the first button of the strip acts. In GST mode, views other than 1 and 16 are rounded
	''' down to a multiple of 15 before returning: 17 becomes 15*(17\15)=15, and 14 becomes 0.
	''' AfterClosingProcess runs only when backtomainwindow returns True.
	''' </summary>
	Private Sub Toolbar3_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar3_Button1.Click
        Dim Item As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo L0
        If Item.Owner.Items.IndexOf(Item) = 0 Then
            If GST_Software = 1 Then
                If xml_err_view = 1 Then
                    cmdBack2XML_subEvent(frmmain.msfgxml)
                Else
                    If xml_err_view = 16 Then
                        cmdBack2XML_subEvent(frmmain.msfgWarning)
                    Else
                        xml_err_view = 15 * (xml_err_view \ 15)
                        If backtomainwindow(False) Then AfterClosingProcess()
                    End If
                End If
            Else
                checkforaddrow(msfg1)
                If backtomainwindow(False) Then AfterClosingProcess()
            End If
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "Toolbar3_ButtonClick")
    End Sub
	Public Sub mnuformBA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuformBA.Click
		On Error GoTo L0
		formGenCommon(0, "", -1, 0, True)
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "mnuformBA_Click")
	End Sub
	''' <summary>
	''' When data was entered and column 17 of the main row has no "+", "+" and Str(frmArrayIndex)
	''' are appended. Str pads non-negative numbers with a space, so index 3 gives "+ 3". The "+"
	''' check stops a second append.
	''' </summary>
	Sub AfterClosingProcess()
		On Error GoTo L0
		If dataentered = True And InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 17), "+") <= 0 Then
            frmmain.msfg1.TextMatrix(rowselmain, 17) = frmmain.msfg1.TextMatrix(rowselmain, 17) & "+" & Str(frmArrayIndex)
		End If
		
		' Everything below runs only when FormHide is True: GST menus are restored, the form is
		' closed and the main-grid globals are put back.
		If FormHide = True Then
			If GST_Software = 1 Then
                MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = False

                frmmain.mnusubGstForms_26.Visible = False

                Recentmenuvisibility(True)

                frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILESAVEAS")).Visible = True
                frmmain._mnusubfile_6.Visible = True

                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ASSESSEE")).Enabled = False
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "COMP")).Enabled = True
                MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "FIND_TEXT")).Enabled = False
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "SHORTC")).Visible = True

                Enable_Einvoice()
                Hide_Menus_HomeWindow()
            End If
            ' AvoidfrmActivated is raised only while Me.Select runs and is cleared before
            ' Me.Close.
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
			frmmain.Refresh()
			CurActiveForm = ""
			frmmain.msfg1.Row = PrevMainRow
			fullmode = PrevMode
			special_sw_name = ""
			totalsubwindowcolumns = 5
			specialFBT_flag = 0
			' An fbtflag of 5 is only reset to 0; any other value reopens details through
			' toolbar_enterdetailsclick.
			If frmmain.fbtflag = 5 Then
				frmmain.fbtflag = 0
			Else
				frmmain.toolbar_enterdetailsclick(0, 0)
			End If
		End If
		
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "AfterClosingProcess")
	End Sub
	''' <summary>
	''' For GST annual returns captioned GSTR-9A or GSTR-9/9C, UnlockWithMsg must succeed first. The
	''' conversion then targets whichever grid is showing, msfg_fbt if visible, otherwise msfg1,
	''' with mode "I".
	''' </summary>
	Public Sub mnu_convert_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_input.Click
		On Error GoTo L0
        If GST_Software = 1 Then
            If special_sw_name = "GSTANNUAL" Then
                Dim xstr As String
                xstr = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION"))
                If xstr = "GSTR-9A" Or xstr = "GSTR-9/9C" Then
                    If UnlockWithMsg(Me, 1) = False Then Exit Sub
                End If
            End If
        End If
		If msfg_fbt.Visible = False Then
			rowsel = msfg1.Row : colsel = msfg1.Col
			convert_IO_Click_event(msfg1, rowsel, colsel, "I")
		Else
			rowsel = msfg_fbt.Row : colsel = msfg_fbt.Col
			convert_IO_Click_event(msfg_fbt, rowsel, colsel, "I")
		End If
		
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "mnu_convert_input_Click")
	End Sub
	''' <summary>
	''' Mirrors mnu_convert_input_Click with the same unlock gate but passes mode "O".
	''' </summary>
	Public Sub mnu_convert_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_output.Click
		On Error GoTo L0
        If GST_Software = 1 Then
            If special_sw_name = "GSTANNUAL" Then
                Dim xstr As String
                xstr = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION"))
                If xstr = "GSTR-9A" Or xstr = "GSTR-9/9C" Then
                    If UnlockWithMsg(Me, 1) = False Then Exit Sub
                End If
            End If
        End If
		If msfg_fbt.Visible = False Then
			rowsel = msfg1.Row : colsel = msfg1.Col
			convert_IO_Click_event(msfg1, rowsel, colsel, "O")
		Else
			rowsel = msfg_fbt.Row : colsel = msfg_fbt.Col
			convert_IO_Click_event(msfg_fbt, rowsel, colsel, "O")
		End If
		
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "mnu_convert_output_Click")
	End Sub
	
	''' <summary>
	''' Only the CREATEBILLS tag is handled, by forwarding to frmmain's handler with frmmain's
	''' matching menu item. Other tags do nothing.
	''' </summary>
	Public Sub mnumiscsub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnumiscsub.Click
		Dim Index As Integer = mnumiscsub.GetIndex(eventSender)
		On Error GoTo L0
		Select Case UCase(Trim(mnumiscsub(Index).Tag))
			Case "CREATEBILLS"
				
				frmmain.mnuMiscSub_Click(frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "CREATEBILLS")), New System.EventArgs())
		End Select
		
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "mnumiscsub_Click")
	End Sub
	''' <summary>
	''' The pressed button is checked, then Picexit_Click runs. If CurActiveForm is still FRMFBT
	''' afterwards, the handler stops there. Otherwise it dispatches on the button Tag when FormHide
	''' is set.
	''' </summary>
	Private Sub Toolbar4_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar4_Button1.Click, _Toolbar4_Button2.Click, _Toolbar4_Button3.Click, _Toolbar4_Button4.Click, _Toolbar4_Button5.Click, _Toolbar4_Button6.Click, _Toolbar4_Button7.Click, _Toolbar4_Button8.Click
		Dim Item As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
		On Error GoTo L0
		CType(Toolbar4.Items(Item.Owner.Items.IndexOf(Item)), System.Windows.Forms.ToolStripButton).Checked = True
		Picexit_Click(Picexit, New System.EventArgs())
		If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
        If GST_Software = 1 Then
            xml_err_view = 0
            frmmain.cmdclose_Click_Event(False)
        End If

		If FormHide = True Then
			Select Case UCase(Trim(CStr(Item.Tag)))
				Case "ITR"
					frmmain.ITRDataEntry(True, False)
				Case "3CD"
					Show3cdDetails()
				Case "IT"
					If fullmode = False Then frmmain.modechange()
				Case "TB"
					frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "TB")), False)
				Case "PL"
					frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "PL")), False)
				Case "BS"
					frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "BS")), False)
				Case "ANNUALRETURN"
					frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")), False)
			End Select
		End If
		' The button is unchecked only if this form is still loaded and Toolbar4 not disposed,
		' because Picexit_Click or the dispatched action may have closed it.
		If IsFormLoaded("frmfbt", "") = True AndAlso Not Toolbar4.IsDisposed Then CType(Toolbar4.Items(Item.Owner.Items.IndexOf(Item)), System.Windows.Forms.ToolStripButton).Checked = False
		Exit Sub
L0: 
		msglog(Err.Description & Space(10) & "Toolbar4_ButtonClick")
	End Sub
	
End Class
